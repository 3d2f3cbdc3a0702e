''' <summary>
''' Maps one row of dbo.Company, a reseller, agent or customer company. ParentID points at the company
''' above it, whose settings fill in the ones this company leaves empty.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Company")>  _
Public Class Company
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' These PropertyChanging args carry no property name and are shared across all instances,
    ''' reused for every raise.
    ''' </summary>
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ID As Long
    
    Private _Name As String
    
    ''' <summary>
    ''' A Nothing value here is stored as a NULL ParentID.
    ''' </summary>
    Private _ParentID As System.Nullable(Of Long)
    
    Private _LevelID As Integer
    
    Private _IsAgent As Boolean
    
    Private _CompanyTypeID As Integer
    
    Private _FormatID As Integer
    
    Private _GroupCode As String
    
    ''' <summary>
    ''' Unlike AlternateServer.ServerID, this is a plain column with no EntityRef behind it, so its
    ''' setter never throws over a loaded reference.
    ''' </summary>
    Private _ServerID As Integer
    
    Private _IsActive As Boolean
    
    ''' <summary>
    ''' Has three states: True, False, or Nothing for a NULL column. Each is compared with
    ''' Nullable.Equals in the setter.
    ''' </summary>
    Private _RequestConfirmation As System.Nullable(Of Boolean)
    
    Private _OutboundConfirmed As Boolean
    
    Private _Phone As String
    
    Private _PhysicalAddress As String
    
    Private _PostalAddress As String
    
    Private _CreatedBy As String
    
    Private _UpdatedBy As String
    
    ''' <summary>
    ''' DateCreated and DateUpdated are NOT NULL DateTime columns. The default Date value lies below
    ''' the range of SQL Server's datetime type, so an object submitted without setting them fails
    ''' at insert.
    ''' </summary>
    Private _DateCreated As Date
    
    Private _DateUpdated As Date
    
    Private _Deleted As Boolean
    
    ''' <summary>
    ''' These three sets are wired to their attach and detach callbacks in the constructor. Through
    ''' those callbacks, adding or removing a child updates the child's Company.
    ''' </summary>
    Private _Invitations As System.Data.Linq.EntitySet(Of Invitation)
    
    Private _Settings As System.Data.Linq.EntitySet(Of Setting)
    
    Private _CoverPages As System.Data.Linq.EntitySet(Of CoverPage)
    
    Public Sub New()
        MyBase.New
        ' Each set receives this object's callbacks, so adding or removing an Invitation, Setting
        ' or CoverPage runs the matching attach_ or detach_ method below.
        Me._Invitations = New System.Data.Linq.EntitySet(Of Invitation)(AddressOf Me.attach_Invitations, AddressOf Me.detach_Invitations)
        Me._Settings = New System.Data.Linq.EntitySet(Of Setting)(AddressOf Me.attach_Settings, AddressOf Me.detach_Settings)
        Me._CoverPages = New System.Data.Linq.EntitySet(Of CoverPage)(AddressOf Me.attach_CoverPages, AddressOf Me.detach_CoverPages)
    End Sub
    
    ''' <summary>
    ''' The database fills this identity at insert, and AutoSync.OnInsert copies it back after
    ''' SubmitChanges, so a new company reads 0 until then.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="BigInt NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
    Public Property ID() As Long
        Get
            Return Me._ID
        End Get
        Set
            If ((Me._ID = value)  _
                        = false) Then
                ' Raised before the field changes so a tracking DataContext can record the
                ' original value first. Writing an equal value raises nothing and records no
                ' change.
                Me.SendPropertyChanging
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Name", DbType:="NVarChar(500)")>  _
    Public Property Name() As String
        Get
            Return Me._Name
        End Get
        Set
            ' String.Equals compares ordinally and treats Nothing and "" as different. Renaming
            ' "Acme" to "acme", or Nothing to "", counts as a change.
            If (String.Equals(Me._Name, value) = false) Then
                Me.SendPropertyChanging
                Me._Name = value
                Me.SendPropertyChanged("Name")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ParentID", DbType:="BigInt")>  _
    Public Property ParentID() As System.Nullable(Of Long)
        Get
            Return Me._ParentID
        End Get
        Set
            ' Nullable(Of Long).Equals treats two Nothing values as equal. Nothing to Nothing
            ' raises no events, while Nothing to 5, or 5 to Nothing, raises both and marks the row
            ' changed.
            If (Me._ParentID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._ParentID = value
                Me.SendPropertyChanged("ParentID")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LevelID", DbType:="Int NOT NULL")>  _
    Public Property LevelID() As Integer
        Get
            Return Me._LevelID
        End Get
        Set
            ' The setter accepts any Integer. LevelID, CompanyTypeID and FormatID are checked only
            ' by the database when the row is submitted.
            If ((Me._LevelID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._LevelID = value
                Me.SendPropertyChanged("LevelID")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IsAgent", DbType:="Bit NOT NULL")>  _
    Public Property IsAgent() As Boolean
        Get
            Return Me._IsAgent
        End Get
        Set
            If ((Me._IsAgent = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._IsAgent = value
                Me.SendPropertyChanged("IsAgent")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CompanyTypeID", DbType:="Int NOT NULL")>  _
    Public Property CompanyTypeID() As Integer
        Get
            Return Me._CompanyTypeID
        End Get
        Set
            If ((Me._CompanyTypeID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._CompanyTypeID = value
                Me.SendPropertyChanged("CompanyTypeID")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_FormatID", DbType:="Int NOT NULL")>  _
    Public Property FormatID() As Integer
        Get
            Return Me._FormatID
        End Get
        Set
            If ((Me._FormatID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._FormatID = value
                Me.SendPropertyChanged("FormatID")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_GroupCode", DbType:="NVarChar(50)")>  _
    Public Property GroupCode() As String
        Get
            Return Me._GroupCode
        End Get
        Set
            ' GroupCode is limited to 50 characters by its column, not by this setter. A longer
            ' string is stored on the object and rejected only when the database receives it.
            If (String.Equals(Me._GroupCode, value) = false) Then
                Me.SendPropertyChanging
                Me._GroupCode = value
                Me.SendPropertyChanged("GroupCode")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ServerID", DbType:="Int NOT NULL")>  _
    Public Property ServerID() As Integer
        Get
            Return Me._ServerID
        End Get
        Set
            If ((Me._ServerID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ServerID = value
                Me.SendPropertyChanged("ServerID")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IsActive", DbType:="Bit NOT NULL")>  _
    Public Property IsActive() As Boolean
        Get
            Return Me._IsActive
        End Get
        Set
            If ((Me._IsActive = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._IsActive = value
                Me.SendPropertyChanged("IsActive")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RequestConfirmation", DbType:="Bit")>  _
    Public Property RequestConfirmation() As System.Nullable(Of Boolean)
        Get
            Return Me._RequestConfirmation
        End Get
        Set
            ' As with ParentID, Nothing to False is a change here, while Nothing to Nothing is
            ' not.
            If (Me._RequestConfirmation.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._RequestConfirmation = value
                Me.SendPropertyChanged("RequestConfirmation")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_OutboundConfirmed", DbType:="Bit NOT NULL")>  _
    Public Property OutboundConfirmed() As Boolean
        Get
            Return Me._OutboundConfirmed
        End Get
        Set
            If ((Me._OutboundConfirmed = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._OutboundConfirmed = value
                Me.SendPropertyChanged("OutboundConfirmed")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Phone", DbType:="NVarChar(100)")>  _
    Public Property Phone() As String
        Get
            Return Me._Phone
        End Get
        Set
            If (String.Equals(Me._Phone, value) = false) Then
                Me.SendPropertyChanging
                Me._Phone = value
                Me.SendPropertyChanged("Phone")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PhysicalAddress", DbType:="NVarChar(500)")>  _
    Public Property PhysicalAddress() As String
        Get
            Return Me._PhysicalAddress
        End Get
        Set
            If (String.Equals(Me._PhysicalAddress, value) = false) Then
                Me.SendPropertyChanging
                Me._PhysicalAddress = value
                Me.SendPropertyChanged("PhysicalAddress")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PostalAddress", DbType:="NVarChar(500)")>  _
    Public Property PostalAddress() As String
        Get
            Return Me._PostalAddress
        End Get
        Set
            If (String.Equals(Me._PostalAddress, value) = false) Then
                Me.SendPropertyChanging
                Me._PostalAddress = value
                Me.SendPropertyChanged("PostalAddress")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CreatedBy", DbType:="NVarChar(150)")>  _
    Public Property CreatedBy() As String
        Get
            Return Me._CreatedBy
        End Get
        Set
            If (String.Equals(Me._CreatedBy, value) = false) Then
                Me.SendPropertyChanging
                Me._CreatedBy = value
                Me.SendPropertyChanged("CreatedBy")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UpdatedBy", DbType:="NVarChar(150)")>  _
    Public Property UpdatedBy() As String
        Get
            Return Me._UpdatedBy
        End Get
        Set
            If (String.Equals(Me._UpdatedBy, value) = false) Then
                Me.SendPropertyChanging
                Me._UpdatedBy = value
                Me.SendPropertyChanged("UpdatedBy")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DateCreated", DbType:="DateTime NOT NULL")>  _
    Public Property DateCreated() As Date
        Get
            Return Me._DateCreated
        End Get
        Set
            ' DateTime equality compares ticks and ignores Kind. Setting the same instant with a
            ' different Kind raises no events and keeps the Kind already stored.
            If ((Me._DateCreated = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._DateCreated = value
                Me.SendPropertyChanged("DateCreated")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DateUpdated", DbType:="DateTime NOT NULL")>  _
    Public Property DateUpdated() As Date
        Get
            Return Me._DateUpdated
        End Get
        Set
            If ((Me._DateUpdated = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._DateUpdated = value
                Me.SendPropertyChanged("DateUpdated")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Deleted", DbType:="Bit NOT NULL")>  _
    Public Property Deleted() As Boolean
        Get
            Return Me._Deleted
        End Get
        Set
            ' This setter changes only the bit column and removes no row.
            If ((Me._Deleted = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._Deleted = value
                Me.SendPropertyChanged("Deleted")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Invitations are matched on their companyID member against this ID. The member name is used
    ''' exactly as written in OtherKey.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Company_Invitation", Storage:="_Invitations", ThisKey:="ID", OtherKey:="companyID")>  _
    Public Property Invitations() As System.Data.Linq.EntitySet(Of Invitation)
        Get
            Return Me._Invitations
        End Get
        Set
            ' Assign replaces the contents of the set but keeps the instance created in the
            ' constructor, so its callbacks stay attached. The same holds for Settings and
            ' CoverPages.
            Me._Invitations.Assign(value)
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Company_Setting", Storage:="_Settings", ThisKey:="ID", OtherKey:="CompanyID")>  _
    Public Property Settings() As System.Data.Linq.EntitySet(Of Setting)
        Get
            Return Me._Settings
        End Get
        Set
            Me._Settings.Assign(value)
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Company_CoverPage", Storage:="_CoverPages", ThisKey:="ID", OtherKey:="CompanyID")>  _
    Public Property CoverPages() As System.Data.Linq.EntitySet(Of CoverPage)
        Get
            Return Me._CoverPages
        End Get
        Set
            Me._CoverPages.Assign(value)
        End Set
    End Property

    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' This method is Overridable, but every setter relies on it. An override that stops raising
    ''' the event would hide changes from a tracking DataContext.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub
    
    ''' <summary>
    ''' The event args carrying the property name are allocated only when a handler is attached.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
    
    ''' <summary>
    ''' Runs when an Invitation is added to Invitations. The company first raises PropertyChanging,
    ''' then points the invitation's Company at itself so both sides agree.
    ''' </summary>
    Private Sub attach_Invitations(ByVal entity As Invitation)
        Me.SendPropertyChanging
        entity.Company = Me
    End Sub
    
    ''' <summary>
    ''' Runs on removal from Invitations and clears the invitation's Company to Nothing.
    ''' </summary>
    Private Sub detach_Invitations(ByVal entity As Invitation)
        Me.SendPropertyChanging
        entity.Company = Nothing
    End Sub
    
    ''' <summary>
    ''' Runs when a Setting is added to Settings. It follows the same order as attach_Invitations:
    ''' the owner raises PropertyChanging, then the setting's Company is pointed at this company.
    ''' </summary>
    Private Sub attach_Settings(ByVal entity As Setting)
        Me.SendPropertyChanging
        entity.Company = Me
    End Sub
    
    ''' <summary>
    ''' Runs on removal from Settings and clears the setting's Company to Nothing.
    ''' </summary>
    Private Sub detach_Settings(ByVal entity As Setting)
        Me.SendPropertyChanging
        entity.Company = Nothing
    End Sub
    
    ''' <summary>
    ''' Runs when a CoverPage is added to CoverPages. The owner raises PropertyChanging, then sets
    ''' the cover page's Company to this company.
    ''' </summary>
    Private Sub attach_CoverPages(ByVal entity As CoverPage)
        Me.SendPropertyChanging
        entity.Company = Me
    End Sub
    
    ''' <summary>
    ''' Runs on removal from CoverPages and clears the cover page's Company to Nothing.
    ''' </summary>
    Private Sub detach_CoverPages(ByVal entity As CoverPage)
        Me.SendPropertyChanging
        entity.Company = Nothing
    End Sub
End Class
