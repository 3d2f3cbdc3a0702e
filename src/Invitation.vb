''' <summary>
''' Maps one row of the dbo.Invitation table to an object for LINQ to SQL. The row holds the
''' invitee's names and email, status flags, dates, campaign data and a link to a Company. Every
''' column setter follows one pattern: compare with the stored value and, only on a difference,
''' raise PropertyChanging, write the field, then raise PropertyChanged with the property name. The
''' companyID column and the Company reference share one foreign key. The Company setter keeps the
''' reference, the key and the company's Invitations collection in step, while the companyID setter
''' refuses to run once a Company has been loaded or assigned.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Invitation")>  _
Public Class Invitation
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' One args object is shared by all instances and all properties and passed to every
    ''' PropertyChanging raise, so nothing is allocated per change and the args are identical
    ''' whichever property is about to change.
    ''' </summary>
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ID As Integer
    
    Private _UserID As System.Guid
    
    Private _companyID As Long
    
    Private _FName As String
    
    Private _Surname As String
    
    Private _email As String
    
    Private _provisioned As System.Nullable(Of Boolean)
    
    Private _expired As System.Nullable(Of Boolean)
    
    Private _createdby As String
    
    Private _dateinvited As Date
    
    Private _expirydate As Date
    
    Private _numberbankID As System.Nullable(Of Integer)
    
    Private _campaignName As String
    
    Private _Promotions As Boolean
    
    Private _Company As System.Data.Linq.EntityRef(Of Company)
    
    Public Sub New()
        MyBase.New
        ' Resets the reference to the structure's default, which has neither a loaded nor an
        ' assigned entity, so companyID stays directly writable until a Company is loaded or
        ' assigned.
        Me._Company = CType(Nothing,System.Data.Linq.EntityRef(Of Company))
    End Sub
    
    ''' <summary>
    ''' IsDbGenerated with AutoSync.OnInsert means the database supplies this key and LINQ to SQL
    ''' copies it back into _ID after the row is inserted, so a new object keeps its default until
    ''' then.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set
            ' The guard makes assigning the same value silent: no events fire and change tracking
            ' records nothing.
            If ((Me._ID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UserID", DbType:="UniqueIdentifier NOT NULL")>  _
    Public Property UserID() As System.Guid
        Get
            Return Me._UserID
        End Get
        Set
            If ((Me._UserID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._UserID = value
                Me.SendPropertyChanged("UserID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_companyID", DbType:="BigInt NOT NULL")>  _
    Public Property companyID() As Long
        Get
            Return Me._companyID
        End Get
        Set
            If ((Me._companyID = value)  _
                        = false) Then
                ' Once Company has been loaded or assigned, the key may only change through
                ' Company so the two cannot disagree; this throws before PropertyChanging is
                ' raised, leaving the object untouched.
                If Me._Company.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._companyID = value
                Me.SendPropertyChanged("companyID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_FName", DbType:="NVarChar(500) NOT NULL", CanBeNull:=false)>  _
    Public Property FName() As String
        Get
            Return Me._FName
        End Get
        Set
            ' String.Equals accepts Nothing on either side: Nothing to Nothing is no change, but
            ' Nothing to an empty string counts as one and raises both events.
            If (String.Equals(Me._FName, value) = false) Then
                Me.SendPropertyChanging
                Me._FName = value
                Me.SendPropertyChanged("FName")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Surname", DbType:="NVarChar(500) NOT NULL", CanBeNull:=false)>  _
    Public Property Surname() As String
        Get
            Return Me._Surname
        End Get
        Set
            If (String.Equals(Me._Surname, value) = false) Then
                Me.SendPropertyChanging
                Me._Surname = value
                Me.SendPropertyChanged("Surname")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_email", DbType:="NVarChar(500) NOT NULL", CanBeNull:=false)>  _
    Public Property email() As String
        Get
            Return Me._email
        End Get
        Set
            If (String.Equals(Me._email, value) = false) Then
                Me.SendPropertyChanging
                Me._email = value
                Me.SendPropertyChanged("email")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_provisioned", DbType:="Bit")>  _
    Public Property provisioned() As System.Nullable(Of Boolean)
        Get
            Return Me._provisioned
        End Get
        Set
            ' Nullable Equals treats two empty values as equal and an empty value as different
            ' from False, so changing Nothing to False raises both events.
            If (Me._provisioned.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._provisioned = value
                Me.SendPropertyChanged("provisioned")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_expired", DbType:="Bit")>  _
    Public Property expired() As System.Nullable(Of Boolean)
        Get
            Return Me._expired
        End Get
        Set
            If (Me._expired.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._expired = value
                Me.SendPropertyChanged("expired")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_createdby", DbType:="NVarChar(500) NOT NULL", CanBeNull:=false)>  _
    Public Property createdby() As String
        Get
            Return Me._createdby
        End Get
        Set
            If (String.Equals(Me._createdby, value) = false) Then
                Me.SendPropertyChanging
                Me._createdby = value
                Me.SendPropertyChanged("createdby")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_dateinvited", DbType:="Date NOT NULL")>  _
    Public Property dateinvited() As Date
        Get
            Return Me._dateinvited
        End Get
        Set
            ' The test compares the full Date including its time part, while the column is Date,
            ' so assigning the same day with a different time still counts as a change.
            If ((Me._dateinvited = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._dateinvited = value
                Me.SendPropertyChanged("dateinvited")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_expirydate", DbType:="Date NOT NULL")>  _
    Public Property expirydate() As Date
        Get
            Return Me._expirydate
        End Get
        Set
            If ((Me._expirydate = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._expirydate = value
                Me.SendPropertyChanged("expirydate")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_numberbankID", DbType:="Int")>  _
    Public Property numberbankID() As System.Nullable(Of Integer)
        Get
            Return Me._numberbankID
        End Get
        Set
            If (Me._numberbankID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._numberbankID = value
                Me.SendPropertyChanged("numberbankID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_campaignName", DbType:="NVarChar(500)")>  _
    Public Property campaignName() As String
        Get
            Return Me._campaignName
        End Get
        Set
            If (String.Equals(Me._campaignName, value) = false) Then
                Me.SendPropertyChanging
                Me._campaignName = value
                Me.SendPropertyChanged("campaignName")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Promotions", DbType:="Bit NOT NULL")>  _
    Public Property Promotions() As Boolean
        Get
            Return Me._Promotions
        End Get
        Set
            If ((Me._Promotions = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._Promotions = value
                Me.SendPropertyChanged("Promotions")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Foreign-key side of the Company_Invitation association: companyID here matches Company.ID,
    ''' and Company.Invitations is the other end that the setter updates.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Company_Invitation", Storage:="_Company", ThisKey:="companyID", OtherKey:="ID", IsForeignKey:=true)>  _
    Public Property Company() As Company
        Get
            Return Me._Company.Entity
        End Get
        Set
            Dim previousValue As Company = Me._Company.Entity
            ' The second test lets the first assignment through even when it equals the current
            ' entity; e.g. setting Nothing on a new Invitation marks the reference assigned and
            ' sets companyID to 0, after which the companyID setter throws.
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._Company.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                ' The old company is detached before the new one is attached. Clearing Entity
                ' first means any call back into this setter with Nothing during the removal meets
                ' the guard above and does nothing.
                If (Not (previousValue) Is Nothing) Then
                    Me._Company.Entity = Nothing
                    previousValue.Invitations.Remove(Me)
                End If
                Me._Company.Entity = value
                If (Not (value) Is Nothing) Then
                    value.Invitations.Add(Me)
                    ' The key is written to the field, not through companyID, because that setter
                    ' would now throw. No separate companyID event is raised; assigning a Company
                    ' whose ID is 7 leaves companyID at 7.
                    Me._companyID = value.ID
                Else
                    ' With no company the key falls back to the Long default 0, not NULL, matching
                    ' the NOT NULL column.
                    Me._companyID = CType(Nothing,Long)
                End If
                Me.SendPropertyChanged("Company")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' Raised before every field write so a DataContext tracking this object can keep its original
    ''' values; Overridable lets a subclass extend or replace the notification.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub
    
    ''' <summary>
    ''' A fresh args object per call carries the changed property's name, unlike the shared one used
    ''' for PropertyChanging.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
