' A SQL Server stand-in for this service's tests and runs: the TDS 7.4 wire format.
' TdsReader reads request payloads, TdsWriter builds reply tokens, TdsType reads and writes
' the typed values of parameters, result columns and output parameters.
Imports System.IO
Imports System.Numerics
Imports System.Text
Imports NpgsqlTypes

Friend Class TdsReader
    Private ReadOnly _b As Byte()
    Public Pos As Integer

    Public Sub New(b As Byte())
        _b = b
    End Sub

    Public ReadOnly Property Remaining As Integer
        Get
            Return _b.Length - Pos
        End Get
    End Property

    Public Function U8() As Byte
        Pos += 1
        Return _b(Pos - 1)
    End Function

    Public Function Peek() As Byte
        Return _b(Pos)
    End Function

    Public Function U16() As Integer
        Pos += 2
        Return BitConverter.ToUInt16(_b, Pos - 2)
    End Function

    Public Function I32() As Integer
        Pos += 4
        Return BitConverter.ToInt32(_b, Pos - 4)
    End Function

    Public Function U64() As ULong
        Pos += 8
        Return BitConverter.ToUInt64(_b, Pos - 8)
    End Function

    Public Function Bytes(n As Integer) As Byte()
        Dim r(n - 1) As Byte
        Array.Copy(_b, Pos, r, 0, n)
        Pos += n
        Return r
    End Function

    Public Function Chars(n As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(2 * n))
    End Function

    ''' <summary>Skips ALL_HEADERS (transaction descriptor and the like) at the start of a request.</summary>
    Public Sub SkipAllHeaders()
        Dim total = I32()
        Pos += total - 4
    End Sub
End Class

Friend Class TdsWriter
    Private ReadOnly _ms As New MemoryStream()
    Private _lastDone As Integer = -1

    Public Const DoneFinal As Integer = 0, DoneMore As Integer = 1, DoneError As Integer = 2, DoneCount As Integer = &H10, DoneAttn As Integer = &H20
    Public Const TokDone As Byte = &HFD, TokDoneProc As Byte = &HFE, TokDoneInProc As Byte = &HFF

    Public Sub U8(v As Integer)
        _ms.WriteByte(CByte(v And &HFF))
    End Sub

    Public Sub U16(v As Integer)
        U8(v) : U8(v >> 8)
    End Sub

    Public Sub I32(v As Integer)
        Bytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub U64(v As ULong)
        Bytes(BitConverter.GetBytes(v))
    End Sub

    Public Sub Bytes(b As Byte())
        _ms.Write(b, 0, b.Length)
    End Sub

    ''' <summary>B_VARCHAR: length in characters as one byte, then UTF-16.</summary>
    Public Sub BVarChar(s As String)
        U8(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Function ToArray() As Byte()
        Return _ms.ToArray()
    End Function

    ''' <summary>Length-prefixed token: writes the token byte, then the body that <paramref name="body"/> writes, preceded by its USHORT length.</summary>
    Private Sub WithLength(token As Byte, body As Action(Of TdsWriter))
        Dim inner As New TdsWriter()
        body(inner)
        Dim b = inner.ToArray()
        U8(token) : U16(b.Length) : Bytes(b)
    End Sub

    Public Sub EnvChange(type As Integer, newValue As String, oldValue As String)
        WithLength(&HE3, Sub(w)
                             w.U8(type) : w.BVarChar(newValue) : w.BVarChar(oldValue)
                         End Sub)
    End Sub

    ''' <summary>ENVCHANGE whose values are B_VARBYTE (collation, transaction descriptors).</summary>
    Public Sub EnvChangeBytes(type As Integer, newValue As Byte(), oldValue As Byte())
        WithLength(&HE3, Sub(w)
                             w.U8(type)
                             w.U8(newValue.Length) : w.Bytes(newValue)
                             w.U8(oldValue.Length) : w.Bytes(oldValue)
                         End Sub)
    End Sub

    Public Sub LoginAck(progName As String, version As Byte())
        WithLength(&HAD, Sub(w)
                             w.U8(1) : w.Bytes({&H74, 0, 0, 4}) : w.BVarChar(progName) : w.Bytes(version)
                         End Sub)
    End Sub

    Public Sub ErrorToken(number As Integer, severity As Integer, message As String)
        If message.Length > 4000 Then message = message.Substring(0, 4000)
        WithLength(&HAA, Sub(w)
                             w.I32(number) : w.U8(1) : w.U8(severity)
                             w.U16(message.Length) : w.Bytes(Encoding.Unicode.GetBytes(message))
                             ' The server name and procedure name are sent empty and the line
                             ' number as 1, whereas SQL Server fills in its server name, the
                             ' procedure and the line of the failing statement.
                             w.BVarChar("") : w.BVarChar("") : w.I32(1)
                         End Sub)
    End Sub

    ''' <summary>DONE, DONEPROC or DONEINPROC. The last one written can lose its "more" flag through <see cref="EndReply"/>.</summary>
    Public Sub Done(token As Byte, status As Integer, curCmd As Integer, rowCount As Long)
        U8(token)
        _lastDone = CInt(_ms.Position)
        U16(status) : U16(curCmd) : U64(CULng(rowCount))
    End Sub

    ''' <summary>Clears the "more" flag of the last DONE token, or writes a final DONE when there is none.</summary>
    Public Sub EndReply()
        If _lastDone < 0 Then
            Done(TokDone, DoneFinal, 0, 0)
        Else
            Dim b = _ms.GetBuffer()
            b(_lastDone) = CByte(b(_lastDone) And Not DoneMore)
        End If
    End Sub

    Public Sub ReturnStatus(status As Integer)
        U8(&H79) : I32(status)
    End Sub

    Public Sub ReturnValue(ordinal As Integer, name As String, type As TdsType, value As Object)
        U8(&HAC) : U16(ordinal) : BVarChar(name) : U8(1) : I32(0) : U16(0)
        type.WriteInfo(Me) : type.WriteValue(Me, value)
    End Sub

    Public Sub ColMetadata(names As IList(Of String), types As IList(Of TdsType))
        U8(&H81) : U16(names.Count)
        For i = 0 To names.Count - 1
            ' Every column is flagged only as nullable, whatever its PostgreSQL definition. SQL
            ' Server reports each column's real nullability, identity and updatability flags.
            I32(0) : U16(1) ' user type, flags: nullable
            types(i).WriteInfo(Me)
            BVarChar(names(i))
        Next
    End Sub

    Public Sub Row(types As IList(Of TdsType), values As Object())
        U8(&HD1)
        For i = 0 To types.Count - 1
            types(i).WriteValue(Me, values(i))
        Next
    End Sub
End Class

''' <summary>A TDS data type (TYPE_INFO) with the value codec for it.</summary>
Friend Class TdsType
    Public Const IntN As Byte = &H26, BitN As Byte = &H68, FltN As Byte = &H6D, MoneyN As Byte = &H6E, DateTimeN As Byte = &H6F,
                 DecimalN As Byte = &H6A, NumericN As Byte = &H6C, GuidN As Byte = &H24, DateN As Byte = &H28,
                 BigVarBinary As Byte = &HA5, BigBinary As Byte = &HAD, BigVarChar As Byte = &HA7, BigChar As Byte = &HAF,
                 NVarChar As Byte = &HE7, NChar As Byte = &HEF, NText As Byte = &H63, Text As Byte = &H23, Image As Byte = &H22
    Public Const Max As Integer = &HFFFF
    ''' <summary>Latin1 General, case-insensitive (LCID 0x409), as the login's ENVCHANGE announces.</summary>
    Public Shared ReadOnly DefaultCollation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly SqlBaseDate As New DateTime(1900, 1, 1)

    Public Id As Byte
    Public Length As Integer  ' byte length of fixed-size types, maximum length of the others (Max = PLP)
    Public Precision As Byte
    Public Scale As Byte
    Public Collation As Byte() = DefaultCollation

    Public Sub New(id As Byte, length As Integer, Optional precision As Byte = 0, Optional scale As Byte = 0)
        Me.Id = id : Me.Length = length : Me.Precision = precision : Me.Scale = scale
    End Sub

    Private ReadOnly Property IsVariable As Boolean
        Get
            Return Id = BigVarBinary OrElse Id = BigBinary OrElse Id = BigVarChar OrElse Id = BigChar OrElse Id = NVarChar OrElse Id = NChar
        End Get
    End Property

    Private ReadOnly Property IsPlp As Boolean
        Get
            Return IsVariable AndAlso Length = Max
        End Get
    End Property

    Public Shared Function Read(r As TdsReader) As TdsType
        Dim t As New TdsType(r.U8(), 0)
        Select Case t.Id
            Case IntN, BitN, FltN, MoneyN, DateTimeN, GuidN
                t.Length = r.U8()
            Case DecimalN, NumericN
                t.Length = r.U8() : t.Precision = r.U8() : t.Scale = r.U8()
            Case DateN
                t.Length = 3
            Case BigVarBinary, BigBinary
                t.Length = r.U16()
            Case BigVarChar, BigChar, NVarChar, NChar
                t.Length = r.U16() : t.Collation = r.Bytes(5)
            Case NText, Text ' parameters only, as LINQ sends them for NText and Text columns
                t.Length = r.I32() : t.Collation = r.Bytes(5)
            Case Image
                t.Length = r.I32()
            Case Else
                ' Types such as datetime2, time, datetimeoffset, xml, sql_variant and table-valued
                ' parameters end here with an error, although SQL Server accepts all of them.
                Throw New NotSupportedException($"TDS type 0x{t.Id:X2} is not supported by the stand-in")
        End Select
        Return t
    End Function

    Public Sub WriteInfo(w As TdsWriter)
        w.U8(Id)
        Select Case Id
            Case DecimalN, NumericN
                w.U8(Length) : w.U8(Precision) : w.U8(Scale)
            Case DateN
            Case BigVarBinary, BigBinary
                w.U16(Length)
            Case BigVarChar, BigChar, NVarChar, NChar
                w.U16(Length) : w.Bytes(Collation)
            Case Else
                w.U8(Length)
        End Select
    End Sub

    ''' <summary>Reads a value of this type; DBNull.Value for NULL.</summary>
    Public Function ReadValue(r As TdsReader) As Object
        Dim data As Byte()
        If IsPlp Then
            Dim total = r.U64()
            If total = ULong.MaxValue Then Return DBNull.Value
            Dim ms As New MemoryStream()
            Do
                Dim chunk = r.I32()
                If chunk = 0 Then Exit Do
                Dim b = r.Bytes(chunk)
                ms.Write(b, 0, b.Length)
            Loop
            data = ms.ToArray()
        ElseIf IsVariable Then
            Dim n = r.U16()
            If n = &HFFFF Then Return DBNull.Value
            data = r.Bytes(n)
        ElseIf Id = NText OrElse Id = Text OrElse Id = Image Then
            Dim n = r.I32()
            If n = -1 Then Return DBNull.Value
            data = r.Bytes(n)
        Else
            Dim n = r.U8()
            If n = 0 Then Return DBNull.Value
            data = r.Bytes(n)
        End If
        Return Decode(data)
    End Function

    Private Function Decode(d As Byte()) As Object
        Select Case Id
            Case IntN
                Select Case d.Length
                    Case 1 : Return CShort(d(0))
                    Case 2 : Return BitConverter.ToInt16(d, 0)
                    Case 4 : Return BitConverter.ToInt32(d, 0)
                    Case Else : Return BitConverter.ToInt64(d, 0)
                End Select
            Case BitN
                Return d(0) <> 0
            Case FltN
                If d.Length = 4 Then Return BitConverter.ToSingle(d, 0)
                Return BitConverter.ToDouble(d, 0)
            Case MoneyN
                If d.Length = 4 Then Return BitConverter.ToInt32(d, 0) / 10000D
                Return ((CLng(BitConverter.ToInt32(d, 0)) << 32) Or BitConverter.ToUInt32(d, 4)) / 10000D
            Case DateTimeN
                If d.Length = 4 Then Return SqlBaseDate.AddDays(BitConverter.ToUInt16(d, 0)).AddMinutes(BitConverter.ToUInt16(d, 2))
                ' Days since 1900 and 1/300 s, turned into milliseconds as SqlClient itself does, so that a
                ' value stored from a DATETIME parameter reads back as the same DATETIME.
                Dim ms = Math.Floor(BitConverter.ToUInt32(d, 4) / 0.3 + 0.5)
                Return SqlBaseDate.AddDays(BitConverter.ToInt32(d, 0)).AddTicks(CLng(ms) * TimeSpan.TicksPerMillisecond)
            Case DecimalN, NumericN
                Dim m = d.Skip(1).Concat(New Byte(12) {}).ToArray() ' little-endian magnitude, 96 bits used
                Return New Decimal(BitConverter.ToInt32(m, 0), BitConverter.ToInt32(m, 4), BitConverter.ToInt32(m, 8), d(0) = 0, Scale)
            Case GuidN
                Return New Guid(d)
            Case DateN
                Return DateTime.MinValue.AddDays(d(0) Or (CInt(d(1)) << 8) Or (CInt(d(2)) << 16))
            Case NVarChar, NChar, NText
                Return Encoding.Unicode.GetString(d)
            Case BigVarChar, BigChar, Text
                ' Single-byte strings are decoded as Latin-1 whatever collation came with them,
                ' whereas SQL Server uses the code page of that collation.
                Return Encoding.Latin1.GetString(d)
            Case Else
                Return d
        End Select
    End Function

    Public Sub WriteValue(w As TdsWriter, v As Object)
        If v Is Nothing OrElse TypeOf v Is DBNull Then
            If IsPlp Then
                w.U64(ULong.MaxValue)
            ElseIf IsVariable Then
                w.U16(&HFFFF)
            Else
                w.U8(0)
            End If
            Return
        End If
        Dim d = Encode(v)
        If IsPlp Then
            w.U64(CULng(d.Length))
            If d.Length > 0 Then w.I32(d.Length) : w.Bytes(d)
            w.I32(0)
        ElseIf IsVariable Then
            w.U16(d.Length) : w.Bytes(d)
        Else
            w.U8(d.Length) : w.Bytes(d)
        End If
    End Sub

    Private Function Encode(v As Object) As Byte()
        Dim inv = Globalization.CultureInfo.InvariantCulture
        Select Case Id
            Case IntN
                Select Case Length
                    Case 1 : Return {Convert.ToByte(v)}
                    Case 2 : Return BitConverter.GetBytes(Convert.ToInt16(v))
                    Case 4 : Return BitConverter.GetBytes(Convert.ToInt32(v))
                    Case Else : Return BitConverter.GetBytes(Convert.ToInt64(v))
                End Select
            Case BitN
                Return {CByte(If(Convert.ToBoolean(v), 1, 0))}
            Case FltN
                If Length = 4 Then Return BitConverter.GetBytes(Convert.ToSingle(v))
                Return BitConverter.GetBytes(Convert.ToDouble(v))
            Case MoneyN
                Dim units = CLng(Decimal.Round(Convert.ToDecimal(v) * 10000D))
                If Length = 4 Then Return BitConverter.GetBytes(CInt(units))
                Return BitConverter.GetBytes(CInt(units >> 32)).Concat(BitConverter.GetBytes(CUInt(units And &HFFFFFFFFL))).ToArray()
            Case DateTimeN
                Dim dt = ToDateTime(v)
                Dim days = (dt.Date - SqlBaseDate).Days
                If Length = 4 Then Return BitConverter.GetBytes(CUShort(days)).Concat(BitConverter.GetBytes(CUShort(dt.TimeOfDay.TotalMinutes))).ToArray()
                Dim ticks = CLng(Math.Floor(dt.TimeOfDay.Ticks / CDbl(TimeSpan.TicksPerMillisecond) * 0.3 + 0.5))
                If ticks >= 25920000 Then days += 1 : ticks = 0
                Return BitConverter.GetBytes(days).Concat(BitConverter.GetBytes(CUInt(ticks))).ToArray()
            Case DecimalN, NumericN
                Dim dec = Decimal.Round(Convert.ToDecimal(v), Scale)
                Dim bits = Decimal.GetBits(dec)
                Dim magnitude = (New BigInteger(CUInt(bits(2))) << 64) + (New BigInteger(CUInt(bits(1))) << 32) + New BigInteger(CUInt(bits(0)))
                magnitude *= BigInteger.Pow(10, Scale - ((bits(3) >> 16) And &HFF))
                Dim mag = magnitude.ToByteArray(isUnsigned:=True)
                Array.Resize(mag, Length - 1)
                Return {CByte(If(dec < 0, 0, 1))}.Concat(mag).ToArray()
            Case GuidN
                Return If(TypeOf v Is Guid, DirectCast(v, Guid), Guid.Parse(v.ToString())).ToByteArray()
            Case DateN
                Dim days = CInt((ToDateTime(v).Date - DateTime.MinValue).TotalDays)
                Return {CByte(days And &HFF), CByte((days >> 8) And &HFF), CByte(days >> 16)}
            Case NVarChar, NChar
                Return Encoding.Unicode.GetBytes(Convert.ToString(v, inv))
            Case BigVarChar, BigChar
                Return Encoding.Latin1.GetBytes(Convert.ToString(v, inv))
            Case Else
                Return DirectCast(v, Byte())
        End Select
    End Function

    Private Shared Function ToDateTime(v As Object) As DateTime
        If TypeOf v Is DateOnly Then Return DirectCast(v, DateOnly).ToDateTime(TimeOnly.MinValue)
        Dim dt = Convert.ToDateTime(v, Globalization.CultureInfo.InvariantCulture)
        Return If(dt.Kind = DateTimeKind.Utc, dt.ToLocalTime(), dt)
    End Function

    ''' <summary>The type a PostgreSQL result column is sent as (numeric takes the largest scale among its values).</summary>
    Public Shared Function ForColumn(pgType As String, values As IEnumerable(Of Object)) As TdsType
        Dim paren = pgType.IndexOf("("c)
        Select Case If(paren < 0, pgType, pgType.Substring(0, paren)).Trim()
            Case "integer" : Return New TdsType(IntN, 4)
            Case "bigint" : Return New TdsType(IntN, 8)
            Case "smallint" : Return New TdsType(IntN, 2)
            Case "boolean" : Return New TdsType(BitN, 1)
            Case "real" : Return New TdsType(FltN, 4)
            Case "double precision" : Return New TdsType(FltN, 8)
            Case "numeric", "money"
                Dim scale = values.OfType(Of Decimal)().Select(Function(x) (Decimal.GetBits(x)(3) >> 16) And &HFF).DefaultIfEmpty(0).Max()
                ' Numeric and money columns always go out with precision 38 and the largest scale
                ' among their values (0 when there are no rows), not the declared precision and
                ' scale SQL Server would send. For example, values 1.5 and 2.25 give scale 2.
                Return New TdsType(DecimalN, 17, 38, CByte(scale))
            Case "timestamp without time zone", "timestamp with time zone" : Return New TdsType(DateTimeN, 8)
            Case "date" : Return New TdsType(DateN, 3)
            Case "uuid" : Return New TdsType(GuidN, 16)
            Case "bytea" : Return New TdsType(BigVarBinary, Max)
            ' Every other PostgreSQL type, including varchar(n) and text, goes out as
            ' nvarchar(max), where SQL Server would send the column's declared type and length.
            Case Else : Return New TdsType(NVarChar, Max)
        End Select
    End Function

    ''' <summary>The Npgsql type a parameter value of this type is sent as. Strings go as "unknown",
    ''' so PostgreSQL types them from where they stand (a uuid or integer column takes a string).</summary>
    Public Function NpgsqlType() As NpgsqlDbType
        Select Case Id
            Case IntN : Return If(Length = 8, NpgsqlDbType.Bigint, If(Length = 4, NpgsqlDbType.Integer, NpgsqlDbType.Smallint))
            Case BitN : Return NpgsqlDbType.Boolean
            Case FltN : Return If(Length = 4, NpgsqlDbType.Real, NpgsqlDbType.Double)
            Case MoneyN, DecimalN, NumericN : Return NpgsqlDbType.Numeric
            Case DateTimeN : Return NpgsqlDbType.Timestamp
            Case DateN : Return NpgsqlDbType.Date
            Case GuidN : Return NpgsqlDbType.Uuid
            Case BigVarBinary, BigBinary, Image : Return NpgsqlDbType.Bytea
            Case Else : Return NpgsqlDbType.Unknown
        End Select
    End Function
End Class
