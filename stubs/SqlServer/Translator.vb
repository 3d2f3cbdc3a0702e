' A SQL Server stand-in for this service's tests and runs: turns the T-SQL that this service,
' LINQ to SQL and Mono's SqlClient send into PostgreSQL, per the README (stand-ins). Only what they
' send is translated: [names], dbo., Db..table, TOP, SCOPE_IDENTITY(), CONVERT, GETDATE(), ISNULL,
' LIKE, COUNT, statements separated by new lines, and EXEC of procedures.
Imports System.Text

Friend Enum TokKind
    Word
    Bracket   ' [name] or "name": Text is the name inside
    Str       ' 'literal' (an N prefix dropped): Text keeps the quotes
    Num
    Var       ' @name or @@name
    Punct
    Space     ' white space and comments
End Enum

Friend Class Tok
    Public Kind As TokKind
    Public Text As String

    Public Sub New(kind As TokKind, text As String)
        Me.Kind = kind : Me.Text = text
    End Sub

    Public Function IsWord(ParamArray words() As String) As Boolean
        Return Kind = TokKind.Word AndAlso words.Contains(Text, StringComparer.OrdinalIgnoreCase)
    End Function

    Public Function IsPunct(p As String) As Boolean
        Return Kind = TokKind.Punct AndAlso Text = p
    End Function

    Public ReadOnly Property IsName As Boolean
        Get
            Return Kind = TokKind.Word OrElse Kind = TokKind.Bracket
        End Get
    End Property
End Class

''' <summary>EXEC [@ret =] name [@arg =] value [OUTPUT], ...</summary>
Friend Class ExecCall
    Public Name As String
    Public ReturnVar As String
    Public ReadOnly Args As New List(Of ExecArg)
End Class

Friend Class ExecArg
    Public Name As String      ' without @; Nothing when positional
    Public Value As Tok        ' a Var (@p0), a literal, or NULL
    Public IsOutput As Boolean
End Class

Friend Module Translator
    Private ReadOnly StatementStarts As String() = {"SELECT", "INSERT", "UPDATE", "DELETE", "EXEC", "EXECUTE"}

    Public Function Tokenize(sql As String) As List(Of Tok)
        Dim toks As New List(Of Tok)
        Dim i = 0
        While i < sql.Length
            Dim c = sql(i)
            Dim nx = If(i + 1 < sql.Length, sql(i + 1), ChrW(0))
            Dim start = i
            If Char.IsWhiteSpace(c) Then
                While i < sql.Length AndAlso Char.IsWhiteSpace(sql(i)) : i += 1 : End While
                toks.Add(New Tok(TokKind.Space, sql.Substring(start, i - start)))
            ElseIf c = "-"c AndAlso nx = "-"c Then
                While i < sql.Length AndAlso sql(i) <> vbLf : i += 1 : End While
                toks.Add(New Tok(TokKind.Space, " "))
            ElseIf c = "/"c AndAlso nx = "*"c Then
                Dim e = sql.IndexOf("*/", i + 2, StringComparison.Ordinal)
                i = If(e < 0, sql.Length, e + 2)
                toks.Add(New Tok(TokKind.Space, " "))
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso nx = "'"c) Then
                If c <> "'"c Then i += 1 : start = i
                i += 1
                While i < sql.Length
                    If sql(i) = "'"c Then
                        If i + 1 < sql.Length AndAlso sql(i + 1) = "'"c Then i += 2 : Continue While
                        Exit While
                    End If
                    i += 1
                End While
                i = Math.Min(i + 1, sql.Length)
                toks.Add(New Tok(TokKind.Str, sql.Substring(start, i - start)))
            ElseIf c = "["c OrElse c = """"c Then
                Dim close = If(c = "["c, "]"c, """"c)
                Dim sb As New StringBuilder()
                i += 1
                While i < sql.Length
                    If sql(i) = close Then
                        If i + 1 < sql.Length AndAlso sql(i + 1) = close Then sb.Append(close) : i += 2 : Continue While
                        Exit While
                    End If
                    sb.Append(sql(i)) : i += 1
                End While
                i += 1
                toks.Add(New Tok(TokKind.Bracket, sb.ToString()))
            ElseIf c = "@"c Then
                i += If(nx = "@"c, 2, 1)
                While i < sql.Length AndAlso IsWordChar(sql(i)) : i += 1 : End While
                toks.Add(New Tok(TokKind.Var, sql.Substring(start, i - start)))
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c Then
                While i < sql.Length AndAlso IsWordChar(sql(i)) : i += 1 : End While
                toks.Add(New Tok(TokKind.Word, sql.Substring(start, i - start)))
            ElseIf Char.IsDigit(c) Then
                While i < sql.Length AndAlso (Char.IsDigit(sql(i)) OrElse sql(i) = "."c) : i += 1 : End While
                toks.Add(New Tok(TokKind.Num, sql.Substring(start, i - start)))
            Else
                Dim two = c & nx
                i += If(two = "<>" OrElse two = "<=" OrElse two = ">=" OrElse two = "!=" OrElse two = "::" OrElse two = "||", 2, 1)
                toks.Add(New Tok(TokKind.Punct, sql.Substring(start, i - start)))
            End If
        End While
        Return toks
    End Function

    Private Function IsWordChar(c As Char) As Boolean
        Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "$"c OrElse c = "#"c
    End Function

    ''' <summary>Drops the dbo schema ("[dbo].T", "Db.dbo.T") and turns "Db..T" into "Db.T".</summary>
    Private Function StripDbo(toks As List(Of Tok)) As List(Of Tok)
        Dim r As New List(Of Tok)
        For i = 0 To toks.Count - 1
            Dim t = toks(i)
            If t.IsName AndAlso t.Text.Equals("dbo", StringComparison.OrdinalIgnoreCase) AndAlso i + 1 < toks.Count AndAlso toks(i + 1).IsPunct(".") Then
                i += 1 ' skip "dbo" and its dot
                Continue For
            End If
            If t.IsPunct(".") AndAlso r.Count > 0 AndAlso r(r.Count - 1).IsPunct(".") Then Continue For
            r.Add(t)
        Next
        Return r
    End Function

    ''' <summary>Splits a batch into statements: at ";" and before a statement keyword that starts a
    ''' line outside parentheses (LINQ separates its statements by new lines only).</summary>
    Public Function SplitStatements(sql As String) As List(Of List(Of Tok))
        Dim toks = StripDbo(Tokenize(sql))
        Dim result As New List(Of List(Of Tok))
        Dim cur As New List(Of Tok)
        Dim depth = 0
        For i = 0 To toks.Count - 1
            Dim t = toks(i)
            If t.IsPunct("(") Then depth += 1
            If t.IsPunct(")") Then depth -= 1
            If depth = 0 AndAlso t.IsPunct(";") Then
                result.Add(cur) : cur = New List(Of Tok) : Continue For
            End If
            If depth = 0 AndAlso t.IsWord(StatementStarts) AndAlso i > 0 AndAlso toks(i - 1).Kind = TokKind.Space AndAlso
               toks(i - 1).Text.EndsWith(vbLf) AndAlso Not ContinuesStatement(cur, t) Then
                result.Add(cur) : cur = New List(Of Tok)
            End If
            cur.Add(t)
        Next
        result.Add(cur)
        Return result.Where(Function(s) s.Any(Function(t) t.Kind <> TokKind.Space)).ToList()
    End Function

    ''' <summary>True when the keyword <paramref name="t"/> belongs to the statement so far
    ''' (after UNION and the like, or the SELECT of an INSERT ... SELECT).</summary>
    Private Function ContinuesStatement(cur As List(Of Tok), t As Tok) As Boolean
        Dim sig = cur.Where(Function(x) x.Kind <> TokKind.Space).ToList()
        If sig.Count = 0 Then Return True
        If sig(sig.Count - 1).IsWord("UNION", "ALL", "EXCEPT", "INTERSECT") Then Return True
        Return t.IsWord("SELECT") AndAlso sig(0).IsWord("INSERT") AndAlso Not sig.Any(Function(x) x.IsWord("VALUES", "SELECT"))
    End Function

    ''' <summary>The procedure call of an EXEC statement, or Nothing when the statement is no EXEC.</summary>
    Public Function ParseExec(stmt As List(Of Tok)) As ExecCall
        Dim s = stmt.Where(Function(x) x.Kind <> TokKind.Space).ToList()
        If s.Count < 2 OrElse Not s(0).IsWord("EXEC", "EXECUTE") Then Return Nothing
        Dim c As New ExecCall()
        Dim k = 1
        If s(k).Kind = TokKind.Var AndAlso k + 1 < s.Count AndAlso s(k + 1).IsPunct("=") Then c.ReturnVar = s(k).Text : k += 2
        Dim parts As New List(Of String)
        While k < s.Count AndAlso (s(k).IsName OrElse s(k).IsPunct("."))
            If s(k).IsName Then parts.Add(s(k).Text)
            k += 1
        End While
        c.Name = String.Join(".", parts)
        While k < s.Count
            Dim a As New ExecArg()
            If s(k).Kind = TokKind.Var AndAlso k + 1 < s.Count AndAlso s(k + 1).IsPunct("=") Then a.Name = s(k).Text.TrimStart("@"c) : k += 2
            If s(k).IsPunct("-") AndAlso k + 1 < s.Count Then s(k + 1) = New Tok(TokKind.Num, "-" & s(k + 1).Text) : k += 1
            a.Value = s(k) : k += 1
            If k < s.Count AndAlso s(k).IsWord("OUTPUT", "OUT") Then a.IsOutput = True : k += 1
            c.Args.Add(a)
            If k < s.Count AndAlso s(k).IsPunct(",") Then k += 1
        End While
        Return c
    End Function

    ''' <summary>Splits "[Db].[dbo].[Name]" into (schema, name): schema is "" when not given.</summary>
    Public Function SplitProcName(name As String) As (Schema As String, Name As String)
        Dim parts = StripDbo(Tokenize(name)).Where(Function(t) t.IsName).Select(Function(t) t.Text).ToList()
        If parts.Count = 0 Then Return ("", name)
        Return (If(parts.Count > 1, parts(parts.Count - 2), ""), parts(parts.Count - 1))
    End Function

    Private Class Aliases
        Public ReadOnly Columns As New HashSet(Of String)(StringComparer.Ordinal)
        Public ReadOnly Derived As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    End Class

    ''' <summary>Translates one statement. <paramref name="paramRef"/> turns "@name" into "$n" (Nothing: left as it is).</summary>
    Public Function Translate(stmt As List(Of Tok), paramRef As Func(Of String, String)) As String
        ' Aliases keep their case ("AS [Name]" becomes AS "Name"); a later [Name] naming that alias
        ' (unqualified, or qualified by a derived table's alias) must keep it too.
        Dim al As New Aliases()
        For i = 0 To stmt.Count - 1
            If Not stmt(i).IsWord("AS") Then Continue For
            Dim n = NextSig(stmt, i + 1, stmt.Count)
            If n < 0 OrElse Not stmt(n).IsName Then Continue For
            Dim p = PrevSig(stmt, i - 1)
            If p >= 0 AndAlso stmt(p).IsPunct(")") Then al.Derived.Add(stmt(n).Text)
            If stmt(n).Kind = TokKind.Bracket Then al.Columns.Add(stmt(n).Text)
        Next
        Return Tr(stmt, 0, stmt.Count, paramRef, al).Trim()
    End Function

    Private Function NextSig(t As List(Of Tok), i As Integer, b As Integer) As Integer
        While i < b
            If t(i).Kind <> TokKind.Space Then Return i
            i += 1
        End While
        Return -1
    End Function

    Private Function PrevSig(t As List(Of Tok), i As Integer) As Integer
        While i >= 0
            If t(i).Kind <> TokKind.Space Then Return i
            i -= 1
        End While
        Return -1
    End Function

    ''' <summary>Index of the ")" matching the "(" at <paramref name="open"/>.</summary>
    Private Function CloseParen(t As List(Of Tok), open As Integer) As Integer
        Dim depth = 0
        For i = open To t.Count - 1
            If t(i).IsPunct("(") Then depth += 1
            If t(i).IsPunct(")") Then
                depth -= 1
                If depth = 0 Then Return i
            End If
        Next
        Throw New FormatException("unbalanced parentheses")
    End Function

    ''' <summary>Index of the first "," at the top level of [a, b), or b.</summary>
    Private Function TopComma(t As List(Of Tok), a As Integer, b As Integer) As Integer
        Dim depth = 0
        For i = a To b - 1
            If t(i).IsPunct("(") Then depth += 1
            If t(i).IsPunct(")") Then depth -= 1
            If depth = 0 AndAlso t(i).IsPunct(",") Then Return i
        Next
        Return b
    End Function

    Private Function Tr(t As List(Of Tok), a As Integer, b As Integer, paramRef As Func(Of String, String), al As Aliases) As String
        Dim sb As New StringBuilder()
        Dim depth = 0
        Dim limits As New Dictionary(Of Integer, String) ' TOP n waiting to become LIMIT n at the end of its query
        Dim i = a
        While i < b
            Dim x = t(i)
            Dim n = NextSig(t, i + 1, b)
            Dim call0 = n >= 0 AndAlso t(n).IsPunct("(")  ' the word is followed by "("
            Select Case x.Kind
                Case TokKind.Bracket
                    sb.Append(Identifier(t, i, al))
                Case TokKind.Var
                    If x.Text.Equals("@@IDENTITY", StringComparison.OrdinalIgnoreCase) Then
                        sb.Append("lastval()")
                    Else
                        sb.Append(If(paramRef(x.Text), x.Text))
                    End If
                Case TokKind.Punct
                    If x.Text = "(" Then depth += 1
                    If x.Text = ")" Then
                        If limits.ContainsKey(depth) Then sb.Append(" LIMIT " & limits(depth)) : limits.Remove(depth)
                        depth -= 1
                    End If
                    sb.Append(x.Text)
                Case TokKind.Word
                    If x.IsWord("LIKE") Then
                        sb.Append("ILIKE")
                    ElseIf x.IsWord("ISNULL") Then
                        sb.Append("COALESCE")
                    ElseIf x.IsWord("COUNT_BIG") Then
                        sb.Append("COUNT")
                    ElseIf x.IsWord("GETDATE") AndAlso call0 Then
                        ' Centiseconds: a value DATETIME holds exactly, so LINQ's update checks find it again.
                        sb.Append("LOCALTIMESTAMP(2)") : i = CloseParen(t, n)
                    ElseIf x.IsWord("SCOPE_IDENTITY") AndAlso call0 Then
                        sb.Append("lastval()") : i = CloseParen(t, n)
                    ElseIf x.IsWord("COUNT") AndAlso call0 Then
                        ' PostgreSQL counts in bigint; SQL Server's COUNT is int, and LINQ reads an int.
                        Dim close = CloseParen(t, n)
                        sb.Append("CAST(COUNT(").Append(Tr(t, n + 1, close, paramRef, al)).Append(") AS integer)")
                        i = close
                    ElseIf x.IsWord("CONVERT") AndAlso call0 Then
                        Dim close = CloseParen(t, n)
                        Dim comma = TopComma(t, n + 1, close)
                        Dim exprEnd = TopComma(t, comma + 1, close) ' a third argument (style) is dropped
                        sb.Append("CAST(").Append(Tr(t, comma + 1, exprEnd, paramRef, al).Trim()).Append(" AS ").Append(PgType(t, n + 1, comma)).Append(")")
                        i = close
                    ElseIf x.IsWord("TOP") AndAlso n >= 0 Then
                        Dim last = If(t(n).IsPunct("("), CloseParen(t, n), n)
                        limits(depth) = Tr(t, n, last + 1, paramRef, al).Trim()
                        i = last
                    Else
                        sb.Append(x.Text)
                    End If
                Case Else
                    sb.Append(x.Text)
            End Select
            i += 1
        End While
        For Each l In limits.Values
            sb.Append(" LIMIT " & l)
        Next
        Return sb.ToString()
    End Function

    ''' <summary>[Name] becomes "name" (what unquoted Name means to PostgreSQL); an alias keeps its case.</summary>
    Private Function Identifier(t As List(Of Tok), i As Integer, al As Aliases) As String
        Dim name = t(i).Text
        Dim p = PrevSig(t, i - 1)
        Dim keepCase As Boolean
        If p >= 0 AndAlso t(p).IsWord("AS") Then
            keepCase = True
        ElseIf p >= 0 AndAlso t(p).IsPunct(".") Then
            Dim q = PrevSig(t, p - 1)
            keepCase = al.Columns.Contains(name) AndAlso q >= 0 AndAlso al.Derived.Contains(t(q).Text)
        Else
            keepCase = al.Columns.Contains(name)
        End If
        Return """" & If(keepCase, name, name.ToLowerInvariant()).Replace("""", """""") & """"
    End Function

    ''' <summary>The PostgreSQL type for the SQL Server type written in tokens [a, b) (CONVERT's first argument).</summary>
    Private Function PgType(t As List(Of Tok), a As Integer, b As Integer) As String
        Dim s = t.Skip(a).Take(b - a).Where(Function(x) x.Kind <> TokKind.Space).ToList()
        Dim name = s(0).Text.ToLowerInvariant()
        Dim args = String.Concat(s.Skip(2).Take(Math.Max(0, s.Count - 3)).Select(Function(x) x.Text))
        Select Case name
            Case "int", "integer" : Return "integer"
            Case "bigint" : Return "bigint"
            Case "smallint", "tinyint" : Return "smallint"
            Case "bit" : Return "boolean"
            Case "nvarchar", "varchar", "nchar", "char"
                Return If(args = "" OrElse args.Equals("max", StringComparison.OrdinalIgnoreCase), "text", $"varchar({args})")
            Case "ntext", "text", "xml" : Return "text"
            Case "datetime", "smalldatetime", "datetime2" : Return "timestamp"
            Case "uniqueidentifier" : Return "uuid"
            Case "float" : Return "double precision"
            Case "decimal", "numeric" : Return If(args = "", "numeric", $"numeric({args})")
            Case "money", "smallmoney" : Return "numeric(19,4)"
            Case Else : Return name
        End Select
    End Function
End Module
