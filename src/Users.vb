Imports System.Web.Security
Imports System.Data.SqlClient
Imports Microsoft.ApplicationBlocks.Data
Partial Public Class Users
    ''' <summary>
    ''' These cache the related entities. The Company and Format setters keep CompanyID and FormatID
    ''' in step with them.
    ''' </summary>
    Private _Company As Company
    Private _Format As Format
    ''' <summary>
    ''' Each instance opens its own DBDataContext, used by createUser, the fax helpers and the Email
    ''' and Guid constructors. A SubmitChanges on it saves every change it tracks, including Number
    ''' rows claimed by getFaxNumberFromNumberbank.
    ''' </summary>
    Dim db As New DBDataContext(My.Settings.CubeCnn)
    ''' <summary>
    ''' Sends the welcome and product emails at the end of createUser.
    ''' </summary>
    Dim em As New Emailer


    Public Property Company() As Company
        Get
            Return _Company
        End Get
        Set(ByVal value As Company)
            ' Object.Equals tolerates Nothing on either side, but a differing Nothing still
            ' reaches value.ID and throws, so callers must assign an entity.
            If Not Object.Equals(_Company, value) Then
                Me.CompanyID = value.ID
                _Company = value
            End If
        End Set
    End Property

    Public Property Format() As Format
        Get
            Return _Format
        End Get
        Set(ByVal value As Format)
            ' Same pattern as Company: FormatID is updated from value.ID before the entity is
            ' cached.
            If Not Object.Equals(_Format, value) Then
                Me.FormatID = value.ID
                _Format = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' For the approval role, the date it was first granted is stamped in UserData before the role
    ''' is added. The IS NULL test keeps an earlier stamp, so granting the role again leaves the
    ''' date unchanged. The role name match ignores case, so 'ApprovedOutbound' and
    ''' 'approvedoutbound' both stamp. Any exception, including one from the role provider, is
    ''' rethrown with its stack intact.
    ''' </summary>
    Public Sub AddToRole(ByVal Role As String)
        Try
            If Role.ToLower.Equals("approvedoutbound") Then
                Dim query As String = "Update UserData Set OutboundCreatedDate = '" & Now & "' WHERE Userid = '" & Me.ID.ToString & "' AND OutboundCreatedDate IS NULL"
                SqlHelper.ExecuteNonQuery(ConSettings.Ccnn, CommandType.Text, query)
            End If
            Roles.AddUserToRole(Me.Username, Role)

        Catch ex As Exception
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Same as AddToRole(Role), but the UserData row is found from the login name through
    ''' aspnet_users, so no loaded instance is needed.
    ''' </summary>
    Public Sub AddToRole(ByVal Role As String, ByVal username As String)
        Try
            If Role.ToLower.Equals("approvedoutbound") Then
                Dim query As String = "Update UserData Set OutboundCreatedDate = '" & Now & "' WHERE Userid = (select userid from aspnet_users where username = @username) AND OutboundCreatedDate IS NULL"
                SqlHelper.ExecuteNonQuery(ConSettings.Ccnn, CommandType.Text, query, New SqlParameter("@username", username))
            End If

            Roles.AddUserToRole(username, Role)

        Catch ex As Exception
            Throw
        End Try
    End Sub

#Region "Roles"
    ''' <summary>
    ''' Each pair of functions asks the role provider whether this instance's Username, or the given
    ''' name, holds one fixed role. The names must match the provider's role names exactly,
    ''' including the space in 'Top OCR'.
    ''' </summary>
    Public Function IsAgentAdmin() As Boolean
        Return Roles.IsUserInRole(Me.Username, "AgentAdmin")
    End Function
    Public Function IsAgentAdmin(ByVal _Username As String) As Boolean
        Return Roles.IsUserInRole(_Username, "AgentAdmin")
    End Function
    Public Function IsAdministrator() As Boolean
        Return Roles.IsUserInRole(Me.Username, "Administrators")
    End Function
    Public Function IsAdministrator(ByVal _Username As String) As Boolean
        Return Roles.IsUserInRole(_Username, "Administrators")
    End Function
    Public Function IsPrirenexAdministrator() As Boolean
        Return Roles.IsUserInRole(Me.Username, "PrirenexAdministrators")
    End Function
    Public Function IsPrirenexAdministrator(ByVal _Username As String) As Boolean
        Return Roles.IsUserInRole(_Username, "PrirenexAdministrators")
    End Function
    Public Function IsGod() As Boolean
        Return Roles.IsUserInRole(Me.Username, "God")
    End Function
    Public Function IsGod(ByVal _Username As String) As Boolean
        Return Roles.IsUserInRole(_Username, "God")
    End Function
    Public Function HasInbound() As Boolean
        Return Roles.IsUserInRole(Me.Username, "Inbound")
    End Function
    Public Function HasInbound(ByVal _Username As String) As Boolean
        Return Roles.IsUserInRole(_Username, "Inbound")
    End Function
    Public Function HasOutbound() As Boolean
        Return Roles.IsUserInRole(Me.Username, "Outbound")
    End Function
    Public Function HasOutbound(ByVal _Username As String) As Boolean
        Return Roles.IsUserInRole(_Username, "Outbound")
    End Function
    Public Function isAddAgent() As Boolean
        Return Roles.IsUserInRole(Me.Username, "AddAgent")
    End Function
    Public Function isAddAgent(ByVal _Username As String) As Boolean
        Return Roles.IsUserInRole(_Username, "AddAgent")
    End Function
    Public Function SupportCenter() As Boolean
        Return Roles.IsUserInRole(Me.Username, "SupportCenter")
    End Function
    Public Function SupportCenter(ByVal _Username As String) As Boolean
        Return Roles.IsUserInRole(_Username, "SupportCenter")
    End Function
    Public Function HasApprovedOutbound() As Boolean
        Return Roles.IsUserInRole(Me.Username, "ApprovedOutbound")
    End Function
    Public Function HasApprovedOutbound(ByVal _Username As String) As Boolean
        Return Roles.IsUserInRole(_Username, "ApprovedOutbound")
    End Function
    Public Function HasHPF() As Boolean
        Return Roles.IsUserInRole(Me.Username, "HPF")
    End Function
    Public Function HasHPF(ByVal _username As String) As Boolean
        Return Roles.IsUserInRole(_username, "HPF")
    End Function
    Public Function HasOCR() As Boolean
        Return Roles.IsUserInRole(Me.Username, "OCR")
    End Function
    Public Function HasOCR(ByVal _username As String) As Boolean
        Return Roles.IsUserInRole(_username, "OCR")
    End Function
    Public Function HasTOPOCR() As Boolean
        Return Roles.IsUserInRole(Me.Username, "Top OCR")
    End Function
    Public Function HasTOPOCR(ByVal _username As String) As Boolean
        Return Roles.IsUserInRole(_username, "Top OCR")
    End Function
    Public Function HasBulkFax() As Boolean
        Return Roles.IsUserInRole(Me.Username, "BulkFax")
    End Function
    Public Function HasBulkFax(ByVal _username As String) As Boolean
        Return Roles.IsUserInRole(_username, "BulkFax")
    End Function

    Public Function IsBulkFaxAdmin() As Boolean
        Return Roles.IsUserInRole(Me.Username, "BulkFaxAdmin")
    End Function
    Public Function IsBulkFaxAdmin(ByVal _username As String) As Boolean
        Return Roles.IsUserInRole(_username, "BulkFaxAdmin")
    End Function
    Public Function IsBulkFaxSupport() As Boolean
        Return Roles.IsUserInRole(Me.Username, "BulkFaxSupport")
    End Function
    Public Function IsBulkFaxSupport(ByVal _username As String) As Boolean
        Return Roles.IsUserInRole(_username, "BulkFaxSupport")
    End Function
#End Region

    ''' <summary>
    ''' Loads a user by login name. An empty Login, or any failure caught by the outer Try, leaves
    ''' every field at its default without raising an error. The nested Try blocks copy fields in
    ''' order, so the first exception stops the copying. For example, with no UserData row u is
    ''' Nothing and FirstName throws, so only Password, Username and Email are set and ID stays
    ''' Guid.Empty.
    ''' </summary>
    Public Sub New(ByVal Login As String)
        Try
            If Login <> "" Then
                Dim dc As New DBDataContext(My.Settings.CubeCnn)
                Dim mu As MembershipUser = Membership.GetUser(Login)
                Dim u As UserData = (From q In dc.UserDatas Where q.Userid = mu.ProviderUserKey).FirstOrDefault
                Dim commands As String = "select Password from aspnet_membership where userid = " & _
                "(select userid from aspnet_users where username = @username)"
                Dim dt As DataTable
                Try
                    ' If the password query finds no row, Rows(0) throws. The Catch then retries
                    ' with the user ID taken from ProvisionsWorkflow instead of aspnet_users. If
                    ' that also fails, the constructor ends with only default values.
                    dt = SqlHelper.ExecuteDataset(ConSettings.Ccnn, CommandType.Text, commands, New SqlParameter("@username", Login)).Tables(0)
                    Me.Password = dt.Rows(0)("Password")
                Catch
                    dt = SqlHelper.ExecuteDataset(ConSettings.Ccnn, CommandType.Text, "select Password from aspnet_membership where userid = " & _
                 "(select userid from ProvisionsWorkflow where username = @username)", New SqlParameter("@username", Login)).Tables(0)
                    Me.Password = dt.Rows(0)("Password")
                End Try

                Me.Username = Login
                Me.Email = mu.Email

                Try
                    Me.FirstName = u.Firstname
                    ' Nothing converted to Guid is Guid.Empty, so a missing ProviderUserKey leaves
                    ' ID empty rather than throwing.
                    Me.ID = If(mu.ProviderUserKey Is Nothing, Nothing, CType(mu.ProviderUserKey, System.Guid))
                    Me.Surname = u.Surname


                    Me.Reference = u.Reference
                    Me.Deleted = u.Deleted
                    Me.Fax = u.Fax
                    Try
                        ' If reading or converting the UserData value throws, the flag falls back
                        ' to True.
                        Me.SendLoginDetails = u.SendLoginDetails
                    Catch
                        Me.SendLoginDetails = True
                    End Try

                    Me.NumberBank = u.NumberBank
                    Me.IsActive = mu.IsApproved
                    Me.Phone = u.Phone
                    ' CreatedBy and DateCreated are written through their fields. DateCreated
                    ' takes the membership creation time converted to text in the current culture.
                    Me._CreatedBy = u.CreatedBy
                    Me.UpdatedBy = u.UpdatedBy
                    Me.DateUpdated = u.DateUpdated
                    Me._DateCreated = mu.CreationDate
                    Me.CompanyTypeID = u.CompanyTypeID
                    Me.NotificationEmail = u.NotificationEmail
                    Me.Notify = u.Notify
                    Me.FaxForward = u.FaxForward
                    Me.Promotions = u.Promotions
                    Me.IsLocked = mu.IsLockedOut
                    ' Only this constructor copies the suspension flag and the credit values.
                    Me.suspended = u.Suspended
                    Me.Credit_Balance = u.Credit_Balance
                    Me.Credit_Limit = u.Credit_Limit
                    Me.Credit_Level = u.Credit_Level
                    Me.IsLocked = mu.IsLockedOut

                    Try
                        ' Each lookup uses First, which throws when no row matches. The empty
                        ' Catch then leaves Company, and possibly Format, as Nothing, with their
                        ' IDs at 0. If Company is found but Format is not, Company stays set.
                        Me.Company = (From c In dc.Companies Where c.ID = CInt(u.CompanyID)).First
                        Me.Format = (From f In dc.Formats Where f.ID = CInt(u.FormatID)).First
                    Catch

                    End Try
                Catch

                End Try
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Loads a user by email address. Unlike the Login overload, the lookups and the password query
    ''' sit outside any Try, so a missing user or password row throws to the caller. Only the
    ''' copying of UserData fields is guarded.
    ''' </summary>
    Public Sub New(ByVal Email As String, ByVal newuser As Boolean)
        Dim userName As String = Membership.GetUserNameByEmail(Email)
        Dim mu As MembershipUser = Membership.GetUser(userName)
        Dim u As UserData = (From q In db.UserDatas Where q.Userid = mu.ProviderUserKey).FirstOrDefault
        Dim dtable As DataTable
        dtable = SqlHelper.ExecuteDataset(ConSettings.Ccnn, CommandType.Text, "select Password from aspnet_membership where userid = " & _
                "(select userid from aspnet_users where username = @username)", New SqlParameter("@username", userName)).Tables(0)
        Me.Password = dtable.Rows(0)("Password")
        Me.Username = userName
        Me.Email = mu.Email

        Try
            Me.FirstName = u.Firstname
            Me.Surname = u.Surname
            Me.ID = If(mu.ProviderUserKey Is Nothing, Nothing, CType(mu.ProviderUserKey, System.Guid))
            Me.Reference = u.Reference
            Me.Deleted = u.Deleted
            Me.Fax = u.Fax
            Try
                Me.SendLoginDetails = u.SendLoginDetails
            Catch
                Me.SendLoginDetails = True
            End Try

            ' If NumberBank cannot be read, a fixed literal is stored in its place; the other
            ' constructors have no such fallback.
            Try
                Me.NumberBank = u.NumberBank
            Catch
                Me.NumberBank = "Elrivan"
            End Try

            Me.IsActive = mu.IsApproved
            Me.Phone = u.Phone
            Me._CreatedBy = u.CreatedBy
            Me.UpdatedBy = u.UpdatedBy
            Me.DateUpdated = u.DateUpdated
            Me._DateCreated = mu.CreationDate
            Me.CompanyTypeID = u.CompanyTypeID
            Me.NotificationEmail = u.NotificationEmail
            Me.Notify = u.Notify
            Me.FaxForward = u.FaxForward
            Me.Promotions = u.Promotions
            Me.IsLocked = mu.IsLockedOut

            Try
                Me.Company = (From c In db.Companies Where c.ID = CInt(u.CompanyID)).First
                Me.Format = (From f In db.Formats Where f.ID = CInt(u.FormatID)).First
            Catch

            End Try


        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Loads a user by membership key, and Guid.Empty skips loading. With no matching membership
    ''' user, mu is Nothing and the lookups outside the Try throw to the caller. GetPassword shares
    ''' the Try with the field copies, so an exception from it skips the Company and Format lookups.
    ''' </summary>
    Public Sub New(ByVal ID As System.Guid)
        If ID <> Nothing Then
            Dim mu As MembershipUser = Membership.GetUser(ID)
            Dim u As UserData = (From q In db.UserDatas Where q.Userid = mu.ProviderUserKey).FirstOrDefault

            Me.Username = mu.UserName
            Me.Email = mu.Email

            Try

                Me.FirstName = u.Firstname
                Me.ID = If(mu.ProviderUserKey Is Nothing, Nothing, CType(mu.ProviderUserKey, System.Guid))
                Me.Surname = u.Surname


                Me.Reference = u.Reference
                Me.Deleted = u.Deleted
                Me.Fax = u.Fax
                Try
                    Me.SendLoginDetails = u.SendLoginDetails
                Catch
                    Me.SendLoginDetails = True
                End Try

                Me.NumberBank = u.NumberBank
                Me.IsActive = mu.IsApproved
                Me.Phone = u.Phone
                Me._CreatedBy = u.CreatedBy
                Me.UpdatedBy = u.UpdatedBy
                Me.DateUpdated = u.DateUpdated
                Me._DateCreated = mu.CreationDate
                Me.CompanyTypeID = u.CompanyTypeID
                Me.NotificationEmail = u.NotificationEmail
                Me.Notify = u.Notify
                Me.FaxForward = u.FaxForward
                Me.Promotions = u.Promotions
                Me.IsLocked = mu.IsLockedOut
                Me.Password = mu.GetPassword

                Try
                    Me.Company = (From c In db.Companies Where c.ID = CInt(u.CompanyID)).First
                    Me.Format = (From f In db.Formats Where f.ID = CInt(u.FormatID)).First
                Catch

                End Try
            Catch

            End Try
        End If



    End Sub

    ''' <summary>
    ''' Creates an empty instance for callers to fill before passing it to createUser or
    ''' createUserAD.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Provisions a user from ud in order: it creates the membership account and claims a fax
    ''' number for Inbound users. It then inserts UserData, renames the account when the final
    ''' username differs and adds the roles. Finally it creates the fax server user, records a
    ''' ProvisionsWorkFlow row and sends emails. It returns True on completion and False from the
    ''' Catch; with no As clause the result is Object, and when ud.Username is Nothing it returns
    ''' Nothing. Steps finished before an exception, such as the account or a claimed number, are
    ''' not undone.
    ''' </summary>
    Public Function createUser(ByVal ud As Users, ByVal roles As String(), ByVal route As Integer, Optional ByVal routeuser As String = "")
        Dim u As New UserData
        Dim na As Number = Nothing
        Dim sno As New ProvisionsWorkFlow
        Try
            If ud.Company Is Nothing Then
                ud.Company = (From c In db.Companies Where c.ID = ud.CompanyID).First
            End If
            If ud.Username IsNot Nothing Then
                Dim mu As MembershipUser
                ' A random six-character name is prepared first. It is used when ud.Username is
                ' empty, or when creating the account under ud.Username throws, for example on a
                ' duplicate name. u.Username keeps whichever name the account actually got.
                u.Username = GeneratePassword(6, 0)
                ' IIf evaluates both arguments, so GeneratePassword(8, 3) runs even when
                ' ud.Password is supplied; only the chosen value is used.
                Dim password As String = IIf(ud.Password = "", GeneratePassword(8, 3), ud.Password)
                Try
                    If ud.Username = "" Then
                        mu = Membership.CreateUser(u.Username, password, ud.Email)
                    Else
                        mu = Membership.CreateUser(ud.Username, password, ud.Email)
                        u.Username = ud.Username
                    End If
                Catch ex As Exception
                    mu = Membership.CreateUser(u.Username, password, ud.Email)
                End Try
                ' Re-reads the account under u.Username, the name it was created with.
                mu = Membership.GetUser(u.Username)

                ' Inbound users need a number, tried from most to least specific. The order is the
                ' requested fax in the chosen bank, then any free number in that bank, then any
                ' free number in any bank (-1). With Fax '0211234567' and NumberBank '3', the
                ' first call looks for a free '211234567' in bank 3. IIf turns a Nothing
                ' NumberBank into -1; any other value is converted from text to Integer.
                If roles.Contains("Inbound") Then
                    If ud.Fax <> "" Then
                        na = getFaxNumberFromNumberbank(mu.ProviderUserKey, ud.CompanyID, ud.CreatedBy, IIf(ud.NumberBank Is Nothing, -1, ud.NumberBank), ud.Fax)
                        If na Is Nothing Then
                            na = getFaxNumberFromNumberbank(mu.ProviderUserKey, ud.CompanyID, ud.CreatedBy, IIf(ud.NumberBank Is Nothing, -1, ud.NumberBank), Nothing)
                            If na Is Nothing Then
                                na = getFaxNumberFromNumberbank(mu.ProviderUserKey, ud.CompanyID, ud.CreatedBy, -1, Nothing)
                            End If
                        End If
                    Else
                        na = getFaxNumberFromNumberbank(mu.ProviderUserKey, ud.CompanyID, ud.CreatedBy, IIf(ud.NumberBank Is Nothing, -1, ud.NumberBank), Nothing)
                        If na Is Nothing Then
                            na = getFaxNumberFromNumberbank(mu.ProviderUserKey, ud.CompanyID, ud.CreatedBy, -1, Nothing)
                        End If
                    End If
                End If

                ' An Inbound user without a number is removed again, together with its related
                ' membership data, and the call returns False.
                If na Is Nothing And roles.Contains("Inbound") Then
                    Membership.DeleteUser(mu.UserName, True)
                    Return False
                End If

                u.CompanyID = ud.CompanyID
                u.Firstname = ud.FirstName
                u.Surname = ud.Surname
                u.Userid = mu.ProviderUserKey
                u.NotificationEmail = ud.Email
                u.CreatedBy = ud.CreatedBy
                u.UpdatedBy = ud.UpdatedBy
                u.DateUpdated = Now
                u.Deleted = False
                u.CompanyTypeID = ud.CompanyTypeID
                ' SendLoginDetails is assigned again below from ud, and that later value is the
                ' one stored.
                u.SendLoginDetails = If(ud.Company.RequestConfirmation Is Nothing, False, True)
                u.Deleted = False
                u.FormatID = ud.FormatID
                u.Promotions = ud.Promotions
                u.SendLoginDetails = ud.SendLoginDetails
                u.Reference = ud.Reference
                u.Credit_Limit = 0
                u.Credit_Level = 0
                u.Credit_Balance = 0
                ' getFaxNumberFromNumberbank matches Number.Fax without a leading zero, so one is
                ' put back here. A Number.Fax of '211234567' gives Fax and Username '0211234567'.
                If roles.Contains("Inbound") Then
                    u.NumberBank = na.NumberBankID
                    u.Fax = "0" & na.Fax
                    u.Username = "0" & na.Fax
                End If

                If roles.Contains("ApprovedOutbound") Then
                    u.OutboundCreatedDate = Now
                End If

                ' With EnableUsername on, the chosen name is kept and the fax is used only when
                ' the name is empty. With it off, non-Inbound users keep the membership name and
                ' Inbound users are named by their fax.
                If ConSettings.EnableUsername Then
                    u.Username = IIf(u.Username = "", u.Fax, u.Username)
                Else
                    If Not roles.Contains("Inbound") Then
                        u.Username = mu.UserName
                    Else
                        u.Username = u.Fax
                    End If

                End If

                ' When the final name differs from the account's name, aspnet_Users is updated
                ' directly, both UserName and its lowered form. This lets the name-based lookups
                ' that follow, the Users constructor and the role provider, find the account.
                If mu.UserName <> u.Username Then
                    Dim ut = (From uu In db.aspnet_Users Where uu.UserId = mu.ProviderUserKey).First
                    ut.UserName = u.Username
                    ut.LoweredUserName = u.Username.ToLower
                    db.SubmitChanges()
                End If
                Dim log As New Err("User Import", "before commit", Now, 1, ud.CompanyID, ud.Username)
                ' SubmitChanges on the shared context also writes any other pending changes it
                ' tracks.
                db.UserDatas.InsertOnSubmit(u)
                db.SubmitChanges()

                Dim log2 As New Err("User Import", "after commit", Now, 1, ud.CompanyID, ud.Username)

                ' The user is reloaded by its final name so that AddToRole stamps the new row by
                ' ID. The loop stops at the first Nothing entry, so roles {'Inbound', Nothing,
                ' 'Outbound'} add only Inbound.
                Dim x As New Users(u.Username)

                For Each rol As String In roles
                    If rol Is Nothing Then
                        Exit For
                    End If
                    x.AddToRole(rol)
                Next

                Dim log3 As New Err("User Import", "before Rightfax", Now, 1, ud.CompanyID, ud.Username)
                ' The Boolean from createRFUser is not checked, so a fax server failure still lets
                ' the workflow row be written and True be returned.
                createRFUser(u, route, routeuser)
                Dim log4 As New Err("User Import", "after Rightfax", Now, 1, ud.CompanyID, ud.Username)
                sno.CompanyID = ud.CompanyID
                sno.Username = u.Username
                sno.Invite = False
                sno.Accept = True
                ' Only Inbound users can have a claimed number, so NumberBank records True just
                ' for them.
                sno.NumberBank = IIf(na Is Nothing, False, True)
                sno.RightFax = True
                sno.Confirmed = True
                sno.UserID = mu.ProviderUserKey
                db.ProvisionsWorkFlows.InsertOnSubmit(sno)
                db.SubmitChanges()


                ' The welcome email goes only to companies that request confirmation. It is
                ' skipped when ud.Username holds the OCR role.
                If ud.Company.RequestConfirmation Then
                    If ud.HasOCR Then
                    Else
                        em.buildEmail(mu.ProviderUserKey, "welcome_email", Nothing, False)
                    End If
                End If

                Try
                    ' ApprovedOutbound takes precedence: a user with both roles gets the
                    ' activation email, and a user with only Outbound gets the request email.
                    ' Email failures are ignored.
                    If roles.Contains("Outbound") And Not roles.Contains("ApprovedOutbound") Then
                        em.buildEmail(mu.ProviderUserKey, "product_request_email", Nothing, False)
                    ElseIf roles.Contains("ApprovedOutbound") Then
                        em.buildEmail(mu.ProviderUserKey, "product_activation_email", Nothing, False)
                    End If
                Catch

                End Try

                Return True
            End If

        Catch ex As Exception
            ' Logs the message with the company and the requested username, then reports failure.
            Dim er As New Err("Create User Failure", ex.Message.ToString, Now, 1, ud.CompanyID, ud.Username)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Follows createUser with these differences: UserData.Fax starts as ud.Fax and the credit
    ''' values are left unset. A non-empty ud.Username overrides every other name, and the fax user
    ''' comes from createRFUserAD. No ProvisionsWorkFlow row or email is produced. Errors are logged
    ''' without company or user. Only the success path returns a value, so both the error path and a
    ''' Nothing ud.Username return Nothing.
    ''' </summary>
    Public Function createUserAD(ByVal ud As Users, ByVal roles As String(), ByVal route As Integer)
        Dim u As New UserData
        Dim na As Number = Nothing
        Dim sno As New ProvisionsWorkFlow
        Try
            If ud.Company Is Nothing Then
                ud.Company = (From c In db.Companies Where c.ID = ud.CompanyID).First
            End If
            If ud.Username IsNot Nothing Then
                Dim mu As MembershipUser
                u.Username = GeneratePassword(6, 0)
                Dim password As String = IIf(ud.Password = "", GeneratePassword(8, 3), ud.Password)
                Try
                    If ud.Username = "" Then
                        mu = Membership.CreateUser(u.Username, password, ud.Email)
                    Else
                        mu = Membership.CreateUser(ud.Username, password, ud.Email)
                        u.Username = ud.Username
                    End If
                Catch ex As Exception
                    mu = Membership.CreateUser(u.Username, password, ud.Email)
                End Try
                mu = Membership.GetUser(u.Username)
                u.Fax = ud.Fax
                If roles.Contains("Inbound") Then
                    If ud.Fax <> "" Then
                        na = getFaxNumberFromNumberbank(mu.ProviderUserKey, ud.CompanyID, ud.CreatedBy, IIf(ud.NumberBank Is Nothing, -1, ud.NumberBank), ud.Fax)
                        If na Is Nothing Then
                            na = getFaxNumberFromNumberbank(mu.ProviderUserKey, ud.CompanyID, ud.CreatedBy, IIf(ud.NumberBank Is Nothing, -1, ud.NumberBank), Nothing)
                            If na Is Nothing Then
                                na = getFaxNumberFromNumberbank(mu.ProviderUserKey, ud.CompanyID, ud.CreatedBy, -1, Nothing)
                            End If
                        End If
                    Else
                        na = getFaxNumberFromNumberbank(mu.ProviderUserKey, ud.CompanyID, ud.CreatedBy, IIf(ud.NumberBank Is Nothing, -1, ud.NumberBank), Nothing)
                        If na Is Nothing Then
                            na = getFaxNumberFromNumberbank(mu.ProviderUserKey, ud.CompanyID, ud.CreatedBy, -1, Nothing)
                        End If
                    End If
                End If

                If na Is Nothing And roles.Contains("Inbound") Then
                    Membership.DeleteUser(mu.UserName, True)
                    Return False
                End If

                u.CompanyID = ud.CompanyID
                u.Firstname = ud.FirstName
                u.Surname = ud.Surname
                u.Userid = mu.ProviderUserKey
                u.NotificationEmail = ud.Email
                u.CreatedBy = ud.CreatedBy
                u.UpdatedBy = ud.UpdatedBy
                u.DateUpdated = Now
                u.Deleted = False
                u.CompanyTypeID = ud.CompanyTypeID
                u.SendLoginDetails = If(ud.Company.RequestConfirmation Is Nothing, False, True)


                u.Deleted = False
                u.FormatID = ud.FormatID
                u.Promotions = ud.Promotions
                u.SendLoginDetails = ud.SendLoginDetails
                u.Reference = ud.Reference

                If roles.Contains("Inbound") Then
                    u.NumberBank = na.NumberBankID
                    u.Fax = "0" & na.Fax
                    u.Username = "0" & na.Fax
                End If

                If roles.Contains("ApprovedOutbound") Then
                    u.OutboundCreatedDate = Now
                End If

                ' For example, an Inbound user given 'jsmith' keeps 'jsmith' even though the fax
                ' number was just written into u.Username.
                If ud.Username <> "" Then u.Username = ud.Username

                If mu.UserName <> u.Username Then
                    Dim ut = (From uu In db.aspnet_Users Where uu.UserId = mu.ProviderUserKey).First
                    ut.UserName = u.Username
                    ut.LoweredUserName = u.Username.ToLower
                    db.SubmitChanges()
                End If
                db.UserDatas.InsertOnSubmit(u)
                db.SubmitChanges()
                Dim x As New Users(u.Username)
                For Each rol As String In roles
                    If rol Is Nothing Then
                        Exit For
                    End If
                    x.AddToRole(rol)
                Next
                createRFUserAD(u, route)
                Return True
            End If
        Catch ex As Exception
            Dim er As New Err("Create UserAD Failure ", ex.Message.ToString, Now, 0, 0, "0")
        End Try
    End Function

    ''' <summary>
    ''' Creates the fax server user for a UserData row. The work happens only in the Catch, that is,
    ''' when opening the server or looking up the user throws. If a user with that ID already
    ''' exists, nothing is changed and the function returns False. If FaxServer itself throws, fs is
    ''' still the unopened instance created above. The Finally closes fs on every path.
    ''' </summary>
    Public Function createRFUserAD(ByVal ud As UserData, ByVal route As Integer) As Boolean
        Dim fs As RFCOMAPILib.FaxServer = New RFCOMAPILib.FaxServerClass
        Dim user As RFCOMAPILib.User
        Dim membership As MembershipUser = System.Web.Security.Membership.GetUser(ud.Userid)
        If ud.Company Is Nothing Then
            ud.Company = (From c In db.Companies Where c.ID = ud.CompanyID).First
        End If
        Try
            Try
                fs = FaxServer(ud.Company.ServerID)
                user = fs.User(ud.Username)
            Catch
                user = fs.CreateObject(RFCOMAPILib.CreateObjectType.co_User)
                user.ID = ud.Username
                user.UserName = ud.Firstname & " " & ud.Surname
                user.PersonalVoiceNumber = ud.Phone
                user.PersonalFaxNumber = ud.Fax
                Try
                    user.GeneralFaxNumber = ud.Fax
                Catch ex As Exception

                End Try

                user.EmailAddress = membership.Email
                user.Password = membership.GetPassword
                ' y holds the DID text: a fixed seven-digit value when there is no fax, otherwise
                ' the result of GetTelkomNumber. It stays empty if that call throws.
                Dim y As String = ""
                Try
                    If ud.Fax = "" Then
                        y = "9999999"
                    Else
                        y = GetTelkomNumber(CLng(ud.Fax), ud.NumberBank)
                    End If
                Catch ex As Exception

                End Try

                ' DIDNumber is first set from the same expression and then replaced by CInt(y)
                ' when y converts. The Integer form therefore wins unless y is not numeric.
                user.DIDNumber = If(ud.Fax = "", "9999999", GetTelkomNumber(CLng(ud.Fax), ud.NumberBank))
                Try
                    user.DIDNumber = CInt(y)
                Catch ex As Exception

                End Try

                ' RouteInfo is the fax number for route 14 and the email address otherwise. Routes
                ' 11 and 12 also choose a notify type and reset RouteInfo to the email.
                If (route = 14) Then
                    user.RouteInfo = ud.Fax
                Else
                    user.RouteInfo = membership.Email
                End If

                user.RouteType = route
                user.NotifyInfo = ud.NotificationEmail
                Select Case route
                    Case 11
                        user.NotifyType = RFCOMAPILib.NotifyType.nt_SMTPMailRoute
                        user.RouteInfo = membership.Email
                    Case 12
                        user.NotifyType = CType(18, RFCOMAPILib.NotifyType)
                        user.RouteInfo = membership.Email
                End Select
                user.DefaultFromName = ud.Firstname & " " & ud.Surname
                user.IsNTAuthenticationRequired = RFCOMAPILib.BoolType.[True]
                ' ApprovedOutbound users join the company group, and others join the group named
                ' with 'IN' appended. A GroupCode of 'ABC ' gives 'ABC' or 'ABCIN'.
                If HasApprovedOutbound(ud.Username) Then
                    user.MemberOfGroup = fs.Group(ud.Company.GroupCode.Trim(" ").ToString)
                Else
                    user.MemberOfGroup = fs.Group(ud.Company.GroupCode.ToString.Trim(" ") & "IN")
                End If

                ' The Format name decides the image type: any name containing 'pdf' in any case
                ' gives PDF, and every other name gives TIFF.
                If ((From f In db.Formats Where f.ID = ud.FormatID Select f.Name).First.ToString.ToLower.Contains("pdf")) Then
                    user.RouteFormat = RFCOMAPILib.UserRouteFormatType.ufPDF
                    user.WebClientImageFormat = RFCOMAPILib.UserRouteFormatType.ufPDF
                Else
                    user.RouteFormat = RFCOMAPILib.UserRouteFormatType.ufTIFF
                    user.WebClientImageFormat = RFCOMAPILib.UserRouteFormatType.ufTIFF
                End If

                user.Save()

                ' After Save, the DID text is written to the users table behind
                ' My.Settings.RightfaxCnn, followed by the SID found from Reference. A failure in
                ' the SID step is ignored.
                SqlHelper.ExecuteNonQuery(My.Settings.RightfaxCnn, CommandType.Text, "UPDATE users set UserDidNumber=@did where userid=@userid", New SqlParameter("@did", y), New SqlParameter("@userid", ud.Username))
                Try
                    Dim _sid As String = (New ADHelper).GetUserSID(ud.Reference)
                    SqlHelper.ExecuteNonQuery(My.Settings.RightfaxCnn, CommandType.Text, "UPDATE users set [SID]=@sid where userid=@userid", New SqlParameter("@sid", _sid), New SqlParameter("@userid", ud.Username))
                Catch ex As Exception

                End Try
                Return True
            End Try
        Catch ex As Exception
            Dim c As New Err("Problem setting RightFax Info For User", ex.Message, Now, 1, ud.CompanyID, ud.Username)
            Return False
        Finally
            fs.CloseServer()
        End Try
    End Function
    ''' <summary>
    ''' Builds a random string from cryptographic bytes, each reduced mod 72. Values 0-9 give
    ''' '0'-'9', 10-35 give 'A'-'Z', 36-61 give 'a'-'z', and 62-71 index the cApos list. A byte of
    ''' 200 gives 56 and so 'u', and a byte of 65 gives cApos(3), which is '4'. length must be 1 to
    ''' 128 and numberOfNonAlphanumericCharacters must be 0 to length, or ArgumentException is
    ''' thrown.
    ''' </summary>
    Public Function GeneratePassword(ByVal length As Integer, ByVal numberOfNonAlphanumericCharacters As Integer) As String
        If length < 1 OrElse length > 128 Then
            Throw New System.ArgumentException("Membership_password_length_incorrect")
        End If

        If numberOfNonAlphanumericCharacters > length OrElse numberOfNonAlphanumericCharacters < 0 Then
            Throw New ArgumentException("Membership_min_required_non_alphanumeric_characters_incorrect")
        End If

        Dim i As Integer = 0, nonAlphaIndex As Integer = 0
        Dim s(length - 1) As Byte
        Dim buf(length - 1) As Char
        Dim cApos As Char() = "1234567890".ToCharArray()

        Dim rnd As System.Security.Cryptography.RNGCryptoServiceProvider = New System.Security.Cryptography.RNGCryptoServiceProvider()
        rnd.GetBytes(s)

        For i = 0 To length - 1

            Dim num As Integer = s(i) Mod 72

            If num < 10 Then
                buf(i) = Convert.ToChar(Convert.ToUInt16(48 + num))
            ElseIf num < 36 Then
                buf(i) = Convert.ToChar(Convert.ToUInt16(65 + num - 10))
            ElseIf num < 62 Then
                buf(i) = Convert.ToChar(Convert.ToUInt16(97 + num - 36))
            Else
                buf(i) = cApos(num - 62)
                nonAlphaIndex += 1
            End If

        Next

        ' When fewer cApos characters came out than requested, System.Random picks positions and
        ' overwrites them with cApos characters, one overwrite per missing count.
        If nonAlphaIndex < numberOfNonAlphanumericCharacters Then

            Dim rand As System.Random = New System.Random()
            Dim j As Integer

            For j = 0 To numberOfNonAlphanumericCharacters - nonAlphaIndex - 1

                Dim pos As Integer
                Do
                    pos = rand.Next(0, length)
                Loop Until Char.IsLetterOrDigit(buf(pos))

                buf(pos) = cApos(rand.Next(0, cApos.Length))

            Next

        End If

        Return New String(buf)

    End Function

    ''' <summary>
    ''' Creates the fax server user for createUser. As in createRFUserAD, creation happens only when
    ''' opening the server or looking up the user throws. An existing user leaves the function
    ''' returning False, and the Finally closes fs. The local ok only records whether a format
    ''' matched and is not the return value.
    ''' </summary>
    Public Function createRFUser(ByVal ud As UserData, ByVal route As Integer, Optional ByVal routeuser As String = "") As Boolean
        Dim ok As Boolean
        Try
            Dim fs As RFCOMAPILib.FaxServer = New RFCOMAPILib.FaxServerClass
            Dim user As RFCOMAPILib.User
            Dim membership As MembershipUser = System.Web.Security.Membership.GetUser(ud.Userid)
            If ud.Company Is Nothing Then
                ud.Company = (From c In db.Companies Where c.ID = ud.CompanyID).First
            End If
            Try
                Try
                    fs = FaxServer(ud.Company.ServerID)
                    user = fs.User(ud.Username)
                Catch
                    user = fs.CreateObject(RFCOMAPILib.CreateObjectType.co_User)
                    user.ID = ud.Username
                    user.UserName = ud.Firstname & " " & ud.Surname
                    user.PersonalVoiceNumber = ud.Phone
                    user.PersonalFaxNumber = ud.Fax
                    user.EmailAddress = membership.Email
                    user.Password = membership.GetPassword
                    ' The DID is a fixed seven-digit value when there is no fax. Otherwise it is
                    ' GetTelkomNumber of the fax as a Long, which drops its leading zero, so
                    ' '0211234567' is looked up as 211234567.
                    user.DIDNumber = If(ud.Fax = "", "9999999", GetTelkomNumber(CLng(ud.Fax), ud.NumberBank))
                    Dim y As String
                    ' Route 5 routes to a file named after the membership user, with routeuser
                    ' appended when given. User '0211234567' with routeuser 'ops' gives
                    ' '0211234567.txt, ops'. Other routes use the email address.
                    If route <> 5 Then
                        user.RouteInfo = membership.Email
                    Else
                        y = If(routeuser <> "", ", " & routeuser, "")
                        user.RouteInfo = membership.UserName.ToString & ".txt" & y
                    End If

                    user.RouteType = route
                    user.GeneralFaxNumber = ud.Fax
                    user.NotifyInfo = ud.NotificationEmail
                    user.DefaultFromName = ud.Firstname & " " & ud.Surname

                    If HasApprovedOutbound(ud.Username) Then
                        user.MemberOfGroup = fs.Group(ud.Company.GroupCode.Trim(" ").ToString)
                    Else
                        user.MemberOfGroup = fs.Group(ud.Company.GroupCode.ToString.Trim(" ") & "IN")
                    End If

                    ok = False

                    If ((From f In db.Formats Where f.ID = ud.FormatID Select f.Name).First.ToString.ToLower.Contains("pdf")) Then
                        user.RouteFormat = RFCOMAPILib.UserRouteFormatType.ufPDF
                        user.WebClientImageFormat = RFCOMAPILib.UserRouteFormatType.ufPDF
                        ok = True
                    Else
                        If ((From f In db.Formats Where f.ID = ud.FormatID Select f.Name).First.ToString.ToLower.Contains("tif")) Then
                            user.RouteFormat = RFCOMAPILib.UserRouteFormatType.ufTIFF
                            user.WebClientImageFormat = RFCOMAPILib.UserRouteFormatType.ufTIFF
                            ok = True
                        End If
                    End If

                    user.Save()
                    ' When the Format name contains neither 'pdf' nor 'tif', routefmt is set to 11
                    ' directly in the database named by ConSettings.RightDatabaseName, after Save.
                    If Not ok Then
                        SqlHelper.ExecuteNonQuery(ConSettings.Ccnn, CommandType.Text, "update " & ConSettings.RightDatabaseName & "..users set routefmt=11 where userid=@userid", New SqlParameter("@userid", ud.Username))
                    End If
                    ' The DID saved on the user object is also written to UserDIDNumber, keyed by
                    ' the user ID.
                    SqlHelper.ExecuteNonQuery(ConSettings.Ccnn, CommandType.Text, "update " & ConSettings.RightDatabaseName & "..users set UserDIDNumber=" & user.DIDNumber & " where userid=@userid", New SqlParameter("@userid", user.ID))
                    Return True
                End Try
            Catch ex As Exception
                Dim c As New Err("Problem setting RightFax Info For User", ex.Message, Now, 1, ud.CompanyID, ud.Username)
                Return False
            Finally
                fs.CloseServer()
            End Try
        Catch ex As Exception
            ' The outer Catch covers failures before the inner Try, such as the Company lookup,
            ' and logs them the same way. The function then returns its default of False.
            Dim c As New Err("Problem setting RightFax Info For User", ex.Message, Now, 1, ud.CompanyID, ud.Username)
        End Try

    End Function
    ''' <summary>
    ''' Maps a fax number to its DID text using the Conversion row whose range contains it in the
    ''' given bank. The result is Code followed by the last NumberOfDigits digits, so FaxNo
    ''' 211234567 with Code 86 and NumberOfDigits 4 gives '864567'. With no matching row, or a
    ''' NumberBankID that is not numeric, the exception path returns FaxNo as text.
    ''' </summary>
    Public Function GetTelkomNumber(ByVal FaxNo As Long, ByVal NumberBankID As String) As String
        Try
            Dim conv As Conversion = (From c As Conversion In db.Conversions Where c.StartNumber <= FaxNo And c.EndNumber >= FaxNo And c.NumberBank = CInt(NumberBankID)).FirstOrDefault
            Return (conv.Code.ToString & Right(FaxNo.ToString, conv.NumberOfDigits))
        Catch ex As Exception
            Return FaxNo
        End Try
    End Function
    ''' <summary>
    ''' Allocates a free number to the user and returns it, Nothing when none is free. The given fax is
    ''' taken when it is free in the bank; a NumberBankID of -1 means any bank.
    ''' </summary>
    Public Function getFaxNumberFromNumberbank(ByVal UserKey As Object, ByVal CompanyID As Long, ByVal CreatedBy As String, ByVal NumberBankID As Integer, ByVal Fax As String) As Number
        ' Starts from numbers that have no user. In VB a Nothing Fax compares equal to '', so it
        ' skips the exact-number filter just as an empty one does.
        Dim free = From n In db.Numbers Where n.UserID Is Nothing
        If NumberBankID <> -1 Then
            free = free.Where(Function(n) n.NumberBankID = NumberBankID)
        End If
        If Fax <> "" Then
            ' One leading zero is removed before matching, because createUser stores the number
            ' with a zero added: '0211234567' matches Fax '211234567'.
            Dim number As String = If(Fax.StartsWith("0"), Fax.Substring(1), Fax)
            free = free.Where(Function(n) n.Fax = number)
        End If
        ' Ordering is by Fax text, so '211000000' comes before '3100'. FirstOrDefault gives
        ' Nothing when no number is left.
        Dim na As Number = free.OrderBy(Function(n) n.Fax).FirstOrDefault
        If na IsNot Nothing Then
            na.UserID = CType(UserKey, Guid)
            na.CompanyID = CompanyID
            na.DateAllocated = Now
            na.AllocatedBy = CreatedBy
            ' SubmitChanges commits the claim at once on the shared context, before the caller
            ' finishes provisioning.
            db.SubmitChanges()
        End If
        Return na
    End Function
    ''' <summary>
    ''' Opens a fax server connection for ServerID by trying its alternate servers in ascending
    ''' Priority, using each server's credentials. The first one that opens is returned; a failed
    ''' attempt is logged and the next one tried. If none opens, or none is configured, the returned
    ''' object is not open.
    ''' </summary>
    Public Function FaxServer(ByVal ServerID As Integer) As RFCOMAPILib.FaxServer
        Dim fs As RFCOMAPILib.FaxServer = New RFCOMAPILib.FaxServerClass
        Dim admin As DBDataContext = New DBDataContext(My.Settings.CubeCnn)
        Dim alternateservers As AlternateServer() = (From s As AlternateServer In admin.AlternateServers Where s.ServerID = ServerID And s.ServerType.IsAlternate = True).OrderBy(Function(q) q.Priority).ToArray
        For Each altserver In alternateservers
            Try
                fs.ServerName = altserver.IPAddress
                fs.Protocol = RFCOMAPILib.CommunicationProtocolType.cptRMISecureSocket
                fs.AuthorizationUserID = altserver.Server.Username
                fs.AuthorizationUserPassword = altserver.Server.Password
                fs.UseNTAuthentication = RFCOMAPILib.BoolType.[False]
                fs.OpenServer()
            Catch ex As Exception
                Dim log As New Err("Init fax server", ex.Message, Now, 2, 0, "0")
                Continue For
            End Try
            Exit For
        Next
        Return fs
    End Function



End Class
