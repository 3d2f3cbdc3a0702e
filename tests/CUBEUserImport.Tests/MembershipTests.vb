Imports System.Web.Security

''' <summary>
''' Users over the membership and role providers and the aspnet_* tables.
''' </summary>
Public Class MembershipTests

    <Fact>
    Public Sub UsersReadsRolesAndDeletesAMembershipUser()
        ConSettings.GetConnectionValues()
        Dim name = Unique("m")
        Dim email = name & "@example.com"
        Dim key = CType(Membership.CreateUser(name, "Pass1234", email).ProviderUserKey, Guid)
        Dim db As New DBDataContext(CubeCnn)
        db.UserDatas.InsertOnSubmit(New UserData With {.Userid = key, .Username = name, .Firstname = "Mary", .Surname = "Member", .CompanyID = 2,
                                                       .CompanyTypeID = 1, .FormatID = 1, .NotificationEmail = email, .DateUpdated = Now})
        db.SubmitChanges()

        Dim user As New Users(name)
        Assert.Equal("Pass1234", user.Password)
        Assert.Equal("Mary", user.FirstName)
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
