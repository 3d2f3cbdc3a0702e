Imports System.Data.SqlClient

''' <summary>
''' The service's own data access (DBDataContext, general, ConSettings) against the SQL Server stand-in.
''' </summary>
Public Class StandInTests

    ''' <summary>
    ''' Loads the connection values before each test, so the service code reads the current
    ''' settings.
    ''' </summary>
    Public Sub New()
        ConSettings.GetConnectionValues()
    End Sub

    <Fact>
    Public Sub DataContextInsertsQueriesCountsUpdatesAndCallsProcedures()
        Dim subject = Unique("dc")
        Dim mail As New ScheduledEmail With {.Receipients = "dc@example.com", .Subject = subject, .Format = "HTML", .DateTimeToSend = Now}
        Dim db As New DBDataContext(CubeCnn)
        db.ScheduledEmails.InsertOnSubmit(mail)
        db.SubmitChanges()
        ' SubmitChanges fills in the identity, so a saved mail has an id above 0.
        Assert.True(mail.id > 0)

        ' A second context reads from the database rather than from the first context's cache.
        Dim other As New DBDataContext(CubeCnn)
        Dim back = (From q In other.ScheduledEmails Where q.Subject = subject And q.Sent = False).First
        Assert.Equal(mail.id, back.id)
        back.Sent = True
        other.SubmitChanges()
        Assert.Equal(1, New DBDataContext(CubeCnn).ScheduledEmails.Count(Function(q) q.Subject = subject And q.Sent = True))

        ' The seeded reference UP1 and uploader address resolve to this fax.
        Assert.Equal("0215550001", (From q In db.GetFaxByRefAndEmail("UP1", "uploader@cube.example")).First.Fax)
    End Sub

    <Fact>
    Public Sub CompanySettingsAndInfoFallBackToTheParent()
        Assert.Equal("fax@acme.example", general.GetCompanySettingInfo(2, "From_Email_Address"))
        ' The support address is not set on company 2, so it falls back to the parent's.
        Assert.Equal("support@cube.example", general.GetCompanySettingInfo(2, "Support_Email_Address"))
        Assert.Equal("Acme", general.GetCompanyInfo(2, "name"))
        ' The URL likewise comes from the parent, while the name is company 2's own.
        Assert.Equal("portal.cube.example", general.GetCompanyInfo(2, "url"))
    End Sub

    <Fact>
    Public Sub UnreachableDatabaseIsAnErrorNotAnEmptyValue()
        Dim settings = Global.CUBEUserImport.My.MySettings.Default
        Try
            ' Port 1 with a two-second timeout, so the connection fails fast.
            settings("CubeCnn") = "Data Source=127.0.0.1,1;Initial Catalog=CUBE;User ID=sa;Password=cube;Connect Timeout=2"
            ' Reloaded so the service code picks up the bad connection string.
            ConSettings.GetConnectionValues()
            Assert.ThrowsAny(Of SqlException)(Function() general.GetCompanySettingInfo(2, "From_Email_Address"))
            Assert.ThrowsAny(Of SqlException)(Function() general.GetCompanyInfo(2, "url"))
            ' The service's check returns, so its timer tick goes on, and the failure is in the event log.
            Dim service As New CUBEUserImport
            ' CheckForImports returns instead of throwing, and writes the failure to the event
            ' log.
            service.CheckForImports()
            Assert.Contains(EventLogFiles(), Function(f) IO.File.ReadAllText(f).Contains(" Global "))
        Finally
            ' Restores and reloads the real connection so later tests are unaffected.
            settings("CubeCnn") = CubeCnn
            ConSettings.GetConnectionValues()
        End Try
    End Sub

    <Fact>
    Public Sub GlobalSettingsAreLoaded()
        Assert.Equal(1, ConSettings.ServiceTimerInterval)
        Assert.Equal("RightFax", ConSettings.RightDatabaseName)
        Assert.Equal(14, ConSettings.InviteExpiryDays)
        Assert.True(CBool(ConSettings.EnableUsername))
    End Sub

    <Fact>
    Public Sub FailingStatementRaisesSqlException()
        Dim db As New DBDataContext(CubeCnn)
        ' ToList forces the query to run. The same context then still works for "select 1".
        Assert.Throws(Of SqlException)(Sub() db.ExecuteQuery(Of Integer)("select id from NoSuchTable").ToList())
        Assert.Equal(1, db.ExecuteQuery(Of Integer)("select 1").Single)
    End Sub
End Class
