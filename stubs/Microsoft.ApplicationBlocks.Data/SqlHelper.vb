' A replacement for the Microsoft.ApplicationBlocks.Data library (not served by NuGet), written from
' its callers in this service: only the SqlHelper overloads they call, running for real over
' System.Data.SqlClient. Each call opens its own connection from the connection string.
Imports System.Data
Imports System.Data.SqlClient

Public NotInheritable Class SqlHelper
    Private Sub New()
    End Sub

    ''' <summary>Runs a command and returns all of its result sets.</summary>
    Public Shared Function ExecuteDataset(connectionString As String, commandType As CommandType, commandText As String,
                                          ParamArray commandParameters() As SqlParameter) As DataSet
        Using connection As New SqlConnection(connectionString), command = NewCommand(connection, commandType, commandText, commandParameters),
              adapter As New SqlDataAdapter(command)
            Dim result As New DataSet()
            adapter.Fill(result)
            command.Parameters.Clear() ' the caller's SqlParameter objects may be used again
            Return result
        End Using
    End Function

    ''' <summary>Calls the stored procedure <paramref name="spName"/> with <paramref name="parameterValues"/>
    ''' in order, unnamed, so that the server takes them by position. SqlClient names every parameter of
    ''' a command ("Parameter1" when it has none), so the call is written as "EXEC spName @p0, @p1, ...".</summary>
    Public Shared Function ExecuteDataset(connectionString As String, spName As String, ParamArray parameterValues() As Object) As DataSet
        Dim values = If(parameterValues, {})
        Dim names = Enumerable.Range(0, values.Length).Select(Function(i) "@p" & i).ToArray()
        Dim parameters = values.Select(Function(v, i) New SqlParameter(names(i), v)).ToArray()
        Return ExecuteDataset(connectionString, CommandType.Text, $"EXEC {spName} {String.Join(", ", names)}", parameters)
    End Function

    ''' <summary>Runs a command and returns the number of rows it changed.</summary>
    Public Shared Function ExecuteNonQuery(connectionString As String, commandType As CommandType, commandText As String,
                                           ParamArray commandParameters() As SqlParameter) As Integer
        Using connection As New SqlConnection(connectionString), command = NewCommand(connection, commandType, commandText, commandParameters)
            connection.Open()
            Dim rows = command.ExecuteNonQuery()
            command.Parameters.Clear()
            Return rows
        End Using
    End Function

    Private Shared Function NewCommand(connection As SqlConnection, commandType As CommandType, commandText As String,
                                       parameters As SqlParameter()) As SqlCommand
        Dim command As New SqlCommand(commandText, connection) With {.CommandType = commandType}
        For Each p In If(parameters, {})
            If p Is Nothing Then Continue For
            ' Nothing would be sent as "use the default"; the callers mean NULL.
            If p.Value Is Nothing AndAlso p.Direction <> ParameterDirection.Output AndAlso p.Direction <> ParameterDirection.ReturnValue Then p.Value = DBNull.Value
            command.Parameters.Add(p)
        Next
        Return command
    End Function
End Class
