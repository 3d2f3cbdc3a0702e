Imports System.Data.SqlClient

Public Class Err
    ''' <summary>
    ''' Constructing an Err writes the message to the event log under the "CubeUserImport" source,
    ''' then inserts a row into the Errors table. Any exception from either step is swallowed, so
    ''' the caller gets no sign that logging failed.
    ''' </summary>
    Sub New(ByVal Details As String, ByVal Message As String, ByVal ErrorDate As Date, ByVal ErrorLevel As Integer, Optional ByVal CompanyID As Integer = 0, Optional ByVal Username As String = "0")

        Try
            Dim sm As New DBDataContext(My.Settings.CubeCnn)

            System.Diagnostics.EventLog.WriteEntry("CubeUserImport", Message.ToString, EventLogEntryType.Error)

            Dim errorRecord As New Global.CUBEUserImport.Error

            errorRecord.Details = Details
            errorRecord.Message = Message
            errorRecord.ErrorDate = ErrorDate

            ' Zero and "0" are the defaults that mean "not given", so in that case these columns
            ' stay unset on the record instead of being stored as 0 or "0".
            If Not CompanyID = 0 Then errorRecord.CompanyID = CompanyID
            If Not Username = "0" Then errorRecord.Username = Username

            sm.Errors.InsertOnSubmit(errorRecord)
            sm.SubmitChanges()
        Catch
        End Try

    End Sub
End Class
