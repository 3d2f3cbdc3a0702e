''' <summary>
''' Users.createRFUser against the RightFax replacement, whose users are rows of the RightFax database.
''' </summary>
Public Class RightFaxTests

    <Fact>
    Public Sub CreateRFUserSavesTheUserOnceWithItsDidGroupAndFormat()
        Dim ud = SavedUser(2, "0865551234")
        Dim users As New Users
        ' ApprovedOutbound is granted by username before the RightFax user is made.
        users.AddToRole("ApprovedOutbound", ud.Username)

        Assert.True(users.createRFUser(ud, 12))
        Dim row = Query(RightfaxCnn, "select * from users where userid = @p0", ud.Username).Rows(0)
        Assert.Equal(ud.NotificationEmail, CStr(row("routeinfo")))
        ' From fax "0865551234" the DID drops the leading zero and prefixes 27, giving
        ' "27865551234".
        Assert.Equal("27865551234", CStr(row("userdidnumber")))
        Assert.Equal("ACME", CStr(row("groupid")))
        Assert.Equal(CInt(RFCOMAPILib.UserRouteFormatType.ufPDF), CInt(row("routefmt")))

        ' A second call for the same user returns False and leaves the existing row exactly as it
        ' was, even with another second argument.
        Assert.False(users.createRFUser(ud, 5))
        Dim again = Query(RightfaxCnn, "select * from users where userid = @p0", ud.Username).Rows(0)
        Assert.Equal(row.ItemArray, again.ItemArray)
    End Sub

    <Fact>
    Public Sub CompanyWithoutGroupFailsAndLogsTheError()
        Dim db As New DBDataContext(CubeCnn)
        ' The unique group code has no matching RightFax group, which is what makes creation fail.
        Dim company As New Company With {.Name = "No group", .ParentID = 1, .GroupCode = Unique("G"), .ServerID = 1, .DateCreated = Now, .DateUpdated = Now}
        db.Companies.InsertOnSubmit(company)
        db.SubmitChanges()
        Dim ud = SavedUser(company.ID, "0865551299")

        Assert.False(New Users().createRFUser(ud, 12))
        Assert.Equal(0, Query(RightfaxCnn, "select * from users where userid = @p0", ud.Username).Rows.Count)
        Assert.Equal(1, Query(CubeCnn, "select * from Errors where Username = @p0 and Details = 'Problem setting RightFax Info For User'", ud.Username).Rows.Count)
    End Sub
End Class
