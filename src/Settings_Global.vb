''' <summary>
''' Maps the row of global settings that ConSettings.GetConnectionValues loads.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Settings_Global")>  _
Public Class Settings_Global
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' One shared PropertyChangingEventArgs with an empty name is raised for all of this class's
    ''' settings. A PropertyChanging handler knows that the row is about to change but not which of
    ''' its many columns.
    ''' </summary>
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    ''' <summary>
    ''' This is the identity primary key. The database assigns it on insert and copies it back
    ''' through AutoSync.OnInsert, so a newly constructed settings object holds 0 until then.
    ''' </summary>
    Private _ID As Integer
    
    ''' <summary>
    ''' Every String field here maps to an NVarChar(500) column without NOT NULL, so any of them may
    ''' load as Nothing. Code that reads a setting should check for Nothing before calling string
    ''' methods on it.
    ''' </summary>
    Private _ApplicationDBName As String
    
    Private _BaseURL As String
    
    ''' <summary>
    ''' This maps to Int NOT NULL, so it always holds a number. On a new object that has not been
    ''' loaded, it is 0 until it is set.
    ''' </summary>
    Private _DefaultCompanyID As Integer
    
    ''' <summary>
    ''' This is stored as plain text. Nothing here parses or validates it as an address.
    ''' </summary>
    Private _RightFaxServerIP As String
    
    Private _RightFaxDBNAme As String
    
    Private _InboundGroupcode As String
    
    Private _ADusername As String
    
    Private _ADDomainString As String
    
    ''' <summary>
    ''' Like the other settings, this is held in memory as a String and reported through
    ''' PropertyChanged under its own name when it changes.
    ''' </summary>
    Private _ADPass As String
    
    Private _EmailServer As String
    
    Private _EmailPassword As String
    
    Private _EmailUsername As String
    
    Private _FromEmail As String
    
    ''' <summary>
    ''' This is one string of up to 500 characters. This class neither splits it nor checks its
    ''' contents.
    ''' </summary>
    Private _BulkFaxRecipients As String
    
    Private _AccountsDeptEmail As String
    
    ''' <summary>
    ''' This maps to Int NOT NULL. No range check is made, so 0 or a negative number is accepted and
    ''' stored as given.
    ''' </summary>
    Private _TimerInterval As Integer
    
    Private _PolicyURL As String
    
    ''' <summary>
    ''' The Float NOT NULL column maps to a Double. The value is a plain number with no range or
    ''' unit check here.
    ''' </summary>
    Private _ReportFileSizeLimit As Double
    
    ''' <summary>
    ''' This maps to Int NOT NULL and has no range check in this class, so 0 and negative values
    ''' pass through unchanged.
    ''' </summary>
    Private _InvitationExpiryDays As Integer
    
    ''' <summary>
    ''' Every Boolean field maps to a Bit NOT NULL column, so it loads as True or False and never as
    ''' Nothing. It starts False on a new object.
    ''' </summary>
    Private _LimitGroupCodes As Boolean
    
    Private _DefaultRouteType As String
    
    Private _ReleaseNotesPath As String
    
    ''' <summary>
    ''' The name is kept exactly as the column mapping uses it through Storage, so renaming the
    ''' field alone would break that mapping.
    ''' </summary>
    Private _OffineExcelPath As String
    
    Private _ManualsPath As String
    
    Private _ReportFilesPath As String
    
    Private _EnableBilling As Boolean
    
    Private _Corporate As Boolean
    
    Private _EnableNumberBank As Boolean
    
    ''' <summary>
    ''' This flag is stored independently of _EnableNumberBank. Nothing in this class ties the two
    ''' together, so this one may be True while the other is False.
    ''' </summary>
    Private _EnableNumberBankSelection As Boolean
    
    Private _EnableProvisionImmediately As Boolean
    
    Private _SendEmails As Boolean
    
    Private _Callback_url As String
    
    Private _API_URL As String
    
    Private _EnableUsername As Boolean
    
    Private _SendInvitationsToAdministrator As Boolean
    
    Private _ContactSubject As String
    
    ''' <summary>
    ''' ID is the primary key and is generated by the database. Assigning to it only changes the
    ''' in-memory object and raises the usual pair of events.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set
            ' This compares the Integers by value, so reassigning the current ID raises no events.
            If ((Me._ID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ApplicationDBName", DbType:="NVarChar(500)")>  _
    Public Property ApplicationDBName() As String
        Get
            Return Me._ApplicationDBName
        End Get
        Set
            ' Shared String.Equals is ordinal and case-sensitive, and it treats Nothing as equal
            ' only to Nothing. Changing "Db" to "DB" raises both events, as does changing Nothing
            ' to "". Setting the same text again raises none.
            If (String.Equals(Me._ApplicationDBName, value) = false) Then
                Me.SendPropertyChanging
                Me._ApplicationDBName = value
                Me.SendPropertyChanged("ApplicationDBName")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BaseURL", DbType:="NVarChar(500)")>  _
    Public Property BaseURL() As String
        Get
            Return Me._BaseURL
        End Get
        Set
            If (String.Equals(Me._BaseURL, value) = false) Then
                Me.SendPropertyChanging
                Me._BaseURL = value
                Me.SendPropertyChanged("BaseURL")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DefaultCompanyID", DbType:="Int NOT NULL")>  _
    Public Property DefaultCompanyID() As Integer
        Get
            Return Me._DefaultCompanyID
        End Get
        Set
            ' This is an Integer value comparison. Setting 4 while 4 is already stored does
            ' nothing, while setting 5 raises both events and stores 5.
            If ((Me._DefaultCompanyID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._DefaultCompanyID = value
                Me.SendPropertyChanged("DefaultCompanyID")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RightFaxServerIP", DbType:="NVarChar(500)")>  _
    Public Property RightFaxServerIP() As String
        Get
            Return Me._RightFaxServerIP
        End Get
        Set
            ' No address format is enforced. Any text, including Nothing, is stored once it
            ' differs ordinally from the current value.
            If (String.Equals(Me._RightFaxServerIP, value) = false) Then
                Me.SendPropertyChanging
                Me._RightFaxServerIP = value
                Me.SendPropertyChanged("RightFaxServerIP")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RightFaxDBNAme", DbType:="NVarChar(500)")>  _
    Public Property RightFaxDBNAme() As String
        Get
            Return Me._RightFaxDBNAme
        End Get
        Set
            ' The same ordinal, case-sensitive test applies here. The property name passed on is
            ' "RightFaxDBNAme", so a handler matching on names must use that exact spelling.
            If (String.Equals(Me._RightFaxDBNAme, value) = false) Then
                Me.SendPropertyChanging
                Me._RightFaxDBNAme = value
                Me.SendPropertyChanged("RightFaxDBNAme")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_InboundGroupcode", DbType:="NVarChar(500)")>  _
    Public Property InboundGroupcode() As String
        Get
            Return Me._InboundGroupcode
        End Get
        Set
            If (String.Equals(Me._InboundGroupcode, value) = false) Then
                Me.SendPropertyChanging
                Me._InboundGroupcode = value
                Me.SendPropertyChanged("InboundGroupcode")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ADusername", DbType:="NVarChar(500)")>  _
    Public Property ADusername() As String
        Get
            Return Me._ADusername
        End Get
        Set
            ' This string check is ordinal, so a username that differs only in letter case counts
            ' as a change and is reported.
            If (String.Equals(Me._ADusername, value) = false) Then
                Me.SendPropertyChanging
                Me._ADusername = value
                Me.SendPropertyChanged("ADusername")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ADDomainString", DbType:="NVarChar(500)")>  _
    Public Property ADDomainString() As String
        Get
            Return Me._ADDomainString
        End Get
        Set
            If (String.Equals(Me._ADDomainString, value) = false) Then
                Me.SendPropertyChanging
                Me._ADDomainString = value
                Me.SendPropertyChanged("ADDomainString")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ADPass", DbType:="NVarChar(500)")>  _
    Public Property ADPass() As String
        Get
            Return Me._ADPass
        End Get
        Set
            ' This setter uses the same guard as the other text settings. An unchanged value
            ' raises no events, and a changed one raises PropertyChanging before the write and
            ' PropertyChanged after it.
            If (String.Equals(Me._ADPass, value) = false) Then
                Me.SendPropertyChanging
                Me._ADPass = value
                Me.SendPropertyChanged("ADPass")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_EmailServer", DbType:="NVarChar(500)")>  _
    Public Property EmailServer() As String
        Get
            Return Me._EmailServer
        End Get
        Set
            If (String.Equals(Me._EmailServer, value) = false) Then
                Me.SendPropertyChanging
                Me._EmailServer = value
                Me.SendPropertyChanged("EmailServer")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_EmailPassword", DbType:="NVarChar(500)")>  _
    Public Property EmailPassword() As String
        Get
            Return Me._EmailPassword
        End Get
        Set
            ' The only check here is for change. The setter accepts Nothing and does not enforce
            ' the 500-character column length.
            If (String.Equals(Me._EmailPassword, value) = false) Then
                Me.SendPropertyChanging
                Me._EmailPassword = value
                Me.SendPropertyChanged("EmailPassword")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_EmailUsername", DbType:="NVarChar(500)")>  _
    Public Property EmailUsername() As String
        Get
            Return Me._EmailUsername
        End Get
        Set
            If (String.Equals(Me._EmailUsername, value) = false) Then
                Me.SendPropertyChanging
                Me._EmailUsername = value
                Me.SendPropertyChanged("EmailUsername")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_FromEmail", DbType:="NVarChar(500)")>  _
    Public Property FromEmail() As String
        Get
            Return Me._FromEmail
        End Get
        Set
            If (String.Equals(Me._FromEmail, value) = false) Then
                Me.SendPropertyChanging
                Me._FromEmail = value
                Me.SendPropertyChanged("FromEmail")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BulkFaxRecipients", DbType:="NVarChar(500)")>  _
    Public Property BulkFaxRecipients() As String
        Get
            Return Me._BulkFaxRecipients
        End Get
        Set
            ' The whole recipient string is compared as one value, so reordering its contents
            ' still counts as a change.
            If (String.Equals(Me._BulkFaxRecipients, value) = false) Then
                Me.SendPropertyChanging
                Me._BulkFaxRecipients = value
                Me.SendPropertyChanged("BulkFaxRecipients")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AccountsDeptEmail", DbType:="NVarChar(500)")>  _
    Public Property AccountsDeptEmail() As String
        Get
            Return Me._AccountsDeptEmail
        End Get
        Set
            If (String.Equals(Me._AccountsDeptEmail, value) = false) Then
                Me.SendPropertyChanging
                Me._AccountsDeptEmail = value
                Me.SendPropertyChanged("AccountsDeptEmail")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_TimerInterval", DbType:="Int NOT NULL")>  _
    Public Property TimerInterval() As Integer
        Get
            Return Me._TimerInterval
        End Get
        Set
            ' Only a different Integer triggers the events. Because there is no validation, any
            ' Integer is accepted, including 0.
            If ((Me._TimerInterval = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._TimerInterval = value
                Me.SendPropertyChanged("TimerInterval")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PolicyURL", DbType:="NVarChar(500)")>  _
    Public Property PolicyURL() As String
        Get
            Return Me._PolicyURL
        End Get
        Set
            If (String.Equals(Me._PolicyURL, value) = false) Then
                Me.SendPropertyChanging
                Me._PolicyURL = value
                Me.SendPropertyChanged("PolicyURL")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ReportFileSizeLimit", DbType:="Float NOT NULL")>  _
    Public Property ReportFileSizeLimit() As Double
        Get
            Return Me._ReportFileSizeLimit
        End Get
        Set
            ' Double equality is used here. Setting 5.0 while 5.0 is stored raises nothing, while
            ' setting 5.5 raises both events. NaN is never equal to itself, so assigning NaN when
            ' NaN is already stored still raises both events.
            If ((Me._ReportFileSizeLimit = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ReportFileSizeLimit = value
                Me.SendPropertyChanged("ReportFileSizeLimit")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_InvitationExpiryDays", DbType:="Int NOT NULL")>  _
    Public Property InvitationExpiryDays() As Integer
        Get
            Return Me._InvitationExpiryDays
        End Get
        Set
            ' This compares Integers by value. Going from 7 to 14 raises both events and stores
            ' 14.
            If ((Me._InvitationExpiryDays = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._InvitationExpiryDays = value
                Me.SendPropertyChanged("InvitationExpiryDays")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LimitGroupCodes", DbType:="Bit NOT NULL")>  _
    Public Property LimitGroupCodes() As Boolean
        Get
            Return Me._LimitGroupCodes
        End Get
        Set
            ' This is the Boolean change test shared by all flags in this class. Only a real flip
            ' raises events.
            If ((Me._LimitGroupCodes = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._LimitGroupCodes = value
                Me.SendPropertyChanged("LimitGroupCodes")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DefaultRouteType", DbType:="NVarChar(500)")>  _
    Public Property DefaultRouteType() As String
        Get
            Return Me._DefaultRouteType
        End Get
        Set
            ' The value is stored as free text. Nothing here checks it against a fixed list of
            ' route types.
            If (String.Equals(Me._DefaultRouteType, value) = false) Then
                Me.SendPropertyChanging
                Me._DefaultRouteType = value
                Me.SendPropertyChanged("DefaultRouteType")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ReleaseNotesPath", DbType:="NVarChar(500)")>  _
    Public Property ReleaseNotesPath() As String
        Get
            Return Me._ReleaseNotesPath
        End Get
        Set
            If (String.Equals(Me._ReleaseNotesPath, value) = false) Then
                Me.SendPropertyChanging
                Me._ReleaseNotesPath = value
                Me.SendPropertyChanged("ReleaseNotesPath")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_OffineExcelPath", DbType:="NVarChar(500)")>  _
    Public Property OffineExcelPath() As String
        Get
            Return Me._OffineExcelPath
        End Get
        Set
            ' The property name announced is "OffineExcelPath", spelled exactly as the member is,
            ' so handlers comparing names must match it.
            If (String.Equals(Me._OffineExcelPath, value) = false) Then
                Me.SendPropertyChanging
                Me._OffineExcelPath = value
                Me.SendPropertyChanged("OffineExcelPath")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ManualsPath", DbType:="NVarChar(500)")>  _
    Public Property ManualsPath() As String
        Get
            Return Me._ManualsPath
        End Get
        Set
            If (String.Equals(Me._ManualsPath, value) = false) Then
                Me.SendPropertyChanging
                Me._ManualsPath = value
                Me.SendPropertyChanged("ManualsPath")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ReportFilesPath", DbType:="NVarChar(500)")>  _
    Public Property ReportFilesPath() As String
        Get
            Return Me._ReportFilesPath
        End Get
        Set
            ' Paths are stored as given. Nothing here checks that they exist or are well formed.
            If (String.Equals(Me._ReportFilesPath, value) = false) Then
                Me.SendPropertyChanging
                Me._ReportFilesPath = value
                Me.SendPropertyChanged("ReportFilesPath")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_EnableBilling", DbType:="Bit NOT NULL")>  _
    Public Property EnableBilling() As Boolean
        Get
            Return Me._EnableBilling
        End Get
        Set
            ' Setting the same flag value again is ignored, so repeated assignments during a form
            ' save do not report the row as edited.
            If ((Me._EnableBilling = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._EnableBilling = value
                Me.SendPropertyChanged("EnableBilling")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Corporate", DbType:="Bit NOT NULL")>  _
    Public Property Corporate() As Boolean
        Get
            Return Me._Corporate
        End Get
        Set
            If ((Me._Corporate = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._Corporate = value
                Me.SendPropertyChanged("Corporate")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_EnableNumberBank", DbType:="Bit NOT NULL")>  _
    Public Property EnableNumberBank() As Boolean
        Get
            Return Me._EnableNumberBank
        End Get
        Set
            ' This setter and the EnableNumberBankSelection setter each compare only their own
            ' field. Changing one never touches the other.
            If ((Me._EnableNumberBank = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._EnableNumberBank = value
                Me.SendPropertyChanged("EnableNumberBank")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_EnableNumberBankSelection", DbType:="Bit NOT NULL")>  _
    Public Property EnableNumberBankSelection() As Boolean
        Get
            Return Me._EnableNumberBankSelection
        End Get
        Set
            If ((Me._EnableNumberBankSelection = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._EnableNumberBankSelection = value
                Me.SendPropertyChanged("EnableNumberBankSelection")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_EnableProvisionImmediately", DbType:="Bit NOT NULL")>  _
    Public Property EnableProvisionImmediately() As Boolean
        Get
            Return Me._EnableProvisionImmediately
        End Get
        Set
            If ((Me._EnableProvisionImmediately = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._EnableProvisionImmediately = value
                Me.SendPropertyChanged("EnableProvisionImmediately")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SendEmails", DbType:="Bit NOT NULL")>  _
    Public Property SendEmails() As Boolean
        Get
            Return Me._SendEmails
        End Get
        Set
            ' This follows the same flip-only rule as the other flags, so assigning False to a row
            ' that already holds False raises no events.
            If ((Me._SendEmails = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._SendEmails = value
                Me.SendPropertyChanged("SendEmails")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Callback_url", DbType:="NVarChar(500)")>  _
    Public Property Callback_url() As String
        Get
            Return Me._Callback_url
        End Get
        Set
            ' The URL is compared as plain ordinal text with no normalization, so a trailing slash
            ' or a case difference counts as a different value.
            If (String.Equals(Me._Callback_url, value) = false) Then
                Me.SendPropertyChanging
                Me._Callback_url = value
                Me.SendPropertyChanged("Callback_url")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_API_URL", DbType:="NVarChar(500)")>  _
    Public Property API_URL() As String
        Get
            Return Me._API_URL
        End Get
        Set
            If (String.Equals(Me._API_URL, value) = false) Then
                Me.SendPropertyChanging
                Me._API_URL = value
                Me.SendPropertyChanged("API_URL")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_EnableUsername", DbType:="Bit NOT NULL")>  _
    Public Property EnableUsername() As Boolean
        Get
            Return Me._EnableUsername
        End Get
        Set
            ' Like every flag here, this raises PropertyChanging with the shared empty-named args,
            ' and then PropertyChanged with "EnableUsername".
            If ((Me._EnableUsername = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._EnableUsername = value
                Me.SendPropertyChanged("EnableUsername")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SendInvitationsToAdministrator", DbType:="Bit NOT NULL")>  _
    Public Property SendInvitationsToAdministrator() As Boolean
        Get
            Return Me._SendInvitationsToAdministrator
        End Get
        Set
            If ((Me._SendInvitationsToAdministrator = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._SendInvitationsToAdministrator = value
                Me.SendPropertyChanged("SendInvitationsToAdministrator")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ContactSubject", DbType:="NVarChar(500)")>  _
    Public Property ContactSubject() As String
        Get
            Return Me._ContactSubject
        End Get
        Set
            ' This is the last column of the row and uses the same ordinal string guard. Nothing
            ' and "" count as different values.
            If (String.Equals(Me._ContactSubject, value) = false) Then
                Me.SendPropertyChanging
                Me._ContactSubject = value
                Me.SendPropertyChanged("ContactSubject")
            End If
        End Set
    End Property

    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' Every setter above calls this first, so handlers run while all columns still hold their old
    ''' values.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub
    
    ''' <summary>
    ''' This is called after the field is written, with the property's own name. New event args are
    ''' allocated only when a handler is attached.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
