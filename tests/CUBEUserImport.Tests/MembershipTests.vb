Imports System.Web.Security

''' <summary>
''' Users over the membership and role providers and the aspnet_* tables.
''' </summary>
Public Class MembershipTests

    <Fact>
    Public Sub UsersReadsRolesAndDeletesAMembershipUser()
        Dim saved = SavedUser(2, "")
        Dim name = saved.Username
        Dim email = saved.NotificationEmail
        Dim key = saved.Userid

        Dim user As New Users(name)
        Assert.Equal("Pass1234", user.Password)
        Assert.Equal("Rita", user.FirstName)
        Assert.Equal("Acme", user.Company.Name)
        user.AddToRole("ApprovedOutbound")
        user.AddToRole("Administrators")
        Assert.True(user.HasApprovedOutbound())
        Assert.True(user.IsAdministrator())
        Assert.False(user.HasInbound())
        Assert.False(IsDBNull(Query(CubeCnn, "select OutboundCreatedDate from UserData where Userid = @p0", key).Rows(0)(0)))
        ' Granted by name, the outbound date is the named user's; a role that does not exist is an error.
        Dim other = SavedUser(2, "")
        user.AddToRole("ApprovedOutbound", other.Username)
        Assert.False(IsDBNull(Query(CubeCnn, "select OutboundCreatedDate from UserData where Userid = @p0", other.Userid).Rows(0)(0)))
        Assert.ThrowsAny(Of Exception)(Sub() user.AddToRole("NoSuchRole"))

        Assert.Equal("Pass1234", New Users(key).Password)
        ' A membership user without a profile row still reads.
        Dim bare = Unique("bare")
        Assert.Equal(bare, New Users(CType(Membership.CreateUser(bare, "Pass1234", bare & "@example.com").ProviderUserKey, Guid)).Username)
        Assert.Equal(name, Membership.GetUserNameByEmail(email))
        Assert.True(Membership.DeleteUser(name, True))
        Assert.Null(Membership.GetUser(name))
    End Sub
End Class
