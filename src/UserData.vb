''' <summary>
''' Maps one row of dbo.UserData, the portal's own record of a membership user: the company,
''' fax number, number bank and notification settings that membership does not hold.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.UserData")>  _
Public Class UserData
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' One instance is shared by every UserData and sent with every PropertyChanging event.
    ''' Listeners therefore learn that the entity is about to change, but not which property; only
    ''' PropertyChanged carries a name.
    ''' </summary>
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    ''' <summary>
    ''' Primary key, and also the foreign key matched against aspnet_User.UserId. The aspnet_User
    ''' setter writes this field directly, so it can change without a Userid notification.
    ''' </summary>
    Private _Userid As System.Guid
    
    Private _Username As String
    
    Private _Firstname As String
    
    Private _Surname As String
    
    Private _Phone As String
    
    Private _Fax As String
    
    Private _FaxForward As String
    
    Private _NotificationEmail As String
    
    ''' <summary>
    ''' The Bit column allows NULL, so this field has three states: Nothing, False and True. The
    ''' setter treats them as three distinct values.
    ''' </summary>
    Private _Notify As System.Nullable(Of Boolean)
    
    Private _Reference As String
    
    ''' <summary>
    ''' Foreign key matched against Company.ID. The Company setter keeps it in step with _Company by
    ''' writing this field directly.
    ''' </summary>
    Private _CompanyID As Long
    
    Private _CompanyTypeID As Integer
    
    Private _FormatID As Integer
    
    Private _NumberBank As String
    
    Private _Promotions As Boolean
    
    Private _SendLoginDetails As Boolean
    
    Private _Suspended As System.Nullable(Of Boolean)
    
    Private _Deleted As Boolean
    
    ''' <summary>
    ''' The credit fields map nullable columns, Float to Double and Int to Integer. Nothing stands
    ''' for a NULL column, not for zero.
    ''' </summary>
    Private _Credit_Balance As System.Nullable(Of Double)
    
    Private _Credit_Limit As System.Nullable(Of Double)
    
    Private _Credit_Level As System.Nullable(Of Integer)
    
    Private _OutboundCreatedDate As System.Nullable(Of Date)
    
    Private _CreatedBy As String
    
    Private _UpdatedBy As String
    
    Private _DateUpdated As System.Nullable(Of Date)
    
    ''' <summary>
    ''' Holds the loaded or assigned Company. Its HasLoadedOrAssignedValue flag decides whether
    ''' CompanyID may still be set on its own.
    ''' </summary>
    Private _Company As System.Data.Linq.EntityRef(Of Company)
    
    ''' <summary>
    ''' Holds the related aspnet_User row. Once this has a loaded or assigned value, Userid can only
    ''' change through the aspnet_User property.
    ''' </summary>
    Private _aspnet_User As System.Data.Linq.EntityRef(Of aspnet_User)
    
    ''' <summary>
    ''' EntityRef is a structure, so assigning Nothing gives its default: no entity, and
    ''' HasLoadedOrAssignedValue False. Both key setters stay free to run until a reference is
    ''' loaded or assigned.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me._Company = CType(Nothing,System.Data.Linq.EntityRef(Of Company))
        Me._aspnet_User = CType(Nothing,System.Data.Linq.EntityRef(Of aspnet_User))
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Userid", DbType:="UniqueIdentifier NOT NULL", IsPrimaryKey:=true)>  _
    Public Property Userid() As System.Guid
        Get
            Return Me._Userid
        End Get
        Set
            ' Setting the same Guid again does nothing, so no events fire and the change tracker
            ' sees no edit.
            If ((Me._Userid = value)  _
                        = false) Then
                ' Once the aspnet_User reference is loaded or assigned, changing the key alone
                ' would leave it disagreeing with the reference, so the setter throws
                ' ForeignKeyReferenceAlreadyHasValueException. Assign aspnet_User to move the row
                ' instead.
                If Me._aspnet_User.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                ' Changing is raised before the field is written, so a listener such as the
                ' DataContext change tracker can capture the old values first.
                Me.SendPropertyChanging
                Me._Userid = value
                Me.SendPropertyChanged("Userid")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Username", DbType:="NVarChar(256)")>  _
    Public Property Username() As String
        Get
            Return Me._Username
        End Get
        Set
            ' The shared String.Equals accepts Nothing on either side. Nothing and an empty string
            ' count as different, so setting "" over Nothing raises both events.
            If (String.Equals(Me._Username, value) = false) Then
                Me.SendPropertyChanging
                Me._Username = value
                Me.SendPropertyChanged("Username")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Firstname", DbType:="NVarChar(500)")>  _
    Public Property Firstname() As String
        Get
            Return Me._Firstname
        End Get
        Set
            If (String.Equals(Me._Firstname, value) = false) Then
                Me.SendPropertyChanging
                Me._Firstname = value
                Me.SendPropertyChanged("Firstname")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Surname", DbType:="NVarChar(500)")>  _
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

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Fax", DbType:="NVarChar(100)")>  _
    Public Property Fax() As String
        Get
            Return Me._Fax
        End Get
        Set
            If (String.Equals(Me._Fax, value) = false) Then
                Me.SendPropertyChanging
                Me._Fax = value
                Me.SendPropertyChanged("Fax")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_FaxForward", DbType:="NVarChar(500)")>  _
    Public Property FaxForward() As String
        Get
            Return Me._FaxForward
        End Get
        Set
            If (String.Equals(Me._FaxForward, value) = false) Then
                Me.SendPropertyChanging
                Me._FaxForward = value
                Me.SendPropertyChanged("FaxForward")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_NotificationEmail", DbType:="NVarChar(500)")>  _
    Public Property NotificationEmail() As String
        Get
            Return Me._NotificationEmail
        End Get
        Set
            If (String.Equals(Me._NotificationEmail, value) = false) Then
                Me.SendPropertyChanging
                Me._NotificationEmail = value
                Me.SendPropertyChanged("NotificationEmail")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Notify", DbType:="Bit")>  _
    Public Property Notify() As System.Nullable(Of Boolean)
        Get
            Return Me._Notify
        End Get
        Set
            ' Nullable Equals treats two Nothing values as equal but Nothing and False as
            ' different. Clearing a False flag to Nothing therefore counts as a change.
            If (Me._Notify.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Notify = value
                Me.SendPropertyChanged("Notify")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Reference", DbType:="NVarChar(200)")>  _
    Public Property Reference() As String
        Get
            Return Me._Reference
        End Get
        Set
            If (String.Equals(Me._Reference, value) = false) Then
                Me.SendPropertyChanging
                Me._Reference = value
                Me.SendPropertyChanged("Reference")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CompanyID", DbType:="BigInt NOT NULL")>  _
    Public Property CompanyID() As Long
        Get
            Return Me._CompanyID
        End Get
        Set
            ' Same rule as Userid: once Company is loaded or assigned, the key cannot be changed
            ' alone and the setter throws. Assign Company to move the row to another company.
            If ((Me._CompanyID = value)  _
                        = false) Then
                If Me._Company.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._CompanyID = value
                Me.SendPropertyChanged("CompanyID")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CompanyTypeID", DbType:="Int NOT NULL")>  _
    Public Property CompanyTypeID() As Integer
        Get
            Return Me._CompanyTypeID
        End Get
        Set
            ' Plain Int column with no association in this class. Unlike CompanyID, it can be set
            ' at any time; an equal value raises nothing.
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

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_NumberBank", DbType:="NVarChar(50)")>  _
    Public Property NumberBank() As String
        Get
            Return Me._NumberBank
        End Get
        Set
            If (String.Equals(Me._NumberBank, value) = false) Then
                Me.SendPropertyChanging
                Me._NumberBank = value
                Me.SendPropertyChanged("NumberBank")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Promotions", DbType:="Bit NOT NULL")>  _
    Public Property Promotions() As Boolean
        Get
            Return Me._Promotions
        End Get
        Set
            ' Non-nullable Bit column, so only True and False apply here. Setting the current
            ' value raises no events.
            If ((Me._Promotions = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._Promotions = value
                Me.SendPropertyChanged("Promotions")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SendLoginDetails", DbType:="Bit NOT NULL")>  _
    Public Property SendLoginDetails() As Boolean
        Get
            Return Me._SendLoginDetails
        End Get
        Set
            If ((Me._SendLoginDetails = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._SendLoginDetails = value
                Me.SendPropertyChanged("SendLoginDetails")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Suspended", DbType:="Bit")>  _
    Public Property Suspended() As System.Nullable(Of Boolean)
        Get
            Return Me._Suspended
        End Get
        Set
            If (Me._Suspended.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Suspended = value
                Me.SendPropertyChanged("Suspended")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Deleted", DbType:="Bit NOT NULL")>  _
    Public Property Deleted() As Boolean
        Get
            Return Me._Deleted
        End Get
        Set
            If ((Me._Deleted = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._Deleted = value
                Me.SendPropertyChanged("Deleted")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Credit_Balance", DbType:="Float")>  _
    Public Property Credit_Balance() As System.Nullable(Of Double)
        Get
            Return Me._Credit_Balance
        End Get
        Set
            ' Compares through Nullable Equals. Setting 10.0 over 10.0 raises nothing, while
            ' setting Nothing over 0.0 is a change, because a missing balance and a zero balance
            ' are distinct.
            If (Me._Credit_Balance.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Credit_Balance = value
                Me.SendPropertyChanged("Credit_Balance")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Credit_Limit", DbType:="Float")>  _
    Public Property Credit_Limit() As System.Nullable(Of Double)
        Get
            Return Me._Credit_Limit
        End Get
        Set
            If (Me._Credit_Limit.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Credit_Limit = value
                Me.SendPropertyChanged("Credit_Limit")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Credit_Level", DbType:="Int")>  _
    Public Property Credit_Level() As System.Nullable(Of Integer)
        Get
            Return Me._Credit_Level
        End Get
        Set
            If (Me._Credit_Level.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Credit_Level = value
                Me.SendPropertyChanged("Credit_Level")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_OutboundCreatedDate", DbType:="DateTime")>  _
    Public Property OutboundCreatedDate() As System.Nullable(Of Date)
        Get
            Return Me._OutboundCreatedDate
        End Get
        Set
            ' Nothing replacing a date, or a date replacing Nothing, counts as a change. An equal
            ' date raises no events.
            If (Me._OutboundCreatedDate.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._OutboundCreatedDate = value
                Me.SendPropertyChanged("OutboundCreatedDate")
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

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DateUpdated", DbType:="DateTime")>  _
    Public Property DateUpdated() As System.Nullable(Of Date)
        Get
            Return Me._DateUpdated
        End Get
        Set
            If (Me._DateUpdated.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._DateUpdated = value
                Me.SendPropertyChanged("DateUpdated")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Association from CompanyID to Company.ID. This side holds the foreign key, so assigning a
    ''' Company also sets CompanyID.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Company_UserData", Storage:="_Company", ThisKey:="CompanyID", OtherKey:="ID", IsForeignKey:=true)>  _
    Public Property Company() As Company
        Get
            Return Me._Company.Entity
        End Get
        Set
            ' Captured before the assignment so it can be compared with the incoming value.
            Dim previousValue As Company = Me._Company.Entity
            ' Runs when the value differs, or when nothing has been loaded or assigned yet. The
            ' second test lets a first assignment of Nothing still mark the reference as assigned.
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._Company.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                ' After this, HasLoadedOrAssignedValue is True, so a later direct set of CompanyID
                ' throws.
                Me._Company.Entity = value
                If (Not (value) Is Nothing) Then
                    ' Copies the key into the field directly, skipping the CompanyID setter, which
                    ' would throw now that the reference is assigned. Only a Company notification
                    ' follows, none for CompanyID. For example, assigning a Company whose ID is 42
                    ' leaves CompanyID at 42.
                    Me._CompanyID = value.ID
                Else
                    ' Clearing the Company resets the key to 0, the default of Long, because this
                    ' field cannot hold Nothing.
                    Me._CompanyID = CType(Nothing,Long)
                End If
                Me.SendPropertyChanged("Company")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Association from Userid to aspnet_User.UserId, with this side holding the foreign key. The
    ''' setter keeps Userid in step with the assigned user.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="aspnet_User_UserData", Storage:="_aspnet_User", ThisKey:="Userid", OtherKey:="UserId", IsForeignKey:=true)>  _
    Public Property aspnet_User() As aspnet_User
        Get
            Return Me._aspnet_User.Entity
        End Get
        Set
            Dim previousValue As aspnet_User = Me._aspnet_User.Entity
            ' Same test as the Company setter: a differing value, or a first assignment of any
            ' value, goes through.
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._aspnet_User.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                Me._aspnet_User.Entity = value
                If (Not (value) Is Nothing) Then
                    ' Writes the key field directly, bypassing the Userid setter and its
                    ' exception. Only aspnet_User is announced.
                    Me._Userid = value.UserId
                Else
                    ' Clearing the user resets Userid to the default Guid, because this field
                    ' cannot hold Nothing.
                    Me._Userid = CType(Nothing,System.Guid)
                End If
                Me.SendPropertyChanged("aspnet_User")
            End If
        End Set
    End Property

    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' The check reads the backing field VB declares for the event. With no subscribers, nothing is
    ''' raised.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub
    
    ''' <summary>
    ''' Unlike the changing event, each call builds new arguments carrying the property name, so
    ''' listeners can tell which column changed.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
