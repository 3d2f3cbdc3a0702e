' Holds the application's configuration in shared fields that any code can read without an
' instance. GetConnectionValues must run first: it takes the Cube connection string from
' My.Settings, reads the first Settings_Global row through a DBDataContext, and copies that row's
' columns into the fields. Until that call succeeds, the fields hold Nothing, zero or False.
Imports System.Diagnostics
Public Class ConSettings

    ''' <summary>
    ''' GetConnectionValues does not assign these six fields, so they keep whatever value other code
    ''' stores in them.
    ''' </summary>
    Public Shared Ip As String
    Public Shared CubeDB As String
    Public Shared RightfaxDB As String
    Public Shared Username As String
    Public Shared Password As String
    Public Shared RFcnn As String
    Public Shared Ccnn As String

    Public Shared ApplicationDBName As String
    Public Shared BaseUrl As String
    Public Shared DefaultId As Integer
    Public Shared RightFaxServerIP As String
    Public Shared RightDatabaseName As String
    Public Shared InboundGroupcode As String

    Public Shared ImpersonationUsername As String
    Public Shared ImpersonationDomain As String
    Public Shared ImpersonationPassword As String

    Public Shared MailServer As String
    Public Shared MailPassword As String
    Public Shared MailUsername As String

    Public Shared FromEmail As String
    Public Shared BulkFaxRecipients As String
    Public Shared AccountsDeptEmail As String
    Public Shared ServiceTimerInterval As Integer
    Public Shared PolicyURL As String

    ''' <summary>
    ''' Only ReportSizeLimit is loaded, taking the row's ReportFileSizeLimit column;
    ''' GetConnectionValues leaves ReportFileSizeLimit alone.
    ''' </summary>
    Public Shared ReportSizeLimit As Double
    Public Shared ReportFileSizeLimit As Double

    Public Shared LimitGroupcodes As Boolean
    Public Shared InviteExpiryDays As Integer

    Public Shared DefaultRouteType As String
    Public Shared ReleaseNotesPath As String
    Public Shared OffineExcelPath As String
    Public Shared ManualsPath As String
    Public Shared ReportFilesPath As String
    ''' <summary>
    ''' These switches are declared as String and copied unchanged from the row, so callers must
    ''' interpret the stored text themselves.
    ''' </summary>
    Public Shared EnableBilling, Corporate, EnableNumberBank, EnableNumberBankSelection, EnableProvisionImmediately, SendEmails As String
    Public Shared callbackurl As String
    Public Shared API_URL As String
    Public Shared EnableUsername As String
    Public Shared SendInvitationsToAdministrator As String
    Public Shared WindowsAuthentication As String
    Public Shared ContactSubject As String

    ''' <summary>
    ''' Calling it again reloads every assigned field from the current first row, so it can refresh
    ''' settings after the table changes.
    ''' </summary>
    Public Shared Sub GetConnectionValues()

        ' Ccnn is set and the context is built outside the Try, so Ccnn keeps its value even if
        ' the query fails, and an error at this point reaches the caller instead of the event log.
        Ccnn = My.Settings.CubeCnn
        Dim db As New DBDataContext(Ccnn)

        Dim Global_settings As Settings_Global

        Try

            ' First throws if Settings_Globals is empty, and extra rows are ignored. Fields
            ' assigned before a failure keep their new values, while later fields keep their
            ' previous ones.
            Global_settings = db.Settings_Globals.First()

            ApplicationDBName = Global_settings.ApplicationDBName
            BaseUrl = Global_settings.BaseURL
            DefaultId = Global_settings.DefaultCompanyID
            RightFaxServerIP = Global_settings.RightFaxServerIP
            RightDatabaseName = Global_settings.RightFaxDBNAme
            InboundGroupcode = Global_settings.InboundGroupcode

            ImpersonationUsername = Global_settings.ADusername
            ImpersonationDomain = Global_settings.ADDomainString
            ImpersonationPassword = Global_settings.ADPass


            MailServer = Global_settings.EmailServer
            MailPassword = Global_settings.EmailPassword
            MailUsername = Global_settings.EmailUsername
            FromEmail = Global_settings.FromEmail
            BulkFaxRecipients = Global_settings.BulkFaxRecipients
            AccountsDeptEmail = Global_settings.AccountsDeptEmail
            ServiceTimerInterval = Global_settings.TimerInterval
            PolicyURL = Global_settings.PolicyURL
            ReportSizeLimit = Global_settings.ReportFileSizeLimit
            InviteExpiryDays = Global_settings.InvitationExpiryDays
            LimitGroupcodes = Global_settings.LimitGroupCodes
            DefaultRouteType = Global_settings.DefaultRouteType
            ReleaseNotesPath = Global_settings.ReleaseNotesPath
            OffineExcelPath = Global_settings.OffineExcelPath
            ManualsPath = Global_settings.ManualsPath
            ReportFilesPath = Global_settings.ReportFilesPath
            EnableBilling = Global_settings.EnableBilling
            Corporate = Global_settings.Corporate
            EnableNumberBank = Global_settings.EnableNumberBank
            EnableNumberBankSelection = Global_settings.EnableNumberBankSelection
            EnableProvisionImmediately = Global_settings.EnableProvisionImmediately
            SendEmails = Global_settings.SendEmails
            callbackurl = Global_settings.Callback_url
            API_URL = Global_settings.API_URL
            EnableUsername = Global_settings.EnableUsername
            SendInvitationsToAdministrator = Global_settings.SendInvitationsToAdministrator
            ContactSubject = Global_settings.ContactSubject


        Catch ex As Exception
            ' Errors are only logged, not rethrown, so callers cannot tell whether loading
            ' succeeded. Any failure of WriteEntry itself escapes the method.
            EventLog.WriteEntry("Prirenex Service", "Global Settings Error: " & ex.Message.ToString, EventLogEntryType.Error)
        End Try


    End Sub


End Class
