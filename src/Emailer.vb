Imports System.Text
Imports System.Net.Mail
Imports System.Data.Linq.SqlClient
Imports System.Data.SqlClient
Imports System.Web.HttpServerUtility
Public Class Emailer

    ''' <summary>
    ''' Data context shared by buildEmail, sendEmail and the tag methods; sendEmail queues mail by
    ''' inserting ScheduledEmails rows through it rather than sending over SMTP here.
    ''' </summary>
    Private db As New DBDataContext(My.Settings.CubeCnn)
    ''' <summary>
    ''' Encryptor used by the tag methods to turn user and company ids into the query-string values
    ''' placed in links; every call pairs it with encKey.
    ''' </summary>
    Dim d As New QSEncrypt

    Dim _pname As String
    ''' <summary>
    ''' Text substituted for {Product} by TagReplace and TagReplaceExternal; buildEmail overwrites
    ''' it only when given a product name, so a value set earlier carries over to later calls on the
    ''' same instance.
    ''' </summary>
    Public Property productname() As String
        Get
            Return _pname
        End Get
        Set(value As String)
            _pname = value
        End Set
    End Property

    ''' <summary>
    ''' Resolves a template for templatename, fills its tags for one user or invitation, and queues
    ''' the result; returns True once the row is stored, and False (the Boolean default) for an
    ''' unknown template name or when the Catch below handles an error.
    ''' </summary>
    Public Function buildEmail(ByVal userID As Guid, ByVal templatename As String, Optional ByVal prodname As String = Nothing, Optional systemp As Boolean = False) As Boolean
        'declare variables
        Dim emaillist() As String
        Dim body As String
        Dim template As String = ""
        Dim u As Users

        ' In Visual Basic an empty string compares equal to Nothing, so passing "" also leaves the
        ' previous productname in place.
        If prodname <> Nothing Then
            productname = prodname
        End If

        ' The name is lowercased on both sides and matched with Like; only the "deleted user",
        ' "profile updated" and "lost password" cases use this template, since every other case
        ' reloads template from company settings, so with systemp False those three render an
        ' empty body between header and footer.
        If systemp Then
            template = (From q In db.SystemEmailTemplates
                         Where q.TemplateName.ToLower Like templatename.ToLower
                         Select t = q.Template).FirstOrDefault
        End If

        ' Every case except the invitation one reads u, so the user is loaded up front; for an
        ' invitation the userID keys the Invitations table instead.
        If templatename.ToLower <> "invitation_email_body" Then
            u = New Users(userID)
        End If


        'get rest of user info

        Try
            Select Case templatename.ToLower
                Case "invitation_email_body" 'populate and return first user
                    ' First raises an exception when no invitation row has this UserID, and the
                    ' Catch below then logs it and the function returns False.
                    Dim ii As Invitation = (From q In db.Invitations
                                     Where q.UserID = userID
                                     Select q).First
                    If Not ii Is Nothing Then
                        ' The company setting whose name equals the template name holds the
                        ' template text, so adding a template means adding a matching setting per
                        ' company.
                        template = GetCompanySettingInfo(ii.companyID, templatename)
                        body = TagReplace(template, True, ii)
                        emaillist = {ii.email}
                        Return sendEmail(emaillist, GetCompanySettingInfo(ii.companyID, "From_Email_Address"), body, "Fax to Email Invitation", True)
                    Else
                        Return False
                    End If
                Case "welcome_email"
                    template = GetCompanySettingInfo(u.CompanyID, templatename)
                    body = TagReplace(template, True, , u)
                    ' The company's product_request_email_address receives a copy alongside the
                    ' user; sendEmail joins both into one recipients field.
                    emaillist = {u.Email, GetCompanySettingInfo(u.CompanyID, "product_request_email_address")}
                    Return sendEmail(emaillist, GetCompanySettingInfo(u.CompanyID, "From_Email_Address"), body, "Fax to Email Account Information", True)
                Case "product_request_email"
                    template = GetCompanySettingInfo(u.CompanyID, templatename)
                    body = TagReplace(template, True, , u)
                    emaillist = {u.Email, GetCompanySettingInfo(u.CompanyID, "product_request_email_address")}
                    Return sendEmail(emaillist, GetCompanySettingInfo(u.CompanyID, "From_Email_Address"), body, "Outbound Request", True)
                Case "product_activation_email"
                    template = GetCompanySettingInfo(u.CompanyID, templatename)
                    body = TagReplace(template, True, , u)
                    emaillist = {u.Email, GetCompanySettingInfo(u.CompanyID, "product_request_email_address")}
                    Return sendEmail(emaillist, GetCompanySettingInfo(u.CompanyID, "From_Email_Address"), body, "Outbound Activation", True)
                Case "sixty_day_notification_email"
                    template = GetCompanySettingInfo(u.CompanyID, templatename)
                    body = TagReplace(template, True, , u)
                    ' The inactivity and recycle notices go to the user alone, with no company
                    ' copy.
                    emaillist = {u.Email}
                    Return sendEmail(emaillist, GetCompanySettingInfo(u.CompanyID, "From_Email_Address"), body, "Sixty Day Inactive Notification", True)
                Case "ninety_day_notification_email"
                    template = GetCompanySettingInfo(u.CompanyID, templatename)
                    body = TagReplace(template, True, , u)
                    emaillist = {u.Email}
                    Return sendEmail(emaillist, GetCompanySettingInfo(u.CompanyID, "From_Email_Address"), body, "Ninty Day Inactive Notification", True)
                Case "deleted_notification_email"
                    template = GetCompanySettingInfo(u.CompanyID, templatename)
                    body = TagReplace(template, True, , u)
                    emaillist = {u.Email}
                    Return sendEmail(emaillist, GetCompanySettingInfo(u.CompanyID, "From_Email_Address"), body, "Recycled Notification", True)
                Case "deleted user"
                    ' template here is whatever the system-template lookup found, or "" when
                    ' systemp was False.
                    body = TagReplace(template, True, , u)
                    emaillist = {u.Email}
                    Return sendEmail(emaillist, GetCompanySettingInfo(u.CompanyID, "From_Email_Address"), body, "Fax to Email User Profile Deleted", True)
                Case "profile updated"
                    body = TagReplace(template, True, , u)
                    emaillist = {u.Email}
                    Return sendEmail(emaillist, GetCompanySettingInfo(u.CompanyID, "From_Email_Address"), body, "Fax to Email User Profile Updated", True)
                Case "lost password"
                    body = TagReplace(template, True, , u)
                    emaillist = {u.Email}
                    Return sendEmail(emaillist, GetCompanySettingInfo(u.CompanyID, "From_Email_Address"), body, "Fax to Email Password", True)
                Case "external_campaign"
                    template = GetCompanySettingInfo(u.CompanyID, templatename)
                    ' TagReplaceExternal returns the filled template without the company header
                    ' and footer that TagReplace wraps around it.
                    body = TagReplaceExternal(template, True, , u)

                    ' This local d is a second data context that hides the encryptor field of the
                    ' same name inside this case; the row is saved through it, not through db.
                    Dim d As New DBDataContext(My.Settings.CubeCnn)
                    Dim s As New ScheduledEmail
                    With s
                        ' Recipients are joined with ", " here, whereas sendEmail joins with ","
                        ' and no space.
                        .Receipients = u.Email & ", " & GetCompanySettingInfo(u.CompanyID, "product_request_email_address")
                        .BodyText = body
                        .Subject = "Fax value added services"
                        .Format = "HTML"
                        ' Scheduled for midnight at the start of today rather than the current
                        ' time used by sendEmail.
                        .DateTimeToSend = New Date(Now.Year, Now.Month, Now.Day)

                    End With

                    d.ScheduledEmails.InsertOnSubmit(s)
                    d.SubmitChanges()
                    Return True
            End Select

        Catch ex As Exception
            ' Logs the failure with the exception message; nothing is returned explicitly, so the
            ' caller gets False.
            Dim e As New Err("Failed to build an email", ex.Message, Now, 3, 0, "0")
        End Try

    End Function


    ''' <summary>
    ''' Stores one ScheduledEmail with the given subject and body, always marked "HTML" and due now,
    ''' after collapsing the address array into one comma-separated string.
    ''' </summary>
    Public Function sendEmail(ByVal toAddress() As String, ByVal fromAddress As String, ByVal body As String, ByVal subject As String, Optional ByVal isBodyHTML As Boolean = True, Optional ByVal attachement As String = "") As Boolean
        Dim recipients As String
        Dim n As Integer
        Dim s As New ScheduledEmail
        s.BodyText = body
        s.Format = "HTML"
        s.Subject = subject
        s.DateTimeToSend = Now


        ' n flags whether the first address has been written, so for {"a@x", "b@y"} the result is
        ' "a@x,b@y" with no leading comma.
        For Each to_address In toAddress
            Try
                'ready up the adress
                If n = 0 Then
                    recipients = to_address
                    n = 1
                Else
                    recipients = recipients & "," & to_address
                End If
            Catch ex As Exception

            End Try

        Next
        ' An empty address array leaves recipients as Nothing, and the row is saved with no
        ' recipients.
        s.Receipients = recipients
        Try
            db.ScheduledEmails.InsertOnSubmit(s)
            ' True means only that the row was committed to ScheduledEmails; any failure in insert
            ' or submit is logged and reported as False.
            db.SubmitChanges()
            Return True
        Catch ex As Exception
            Dim e As New Err("Failed to send an email", ex.Message, Now, 3, 0, "0")
            Return False
        End Try

    End Function
   
  
    ''' <summary>
    ''' Fills placeholders from an invitation or a user and wraps the result in the company's
    ''' Email_Header and Email_Footer settings; with neither argument the text is returned unchanged
    ''' apart from empty header and footer.
    ''' </summary>
    Function TagReplace(ByVal emailstr As String, Optional ByVal isemail As Boolean = False, Optional ByVal i As Invitation = Nothing, Optional ByVal u As Users = Nothing)
        Dim emailheader As String = String.Empty
        Dim emailfooter As String = String.Empty

        Try

            ' An invitation takes precedence, so when both i and u are given the user's fields are
            ' ignored.
            If Not i Is Nothing Then
                ' The ids go into links in encrypted form; companyID is converted to text
                ' implicitly before encryption.
                Dim Userid As String = d.Encrypt(i.UserID.ToString, encKey)
                Dim companyid As String = d.Encrypt(i.companyID, encKey)
                emailheader = GetCompanySettingInfo(i.companyID, "Email_Header")
                emailfooter = GetCompanySettingInfo(i.companyID, "Email_Footer")

                ' The anchor's href carries only the encrypted User value, while the plain-text
                ' copy shown below it also carries CompanyID.
                Dim invitationlink As String = "<a href=" & Chr(34) & "http://" & GetCompanyInfo(i.companyID, "url") & "/AcceptInvite.aspx?User=" & Userid & Chr(34) & ">Accept Invitation</a> <p>http://" & GetCompanyInfo(i.companyID, "url") & "/AcceptInvite.aspx?CompanyID=" & companyid & "&User=" & Userid & "</p>"
                ' String.Replace removes a tag outright when the replacement value is Nothing, so
                ' a missing field yields no text rather than an error.
                emailstr = emailstr.Replace("{Name}", i.FName & " " & i.Surname)
                ' Renders the expiry as a two-digit day, the month name and a four-digit year.
                emailstr = emailstr.Replace("{ExpiryDate}", i.expirydate.ToString("dd MMMMMMM yyyy"))
                emailstr = emailstr.Replace("{Email}", i.email)
                emailstr = emailstr.Replace("{Company}", i.Company.Name)
                emailstr = emailstr.Replace("{Reseller}", i.Company.Name)
                emailstr = emailstr.Replace("{Agent}", i.Company.Name)
                emailstr = emailstr.Replace("{CompanyPhone}", i.Company.Phone)
                emailstr = emailstr.Replace("{CompanyAddress}", i.Company.PhysicalAddress)
                emailstr = emailstr.Replace("{CompanyPostal}", i.Company.PostalAddress)
                emailstr = emailstr.Replace("{Url}", invitationlink)
                emailstr = emailstr.Replace("{Link}", invitationlink)
                emailstr = emailstr.Replace("{SupportEmail}", GetCompanySettingInfo(i.companyID, "Support_Email_Address"))

            ElseIf Not u Is Nothing Then


                emailheader = GetCompanySettingInfo(u.CompanyID, "Email_Header")
                emailfooter = GetCompanySettingInfo(u.CompanyID, "Email_Footer")



                ' Looks the user up again by Username to get the id and company used in the
                ' contact links; if no row matches, inf is Nothing, the next line throws, and the
                ' Catch passes that to the caller.
                Dim inf = (From q In db.UserDatas
                           Where q.Username = u.Username
                           Select q.Userid, q.CompanyID).FirstOrDefault
                Dim temp As String = d.Encrypt(inf.Userid.ToString, encKey)
                ' {Contacts} becomes an image link and {ContactsT} a text link plus its visible
                ' URL, both pointing at Contacts.aspx with the same encrypted user id.
                Dim addcontacts As String = "<a href=" & Chr(34) & "http://" & GetCompanyInfo(inf.CompanyID, "url") & "/Contacts.aspx?User=" & temp & Chr(34) & "><img alt=" & Chr(34) & "Inform Your Contacts" & Chr(34) & " src=" & Chr(34) & "http://login.fax-portal.example/UserContent/Inform%20Contacts/InformContacts.PNG" & Chr(34) & "/> </a>"
                Dim addcontactsText As String = "<a href=" & Chr(34) & "http://" & GetCompanyInfo(inf.CompanyID, "url") & "/Contacts.aspx?User=" & temp & Chr(34) & "> Inform my Contacts </a><p>http://" & GetCompanyInfo(inf.CompanyID, "url") & "/Contacts.aspx?User=" & temp & "</p>"

                emailstr = emailstr.Replace("{Name}", u.FirstName & " " & u.Surname)
                emailstr = emailstr.Replace("{Fax}", u.Fax)
                emailstr = emailstr.Replace("{Username}", u.Username)
                emailstr = emailstr.Replace("{Email}", u.Email)
                emailstr = emailstr.Replace("{Company}", u.Company.Name)
                ' {Url} and {Link} receive the bare company url here, not an anchor as in the
                ' invitation branch.
                emailstr = emailstr.Replace("{Url}", GetCompanyInfo(u.CompanyID, "url"))
                emailstr = emailstr.Replace("{Link}", GetCompanyInfo(u.CompanyID, "url"))
                emailstr = emailstr.Replace("{Reseller}", u.Company.Name)
                emailstr = emailstr.Replace("{Agent}", u.Company.Name)
                emailstr = emailstr.Replace("{CompanyPhone}", u.Company.Phone)
                emailstr = emailstr.Replace("{CompanyAddress}", u.Company.PhysicalAddress)
                emailstr = emailstr.Replace("{CompanyPostal}", u.Company.PostalAddress)
                emailstr = emailstr.Replace("{Password}", u.Password)
                emailstr = emailstr.Replace("{SupportEmail}", GetCompanySettingInfo(u.CompanyID, "Support_Email_Address"))
                emailstr = emailstr.Replace("{Product}", _pname)
                ' Now is converted to text using the current culture's date and time format.
                emailstr = emailstr.Replace("{Date}", Now)

                emailstr = emailstr.Replace("{By}", u.UpdatedBy)
                emailstr = emailstr.Replace("{Contacts}", addcontacts)
                emailstr = emailstr.Replace("{ContactsT}", addcontactsText)

                ' The list query runs only when the template asks for it.
                If emailstr.Contains("{PasswordList}") Then
                    Dim membership = db.aspnet_Memberships
                    Dim userdata = db.UserDatas

                    ' Collects every login sharing this user's email that is not deleted and whose
                    ' Fax is not "Invitation Sent", so one message can list several usernames with
                    ' their passwords.
                    Dim querylist = (From ud In membership
                                    Join um In userdata
                                    On ud.UserId Equals um.Userid
                                    Where ud.Email = u.Email And um.Deleted = False And Not um.Fax Like "Invitation Sent"
                                    Select New With {ud.Password, um.Username}).ToDataTable

                    Dim oSB As New StringBuilder
                    ' Columns are read by position: index 1 as the username and index 0 as the
                    ' password, following the Password, Username order of the projection; each
                    ' pair ends with a blank line.
                    For Each oRow As DataRow In querylist.Rows
                        oSB.Append("Username" & vbTab & vbTab & " : " & vbTab & vbTab & oRow(1) & "<br>")
                        oSB.Append("Password" & vbTab & vbTab & " : " & vbTab & vbTab & oRow(0) & "<br><br>")
                    Next
                    emailstr = emailstr.Replace("{PasswordList}", oSB.ToString)
                End If

            End If

        Catch ex As Exception
            ' Rethrows with the original stack trace, so buildEmail's Catch is where these errors
            ' are logged.
            Throw
        Finally
        End Try

        ' Header and footer are added only around the filled body, so tags inside the header or
        ' footer settings are not replaced.
        Return emailheader & emailstr & emailfooter

    End Function


    ''' <summary>
    ''' Key passed to every Encrypt call in this class.
    ''' </summary>
    Public ReadOnly Property encKey() As String
        Get
            Return "YOUR_ENCRYPTION_KEY"
        End Get
    End Property
    ''' <summary>
    ''' Fills contact-registration tags for a user, taking header, footer, {Link} and the encrypted
    ''' registration link from companyid (1 when omitted) but {SupportEmail} and the link's host
    ''' from u.CompanyID.
    ''' </summary>
    Function TagContactReplace(ByVal emailstr As String, Optional ByVal isemail As Boolean = False, Optional ByVal i As Invitation = Nothing, Optional ByVal u As Users = Nothing, Optional ByVal CName As String = "", Optional ByVal companyid As Long = 1) As Object
        ' companyid, a Long, is converted to text implicitly before encryption.
        Dim compid As String = d.Encrypt(companyid, encKey)
        ' Built before the Try, so a call with u as Nothing fails here and the exception reaches
        ' the caller instead of the empty Catch below.
        Dim contactregistrationLink As String = "<a href=" & Chr(34) & "https://" & GetCompanyInfo(u.CompanyID, "url") & "/ContactRegistration.aspx?CompanyID=" & compid & Chr(34) & ">Register</a> <p>https://" & GetCompanyInfo(u.CompanyID, "url") & "/ContactRegistration.aspx?CompanyID=" & compid & "</p>"
        Dim emailheader As String = String.Empty
        Dim emailfooter As String = String.Empty

        Try

            ' An Invitation argument leaves the text unchanged and without header or footer.
            If Not i Is Nothing Then

            ElseIf Not u Is Nothing Then


                ' Header and footer come from the companyid argument, not the user's own company.
                emailheader = GetCompanySettingInfo(companyid, "Email_Header")
                emailfooter = GetCompanySettingInfo(companyid, "Email_Footer")

                emailstr = emailstr.Replace("{Name}", u.FirstName & " " & u.Surname)
                emailstr = emailstr.Replace("{Fax}", u.Fax)
                emailstr = emailstr.Replace("{Username}", u.Username)
                emailstr = emailstr.Replace("{Email}", u.Email)

                emailstr = emailstr.Replace("{CName}", CName)
                emailstr = emailstr.Replace("{Link}", GetCompanyInfo(companyid, "url"))
                emailstr = emailstr.Replace("{SupportEmail}", GetCompanySettingInfo(u.CompanyID, "Support_Email_Address"))


                emailstr = emailstr.Replace("{Date}", Now)
                emailstr = emailstr.Replace("{ContactRegistration}", contactregistrationLink)

            End If

        Catch ex As Exception

        Finally

        End Try


        ' Any error inside the Try is swallowed, so this can return a partly replaced string with
        ' whatever header and footer had been read by then.
        Return emailheader & emailstr & emailfooter
    End Function
    ''' <summary>
    ''' Same tag set and order as TagReplace, but header and footer are never fetched and the result
    ''' is the filled text alone, as used for the external campaign.
    ''' </summary>
    Function TagReplaceExternal(ByVal emailstr As String, Optional ByVal isemail As Boolean = False, Optional ByVal i As Invitation = Nothing, Optional ByVal u As Users = Nothing)
        Dim emailheader As String = String.Empty
        Dim emailfooter As String = String.Empty

        Try

            If Not i Is Nothing Then
                Dim Userid As String = d.Encrypt(i.UserID.ToString, encKey)
                Dim companyid As String = d.Encrypt(i.companyID, encKey)


                Dim invitationlink As String = "<a href=" & Chr(34) & "http://" & GetCompanyInfo(i.companyID, "url") & "/AcceptInvite.aspx?User=" & Userid & Chr(34) & ">Accept Invitation</a> <p>http://" & GetCompanyInfo(i.companyID, "url") & "/AcceptInvite.aspx?CompanyID=" & companyid & "&User=" & Userid & "</p>"
                emailstr = emailstr.Replace("{Name}", i.FName & " " & i.Surname)
                emailstr = emailstr.Replace("{ExpiryDate}", i.expirydate.ToString("dd MMMMMMM yyyy"))
                emailstr = emailstr.Replace("{Email}", i.email)
                emailstr = emailstr.Replace("{Company}", i.Company.Name)
                emailstr = emailstr.Replace("{Reseller}", i.Company.Name)
                emailstr = emailstr.Replace("{Agent}", i.Company.Name)
                emailstr = emailstr.Replace("{CompanyPhone}", i.Company.Phone)
                emailstr = emailstr.Replace("{CompanyAddress}", i.Company.PhysicalAddress)
                emailstr = emailstr.Replace("{CompanyPostal}", i.Company.PostalAddress)
                emailstr = emailstr.Replace("{Url}", invitationlink)
                emailstr = emailstr.Replace("{Link}", invitationlink)
                emailstr = emailstr.Replace("{SupportEmail}", GetCompanySettingInfo(i.companyID, "Support_Email_Address"))

            ElseIf Not u Is Nothing Then


                ' As in TagReplace, a missing UserDatas row leaves inf as Nothing and the
                ' following line throws, which the Catch rethrows.
                Dim inf = (From q In db.UserDatas
                           Where q.Username = u.Username
                           Select q.Userid, q.CompanyID).FirstOrDefault
                Dim temp As String = d.Encrypt(inf.Userid.ToString, encKey)
                Dim addcontacts As String = "<a href=" & Chr(34) & "http://" & GetCompanyInfo(inf.CompanyID, "url") & "/Contacts.aspx?User=" & temp & Chr(34) & "><img alt=" & Chr(34) & "Inform Your Contacts" & Chr(34) & " src=" & Chr(34) & "http://login.fax-portal.example/UserContent/Inform%20Contacts/InformContacts.PNG" & Chr(34) & "/> </a>"
                Dim addcontactsText As String = "<a href=" & Chr(34) & "http://" & GetCompanyInfo(inf.CompanyID, "url") & "/Contacts.aspx?User=" & temp & Chr(34) & "> Inform my Contacts </a><p>http://" & GetCompanyInfo(inf.CompanyID, "url") & "/Contacts.aspx?User=" & temp & "</p>"

                emailstr = emailstr.Replace("{Name}", u.FirstName & " " & u.Surname)
                emailstr = emailstr.Replace("{Fax}", u.Fax)
                emailstr = emailstr.Replace("{Username}", u.Username)
                emailstr = emailstr.Replace("{Email}", u.Email)
                emailstr = emailstr.Replace("{Company}", u.Company.Name)
                emailstr = emailstr.Replace("{Url}", GetCompanyInfo(u.CompanyID, "url"))
                emailstr = emailstr.Replace("{Link}", GetCompanyInfo(u.CompanyID, "url"))
                emailstr = emailstr.Replace("{Reseller}", u.Company.Name)
                emailstr = emailstr.Replace("{Agent}", u.Company.Name)
                emailstr = emailstr.Replace("{CompanyPhone}", u.Company.Phone)
                emailstr = emailstr.Replace("{CompanyAddress}", u.Company.PhysicalAddress)
                emailstr = emailstr.Replace("{CompanyPostal}", u.Company.PostalAddress)
                emailstr = emailstr.Replace("{Password}", u.Password)
                emailstr = emailstr.Replace("{SupportEmail}", GetCompanySettingInfo(u.CompanyID, "Support_Email_Address"))
                emailstr = emailstr.Replace("{Product}", _pname)
                emailstr = emailstr.Replace("{Date}", Now)

                emailstr = emailstr.Replace("{By}", u.UpdatedBy)
                emailstr = emailstr.Replace("{Contacts}", addcontacts)
                emailstr = emailstr.Replace("{ContactsT}", addcontactsText)

                If emailstr.Contains("{PasswordList}") Then
                    Dim membership = db.aspnet_Memberships
                    Dim userdata = db.UserDatas

                    Dim querylist = (From ud In membership
                                    Join um In userdata
                                    On ud.UserId Equals um.Userid
                                    Where ud.Email = u.Email And um.Deleted = False And Not um.Fax Like "Invitation Sent"
                                    Select New With {ud.Password, um.Username}).ToDataTable

                    Dim oSB As New StringBuilder
                    For Each oRow As DataRow In querylist.Rows
                        oSB.Append("Username" & vbTab & vbTab & " : " & vbTab & vbTab & oRow(1) & "<br>")
                        oSB.Append("Password" & vbTab & vbTab & " : " & vbTab & vbTab & oRow(0) & "<br><br>")
                    Next
                    emailstr = emailstr.Replace("{PasswordList}", oSB.ToString)
                End If

            End If

        Catch ex As Exception
            Throw
        Finally
        End Try

        ' Returns only the filled template, so callers wanting the company header and footer must
        ' add them.
        Return emailstr

    End Function


End Class
