Imports System.Web.Security

''' <summary>
''' Each import path of CheckForImports, from a pending UserImports row to its results.
''' </summary>
Public Class ImportTests

    ''' <summary>
    ''' Runs one CheckForImports pass, which actions every pending import and not just importID,
    ''' then reads back that import's DateActioned and SuccessfulRecords. Rows(0) throws if the ID
    ''' is absent, so a missing import fails the test.
    ''' </summary>
    Private Shared Function Run(ByVal importID As Integer) As DataRow
        Dim service As New CUBEUserImport
        service.CheckForImports()
        Return Query(CubeCnn, "select DateActioned, SuccessfulRecords from UserImports where ID = @p0", importID).Rows(0)
    End Function

    ''' <summary>
    ''' Rows(0) throws when no UserData row has the reference, so this lookup also asserts that the
    ''' user was created. The Unique references keep rows written by other tests out of the match.
    ''' </summary>
    Private Shared Function UserByReference(ByVal reference As String) As DataRow
        Return Query(CubeCnn, "select * from UserData where Reference = @p0", reference).Rows(0)
    End Function

    <Fact>
    Public Sub InboundAndOutboundUserIsCreatedWithNumberRolesRightFaxAndEmails()
        Dim reference = Unique("io")
        ' Company 2 with the ported flag False. The ported flag is True only in the ported-CSV
        ' test below.
        Dim importID = AddImport(2, False, UserRow(reference))
        Dim outboundOnly = Unique("out")
        ' Queued before Run, so the single check at Run must pick up both imports.
        Dim secondID = AddImport(2, False, UserRow(outboundOnly, inbound:=False, adUser:="false"))
        Dim import = Run(importID)

        ' The same check actions the second import: it counts its own row, an ADUser of false is a normal user,
        ' and a user without a fax is no failure.
        Assert.Equal(outboundOnly, CStr(UserByReference(outboundOnly)("Username")))
        ' Read directly, because Run returns only the first import's row.
        Assert.Equal(1, CInt(Query(CubeCnn, "select SuccessfulRecords from UserImports where ID = @p0", secondID).Rows(0)(0)))
        ' Nothing stands between the colon and the <br>. An inbound user's line (below) has the
        ' fax there, so an empty result here is the no-fax case, not a failure message.
        Assert.Contains("Name" & outboundOnly & " Surname" & vbTab & vbTab & ":" & vbTab & vbTab & "<br>", ImportLog("Name" & outboundOnly))

        Assert.False(IsDBNull(import("DateActioned")))
        Assert.Equal(1, CInt(import("SuccessfulRecords")))
        Dim user = UserByReference(reference)
        Dim fax = CStr(user("Fax"))
        Dim userid = CType(user("Userid"), Guid)
        ' The username is the allocated fax. The Numbers table stores that fax without its leading
        ' zero, so "0865551234" is looked up there as "865551234".
        Assert.StartsWith("086", fax)
        Assert.Equal(fax, CStr(user("Username")))
        Assert.Equal(userid, CType(Query(CubeCnn, "select UserID from Numbers where Fax = @p0", fax.Substring(1)).Rows(0)(0), Guid))
        Assert.Equal(reference & "@example.com", Membership.GetUser(fax).Email)
        ' "2" is the role named after the company ID, granted alongside the three direction roles.
        For Each role In {"Inbound", "Outbound", "ApprovedOutbound", "2"}
            Assert.True(Roles.IsUserInRole(fax, role), role)
        Next
        Dim rf = Query(RightfaxCnn, "select * from users where userid = @p0", fax).Rows(0)
        Assert.Equal("ACME", CStr(rf("groupid")))
        ' The expected DID is computed with the same GetTelkomNumber call from the user's fax and
        ' NumberBank. This checks that the import used it, not a fixed format.
        Assert.Equal(New Users().GetTelkomNumber(CLng(fax), CStr(user("NumberBank"))), CStr(rf("userdidnumber")))
        ' Exactly one workflow row, with both RightFax and Confirmed set.
        Assert.Equal(1, Query(CubeCnn, "select * from ProvisionsWorkflow where UserID = @p0 and RightFax = 1 and Confirmed = 1", userid).Rows.Count)
        ' A prefix match on the address, since the recipient field may carry more after it.
        Dim subjects = Query(CubeCnn, "select Subject from ScheduledEmails where Receipients like @p0", reference & "@example.com%").AsEnumerable.Select(Function(r) CStr(r(0))).ToList
        Assert.Contains("Fax to Email Account Information", subjects)
        Assert.Contains("Outbound Activation", subjects)
        Dim log = Query(CubeCnn, "select Receipients, BodyText from ScheduledEmails where Subject = 'User Import Actioned' and BodyText like @p0", "%Name" & reference & "%").Rows(0)
        Assert.Equal("uploader@cube.example", CStr(log("Receipients")))
        ' Matches takes a regex, so \t\t stands for the two tabs between the name and the colon,
        ' followed by the fax.
        Assert.Matches("Name" & reference & " Surname\t\t:" & fax, CStr(log("BodyText")))
    End Sub

    <Fact>
    Public Sub SendInvitationRowWritesTheInvitationAndItsEmail()
        Dim reference = Unique("inv")
        ' sendInvitation:=True makes the row send an invitation on top of creating the user.
        Run(AddImport(2, False, UserRow(reference, sendInvitation:=True)))

        Dim invite = Query(CubeCnn, "select * from Invitation where email = @p0", reference & "@example.com").Rows(0)
        Assert.Equal(2L, CLng(invite("companyid")))
        Dim mail = Query(CubeCnn, "select BodyText from ScheduledEmails where Subject = 'Fax to Email Invitation' and Receipients = @p0", reference & "@example.com").Rows(0)
        ' The link's host is the company URL that GetCompanyInfo resolves for company 2.
        Assert.Contains("http://portal.cube.example/AcceptInvite.aspx?User=", CStr(mail(0)))
        Assert.Contains("Invitation sent", ImportLog("Name" & reference))

        ' The link's cipher: decrypting gives the text back with query-string codes undone, and a failure is an error.
        Dim cipher As New QSEncrypt
        ' The same key the emailer uses for the link, so these checks cover the link's real
        ' cipher.
        Dim key = New Emailer().encKey
        ' "a%20b%26c" encrypts and decrypts to "a b&c": %20 becomes a space and %26 becomes &.
        Assert.Equal("a b&c", cipher.Decrypt(cipher.Encrypt("a%20b%26c", key), key))
        ' With argument 1, the space becomes %20 and ? becomes %3F. The % of %25 is itself
        ' encoded, giving %2525.
        Assert.Equal("a%20b%3F%2525", cipher.HTMLQueryStringCleaner("a b?%25", 1))
        Assert.ThrowsAny(Of Exception)(Function() cipher.Decrypt("not a cipher", key))
        ' Too short a key is an error, not a weaker cipher.
        Assert.ThrowsAny(Of Exception)(Function() cipher.Encrypt("a", "short"))
    End Sub

    <Fact>
    Public Sub AdUserRowCreatesAnNtAuthenticatedRightFaxUser()
        Dim reference = Unique("ad")
        Dim unnamed = UserRow(Unique("ad"), adUser:="true")
        ' An AD row with a blank username, to check the fallback to the fax as username.
        unnamed("Username") = ""
        Dim import = Run(AddImport(2, False, UserRow(reference, adUser:="true"), unnamed))

        ' Both rows of the one import count, so neither the named nor the unnamed AD user failed.
        Assert.Equal(2, CInt(import("SuccessfulRecords")))
        Dim byFax = UserByReference(unnamed("Reference"))
        Assert.Equal(CStr(byFax("Fax")), CStr(byFax("Username")))
        Assert.NotNull(Membership.GetUser(CStr(byFax("Fax"))))
        Dim user = UserByReference(reference)
        ' With a username given, an AD user keeps it rather than taking the fax.
        Assert.Equal(reference, CStr(user("Username")))
        Dim rf = Query(RightfaxCnn, "select * from users where userid = @p0", reference).Rows(0)
        Assert.True(CBool(rf("isntauthenticationrequired")))
        Assert.Equal(New Users().GetTelkomNumber(CLng(user("Fax")), CStr(user("NumberBank"))), CStr(rf("userdidnumber")))
    End Sub

    <Fact>
    Public Sub PortedCsvRowGetsItsOwnNumber()
        Dim reference = Unique("port")
        ' A ten-digit 021 number chosen here, not from a number bank, so the user must keep this
        ' exact fax.
        Dim ported = "021" & New Random().Next(1000000, 9999999)
        Dim import = Run(AddImport(2, True, UserRow(reference, fax:=ported, type:="Geographic")))

        Assert.Equal(1, CInt(import("SuccessfulRecords")))
        Dim user = UserByReference(reference)
        Assert.Equal(ported, CStr(user("Fax")))
        ' CreatedBy is the import's uploader.
        Assert.Equal("uploader", CStr(user("CreatedBy")))
        Assert.Contains(":" & ported, ImportLog("Name" & reference))
    End Sub

    <Fact>
    Public Sub FailingRowsAreLoggedNotCreatedAndMalformedImportsActioned()
        Dim first = Unique("dup")
        ' The first user exists before the second import runs, so the username clash below is
        ' real.
        Run(AddImport(2, False, UserRow(first, inbound:=False)))
        Dim second = Unique("dup")
        ' username:=first reuses the first user's username.
        Dim import = Run(AddImport(2, False, UserRow(second, inbound:=False, username:=first)))
        Assert.Equal(0, CInt(import("SuccessfulRecords")))
        Assert.Contains("Name" & second & " Surname" & vbTab & vbTab & ":Username already exists", ImportLog("Name" & second))

        Dim orphan = Unique("nocompany")
        ' Company 999 has no row, so nothing is created and the count stays 0.
        import = Run(AddImport(999, False, UserRow(orphan)))
        Assert.Equal(0, CInt(import("SuccessfulRecords")))
        Assert.Equal(0, Query(CubeCnn, "select * from UserData where Reference = @p0", orphan).Rows.Count)

        ' A company without its role: the role grant fails, so the user is reported failed and the error is kept.
        Dim db As New DBDataContext(CubeCnn)
        ' A company with a group but no role named after its ID.
        Dim company As New Company With {.Name = "No role", .ParentID = 1, .GroupCode = "ACME", .ServerID = 1, .DateCreated = Now, .DateUpdated = Now}
        db.Companies.InsertOnSubmit(company)
        db.SubmitChanges()
        Dim roleless = Unique("norole")
        ' company.ID is the identity filled in by SubmitChanges.
        import = Run(AddImport(company.ID, False, UserRow(roleless, inbound:=False)))
        Assert.Contains("Name" & roleless & " Surname" & vbTab & vbTab & ":Failed to create user", ImportLog("Name" & roleless))
        Assert.Equal(1, Query(CubeCnn, "select * from Errors where Username = @p0 and Details = 'Create User Failure'", roleless).Rows.Count)

        ' The XML never closes, so parsing fails. scope_identity returns the new ID from the same
        ' batch.
        Dim malformed = CInt(Query(CubeCnn, "insert into UserImports (Username, CompanyID, FileName, UsersXMLString, UserRecords, DateOfUpload, PortedCSV) " &
                                            "values ('uploader', 2, 'bad.csv', '<NewDataSet><Users>', 1, @p0, @p1)" & vbLf & vbLf & "select convert(int, scope_identity()) as ID", Today, False).Rows(0)(0))
        import = Run(malformed)
        ' The import is still marked actioned, with zero successes, despite the parse failure.
        Assert.False(IsDBNull(import("DateActioned")))
        Assert.Equal(0, CInt(import("SuccessfulRecords")))
    End Sub

    <Fact>
    Public Sub StartedServiceLogsStartedAndActionsPendingImports()
        ' Queued before the process starts, so the started service must find it on its own.
        Dim importID = AddImport(2, False, UserRow(Unique("start"), inbound:=False))
        ' Started as its users start it: the built service under mono-service, stopped through its lock file.
        Dim dir = AppDomain.CurrentDomain.BaseDirectory
        Dim lock = IO.Path.Combine(dir, "service.lock")
        ' A lock left by an earlier run would give a stale PID at the read below.
        IO.File.Delete(lock)
        ' Only the launcher is waited on. The service keeps running, as the later kill by the
        ' lock's PID shows.
        Process.Start("mono-service", String.Format("-l:""{0}"" -d:""{1}"" -m:CUBEUserImport CUBEUserImport.exe", lock, dir)).WaitForExit()
        Dim actioned As Object = DBNull.Value
        ' Polls up to 120 times at 500 ms, about a minute, until the import is actioned.
        For wait = 1 To 120
            actioned = Query(CubeCnn, "select DateActioned from UserImports where ID = @p0", importID).Rows(0)(0)
            If Not IsDBNull(actioned) Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Dim service = Process.GetProcessById(CInt(IO.File.ReadAllText(lock).Trim))
        ' The service is stopped before the assertions, so it does not outlive a failing test. The
        ' wait then allows it 10 seconds to exit.
        Process.Start("kill", service.Id.ToString).WaitForExit()
        service.WaitForExit(10000)

        Assert.False(IsDBNull(actioned))
        ' The event log line carries two spaces before "started".
        Assert.Contains(EventLogFiles(), Function(f) IO.File.ReadAllText(f).Contains("  started"))
    End Sub
End Class
