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

        Assert.Equal("Pass1234", New Users(key).Password)
        Assert.Equal(name, Membership.GetUserNameByEmail(email))
        Assert.True(Membership.DeleteUser(name, True))
        Assert.Null(Membership.GetUser(name))
    End Sub
End Class
