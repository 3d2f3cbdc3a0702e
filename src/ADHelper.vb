' Wraps Active Directory work done under the impersonation account from ConSettings: finding users
' by SAM account name, reading a property or SID, setting fax numbers, disabling accounts, listing
' computers and reading group membership. Most lookups start from GetDirectoryEntry, then rebind
' each user found with the same credentials before reading or writing and committing.
' UpdateUserADAccount links the directory to the fax server and the database by calling FixGroup
' with the user's homePhone value as a group code. FixGroup gets an open connection from
' FaxServer, ensures a Company row, fax groups and a role exist, then links the user to them.
' insertserverconfig separately adds one dialing-rule row per extension server.
Imports System.DirectoryServices
Imports System.Runtime.InteropServices
Imports System.Web.Security
Imports Microsoft.ApplicationBlocks.Data

Public Class ADHelper

    Private _Action As String
    Dim xd As Xml.XmlDocument = New Xml.XmlDocument
    ''' <summary>
    ''' These credentials are read once, when the helper is built, and reused by GetDirectoryEntry
    ''' and by every user entry rebound after a search.
    ''' </summary>
    Dim adusername As String = ConSettings.ImpersonationUsername
    Dim adpassword As String = ConSettings.ImpersonationPassword
    Dim name As String = ""
    Dim path As String = ""
    Dim len As Integer = 0
    Dim level As Integer = 0
    Dim parent As String = ""
    Dim insert As String
    Dim num As Integer = 0

#Region "Declarations"

    ''' <summary>
    ''' Bit flags of the userAccountControl attribute; an account's value is the OR of the flags
    ''' that apply to it, so callers test or set single bits with And / Or.
    ''' </summary>
    Enum ADAccountOptions
        UF_TEMP_DUPLICATE_ACCOUNT = &H100
        UF_NORMAL_ACCOUNT = &H200
        UF_INTERDOMAIN_TRUST_ACCOUNT = &H800
        UF_WORKSTATION_TRUST_ACCOUNT = &H1000
        UF_SERVER_TRUST_ACCOUNT = &H2000
        UF_DONT_EXPIRE_PASSWD = &H10000
        UF_SCRIPT = &H1
        UF_ACCOUNTDISABLE = &H2
        UF_HOMEDIR_REQUIRED = &H8
        UF_LOCKOUT = &H10
        UF_PASSWD_NOTREQD = &H20
        UF_PASSWD_CANT_CHANGE = &H40
        UF_ACCOUNT_LOCKOUT = &H10
        UF_ENCRYPTED_TEXT_PASSWORD_ALLOWED = &H80
    End Enum

#End Region


#Region "Methods"

#Region "General"

    ''' <summary>
    ''' Turns a binary SID in unmanaged memory into its text form (for example S-1-5-21-...); the
    ''' result is nonzero on success. GetUserSID is the only caller.
    ''' </summary>
    <DllImport("advapi32.dll", EntryPoint:="ConvertSidToStringSid", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function ConvertSidToStringSid(bSID As IntPtr, <[In], Out, MarshalAs(UnmanagedType.LPTStr)> ByRef SIDString As String) As Integer
    End Function

    ''' <summary>
    ''' Replaces the characters that carry meaning in an LDAP filter with a backslash and two hex
    ''' digits, so input is matched literally: "a*b" becomes "a\2ab" and "x(y)" becomes "x\28y\29".
    ''' Every filter in this class built from caller text passes through here; Nothing is returned
    ''' as Nothing.
    ''' </summary>
    Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
        If value Is Nothing Then Return Nothing
        Dim sb As New System.Text.StringBuilder
        For Each ch As Char In value
            Select Case ch
                Case "\"c
                    sb.Append("\5c")
                Case "*"c
                    sb.Append("\2a")
                Case "("c
                    sb.Append("\28")
                Case ")"c
                    sb.Append("\29")
                Case ChrW(0)
                    sb.Append("\00")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Keeps only the text after the last backslash, so "DOMAIN\jsmith" gives "jsmith"; a name with
    ''' no backslash comes back whole.
    ''' </summary>
    Public Function ExtractUserName(ByVal path As String) As String
        Dim result() As String
        result = path.Split({"\"c})
        Return result(result.Length - 1)
    End Function

    ''' <summary>
    ''' A Nothing value leaves the attribute as it is. An existing attribute has its first value
    ''' overwritten; a missing one gets the value added. Nothing is saved until the caller calls
    ''' CommitChanges on the entry.
    ''' </summary>
    Public Sub SetADProperty(de As DirectoryEntry, ByVal pName As String, ByVal pValue As String)
        If pValue IsNot Nothing Then
            If de.Properties.Contains(pName) Then
                de.Properties(pName)(0) = pValue
            Else
                de.Properties(pName).Add(pValue)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The returned entry is owned by the caller, who must Close it; each search method here does
    ''' so after its loop.
    ''' </summary>
    Public Function GetDirectoryEntry() As DirectoryEntry
        Dim de As New DirectoryEntry(ConSettings.ImpersonationDomain)

        de.Username = adusername
        de.Password = adpassword
        de.AuthenticationType = AuthenticationTypes.Secure
        Return de
    End Function

    ''' <summary>
    ''' The searcher has no search root, so it searches the default domain of the running process
    ''' with the process's own credentials rather than the impersonation account. True only when one
    ''' user matches the login name (domain prefix stripped), given name and surname together;
    ''' errors are rethrown unchanged.
    ''' </summary>
    Public Function IsValidADLogin(loginName As String, givenName As String, surName As String) As Boolean
        Try
            Dim searcher As New DirectorySearcher
            searcher.Filter = String.Format("(&(SAMAccountName={0})(givenName={1})(sn={2}))", EscapeLdapFilterValue(ExtractUserName(loginName)), EscapeLdapFilterValue(givenName), EscapeLdapFilterValue(surName))
            searcher.PropertiesToLoad.Add("cn")
            searcher.PropertiesToLoad.Add("SAMAccountName")
            searcher.PropertiesToLoad.Add("givenName")
            searcher.PropertiesToLoad.Add("sn")
            Dim queryResults As SearchResult = searcher.FindOne()
            If queryResults Is Nothing Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Does nothing when no user has this login name; only the first match is changed.
    ''' </summary>
    Public Sub DisableAccount(sLogin As String)
        Dim de As DirectoryEntry
        de = GetDirectoryEntry()
        Dim dSearch As New DirectorySearcher(de)
        dSearch.Filter = "(&(objectCategory=Person)(objectClass=user)(SAMAccountName=" + EscapeLdapFilterValue(sLogin) + "))"
        dSearch.SearchScope = SearchScope.Subtree

        Dim results As SearchResult = dSearch.FindOne

        If Not results Is Nothing Then
            Dim userEntry As New DirectoryEntry(results.Path)
            userEntry.Username = adusername
            userEntry.Password = adpassword
            ' The existing flags are kept and only the disabled flag is added, so repeating the call
            ' changes nothing. For example, 512 becomes 514.
            Dim userFlags As Integer = userEntry.Properties("userAccountControl").Value 'Disable account 
            ' Or adds the disabled bit (2) and keeps the rest, so 512 becomes 514 and a second
            ' call leaves 514 as it is.
            userEntry.Properties("userAccountControl").Value = userFlags Or ADAccountOptions.UF_ACCOUNTDISABLE
            userEntry.Properties("msExchHideFromAddressLists").Value = "TRUE" 'Hide from Exchange Address Lists
            userEntry.CommitChanges()
            userEntry.Close()
        End If
        de.Close()
    End Sub

    ''' <summary>
    ''' For each user matching the login, sets the fax number and then runs FixGroup with the user's
    ''' homePhone value as the group code.
    ''' </summary>
    Public Sub UpdateUserADAccount(userLogin As String, userFax As String)
        Dim de As DirectoryEntry
        de = GetDirectoryEntry()
        Dim dSearch As New DirectorySearcher(de)
        dSearch.Filter = "(&(objectCategory=Person)(objectClass=user)(SAMAccountName=" + EscapeLdapFilterValue(userLogin) + "))"
        dSearch.SearchScope = SearchScope.Subtree

        Dim results As SearchResultCollection

        results = dSearch.FindAll

        For Each result As SearchResult In results
            If Not result Is Nothing Then
                Try
                    Dim userEntry As New DirectoryEntry(result.Path)
                    userEntry.Username = adusername
                    userEntry.Password = adpassword

                    SetADProperty(userEntry, "facsimileTelephoneNumber", userFax)
                    ' FixGroup runs before CommitChanges, so if it throws the new fax number for
                    ' this entry is not saved.
                    FixGroup(userLogin, userEntry.Properties("homePhone").Value)
                    userEntry.CommitChanges()
                    userEntry.Close()


                Catch ex As Exception
                    Throw
                End Try

            End If
        Next
        de.Close()
    End Sub

    ''' <summary>
    ''' Names come from DirectoryEntry.Name, which is the relative name, so a computer is returned
    ''' as "CN=PC01" rather than "PC01". The searcher's default subtree scope covers the whole
    ''' configured root.
    ''' </summary>
    Public Function ListAllADComputers() As Collection
        Dim m_objSearcher As DirectorySearcher

        Dim de As DirectoryEntry
        de = GetDirectoryEntry()

        Dim m_objResult As SearchResult
        Dim colComputers As New Collection

        m_objSearcher = New DirectorySearcher(de)

        m_objSearcher.Filter = "(objectClass=computer)"

        For Each m_objResult In m_objSearcher.FindAll()
            If colComputers.Contains(m_objResult.GetDirectoryEntry().Name.ToString()) = False Then
                colComputers.Add(m_objResult.GetDirectoryEntry().Name.ToString())
            End If
        Next
        Return colComputers

    End Function

    ''' <summary>
    ''' Binds with the given credentials and reads that same account's memberOf values, keeping only
    ''' the first component of each group DN.
    ''' </summary>
    Private Function GetGroups(_path As String, username As String, password As String) As Collection
        Dim groups As New Collection

        Dim de As New DirectoryEntry(_path, username, password)
        Dim search As New DirectorySearcher(de)

        search.Filter = String.Format("(sAMAccountName={0})", EscapeLdapFilterValue(username))

        search.PropertiesToLoad.Add("memberOf")
        ' Any exception here, including a Nothing result when no account matches, is swallowed and
        ' the groups gathered so far are returned.
        Try
            Dim result As SearchResult = search.FindOne()
            Dim propCount As Integer = result.Properties("memberOf").Count

            Dim dn As String
            Dim equalsIndex, commaIndex As Integer

            For propCounter As Integer = 0 To propCount - 1
                dn = result.Properties("memberOf")(propCounter)
                ' Both searches start at index 1. For "CN=Sales,OU=Groups" equalsIndex is 2 and
                ' commaIndex is 8, so Substring(3, 5) gives "Sales".
                equalsIndex = dn.IndexOf("=", 1)
                commaIndex = dn.IndexOf(",", 1)
                ' A DN with no "=" ends the method with Nothing instead of the partial list.
                If equalsIndex = -1 Then
                    Return Nothing
                End If
                If Not groups.Contains(dn.Substring(equalsIndex + 1, commaIndex - equalsIndex - 1)) Then
                    groups.Add(dn.Substring(equalsIndex + 1, commaIndex - equalsIndex - 1))
                End If

            Next
        Catch ex As Exception

        End Try


        Return groups
    End Function

#End Region

#Region "Filters"
    ''' <summary>
    ''' Tests only the disabled bit: 512 And 2 is 0, so active; 514 And 2 is 2, so inactive.
    ''' </summary>
    Public Function IsAccountActive(userAccountControl As Integer) As Boolean
        Dim userFilter As Integer = ADAccountOptions.UF_ACCOUNTDISABLE
        Dim temp As Integer = userAccountControl And userFilter
        If temp > 0 Then
            Return False
        Else
            Return True
        End If
    End Function
#End Region

    ''' <summary>
    ''' Tries the alternate servers for this ServerID in ascending Priority and stops at the first
    ''' whose OpenServer succeeds. If none exist or none open, the object is returned anyway, not
    ''' opened. The caller closes it.
    ''' </summary>
    Public Function FaxServer(ServerID As Integer) As RFCOMAPILib.FaxServer
        Dim fx As New RFCOMAPILib.FaxServer
        Dim db As New DBDataContext(My.Settings.CubeCnn)


        Dim servers = (From q In db.AlternateServers Where q.ServerID = ServerID And q.ServerType.IsAlternate = True Order By q.Priority).ToArray
        For Each srv As AlternateServer In servers
            Try
                fx.ServerName = srv.IPAddress
                fx.Protocol = RFCOMAPILib.CommunicationProtocolType.cpRPC
                fx.AuthorizationUserID = srv.Server.Username
                fx.AuthorizationUserPassword = srv.Server.Password
                fx.UseNTAuthentication = RFCOMAPILib.BoolType.FALSE_VALUE
                fx.OpenServer()
            Catch ex As Exception
                Continue For
            End Try


            ' Reached only when OpenServer did not throw, since a failure jumps to the next
            ' server.
            Exit For
        Next

        Return fx

    End Function
    ''' <summary>
    ''' Does nothing when no group under de has this cn; when several match, only the first is used.
    ''' </summary>
    Public Sub AddUserToGroup(de As DirectoryEntry, deUser As DirectoryEntry, GroupName As String)
        Dim bExists As Boolean

        Dim mySearcher As New DirectorySearcher()
        mySearcher.SearchRoot = de
        mySearcher.Filter = "(&(objectClass=group) (cn=" & EscapeLdapFilterValue(GroupName) & "))"

        Dim myResults As SearchResultCollection = mySearcher.FindAll()

        bExists = False

        If myResults.Count > 0 Then
            Dim myGroup As DirectoryEntry = New DirectoryEntry(myResults(0).Path)
            Dim members As Object = myGroup.Invoke("Members", Nothing)
            Dim member As Object
            Dim s As String


            ' Members are compared by relative name (for example "CN=John Smith") against
            ' deUser.Name; a match stops the loop and skips the Add.
            For Each member In CType(members, IEnumerable)
                Dim dirEntry As DirectoryEntry
                dirEntry = New DirectoryEntry(member)
                s = dirEntry.Name
                If s <> deUser.Name Then
                    bExists = False
                Else
                    bExists = True
                    Exit For
                End If

            Next

            If bExists = False Then
                myGroup.Invoke("Add", deUser.Path.ToString())
            End If

            myGroup.Close()
            Return
        End If

    End Sub

    ''' <summary>
    ''' Puts a user under the company and fax group named by groupcode, creating the company, two
    ''' fax groups and a role the first time the code is seen.
    ''' </summary>
    Public Sub FixGroup(ByVal username As String, ByVal groupcode As String)
        Dim err As String = ""
        Dim fx As RFCOMAPILib.FaxServer
        Try
            fx = FaxServer(1)

            Dim CompanyName As String = ""
            Try
                Dim db As New DBDataContext(My.Settings.CubeCnn)
                ' First throws when no UserData row has this username; that is caught at the inner
                ' handler and the rest of the method is skipped.
                Dim U = (From uu In db.UserDatas Where uu.Username = username).First
                Dim c = (From cc In db.Companies Where cc.GroupCode = groupcode).Count()

                ' A code ending in "IN" never creates a company, since that suffix names the
                ' inbound group paired with each company. "ACME" with no company creates company
                ' "ACME" and fax groups "ACME" and "ACMEIN". "ACMEIN" with no company skips
                ' creation, and First below then throws.
                If c = 0 And Right(groupcode, 2) <> "IN" Then
                    Dim newcmp As New Company
                    With newcmp
                        .Name = groupcode
                        CompanyName = groupcode
                        .ParentID = 1
                        .LevelID = 2
                        .IsAgent = False
                        .CompanyTypeID = 1
                        .FormatID = 1
                        .GroupCode = groupcode
                        .IsActive = True
                        .RequestConfirmation = True
                        .CreatedBy = "importuser"
                        .UpdatedBy = "importuser"
                        .DateUpdated = Now()
                        .DateCreated = Now()
                        .Deleted = 0
                        .OutboundConfirmed = True
                    End With
                    db.Companies.InsertOnSubmit(newcmp)
                    ' The company is saved before the fax groups and the role, so its row exists
                    ' even when the later steps fail, and newcmp.ID reflects the saved row when
                    ' used as the role name.
                    db.SubmitChanges()

                    ' Failures while creating either fax group are ignored, and the role is still
                    ' created.
                    Try
                        Dim grp As RFCOMAPILib.Group
                        grp = fx.CreateObject(RFCOMAPILib.CreateObjectType.otGroup)
                        grp.NotifyType = RFCOMAPILib.NotifyType.ntDeliveryConfirmation Or
                                            RFCOMAPILib.NotifyType.ntFaxReceiptConfirmation Or
                                            RFCOMAPILib.NotifyType.ntFaxSentConfirmation
                        grp.FaxAgeDeleted = "30"
                        grp.FaxAgeFailed = "30"
                        grp.FaxAgeIncomplete = "30"
                        grp.FaxAgeNew = "30"
                        grp.FaxAgeReceived = "30"
                        grp.FaxAgeSent = "30"
                        grp.ID = groupcode
                        grp.Save()

                        grp = fx.CreateObject(RFCOMAPILib.CreateObjectType.otGroup)
                        grp.NotifyType = RFCOMAPILib.NotifyType.ntDeliveryConfirmation Or
                                            RFCOMAPILib.NotifyType.ntFaxReceiptConfirmation Or
                                            RFCOMAPILib.NotifyType.ntFaxSentConfirmation
                        grp.FaxAgeDeleted = "30"
                        grp.FaxAgeFailed = "30"
                        grp.FaxAgeIncomplete = "30"
                        grp.FaxAgeNew = "30"
                        grp.FaxAgeReceived = "30"
                        grp.FaxAgeSent = "30"
                        ' The second group uses the same settings as the first and differs only in
                        ' the "IN" suffix on its ID.
                        grp.ID = groupcode & "IN"
                        grp.Save()

                    Catch ex As Exception
                    End Try


                    Roles.CreateRole(newcmp.ID)
                End If

                ' Runs whether or not a company was just created, so an existing company is reused
                ' and the user's CompanyID is repointed to it.
                Dim comp = (From cc In db.Companies Where cc.GroupCode = groupcode).First
                U.CompanyID = comp.ID
                db.SubmitChanges()

                Dim user As RFCOMAPILib.User = fx.User(username)
                ' The fax server user is assigned to the group with the plain code, not the "IN"
                ' group.
                user.MemberOfGroup = fx.Group(groupcode)
                user.Save()
            Catch ex As Exception
                err = err & CompanyName & ", "
            End Try
        Catch
            Throw
        Finally
            If fx IsNot Nothing Then fx.CloseServer()
        End Try
    End Sub

    ''' <summary>
    ''' For each extension server in Priority order, connects with that server's own connection
    ''' string and adds the link between its GUID and dialing rule ID. The If not exists guard makes
    ''' repeated calls leave one row per pair.
    ''' </summary>
    Sub insertserverconfig(ID As Integer)
        Dim db As New DBDataContext(My.Settings.CubeCnn)
        Dim servers = (From q In db.AlternateServers Where q.ServerType.IsExtension = True Order By q.Priority).ToArray
        For Each srv As AlternateServer In servers
            Dim sql As String = srv.ConnectionString
            Dim res As Integer = SqlHelper.ExecuteNonQuery(sql, CommandType.Text,
                                "If not exists(select * from DTConfigurationsDialingRules where serverGUID = '" & srv.ServerGUID.ToString & "' and DTDialingRulesID = '" & ID & "') " &
"INSERT INTO DTConfigurationsDialingRules (ServerGUID, DTDialingRulesID, Enabled, TimeAvailable, DownReason, DisabledReason) " &
"VALUES('" & srv.ServerGUID.ToString & "'," & ID & ", 1, GETDATE(), '', 0)")
        Next
    End Sub

    ''' <summary>
    ''' Returns the named property of the last matching user. It returns "" when no user matches,
    ''' and Nothing when the property is absent, since Value is Nothing then. A failure on one entry
    ''' is ignored and keeps the earlier value.
    ''' </summary>
    Public Function GetUserDetails(userLogin As String, sprop As String) As String
        Dim output As String = ""
        Dim de As DirectoryEntry
        de = GetDirectoryEntry()
        Dim dSearch As New DirectorySearcher(de)
        dSearch.Filter = "(&(objectCategory=Person)(objectClass=user)(SAMAccountName=" & EscapeLdapFilterValue(userLogin) & "))"

        Dim results As SearchResultCollection
        results = dSearch.FindAll

        For Each result As SearchResult In results
            If Not result Is Nothing Then
                Try
                    Dim userEntry As New DirectoryEntry(result.Path)
                    userEntry.Username = adusername
                    userEntry.Password = adpassword
                    output = userEntry.Properties(sprop).Value
                    userEntry.Close()

                Catch ex As Exception

                End Try

            End If
        Next
        de.Close()
        Return output
    End Function

    ''' <summary>
    ''' Returns the SID in string form for the last matching user, or "" when none matches or every
    ''' conversion fails; errors per entry are swallowed.
    ''' </summary>
    Public Function GetUserSID(ByVal userLogin As String) As String
        Dim sid As String = ""
        Dim de As DirectoryEntry
        de = GetDirectoryEntry()
        Dim dSearch As New DirectorySearcher(de)
        dSearch.Filter = "(&(objectCategory=Person)(objectClass=user)(SAMAccountName=" & EscapeLdapFilterValue(userLogin) & "))"

        Dim results As SearchResultCollection
        Dim b_sid As Byte()
        Dim s_sid As String = ""
        results = dSearch.FindAll


        For Each result As SearchResult In results
            If Not result Is Nothing Then
                Try
                    Dim userEntry As New DirectoryEntry(result.Path)
                    userEntry.Username = adusername
                    userEntry.Password = adpassword

                    b_sid = userEntry.Properties("objectSid")(0)
                    ' objectSid is a byte array, but the API takes a pointer, so the bytes are
                    ' copied into unmanaged memory that is freed straight after the call.
                    Dim pSid = System.Runtime.InteropServices.Marshal.AllocHGlobal(b_sid.Length())
                    System.Runtime.InteropServices.Marshal.Copy(b_sid, 0, pSid, b_sid.Length())
                    Dim rc As Int32 = ConvertSidToStringSid(pSid, s_sid)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(pSid)

                    userEntry.Close()

                Catch ex As Exception

                End Try

            End If
        Next
        results.Dispose()
        de.Close()

        Return s_sid.Trim()
    End Function

    ''' <summary>
    ''' Same search and fax update as UpdateUserADAccount, but with no FixGroup call. A Nothing fax
    ''' leaves the attribute unchanged, and an error is rethrown after any earlier matches were
    ''' already committed.
    ''' </summary>
    Public Sub UpdateUserFaxADAccount(userLogin As String, userFax As String)
        Dim de As DirectoryEntry
        de = GetDirectoryEntry()
        Dim dSearch As New DirectorySearcher(de)
        dSearch.Filter = "(&(objectCategory=Person)(objectClass=user)(SAMAccountName=" + EscapeLdapFilterValue(userLogin) + "))"
        dSearch.SearchScope = SearchScope.Subtree

        Dim results As SearchResultCollection

        results = dSearch.FindAll

        For Each result As SearchResult In results
            If Not result Is Nothing Then
                Try
                    Dim userEntry As New DirectoryEntry(result.Path)
                    userEntry.Username = adusername
                    userEntry.Password = adpassword

                    SetADProperty(userEntry, "facsimileTelephoneNumber", userFax)
                    userEntry.CommitChanges()
                    userEntry.Close()

                Catch ex As Exception
                    Throw
                End Try

            End If
        Next
        de.Close()
    End Sub

#End Region

End Class
