' A SQL Server stand-in for this service's tests and runs: one TDS client connection, served by
' one PostgreSQL connection (whose search_path is the login's database, lower-cased).
Imports System.IO
Imports System.Net.Sockets
Imports System.Threading
Imports Npgsql

''' <summary>A parameter of an RPC request (sp_executesql's values, or a procedure's arguments).</summary>
Friend Class RpcParam
    Public Ordinal As Integer
    Public Name As String       ' as sent, with its "@"; "" when unnamed
    Public IsOutput As Boolean
    Public Type As TdsType
    Public Value As Object
End Class

''' <summary>An argument of a procedure call: a parameter, or a literal written in the SQL.</summary>
Friend Class ProcArg
    Public Name As String       ' lower-case, without "@"; Nothing when positional
    Public Param As RpcParam
    Public Literal As String
End Class

Friend Class Session
    Private Shared _lastTransaction As Long
    Private ReadOnly _tcp As TcpClient
    Private ReadOnly _net As NetworkStream
    Private ReadOnly _id As Integer
    Private _packetSize As Integer = 4096
    Private _pg As NpgsqlConnection
    Private _transaction As Byte() ' descriptor of the open transaction, or Nothing

    Public Sub New(tcp As TcpClient, id As Integer)
        _tcp = tcp : _net = tcp.GetStream() : _id = id
    End Sub

    Private Sub Log(msg As String)
        Program.Log($"[{_id}] {msg}")
    End Sub

    Public Sub Run()
        Try
            Do
                Dim m = ReadMessage()
                If m.Data Is Nothing Then Exit Do
                ' The reset-connection flag only rolls back an open transaction, and does nothing
                ' when none is open. The PostgreSQL session keeps all its other state. SQL Server,
                ' by contrast, resets the whole session, including temporary tables and SET
                ' options.
                If (m.Status And &H8) <> 0 AndAlso _transaction IsNot Nothing Then
                    Log("connection reset: rolling back") : Execute("ROLLBACK") : _transaction = Nothing
                End If
                If m.Type = &H10 Then
                    If Not Login(m.Data) Then Exit Do
                    Continue Do
                End If
                Dim reply As Byte()
                Try
                    Select Case m.Type
                        Case &H12 : reply = PreloginReply()
                        Case &H1 : reply = SqlBatch(m.Data)
                        Case &H3 : reply = Rpc(m.Data)
                        Case &HE : reply = TransactionRequest(m.Data)
                        Case &H6
                            Log("attention")
                            Dim w As New TdsWriter()
                            w.Done(TdsWriter.TokDone, TdsWriter.DoneAttn, 0, 0)
                            reply = w.ToArray()
                        Case Else
                            Throw New NotSupportedException($"The SQL Server stand-in does not support TDS packet type 0x{m.Type:X2}.")
                    End Select
                Catch ex As Exception ' a request it cannot read: an error for the client, and the session goes on
                    Dim w As New TdsWriter()
                    ReportError(ex, w, TdsWriter.TokDone)
                    w.EndReply()
                    reply = w.ToArray()
                End Try
                Send(reply)
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Log("session failed: " & ex.ToString())
        Finally
            _pg?.Dispose()
            _tcp.Dispose()
            Log("closed")
        End Try
    End Sub

#Region "Packets"
    Private Function ReadMessage() As (Type As Byte, Status As Byte, Data As Byte())
        Dim ms As New MemoryStream()
        Dim type As Byte = 0, status As Byte = 0, first = True
        Do
            Dim h = ReadExact(8)
            If h Is Nothing Then Return (0, 0, Nothing)
            If first Then type = h(0) : status = h(1) : first = False
            Dim body = ReadExact(((CInt(h(2)) << 8) Or h(3)) - 8)
            If body Is Nothing Then Return (0, 0, Nothing)
            ms.Write(body, 0, body.Length)
            If (h(1) And 1) <> 0 Then Exit Do
        Loop
        Return (type, status, ms.ToArray())
    End Function

    Private Function ReadExact(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Dim got = 0
        While got < n
            Dim k = _net.Read(b, got, n - got)
            If k = 0 Then Return Nothing
            got += k
        End While
        Return b
    End Function

    ''' <summary>Sends a reply (packet type 4), cut into packets of the negotiated size.</summary>
    Private Sub Send(payload As Byte())
        Dim max = _packetSize - 8, off = 0, packetId = 1
        Do
            Dim n = Math.Min(max, payload.Length - off)
            Dim last = off + n >= payload.Length
            ' The SPID bytes (fifth and sixth) of every header are left zero, whereas SQL Server
            ' puts the session's id there.
            Dim h As Byte() = {4, CByte(If(last, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And &HFF), 0, 0, CByte(packetId And &HFF), 0}
            _net.Write(h, 0, 8)
            _net.Write(payload, off, n)
            off += n : packetId += 1
        Loop Until off >= payload.Length
    End Sub
#End Region

#Region "Login"
    ''' <summary>PRELOGIN reply: version 10.50.1600, encryption not supported (so no TLS at all), no instance, no MARS.</summary>
    Private Shared Function PreloginReply() As Byte()
        Dim options As (Type As Byte, Data As Byte())() = {(0, New Byte() {10, 50, 6, 64, 0, 0}), (1, New Byte() {2}), (2, New Byte() {0}), (4, New Byte() {0})}
        Dim w As New TdsWriter()
        Dim offset = options.Length * 5 + 1
        For Each o In options ' option headers are big-endian
            w.U8(o.Type) : w.U8(offset >> 8) : w.U8(offset) : w.U8(0) : w.U8(o.Data.Length)
            offset += o.Data.Length
        Next
        w.U8(&HFF)
        For Each o In options
            w.Bytes(o.Data)
        Next
        Return w.ToArray()
    End Function

    ''' <summary>
    ''' The password field of LOGIN7 is never read, so any user name is accepted, unlike SQL Server,
    ''' which rejects bad credentials with error 18456.
    ''' </summary>
    Private Function Login(data As Byte()) As Boolean
        Dim r As New TdsReader(data)
        r.Pos = 8
        Dim requested = r.I32()
        If requested >= 512 AndAlso requested <= 32767 Then _packetSize = requested
        Dim field = Function(at As Integer) As String
                        r.Pos = at
                        Dim offset = r.U16(), chars = r.U16()
                        r.Pos = offset
                        Return r.Chars(chars)
                    End Function
        Dim user = field(40), app = field(48), database = field(68)
        If database = "" Then database = "cube"
        Dim w As New TdsWriter()
        Try
            ' DateStyle MDY, as SQL Server's us_english reads '12/15/2026 13:57:39' (the service writes such literals).
            Dim csb As New NpgsqlConnectionStringBuilder(Program.PgConnectionString) With {
                .SearchPath = database.ToLowerInvariant(), .Options = "-c DateStyle=ISO,MDY"}
            ' A database name that matches no schema still logs in, because PostgreSQL accepts any
            ' search_path. SQL Server refuses a login to a database that does not exist (error
            ' 4060).
            _pg = New NpgsqlConnection(csb.ConnectionString)
            _pg.Open()
        Catch ex As Exception
            Log($"login to {database} failed: {ex.Message}")
            w.ErrorToken(18456, 14, $"Login failed: {ex.Message}")
            w.Done(TdsWriter.TokDone, TdsWriter.DoneError, 0, 0)
            Send(w.ToArray())
            Return False
        End Try
        Log($"login user={user} app={app} database={database}")
        w.EnvChange(1, database, "master")
        w.EnvChangeBytes(7, TdsType.DefaultCollation, {})
        w.EnvChange(2, "us_english", "")
        w.LoginAck("Microsoft SQL Server", {10, 50, 6, 64}) ' 10.x: LINQ to SQL works in its Sql2008 mode
        w.EnvChange(4, _packetSize.ToString(), "4096")
        w.Done(TdsWriter.TokDone, TdsWriter.DoneFinal, 0, 0)
        Send(w.ToArray())
        Return True
    End Function
#End Region

#Region "Requests"
    Private Function SqlBatch(data As Byte()) As Byte()
        Dim r As New TdsReader(data)
        r.SkipAllHeaders()
        Dim sql = r.Chars(r.Remaining \ 2)
        Log("batch: " & OneLine(sql))
        Dim w As New TdsWriter()
        RunBatch(sql, New List(Of RpcParam), w, TdsWriter.TokDone)
        w.EndReply()
        Return w.ToArray()
    End Function

    ''' <summary>RPC: sp_executesql (procedure id 10) or a procedure called by name.</summary>
    Private Function Rpc(data As Byte()) As Byte()
        Dim r As New TdsReader(data)
        r.SkipAllHeaders()
        Dim nameLength = r.U16()
        Dim procName = If(nameLength = &HFFFF, "#" & r.U16(), r.Chars(nameLength))
        r.U16() ' option flags
        Dim pars As New List(Of RpcParam)
        While r.Remaining > 0 AndAlso r.Peek() <> &HFF AndAlso r.Peek() <> &H80 ' a further batched RPC is not served
            Dim p As New RpcParam With {.Ordinal = pars.Count, .Name = r.Chars(r.U8()), .IsOutput = (r.U8() And 1) <> 0}
            p.Type = TdsType.Read(r)
            p.Value = p.Type.ReadValue(r)
            pars.Add(p)
        End While
        Dim w As New TdsWriter()
        Dim ok As Boolean, status = 0
        If procName = "#10" OrElse procName.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            Log("rpc sp_executesql: " & OneLine(CStr(pars(0).Value)) & ParamText(pars.Skip(2)))
            ok = RunBatch(CStr(pars(0).Value), pars.Skip(2).ToList(), w, TdsWriter.TokDoneInProc)
        Else
            Log($"rpc {procName}" & ParamText(pars))
            Try
                Dim args = pars.Select(Function(p) New ProcArg With {.Name = If(p.Name = "", Nothing, p.Name.TrimStart("@"c).ToLowerInvariant()), .Param = p}).ToList()
                Dim result = CallProcedure(procName, args, w, TdsWriter.TokDoneInProc)
                status = result.Status
                For Each p In pars.Where(Function(x) x.IsOutput)
                    Dim v As Object = Nothing
                    If result.Outs.TryGetValue(p.Name.TrimStart("@"c), v) Then p.Value = v
                Next
                ok = True
            Catch ex As Exception
                ReportError(ex, w, TdsWriter.TokDoneInProc)
            End Try
        End If
        If ok Then
            w.ReturnStatus(status)
            For Each p In pars.Where(Function(x) x.IsOutput)
                w.ReturnValue(p.Ordinal, p.Name, p.Type, p.Value)
            Next
        End If
        w.Done(TdsWriter.TokDoneProc, If(ok, TdsWriter.DoneFinal, TdsWriter.DoneError), 0, 0)
        Return w.ToArray()
    End Function

    ''' <summary>Transaction manager request: begin (5), commit (7), rollback (8), as PostgreSQL transactions.</summary>
    Private Function TransactionRequest(data As Byte()) As Byte()
        Dim r As New TdsReader(data)
        r.SkipAllHeaders()
        ' Only the request type is read. The isolation level and transaction name that a begin
        ' request carries are ignored, so the transaction runs at the PostgreSQL session's default
        ' isolation, whereas SQL Server applies the requested level.
        Dim kind = r.U16()
        Dim w As New TdsWriter()
        Try
            Select Case kind
                Case 5
                    Log("begin transaction") : Execute("BEGIN")
                    _transaction = BitConverter.GetBytes(Interlocked.Increment(_lastTransaction))
                    w.EnvChangeBytes(8, _transaction, {})
                Case 7, 8
                    Log(If(kind = 7, "commit", "rollback")) : Execute(If(kind = 7, "COMMIT", "ROLLBACK"))
                    w.EnvChangeBytes(If(kind = 7, 9, 10), {}, If(_transaction, {}))
                    _transaction = Nothing
                Case Else
                    ' Save-point and promote requests end here with an error, although SQL Server
                    ' serves both.
                    Throw New NotSupportedException($"The SQL Server stand-in does not support transaction request {kind}.")
            End Select
            w.Done(TdsWriter.TokDone, TdsWriter.DoneFinal, 0, 0)
        Catch ex As Exception
            ReportError(ex, w, TdsWriter.TokDone)
            w.EndReply()
        End Try
        Return w.ToArray()
    End Function
#End Region

#Region "Execution"
    ''' <summary>Runs the statements of a batch until one fails; each writes its DONE (or DONEINPROC) token.</summary>
    Private Function RunBatch(sql As String, params As List(Of RpcParam), w As TdsWriter, doneToken As Byte) As Boolean
        For Each stmt In Translator.SplitStatements(sql)
            Try
                Dim exec = Translator.ParseExec(stmt)
                If exec IsNot Nothing Then
                    RunExec(exec, params, w, doneToken)
                Else
                    Dim used As New List(Of RpcParam)
                    Dim pg = Translator.Translate(stmt, Function(name) ParamRef(name, params, used))
                    RunStatement(pg, used, w, doneToken)
                End If
            Catch ex As Exception
                ReportError(ex, w, doneToken)
                Return False
            End Try
        Next
        Return True
    End Function

    Private Shared Function FindParam(params As List(Of RpcParam), name As String) As RpcParam
        Return params.FirstOrDefault(Function(x) x.Name.Equals(name, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>"$n" for the parameter named <paramref name="name"/>, numbered in the order of first use.</summary>
    Private Shared Function ParamRef(name As String, params As List(Of RpcParam), used As List(Of RpcParam)) As String
        Dim p = FindParam(params, name)
        If p Is Nothing Then Return Nothing
        If Not used.Contains(p) Then used.Add(p)
        Return "$" & (used.IndexOf(p) + 1)
    End Function

    ''' <summary>EXEC [@ret =] proc @a = @p0, ... inside a batch: the status and OUTPUT values go to the batch's parameters.</summary>
    Private Sub RunExec(exec As ExecCall, params As List(Of RpcParam), w As TdsWriter, doneToken As Byte)
        Dim args As New List(Of ProcArg)
        For Each a In exec.Args
            Dim arg As New ProcArg With {.Name = a.Name?.ToLowerInvariant()}
            If a.Value.Kind = TokKind.Var Then
                arg.Param = FindParam(params, a.Value.Text)
                If arg.Param Is Nothing Then Throw New ArgumentException($"Must declare the scalar variable ""{a.Value.Text}"".")
            Else
                arg.Literal = a.Value.Text
            End If
            args.Add(arg)
        Next
        Dim result = CallProcedure(exec.Name, args, w, doneToken)
        Dim ret = If(exec.ReturnVar Is Nothing, Nothing, FindParam(params, exec.ReturnVar))
        If ret IsNot Nothing Then ret.Value = result.Status
        For Each a In exec.Args.Where(Function(x) x.IsOutput AndAlso x.Name IsNot Nothing AndAlso x.Value.Kind = TokKind.Var)
            Dim v As Object = Nothing
            If result.Outs.TryGetValue(a.Name, v) Then FindParam(params, a.Value.Text).Value = v
        Next
    End Sub

    ''' <summary>Calls a procedure, that is a PostgreSQL function, as SELECT * FROM name(args), per
    ''' the README (stand-ins): positional arguments first, then named ones that the function has;
    ''' a set-returning function gives rows, an integer is the return status, OUT arguments come back
    ''' by name (returnvalue being the status).</summary>
    Private Function CallProcedure(procName As String, args As List(Of ProcArg), w As TdsWriter, doneToken As Byte) As (Status As Integer, Outs As Dictionary(Of String, Object))
        Dim name = Translator.SplitProcName(procName)
        Dim fn = FindFunction(name.Schema, name.Name)
        If fn Is Nothing Then Throw New ArgumentException($"Could not find stored procedure '{procName}'.")
        Dim inputs As New HashSet(Of String), hasOut = False
        For i = 0 To fn.ArgNames.Length - 1
            Dim mode = If(fn.ArgModes.Length = 0, "i", fn.ArgModes(i))
            If mode = "i" OrElse mode = "b" OrElse mode = "v" Then inputs.Add(fn.ArgNames(i))
            If mode = "o" OrElse mode = "b" Then hasOut = True
        Next
        Dim used As New List(Of RpcParam)
        Dim value = Function(a As ProcArg) As String
                        If a.Param Is Nothing Then Return a.Literal
                        used.Add(a.Param)
                        Return "$" & used.Count
                    End Function
        Dim list = args.Where(Function(a) a.Name Is Nothing).Select(value).ToList()
        For Each a In args.Where(Function(x) x.Name IsNot Nothing)
            If inputs.Contains(a.Name) Then
                list.Add($"""{a.Name}"" => {value(a)}")
            ElseIf a.Param Is Nothing OrElse Not a.Param.IsOutput Then
                ' An unknown named argument is only logged and dropped, or skipped silently when
                ' it is an OUTPUT parameter. SQL Server instead fails the call because the name is
                ' not a parameter of the procedure.
                Log($"  @{a.Name} dropped: {fn.Schema}.{fn.Name} has no such argument")
            End If
        Next
        Dim sql = $"SELECT * FROM ""{fn.Schema}"".""{fn.Name}""({String.Join(", ", list)})"
        Dim outs As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Dim scalarStatus = {"integer", "smallint", "bigint"}.Contains(fn.ReturnType)
        If fn.ReturnsSet OrElse (Not hasOut AndAlso Not scalarStatus AndAlso fn.ReturnType <> "void") Then
            RunStatement(sql, used, w, doneToken)
            Return (0, outs)
        End If
        Log("  pg: " & sql & ParamText(used, True))
        Using cmd = Command(sql, used)
            If fn.ReturnType = "void" AndAlso Not hasOut Then
                cmd.ExecuteNonQuery()
                Return (0, outs)
            End If
            Using rd = cmd.ExecuteReader()
                If rd.Read() Then
                    For i = 0 To rd.FieldCount - 1
                        outs(rd.GetName(i)) = rd.GetValue(i)
                    Next
                End If
            End Using
        End Using
        Dim status As Object = Nothing
        If hasOut Then outs.TryGetValue("returnvalue", status) Else status = outs.Values.FirstOrDefault()
        Return (If(status Is Nothing OrElse TypeOf status Is DBNull, 0, Convert.ToInt32(status)), outs)
    End Function

    Private Class FunctionInfo
        Public Schema, Name, ReturnType As String
        Public ReturnsSet As Boolean
        Public ArgNames, ArgModes As String()
    End Class

    ''' <summary>The function of that name in the given schema, or first on the search_path.</summary>
    Private Function FindFunction(schema As String, name As String) As FunctionInfo
        Const sql = "SELECT n.nspname::text, p.proname::text, p.proretset, p.prorettype::regtype::text, " &
            "coalesce(p.proargnames, '{}'), coalesce(p.proargmodes::text[], '{}') " &
            "FROM pg_proc p JOIN pg_namespace n ON n.oid = p.pronamespace " &
            "WHERE p.proname = lower($1) AND CASE WHEN $2 = '' THEN n.nspname = ANY (current_schemas(false)) ELSE n.nspname = lower($2) END " &
            "ORDER BY array_position(current_schemas(false), n.nspname) LIMIT 1"
        Using cmd As New NpgsqlCommand(sql, _pg)
            cmd.Parameters.Add(New NpgsqlParameter With {.Value = name})
            cmd.Parameters.Add(New NpgsqlParameter With {.Value = schema})
            Using rd = cmd.ExecuteReader()
                If Not rd.Read() Then Return Nothing
                Return New FunctionInfo With {.Schema = rd.GetString(0), .Name = rd.GetString(1), .ReturnsSet = rd.GetBoolean(2),
                    .ReturnType = rd.GetString(3), .ArgNames = rd.GetFieldValue(Of String())(4), .ArgModes = rd.GetFieldValue(Of String())(5)}
            End Using
        End Using
    End Function

    Private Function Command(sql As String, used As List(Of RpcParam)) As NpgsqlCommand
        Dim cmd As New NpgsqlCommand(sql, _pg)
        For Each p In used
            cmd.Parameters.Add(New NpgsqlParameter With {.NpgsqlDbType = p.Type.NpgsqlType(), .Value = If(p.Value, DBNull.Value)})
        Next
        Return cmd
    End Function

    ''' <summary>Runs one PostgreSQL statement; writes its rows, if any, and its DONE token with the row count.</summary>
    Private Sub RunStatement(sql As String, used As List(Of RpcParam), w As TdsWriter, doneToken As Byte)
        Log("  pg: " & OneLine(sql) & ParamText(used, True))
        Using cmd = Command(sql, used), rd = cmd.ExecuteReader()
            If rd.FieldCount > 0 Then
                Dim rows As New List(Of Object())
                While rd.Read()
                    Dim v(rd.FieldCount - 1) As Object
                    rd.GetValues(v)
                    rows.Add(v)
                End While
                Dim names = Enumerable.Range(0, rd.FieldCount).Select(Function(i) rd.GetName(i)).ToList()
                Dim types = Enumerable.Range(0, rd.FieldCount).Select(Function(i) TdsType.ForColumn(rd.GetDataTypeName(i), rows.Select(Function(row) row(i)))).ToList()
                w.ColMetadata(names, types)
                For Each row In rows
                    w.Row(types, row)
                Next
                w.Done(doneToken, TdsWriter.DoneMore Or TdsWriter.DoneCount, &HC1, rows.Count)
            Else
                Dim code = 0
                Select Case sql.Split(" "c, 2)(0).ToUpperInvariant()
                    Case "INSERT" : code = &HC3
                    Case "UPDATE" : code = &HC5
                    Case "DELETE" : code = &HC4
                End Select
                w.Done(doneToken, TdsWriter.DoneMore Or If(code = 0, 0, TdsWriter.DoneCount), code, Math.Max(0, rd.RecordsAffected))
            End If
        End Using
    End Sub

    Private Sub Execute(sql As String)
        Using cmd As New NpgsqlCommand(sql, _pg)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>An ERROR token (so the client raises SqlException) and a DONE token with the error flag.</summary>
    Private Sub ReportError(ex As Exception, w As TdsWriter, doneToken As Byte)
        Dim pe = TryCast(ex, PostgresException)
        Dim msg = If(pe Is Nothing, ex.Message, $"{pe.MessageText} (PostgreSQL {pe.SqlState})")
        Log("  error: " & OneLine(msg))
        ' Every error goes out as number 50000, severity 16, with PostgreSQL's text. SQL Server
        ' sends the specific number, such as 2627 for a duplicate key, so client code that
        ' branches on SqlException.Number only ever sees 50000 here.
        w.ErrorToken(50000, 16, msg)
        w.Done(doneToken, TdsWriter.DoneMore Or TdsWriter.DoneError, 0, 0)
    End Sub
#End Region

    Private Shared Function OneLine(s As String) As String
        Return s.Replace(vbCr, "").Replace(vbLf, " \n ")
    End Function

    ''' <summary>" [$1 @p0='x']" for the parameters of a PostgreSQL statement (numbered) or of a request.</summary>
    Private Shared Function ParamText(ps As IEnumerable(Of RpcParam), Optional numbered As Boolean = False) As String
        Return String.Concat(ps.Select(Function(p, i)
                                           Dim v = If(p.Value Is Nothing OrElse TypeOf p.Value Is DBNull, "NULL",
                                                      $"'{If(TypeOf p.Value Is DateTime, CDate(p.Value).ToString("yyyy-MM-dd HH:mm:ss.FFFFFFF"), p.Value)}'")
                                           If v.Length > 200 Then v = v.Substring(0, 200) & "...'"
                                           Return $" [{If(numbered, $"${i + 1} ", "")}{p.Name}={v}{If(p.IsOutput, " out", "")}]"
                                       End Function))
    End Function
End Class
