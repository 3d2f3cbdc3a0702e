Imports System.Data.SqlClient

Public Class Err
    Sub New(ByVal Details As String, ByVal Message As String, ByVal ErrorDate As Date, ByVal ErrorLevel As Integer, Optional ByVal CompanyID As Integer = 0, Optional ByVal Username As String = "0")

        Try
            Dim sm As New DBDataContext(My.Settings.CubeCnn)

            System.Diagnostics.EventLog.WriteEntry("CubeUserImport", Message.ToString, EventLogEntryType.Error)

            Dim error1 As New Global.CUBEUserImport.Error

            error1.Details = Details
            error1.Message = Message
            error1.ErrorDate = ErrorDate

            If Not CompanyID = 0 Then error1.CompanyID = CompanyID
            If Not Username = "0" Then error1.Username = Username

            sm.Errors.InsertOnSubmit(error1)
            sm.SubmitChanges()
        Catch
        End Try

    End Sub
End Class
