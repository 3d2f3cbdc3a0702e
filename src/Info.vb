''' <summary>
''' Creating an instance logs the given text as a Windows event-log error.
''' </summary>
Public Class Info
    Public Sub New(ByVal errordetails As String)
        ' The first argument is the event source, registered on first use.
        System.Diagnostics.EventLog.WriteEntry("Cube User Import Service: ", errordetails, Diagnostics.EventLogEntryType.Error)
    End Sub
End Class
