Imports System.ServiceProcess
Imports System.Text
Imports System.Data.Linq
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports Microsoft.ApplicationBlocks.Data


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class CUBEUserImport
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Holds the "User Import" email template for the import being processed; set in
    ''' CheckForImports just before TagReplace reads it.
    ''' </summary>
    Dim st As SystemEmailTemplate
    ''' <summary>
    ''' Holds the importing user, looked up by the import row's Username; TagReplace reads it, so it
    ''' must be set before TagReplace is called.
    ''' </summary>
    Dim u As UserData
    ''' <summary>
    ''' Holds the import record being closed; TagReplace reads its DateOfUpload, so it is assigned
    ''' before the email body is built.
    ''' </summary>
    Dim ui As UserImport

    ''' <summary>
    ''' Used as the source name when errors are passed to general.CaptureEvent.
    ''' </summary>
    Dim name As String = My.Settings.AppName
    ''' <summary>
    ''' Connection string for the SqlHelper username checks and the data context in
    ''' AddGeographicUserByImport; it is read from settings once, when the service object is
    ''' constructed.
    ''' </summary>
    Dim Cubecnn As String = My.Settings.CubeCnn

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The Finally makes sure the base class is disposed even if disposing the designer components
    ''' throws.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ' The main entry point for the process
    <MTAThread()> _
    <System.Diagnostics.DebuggerNonUserCode()> _
    Shared Sub Main()
        ' Only this one service is hosted in the process.
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ServicesToRun = New System.ServiceProcess.ServiceBase() {New CUBEUserImport}

        ' Run hands the services to the Service Control Manager and blocks until they stop.
        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Me.ServiceName = "Service1"
    End Sub


    ''' <summary>
    ''' The polling timer; CrankTimer creates it, each tick replaces it, and OnStop disposes it.
    ''' </summary>
    Private WithEvents tCheck As Threading.Timer

    ''' <summary>
    ''' Performs one import pass straight away, then starts the timer, so the service does not
    ''' finish starting until that first pass returns; any failure is wrapped in a timestamped Info
    ''' message instead of stopping the service.
    ''' </summary>
    Protected Overrides Sub OnStart(ByVal args() As String)
        Dim i, si As Info

        Try
            ' The connection value on ConSettings is set before CheckForImports, which refreshes
            ' the other ConSettings values.
            ConSettings.Ccnn = My.Settings.CubeCnn

            si = New Info(Now.ToString & "  started")

            CheckForImports()

            CrankTimer()

        Catch ex As Exception
            i = New Info(Now.ToString & "  onStart Sub Routine Failure " & ex.Message & ex.StackTrace)

        End Try
    End Sub
    ''' <summary>
    ''' Creates the timer only if none exists. Its first tick comes after 10 ms, and that tick
    ''' replaces it with a timer whose interval is in full minutes, so the period given here is used
    ''' only until that first tick.
    ''' </summary>
    Public Sub CrankTimer()
        Try
            If tCheck Is Nothing Then
                ' ServiceTimerInterval * 60 is taken as milliseconds here; with an interval of 5
                ' that gives a period of 300 ms, which the first tick replaces with 300000 ms.
                tCheck = New Threading.Timer(AddressOf tCheck_Tick, Nothing, 10, (ConSettings.ServiceTimerInterval * 60))
            End If

        Catch ex As Exception
            Dim i As New Info(Now & vbNewLine & "Timer Initilaization Failure " & ex.Message & ex.StackTrace)
            Dim si As New Info(Now.ToString & "  Timer Initilaization Failure " & ex.Message & ex.StackTrace)

        End Try
    End Sub


    ''' <summary>
    ''' Stopping the service disposes the timer so that no further ticks start; if the timer was
    ''' never created, the exception is caught and wrapped in an Info message.
    ''' </summary>
    Protected Overrides Sub OnStop()
        Try
            tCheck.Dispose()
        Catch ex As Exception
            Dim i As New Info(Now.ToString & "  Timer Initilaization Failure " & ex.Message & ex.StackTrace)

        End Try

    End Sub

    ''' <summary>
    ''' Each tick disposes the current timer before importing, so it cannot fire again while a pass
    ''' is running. It then builds a new timer whose due time and period are both
    ''' ServiceTimerInterval minutes.
    ''' </summary>
    Protected Sub tCheck_Tick(ByVal state As Object)
        Try
            ' Disposing first stops the period from firing a second tick while CheckForImports is
            ' still running.
            tCheck.Dispose()

            CheckForImports()

            ' Calling Dispose again on the timer that was already disposed has no further effect;
            ' the field is then replaced.
            tCheck.Dispose()
            ' Both delay and period are in milliseconds: an interval of 5 gives 5 * 60000 = 300000
            ' ms, that is, five minutes between passes.
            tCheck = New Threading.Timer(AddressOf tCheck_Tick, Nothing, (ConSettings.ServiceTimerInterval * 60000), (ConSettings.ServiceTimerInterval * 60000))


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Processes every UserImport with no DateActioned. Each import's XML is parsed into user rows.
    ''' Each user row is created through AddGeographicUserByImport, CreateADUser or
    ''' CreateNormalUser, and a one-line log entry is kept for it. The import is then stamped with
    ''' the time and its success count, and an HTML summary email for the importing user is queued.
    ''' </summary>
    Public Function CheckForImports()

        Try
        ' Refreshes the ConSettings values before any user creation reads them.
        ConSettings.GetConnectionValues()
        Dim db As New DBDataContext(My.Settings.CubeCnn)

        Dim dt As New DataTable

        ' An import counts as pending only while DateActioned is null; setting it further down is
        ' what stops the import from being processed again on later ticks.
        dt = (From q In db.UserImports Where q.DateActioned Is Nothing).ToDataTable()

            If dt.Rows.Count > 0 Then

                Dim row As DataRow

                For Each row In dt.Rows
                    ' Counts the user rows whose creation returned an empty string or a value that
                    ' converts to Long; this count is saved as SuccessfulRecords.
                    Dim Success As Integer = 0

                    Dim xstring As String = row("UsersXMLString")
                    Dim Port As Boolean

                    Try
                        ' A null or non-Boolean PortedCSV value makes the cast throw, so the
                        ' import falls back to the non-ported path.
                        Port = row("PortedCSV")
                    Catch ex As Exception
                        Port = False
                    End Try

                    Dim xmlreader As New StringReader(xstring)
                    Dim ds As New DataSet()
                    Dim sb As New StringBuilder
                    Dim xmlsettings As New XmlReaderSettings
                    ' DTDs are rejected and no resolver is set, so the stored XML cannot pull in
                    ' external entities while it is read.
                    xmlsettings.DtdProcessing = DtdProcessing.Prohibit
                    xmlsettings.XmlResolver = Nothing

                    Try
                        ' ReadXml infers tables from the XML; only the first table is used, and
                        ' each of its rows is one user to create.
                        ds.ReadXml(System.Xml.XmlReader.Create(xmlreader, xmlsettings))

                        If ds.Tables.Count > 0 Then
                            If ds.Tables(0).Rows.Count > 0 Then

                                Dim urow As DataRow
                                Dim userid As String = String.Empty
                                ' Ported imports create each user with the number from its own Fax
                                ' column; other imports create AD users, normal users or
                                ' invitations.
                                If Port = True Then

                                    For Each urow In ds.Tables(0).Rows
                                        ' Reset for each row so the log line never shows a value
                                        ' left over from the previous row.
                                        userid = String.Empty
                                        Try
                                            ' Type is passed as the number bank name, and the
                                            ' import row's Username is passed as the CreatedBy
                                            ' value.
                                            userid = AddGeographicUserByImport(urow("Reference").ToString(), urow("Name").ToString(), urow("Surname").ToString(), urow("Phone").ToString(), urow("Email").ToString(), _
                                                                               urow("Fax"), urow("Administrator"), urow("Inbound"), urow("Outbound"), urow("Password").ToString(), urow("Username").ToString(), row("CompanyID"), urow("SendLogin"), row("Username"), urow("Type"))

                                            Try
                                                If userid <> String.Empty Then
                                                    ' The creators return either a fax number or a
                                                    ' message. A message such as "Username already
                                                    ' exists" cannot convert to Long, so the cast
                                                    ' throws, and the catch skips the increment. For
                                                    ' example, the result "Failed to create user" is not
                                                    ' counted, while a result such as "211234567" is.
                                                    Dim tmpid As Long = userid
                                                End If
                                                Success = Success + 1
                                            Catch

                                            End Try

                                        Catch ex As Exception
                                            Dim i As New Info(Now & " Inner 1" & ex.Message & ex.StackTrace)
                                            ' A row that throws is logged and skipped; the loop
                                            ' carries on with the next user row.
                                            general.CaptureEvent(name, ex.Message, EventLogEntryType.Error)
                                        Finally
                                            ' The Finally adds a log line for every row, whether
                                            ' it failed or not: the HTML-encoded name, surname and
                                            ' result followed by a <br>. The result is the fax
                                            ' number, the message, or empty if the call threw.
                                            sb.Append(System.Net.WebUtility.HtmlEncode(Convert.ToString(urow("Name"))))
                                            sb.Append(" ")
                                            sb.Append(System.Net.WebUtility.HtmlEncode(Convert.ToString(urow("Surname"))))
                                            sb.Append(vbTab & vbTab)
                                            sb.Append(":")
                                            sb.Append(System.Net.WebUtility.HtmlEncode(userid))
                                            sb.Append(vbTab & vbTab)
                                            sb.Append("<br>")
                                        End Try

                                    Next


                                Else

                                    For Each urow In ds.Tables(0).Rows
                                        userid = String.Empty
                                        Try
                                            Try
                                                ' A true ADUser value chooses AD creation; if the
                                                ' column is missing or the value cannot be read as
                                                ' Boolean, the exception sends the row to the catch
                                                ' below.
                                                If urow("ADUser") Then
                                                    userid = (CreateADUser(urow("Reference").ToString(), urow("Name").ToString(), urow("Surname").ToString(), urow("Phone").ToString(), urow("Email").ToString(),
                                                                           urow("Administrator"), urow("Inbound"), urow("Outbound"), urow("Password").ToString(), urow("Username").ToString(),
                                                                           urow("SendInvitation"), row("CompanyID"), urow("NumberBank").ToString(), urow("SendLogin")))
                                                Else
                                                    userid = (CreateNormalUser(urow("Reference").ToString(), urow("Name").ToString(), urow("Surname").ToString(), urow("Phone").ToString(), urow("Email").ToString(),
                                                                           urow("Administrator"), urow("Inbound"), urow("Outbound"), urow("Password").ToString(), urow("Username").ToString(),
                                                                           urow("SendInvitation"), row("CompanyID"), urow("NumberBank").ToString(), urow("SendLogin")))
                                                End If
                                            Catch ex As Exception
                                                ' Any exception in the AD branch falls back to
                                                ' creating a normal user from the same row values.
                                                userid = (CreateNormalUser(urow("Reference").ToString(), urow("Name").ToString(), urow("Surname").ToString(), urow("Phone").ToString(), urow("Email").ToString(), _
                                                                                                                urow("Administrator"), urow("Inbound"), urow("Outbound"), urow("Password").ToString(), urow("Username").ToString(), urow("SendInvitation"), row("CompanyID"), urow("NumberBank").ToString(), urow("SendLogin")))


                                            End Try

                                            Try
                                                If userid <> String.Empty Then
                                                    ' Same counting rule as in the ported branch: only
                                                    ' an empty result or a numeric result adds to
                                                    ' Success.
                                                    Dim tmpid As Long = userid
                                                End If
                                                Success = Success + 1
                                            Catch

                                            End Try

                                        Catch ex As Exception
                                            Dim i As New Info(Now & " Inner 2 " & ex.Message & ex.StackTrace)
                                            general.CaptureEvent(name, ex.Message, EventLogEntryType.Error)
                                        Finally
                                            sb.Append(System.Net.WebUtility.HtmlEncode(Convert.ToString(urow("Name"))))
                                            sb.Append(" ")
                                            sb.Append(System.Net.WebUtility.HtmlEncode(Convert.ToString(urow("Surname"))))
                                            sb.Append(vbTab & vbTab)
                                            sb.Append(":")
                                            sb.Append(System.Net.WebUtility.HtmlEncode(userid))
                                            sb.Append(vbTab & vbTab)
                                            sb.Append("<br>")
                                        End Try

                                    Next

                                End If

                            End If
                        End If

                    Catch ex As Exception
                        ' A parse failure for an import's XML is caught here, so the import is
                        ' still stamped and emailed below, with a count of zero and an empty log.
                        Dim i As New Info(Now & " Inner " & ex.Message & ex.StackTrace)

                    End Try

                    ' The import is loaded again by ID through the data context, so the changes
                    ' below are tracked and saved by SubmitChanges.
                    ui = (From q In db.UserImports Where q.ID = CInt(row("id"))).FirstOrDefault

                    ' Stamping DateActioned removes the import from the pending query, and the
                    ' first SubmitChanges saves it before the email steps run.
                    ui.DateActioned = Now
                    ui.SuccessfulRecords = Success


                    db.SubmitChanges()

                    ' LIKE with no wildcards works as an exact name match for the template.
                    st = (From q In db.SystemEmailTemplates Where q.TemplateName Like "User Import").FirstOrDefault
                    ' The recipient is the non-deleted user whose username matches the Username
                    ' stored on the import row.
                    u = (From q In db.UserDatas Where q.Username Like row("Username").ToString And q.Deleted = False).FirstOrDefault

                    'Send IT Mail

                    Dim se As New ScheduledEmail

                    ' TagReplace reads the fields u and ui assigned just above; sb holds the
                    ' per-row log that replaces {ImportLog}.
                    se.BodyText = TagReplace(st.Template, sb.ToString)

                    se.Receipients = u.aspnet_User.aspnet_Membership.Email
                    ' The send time is set to now and Sent to False, so the email is queued as
                    ' unsent.
                    se.DateTimeToSend = DateTime.Now.ToString()
                    se.Subject = "User Import Actioned"
                    se.Format = "HTML"
                    se.FilePath = ""
                    se.Sent = False

                    db.ScheduledEmails.InsertOnSubmit(se)
                    ' The email is saved in a second submit; if anything before this throws, the
                    ' Global catch ends the pass and the remaining pending imports wait for the
                    ' next tick.
                    db.SubmitChanges()

                Next
            End If

        Catch ex As Exception
            Dim i As New Info(Now & " Global " & ex.Message & ex.StackTrace)
        End Try

    End Function

    ''' <summary>
    ''' Fills the template's {Tag} placeholders from the class fields u (importing user) and ui
    ''' (import record), then wraps the result in the company's email header and footer. If a lookup
    ''' throws, the replacements made so far are kept, and the header and footer stay empty if they
    ''' had not yet been read.
    ''' </summary>
    Public Function TagReplace(ByVal emailstr As String, ByVal ImpData As String) As String
        Dim header As String = String.Empty
        Dim footer As String = String.Empty

        Try
            header = general.GetCompanySettingInfo(u.CompanyID, "Email_Header")
            footer = general.GetCompanySettingInfo(u.CompanyID, "Email_Footer")

            emailstr = emailstr.Replace("{Name}", (u.Firstname & " " & u.Surname))
            emailstr = emailstr.Replace("{Fax}", u.Fax)
            emailstr = emailstr.Replace("{Username}", u.Username)
            emailstr = emailstr.Replace("{Email}", u.aspnet_User.aspnet_Membership.Email)
            ' Four or more M characters give the full month name, followed by a two-digit day and
            ' a four-digit year.
            emailstr = emailstr.Replace("{Date}", ui.DateOfUpload.ToString("dd MMMMMMMM yyyy"))
            emailstr = emailstr.Replace("{Company}", u.Company.Name)
            emailstr = emailstr.Replace("{Url}", general.GetCompanyInfo(u.CompanyID, "url"))
            ' {Url} and {Link} both become the company url, and {Company}, {Reseller} and {Agent}
            ' all become the company name.
            emailstr = emailstr.Replace("{Link}", general.GetCompanyInfo(u.CompanyID, "url"))
            emailstr = emailstr.Replace("{Reseller}", u.Company.Name)
            emailstr = emailstr.Replace("{Agent}", u.Company.Name)
            emailstr = emailstr.Replace("{CompanyPhone}", u.Company.Phone)
            emailstr = emailstr.Replace("{CompanyAddress}", u.Company.PhysicalAddress)
            emailstr = emailstr.Replace("{CompanyPostal}", u.Company.PostalAddress)
            emailstr = emailstr.Replace("{Password}", u.aspnet_User.aspnet_Membership.Password)
            emailstr = emailstr.Replace("{SupportEmail}", general.GetCompanySettingInfo(u.CompanyID, "Support_Email_Address"))
            emailstr = emailstr.Replace("{ImportLog}", ImpData)

        Catch ex As Exception
            Dim i As New Info(Now & " TAG Replace " & ex.Message & ex.StackTrace)

        Finally

        End Try
        Return header & emailstr & footer

    End Function

    ''' <summary>
    ''' Creates a normal user for the given company, or, when SendInvite is true, records and emails
    ''' an invitation instead. It returns the new user's fax number on success, and otherwise a
    ''' message string. CheckForImports tells these apart only by whether the result converts to
    ''' Long.
    ''' </summary>
    Private Function CreateNormalUser(ByVal Reference As String, ByVal Name As String, ByVal Surname As String, ByVal Phone As String, ByVal Email As String, ByVal Administrator As Boolean, _
                                     ByVal Inbound As Boolean, ByVal Outbound As Boolean, ByVal Password As String, ByVal Username As String, ByVal SendInvite As Boolean, ByVal CompanyID As Integer, ByVal NumberBank As String, ByVal SendLoginDetails As Boolean)
        Dim cnn As String = My.Settings.CubeCnn

        Dim db As New DBDataContext(cnn)

        Try
            ' First throws if the company ID does not exist; the outer catch then returns the
            ' exception message.
            Dim company As Company = (From q In db.Companies Where q.ID = CompanyID).First
            Dim em As New Emailer

            If Not SendInvite Then
                Dim user = New Users
                user.Reference = Reference
                user.FirstName = Name
                user.Surname = Surname
                user.Username = Username
                ' SendLoginDetails is set twice; the second assignment, from the parameter, is the
                ' value that counts.
                user.SendLoginDetails = True
                user.Phone = Phone
                user.Email = Email
                user.Password = Password
                user.SendLoginDetails = SendLoginDetails
                user.CompanyTypeID = 1
                user.Company = company

                Try
                    ' A numeric bank value of 86 or 87 (also given as "086" or "087") maps to the
                    ' bank named "086" or "087". Any other number, and any text, which makes the
                    ' Long conversion throw and go to the catch, is looked up by the original
                    ' string.
                    Dim tmpnumber As Long = NumberBank
                    Select Case tmpnumber
                        Case 86
                            user.NumberBank = (From q In db.NumberBanks Where q.Name Like ("086")).Select(Function(q) q.ID).FirstOrDefault
                        Case 87
                            user.NumberBank = (From q In db.NumberBanks Where q.Name Like ("087")).Select(Function(q) q.ID).FirstOrDefault
                        Case Else
                            Dim nb As NumberBank = (From q In db.NumberBanks Where q.Name Like NumberBank).First
                            user.NumberBank = nb.ID.ToString

                    End Select

                Catch
                    Dim nb As NumberBank = (From q In db.NumberBanks Where q.Name Like NumberBank).First
                    user.NumberBank = nb.ID.ToString
                End Try

                ' The username check runs before anything is created; LIKE treats % and _ in the
                ' username as wildcards, and a null username is sent as an empty string.
                Dim usertb As DataTable = SqlHelper.ExecuteDataset(Cubecnn, CommandType.Text, "select * from aspnet_users where username like @username", New SqlParameter("@username", If(Username, String.Empty))).Tables(0)

                If usertb.Rows.Count > 0 Then
                    Return "Username already exists"
                End If


                user.FormatID = 1
                user.CompanyID = company.ID
                user.CreatedBy = "API"
                user.UpdatedBy = "API"
                user.DateUpdated = Now
                user.DateCreated = Now
                user.IsActive = True

                ' Six slots hold at most four role names plus the company ID. For example, Inbound
                ' and Administrator give "Inbound", "Administrators", the company ID at index 2,
                ' and Nothing in slots 3 to 5.
                Dim roles(5) As String
                Dim i As Integer = 0


                If Inbound = True Then
                    roles.SetValue("Inbound", i)
                    i = i + 1

                End If
                If Outbound = True Then
                    roles.SetValue("Outbound", i)
                    i = i + 1
                    roles.SetValue("ApprovedOutbound", i)
                    i = i + 1
                End If
                If Administrator = True Then
                    roles.SetValue("Administrators", i)
                    i = i + 1
                End If

                ' The company ID is always added as the last role entry, at the first free index.
                roles.SetValue(company.ID.ToString, i)

                Dim mem As New Users
                If mem.createUser(user, roles, 12, "") Then
                    ' Success is reported by looking up the created user's fax by reference and
                    ' email; if nothing comes back, the member access throws, and the catch
                    ' returns the exception message.
                    Dim fax = (From q In db.GetFaxByRefAndEmail(Reference, Email)).FirstOrDefault
                    Return fax.Fax.ToString()
                Else
                    Return "Failed to create user"
                End If


            Else

                ' The invitation path creates no user. Its result, "Invitation sent" or "Failed to
                ' send invite", does not convert to Long, so CheckForImports does not count it in
                ' Success.
                Dim invite As New Invitation
                invite.Promotions = True
                invite.numberbankID = -1
                invite.companyID = company.ID
                invite.email = Email
                invite.dateinvited = Today
                invite.createdby = "API"
                invite.FName = Name
                invite.Surname = Surname
                invite.UserID = Guid.NewGuid
                invite.provisioned = False
                ' The expiry date is today plus ConSettings.InviteExpiryDays, so it depends on the
                ' values that GetConnectionValues has already loaded.
                invite.expirydate = Today.AddDays(ConSettings.InviteExpiryDays)
                invite.expired = False

                db.Invitations.InsertOnSubmit(invite)
                ' The invitation is saved before buildEmail is called with its UserID.
                db.SubmitChanges()


                If em.buildEmail(invite.UserID, "Invitation_Email_Body", Nothing, False) = True _
                Then
                    Return "Invitation sent"
                Else
                    Return "Failed to send invite"
                End If


            End If

        Catch ex As Exception
            Return ex.Message.ToString()
        End Try

    End Function

    ''' <summary>
    ''' Follows the same steps and returns as CreateNormalUser. The differences are that it reloads
    ''' ConSettings itself first and creates the account through createUserAD, with no fourth
    ''' argument.
    ''' </summary>
    Private Function CreateADUser(ByVal Reference As String, ByVal Name As String, ByVal Surname As String, ByVal Phone As String, ByVal Email As String, ByVal Administrator As Boolean, _
                                     ByVal Inbound As Boolean, ByVal Outbound As Boolean, ByVal Password As String, ByVal Username As String, ByVal SendInvite As Boolean, ByVal CompanyID As Integer, ByVal NumberBank As String, ByVal SendLoginDetails As Boolean)
        ConSettings.GetConnectionValues()
        ConSettings.Ccnn = My.Settings.CubeCnn
        Dim cnn As String = My.Settings.CubeCnn

        Dim db As New DBDataContext(cnn)

        Try
            Dim company As Company = (From q In db.Companies Where q.ID = CompanyID).First
            Dim em As New Emailer

            If Not SendInvite Then
                Dim user = New Users
                user.Reference = Reference
                user.FirstName = Name
                user.Surname = Surname
                user.Username = Username
                user.SendLoginDetails = True
                user.Phone = Phone
                user.Email = Email
                user.Password = Password
                user.SendLoginDetails = SendLoginDetails
                user.CompanyTypeID = 1
                user.Company = company

                Try
                    ' Bank selection matches CreateNormalUser: 86 or 87 map to the banks named
                    ' "086" or "087", and any other value is looked up by its own text.
                    Dim tmpnumber As Long = NumberBank
                    Select Case tmpnumber
                        Case 86
                            user.NumberBank = (From q In db.NumberBanks Where q.Name Like ("086")).Select(Function(q) q.ID).FirstOrDefault
                        Case 87
                            user.NumberBank = (From q In db.NumberBanks Where q.Name Like ("087")).Select(Function(q) q.ID).FirstOrDefault
                        Case Else
                            Dim nb As NumberBank = (From q In db.NumberBanks Where q.Name Like NumberBank).First
                            user.NumberBank = nb.ID.ToString

                    End Select

                Catch
                    Dim nb As NumberBank = (From q In db.NumberBanks Where q.Name Like NumberBank).First
                    user.NumberBank = nb.ID.ToString
                End Try

                ' An existing matching username stops creation before the roles are built.
                Dim usertb As DataTable = SqlHelper.ExecuteDataset(Cubecnn, CommandType.Text, "select * from aspnet_users where username like @username", New SqlParameter("@username", If(Username, String.Empty))).Tables(0)

                If usertb.Rows.Count > 0 Then
                    Return "Username already exists"
                End If


                user.FormatID = 1
                user.CompanyID = company.ID
                user.CreatedBy = "API"
                user.UpdatedBy = "API"
                user.DateUpdated = Now
                user.DateCreated = Now
                user.IsActive = True

                ' Same role layout as CreateNormalUser: the chosen roles first, then the company
                ' ID, with any unused slots left as Nothing.
                Dim roles(5) As String
                Dim i As Integer = 0


                If Inbound = True Then
                    roles.SetValue("Inbound", i)
                    i = i + 1

                End If
                If Outbound = True Then
                    roles.SetValue("Outbound", i)
                    i = i + 1
                    roles.SetValue("ApprovedOutbound", i)
                    i = i + 1
                End If
                If Administrator = True Then
                    roles.SetValue("Administrators", i)
                    i = i + 1
                End If

                roles.SetValue(company.ID.ToString, i)

                Dim mem As New Users
                ' On success, the created user's fax, looked up by reference and email, is
                ' returned as the result.
                If mem.createUserAD(user, roles, 12) Then
                    Dim fax = (From q In db.GetFaxByRefAndEmail(Reference, Email)).FirstOrDefault
                    Return fax.Fax.ToString()
                Else
                    Return "Failed to create user"
                End If


            Else

                Dim invite As New Invitation
                invite.Promotions = True
                invite.numberbankID = -1
                invite.companyID = company.ID
                invite.email = Email
                invite.dateinvited = Today
                invite.createdby = "API"
                invite.FName = Name
                invite.Surname = Surname
                invite.UserID = Guid.NewGuid
                invite.provisioned = False
                invite.expirydate = Today.AddDays(ConSettings.InviteExpiryDays)
                invite.expired = False

                db.Invitations.InsertOnSubmit(invite)
                db.SubmitChanges()


                If em.buildEmail(invite.UserID, "Invitation_Email_Body", Nothing, False) = True _
                Then
                    Return "Invitation sent"
                Else
                    Return "Failed to send invite"
                End If


            End If

        Catch ex As Exception
            Return ex.Message.ToString()
        End Try

    End Function

    ''' <summary>
    ''' Creates the user of a ported CSV row. The row's own number goes into the number bank that Type
    ''' names, so that createUser allocates it to the user.
    ''' </summary>
    Private Function AddGeographicUserByImport(ByVal Reference As String, ByVal Name As String, ByVal Surname As String, ByVal Phone As String, ByVal Email As String, ByVal Fax As String, ByVal Administrator As Boolean, _
                                     ByVal Inbound As Boolean, ByVal Outbound As Boolean, ByVal Password As String, ByVal Username As String, ByVal CompanyID As Integer, ByVal SendLoginDetails As Boolean, ByVal CreatedBy As String, ByVal NumberBank As String)
        ' All failures, including First finding no company or bank, end in the catch, which
        ' returns the exception message as the result string.
        Dim db As New DBDataContext(Cubecnn)

        Try
            Dim company As Company = (From q In db.Companies Where q.ID = CompanyID).First
            Dim bank As String = NumberBank
            ' Val reads "86" and "086" both as 86, so both become bank "086"; other values are
            ' used unchanged as the bank name.
            Select Case Val(NumberBank)
                Case 86, 87
                    bank = "0" & Val(NumberBank)
            End Select
            Dim nb As NumberBank = (From q In db.NumberBanks Where q.Name Like bank).First

            ' The username is checked after the bank lookup, so a missing bank is reported before
            ' a duplicate username.
            Dim usertb As DataTable = SqlHelper.ExecuteDataset(Cubecnn, CommandType.Text, "select * from aspnet_users where username like @username", New SqlParameter("@username", If(Username, String.Empty))).Tables(0)
            If usertb.Rows.Count > 0 Then
                Return "Username already exists"
            End If

            ' The number is stored without its leading zero. For example, "0211234567" becomes
            ' "211234567" in the Numbers table, while the user's own Fax field keeps the original
            ' "0211234567".
            Dim number As String = If(Fax.StartsWith("0"), Fax.Substring(1), Fax)
            ' The number is inserted only if it is not already present, and it is saved at once so
            ' that it exists before createUser runs.
            If Not db.Numbers.Any(Function(q) q.Fax = number) Then
                db.Numbers.InsertOnSubmit(New Number With {.NumberBankID = nb.ID, .Fax = number})
                db.SubmitChanges()
            End If

            Dim user As New Users With {.Reference = Reference, .FirstName = Name, .Surname = Surname, .Username = Username, .Phone = Phone, .Email = Email, .Fax = Fax,
                                        .Password = Password, .SendLoginDetails = SendLoginDetails, .CompanyTypeID = 1, .Company = company, .NumberBank = nb.ID.ToString, .FormatID = 1,
                                        .CreatedBy = CreatedBy, .UpdatedBy = CreatedBy, .DateUpdated = Now, .DateCreated = Now, .IsActive = True}

            ' A list replaces the fixed array used in the other creators, so it holds only the
            ' selected roles followed by the company ID.
            Dim roles As New List(Of String)
            If Inbound Then roles.Add("Inbound")
            If Outbound Then roles.AddRange({"Outbound", "ApprovedOutbound"})
            If Administrator Then roles.Add("Administrators")
            roles.Add(company.ID.ToString)

            If (New Users).createUser(user, roles.ToArray, 12, "") Then
                ' First throws if no fax is found for the reference and email, and the catch then
                ' returns the exception message.
                Return (From q In db.GetFaxByRefAndEmail(Reference, Email)).First.Fax
            Else
                Return "Failed to create user"
            End If

        Catch ex As Exception
            Return ex.Message.ToString()
        End Try

    End Function

End Class
