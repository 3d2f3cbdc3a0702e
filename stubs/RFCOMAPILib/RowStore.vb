' Stand-in for the RightFax COM API (RFCOMAPILib): not a member of it. The storage shared by User and
' Group: one object is one row of a table of the RightFax database (users, groups), read and written
' with parameterized SQL through the FaxServer's open SqlClient connection. The SQL is plain T-SQL
' that the SQL Server stand-in passes on unchanged (lower-case, unquoted names).
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>One column of a RightFax table and its SQL type.</summary>
Friend NotInheritable Class RowColumn
    Public ReadOnly Name As String
    Public ReadOnly Type As SqlDbType

    Public Sub New(name As String, type As SqlDbType)
        Me.Name = name
        Me.Type = type
    End Sub
End Class

''' <summary>
''' Values of one row, the columns set since it was read or saved, and Save (update, else insert).
''' A saved row keeps the key it was read or saved under, so Save finds it again.
''' </summary>
Friend NotInheritable Class RowStore
    Private Const E_FAIL As Integer = &H80004005

    Private ReadOnly _table As String
    Private ReadOnly _key As RowColumn
    Private ReadOnly _columns As RowColumn()
    Private ReadOnly _values As New Dictionary(Of String, Object)(StringComparer.Ordinal)
    Private ReadOnly _dirty As New List(Of String)
    Private _savedKey As String

    Public Sub New(table As String, key As RowColumn, columns As RowColumn())
        _table = table
        _key = key
        _columns = columns
    End Sub

    Public ReadOnly Property Table As String
        Get
            Return _table
        End Get
    End Property

    ''' <summary>Nothing for a column that is NULL or was never set.</summary>
    Public Function GetValue(column As String) As Object
        Dim v As Object = Nothing
        If _values.TryGetValue(column, v) Then Return v
        Return Nothing
    End Function

    Public Sub SetValue(column As String, value As Object)
        _values(column) = value
        If Not _dirty.Contains(column) Then _dirty.Add(column)
    End Sub

    Public Function GetString(column As String) As String
        Return CStr(GetValue(column))
    End Function

    Public Function GetInt32(column As String) As Integer
        Dim v = GetValue(column)
        If v Is Nothing Then Return 0
        Return CInt(v)
    End Function

    ''' <summary>SELECT of the key and every column, for the row whose key matches @p0 (case-insensitively, as SQL Server's collation does).</summary>
    Public Function SelectSql() As String
        Dim sb As New StringBuilder("SELECT ")
        sb.Append(_key.Name)
        For Each c In _columns
            sb.Append(", ").Append(c.Name)
        Next
        sb.Append(" FROM ").Append(_table).Append(" WHERE lower(").Append(_key.Name).Append(") = lower(@p0)")
        Return sb.ToString()
    End Function

    ''' <summary>Fills the store from the current row of a reader on SelectSql(); nothing is left to save.</summary>
    Public Sub Load(reader As IDataRecord)
        _values.Clear()
        _dirty.Clear()
        _values(_key.Name) = ReadValue(reader, 0, _key.Type)
        For i = 0 To _columns.Length - 1
            _values(_columns(i).Name) = ReadValue(reader, i + 1, _columns(i).Type)
        Next
        _savedKey = CStr(_values(_key.Name))
    End Sub

    Private Shared Function ReadValue(reader As IDataRecord, ordinal As Integer, type As SqlDbType) As Object
        If reader.IsDBNull(ordinal) Then Return Nothing
        Dim v = reader.GetValue(ordinal)
        Select Case type
            Case SqlDbType.Int
                Return Convert.ToInt32(v)
            Case SqlDbType.Bit
                Return Convert.ToBoolean(v)
            Case Else
                Return Convert.ToString(v)
        End Select
    End Function

    ''' <summary>
    ''' Writes the row: an UPDATE of the columns set since the object was read or saved when a row with
    ''' its key exists (the key it was read under, else its ID), an INSERT of every set column otherwise.
    ''' Columns that were never set are left alone, so values written by other statements (sid,
    ''' userdidnumber, routefmt) survive a later Save.
    ''' </summary>
    Public Sub Save(connection As SqlConnection, what As String)
        Dim id = CStr(GetValue(_key.Name))
        If String.IsNullOrEmpty(id) Then
            Throw New COMException(what & " cannot be saved without an ID.", E_FAIL)
        End If
        Try
            Dim lookup = If(_savedKey, id)
            Dim existing As Object
            Using cmd As New SqlCommand("SELECT " & _key.Name & " FROM " & _table & " WHERE lower(" & _key.Name & ") = lower(@p0)", connection)
                cmd.Parameters.Add(NewParameter("@p0", _key.Type, lookup))
                existing = cmd.ExecuteScalar()
            End Using

            If existing IsNot Nothing AndAlso Not Convert.IsDBNull(existing) Then
                Dim changed As New List(Of RowColumn)
                If _dirty.Contains(_key.Name) AndAlso Not String.Equals(id, CStr(existing), StringComparison.Ordinal) Then
                    changed.Add(_key)
                End If
                For Each c In _columns
                    If _dirty.Contains(c.Name) Then changed.Add(c)
                Next
                If changed.Count > 0 Then
                    Using cmd As New SqlCommand()
                        cmd.Connection = connection
                        Dim sb As New StringBuilder("UPDATE " & _table & " SET ")
                        For i = 0 To changed.Count - 1
                            If i > 0 Then sb.Append(", ")
                            sb.Append(changed(i).Name).Append(" = @p").Append(i)
                            cmd.Parameters.Add(NewParameter("@p" & i, changed(i).Type, GetValue(changed(i).Name)))
                        Next
                        sb.Append(" WHERE ").Append(_key.Name).Append(" = @p").Append(changed.Count)
                        cmd.Parameters.Add(NewParameter("@p" & changed.Count, _key.Type, CStr(existing)))
                        cmd.CommandText = sb.ToString()
                        cmd.ExecuteNonQuery()
                    End Using
                End If
            Else
                Dim cols As New List(Of RowColumn) From {_key}
                For Each c In _columns
                    If _values.ContainsKey(c.Name) Then cols.Add(c)
                Next
                Using cmd As New SqlCommand()
                    cmd.Connection = connection
                    Dim names As New StringBuilder()
                    Dim params As New StringBuilder()
                    For i = 0 To cols.Count - 1
                        If i > 0 Then
                            names.Append(", ")
                            params.Append(", ")
                        End If
                        names.Append(cols(i).Name)
                        params.Append("@p").Append(i)
                        cmd.Parameters.Add(NewParameter("@p" & i, cols(i).Type, GetValue(cols(i).Name)))
                    Next
                    cmd.CommandText = "INSERT INTO " & _table & " (" & names.ToString() & ") VALUES (" & params.ToString() & ")"
                    cmd.ExecuteNonQuery()
                End Using
            End If
        Catch ex As SqlException
            Throw New COMException(what & " '" & id & "' could not be saved: " & ex.Message, ex)
        End Try
        _savedKey = id
        _dirty.Clear()
    End Sub

    Friend Shared Function NewParameter(name As String, type As SqlDbType, value As Object) As SqlParameter
        Dim p As New SqlParameter(name, type)
        p.Value = If(value, DBNull.Value)
        Return p
    End Function
End Class
