<System.Data.Linq.Mapping.Table(Name:="")> _
Partial Public Class Users

    ''' <summary>
    ''' FirstName is stored in the field _Name. The Storage argument makes LINQ to SQL read and
    ''' write that field directly, so values loaded or saved through a DataContext skip this setter.
    ''' CanBeNull:=False marks the column as not accepting Nothing. The constructors in Users.vb
    ''' fill it from UserData.Firstname.
    ''' </summary>
    <System.Data.Linq.Mapping.Column(Storage:="_Name", CanBeNull:=False)> _
    Public Property FirstName() As String
        Get
            Return Me._Name
        End Get
        Set(ByVal value As String)
            ' This uses the shared String.Equals overload, so either side may be Nothing without
            ' throwing. The field is written only when the value actually changes, and every
            ' mapped setter in this class repeats that pattern.
            If (String.Equals(Me._Name, value) = False) Then
                Me._Name = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The constructors copy Phone from UserData.Phone. createRFUser and createRFUserAD pass the
    ''' UserData copy to the fax server as the personal voice number.
    ''' </summary>
    <System.Data.Linq.Mapping.Column(Storage:="_Phone", CanBeNull:=False)> _
    Public Property Phone() As String
        Get
            Return Me._Phone
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Phone, value) = False) Then
                Me._Phone = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Email comes from the membership user rather than from UserData. createUser passes it to
    ''' Membership.CreateUser and also stores it as the new row's NotificationEmail.
    ''' </summary>
    <System.Data.Linq.Mapping.Column(Storage:="_Email", CanBeNull:=False)> _
    Public Property Email() As String
        Get
            Return Me._Email
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Email, value) = False) Then
                Me._Email = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' createUser hands a non-empty Fax to getFaxNumberFromNumberbank as the exact number wanted
    ''' for an Inbound user. Loaded instances copy it from UserData, where an Inbound user's fax is
    ''' a leading zero plus the claimed number.
    ''' </summary>
    <System.Data.Linq.Mapping.Column(Storage:="_Fax", CanBeNull:=False)> _
    Public Property Fax() As String
        Get
            Return Me._Fax
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Fax, value) = False) Then
                Me._Fax = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Deleted is a plain Boolean column without CanBeNull, so an unset value reads as False.
    ''' createUser writes False to every new UserData row it inserts.
    ''' </summary>
    <System.Data.Linq.Mapping.Column(Storage:="_Deleted")> _
    Public Property Deleted() As Boolean
        Get
            Return Me._Deleted
        End Get
        Set(ByVal value As Boolean)
            If ((Me._Deleted = value) = False) Then
                Me._Deleted = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The auto-implemented properties from here on carry no Column attribute, so LINQ to SQL
    ''' mapping ignores them. suspended and the three Credit_ values are filled only by the Login
    ''' constructor and otherwise stay Nothing.
    ''' </summary>
    Public Property suspended() As Nullable(Of Boolean)

    Public Property login_popup() As Nullable(Of Boolean)
    Public Property Credit_Balance() As Nullable(Of Double)

    Public Property Credit_Limit() As Nullable(Of Double)
    Public Property ExternalId() As String

    Public Property Credit_Level() As Nullable(Of Integer)
    Private Property External_ID() As String

    ''' <summary>
    ''' Username is the membership login name. createUser may replace it with a generated name or,
    ''' for Inbound users, with the fax number, so the account's final name can differ from the one
    ''' supplied here.
    ''' </summary>
    <System.Data.Linq.Mapping.Column(Storage:="_Username", CanBeNull:=False)> _
    Public Property Username() As String
        Get
            Return Me._Username
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Username, value) = False) Then
                Me._Username = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Login and Email constructors fill Password from the Password column of
    ''' aspnet_membership. The Guid constructor uses MembershipUser.GetPassword instead. createUser
    ''' generates a password when this is empty.
    ''' </summary>
    <System.Data.Linq.Mapping.Column(Storage:="_Password", CanBeNull:=False)> _
    Public Property Password() As String
        Get
            Return Me._Password
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Password, value) = False) Then
                Me._Password = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Each loading constructor sets IsActive from MembershipUser.IsApproved.
    ''' </summary>
    <System.Data.Linq.Mapping.Column(Storage:="_IsActive")> _
    Public Property IsActive() As Boolean
        Get
            Return Me._IsActive
        End Get
        Set(ByVal value As Boolean)
            If ((Me._IsActive = value) = False) Then
                Me._IsActive = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' ID is the membership ProviderUserKey as a Guid. It stays Guid.Empty when a constructor stops
    ''' before assigning it. AddToRole(Role) uses it to choose the UserData row it stamps.
    ''' </summary>
    <System.Data.Linq.Mapping.Column(Storage:="_ID")> _
    Public Property ID() As System.Guid
        Get
            Return Me._ID
        End Get
        Set(ByVal value As System.Guid)
            If ((Me._ID = value) = False) Then
                Me._ID = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' CompanyID is a Long. The Company property in Users.vb sets it from the assigned entity, and
    ''' createUser looks up the Company by this value when none is attached.
    ''' </summary>
    <System.Data.Linq.Mapping.Column(Storage:="_CompanyID")> _
    Public Property CompanyID() As Long
        Get
            Return Me._CompanyID
        End Get
        Set(ByVal value As Long)
            If ((Me._CompanyID = value) = False) Then
                Me._CompanyID = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Format property sets FormatID from its entity. createUser copies the value to UserData,
    ''' where createRFUser reads the matching Format name to choose PDF or TIFF.
    ''' </summary>
    <System.Data.Linq.Mapping.Column(Storage:="_FormatID")> _
    Public Property FormatID() As Integer
        Get
            Return Me._FormatID
        End Get
        Set(ByVal value As Integer)
            If ((Me._FormatID = value) = False) Then
                Me._FormatID = value
            End If
        End Set
    End Property

    <System.Data.Linq.Mapping.Column(Storage:="_Surname", CanBeNull:=False)> _
    Public Property Surname() As String
        Get
            Return Me._Surname
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Surname, value) = False) Then
                Me._Surname = value
            End If
        End Set
    End Property

    <System.Data.Linq.Mapping.Column(Storage:="_CreatedBy", CanBeNull:=False)> _
    Public Property CreatedBy() As String
        Get
            Return Me._CreatedBy
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._CreatedBy, value) = False) Then
                Me._CreatedBy = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' DateCreated is text. The constructors write _DateCreated directly from
    ''' MembershipUser.CreationDate, a DateTime, so the stored string follows the current culture's
    ''' date format.
    ''' </summary>
    <System.Data.Linq.Mapping.Column(Storage:="_DateCreated", CanBeNull:=False)> _
    Public Property DateCreated() As String
        Get
            Return Me._DateCreated
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._DateCreated, value) = False) Then
                Me._DateCreated = value
            End If
        End Set
    End Property

    <System.Data.Linq.Mapping.Column(Storage:="_UpdatedBy", CanBeNull:=False)> _
    Public Property UpdatedBy() As String
        Get
            Return Me._UpdatedBy
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._UpdatedBy, value) = False) Then
                Me._UpdatedBy = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' DateUpdated is also text, copied unchanged from UserData.DateUpdated.
    ''' </summary>
    <System.Data.Linq.Mapping.Column(Storage:="_DateUpdated", CanBeNull:=False)> _
    Public Property DateUpdated() As String
        Get
            Return Me._DateUpdated
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._DateUpdated, value) = False) Then
                Me._DateUpdated = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' createRFUserAD passes the UserData copy of Reference to ADHelper.GetUserSID to find the SID
    ''' it writes to the users table reached through My.Settings.RightfaxCnn.
    ''' </summary>
    <System.Data.Linq.Mapping.Column(Storage:="_Reference", CanBeNull:=False)> _
    Public Property Reference() As String
        Get
            Return Me._Reference
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Reference, value) = False) Then
                Me._Reference = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The constructors default SendLoginDetails to True when reading the UserData value throws.
    ''' createUser copies it unchanged to the new row.
    ''' </summary>
    <System.Data.Linq.Mapping.Column(Storage:="_SendLoginDetails")> _
    Public Property SendLoginDetails() As Boolean
        Get
            Return Me._SendLoginDetails
        End Get
        Set(ByVal value As Boolean)
            If ((Me._SendLoginDetails = value) = False) Then
                Me._SendLoginDetails = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' NumberBank is kept as text, but createUser converts it to the Integer bank ID that
    ''' getFaxNumberFromNumberbank expects. It uses -1 when the value is Nothing, so a non-empty
    ''' value must be numeric.
    ''' </summary>
    <System.Data.Linq.Mapping.Column(Storage:="_NumberBank", CanBeNull:=False)> _
    Public Property NumberBank() As String
        Get
            Return Me._NumberBank
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._NumberBank, value) = False) Then
                Me._NumberBank = value
            End If
        End Set
    End Property

    <System.Data.Linq.Mapping.Column(Storage:="_CompanyTypeID")> _
    Public Property CompanyTypeID() As Integer
        Get
            Return Me._CompanyTypeID
        End Get
        Set(ByVal value As Integer)
            If ((Me._CompanyTypeID = value) = False) Then
                Me._CompanyTypeID = value
            End If
        End Set
    End Property

    <System.Data.Linq.Mapping.Column(Storage:="_Notify")> _
    Public Property Notify() As System.Nullable(Of Boolean)
        Get
            Return Me._Notify
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            ' Nullable(Of Boolean).Equals treats two empty values as equal, so assigning Nothing
            ' over Nothing leaves the field untouched. A value compared with an empty one counts
            ' as a change.
            If (Me._Notify.Equals(value) = False) Then
                Me._Notify = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' NotificationEmail here is only loaded from UserData. createUser fills the new row's copy
    ''' from Email, and that copy becomes the fax server NotifyInfo.
    ''' </summary>
    <System.Data.Linq.Mapping.Column(Storage:="_NotificationEmail", CanBeNull:=False)> _
    Public Property NotificationEmail() As String
        Get
            Return Me._NotificationEmail
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._NotificationEmail, value) = False) Then
                Me._NotificationEmail = value
            End If
        End Set
    End Property

    <System.Data.Linq.Mapping.Column(Storage:="_Promotions")> _
    Public Property Promotions() As Boolean
        Get
            Return Me._Promotions
        End Get
        Set(ByVal value As Boolean)
            If ((Me._Promotions = value) = False) Then
                Me._Promotions = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The constructors copy FaxForward from UserData; nothing else here reads it.
    ''' </summary>
    <System.Data.Linq.Mapping.Column(Storage:="_FaxForward", CanBeNull:=False)> _
    Public Property FaxForward() As String
        Get
            Return Me._FaxForward
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._FaxForward, value) = False) Then
                Me._FaxForward = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' IsLocked is set from MembershipUser.IsLockedOut.
    ''' </summary>
    <System.Data.Linq.Mapping.Column(Storage:="_IsLocked")> _
    Public Property IsLocked() As Boolean
        Get
            Return Me._IsLocked
        End Get
        Set(ByVal value As Boolean)
            If ((Me._IsLocked = value) = False) Then
                Me._IsLocked = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' These are the backing fields named by the Storage arguments above. The constructors in
    ''' Users.vb assign _CreatedBy and _DateCreated directly, which skips their setters.
    ''' </summary>
    Private _Name As String

    Private _Phone As String

    Private _Email As String

    Private _Fax As String

    Private _Deleted As Boolean

    Private _Username As String

    Private _Password As String

    Private _IsActive As Boolean

    Private _ID As System.Guid

    Private _CompanyID As Long

    Private _FormatID As Integer

    Private _Surname As String

    Private _CreatedBy As String

    Private _DateCreated As String

    Private _UpdatedBy As String

    Private _DateUpdated As String

    Private _Reference As String

    Private _SendLoginDetails As Boolean

    Private _NumberBank As String

    Private _CompanyTypeID As Integer

    Private _Notify As System.Nullable(Of Boolean)

    Private _NotificationEmail As String

    Private _Promotions As Boolean

    Private _FaxForward As String

    Private _IsLocked As Boolean


End Class
