''' <summary>
''' Maps one row of dbo.aspnet_Users, the membership provider's user name table.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.aspnet_Users")>  _
Public Class aspnet_User
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' Shared by every instance and sent with each PropertyChanging event, which therefore names no
    ''' property.
    ''' </summary>
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    ''' <summary>
    ''' Primary key. UserData.Userid and aspnet_Membership.UserId are matched against it.
    ''' </summary>
    Private _UserId As System.Guid
    
    Private _UserName As String
    
    Private _LoweredUserName As String
    
    ''' <summary>
    ''' Holds the one-to-one membership row. The constructor leaves it at the structure's default,
    ''' with no entity and no loaded or assigned value.
    ''' </summary>
    Private _aspnet_Membership As System.Data.Linq.EntityRef(Of aspnet_Membership)
    
    Public Sub New()
        MyBase.New
        Me._aspnet_Membership = CType(Nothing,System.Data.Linq.EntityRef(Of aspnet_Membership))
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UserId", DbType:="UniqueIdentifier NOT NULL", IsPrimaryKey:=true)>  _
    Public Property UserId() As System.Guid
        Get
            Return Me._UserId
        End Get
        Set
            ' No foreign-key guard here. This association keys on the other row, so UserId can
            ' change even with aspnet_Membership loaded; an equal Guid raises nothing.
            If ((Me._UserId = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._UserId = value
                Me.SendPropertyChanged("UserId")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UserName", DbType:="NVarChar(256) NOT NULL", CanBeNull:=false)>  _
    Public Property UserName() As String
        Get
            Return Me._UserName
        End Get
        Set
            If (String.Equals(Me._UserName, value) = false) Then
                Me.SendPropertyChanging
                Me._UserName = value
                Me.SendPropertyChanged("UserName")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A separate column from UserName. Nothing in this class derives it, so setting UserName
    ''' leaves LoweredUserName unchanged.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_LoweredUserName", DbType:="NVarChar(256) NOT NULL", CanBeNull:=false)>  _
    Public Property LoweredUserName() As String
        Get
            Return Me._LoweredUserName
        End Get
        Set
            If (String.Equals(Me._LoweredUserName, value) = false) Then
                Me.SendPropertyChanging
                Me._LoweredUserName = value
                Me.SendPropertyChanged("LoweredUserName")
            End If
        End Set
    End Property

    ''' <summary>
    ''' IsUnique marks a one-to-one link, and IsForeignKey False puts the key on the
    ''' aspnet_Membership side, joining UserId to UserId.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="aspnet_User_aspnet_Membership", Storage:="_aspnet_Membership", ThisKey:="UserId", OtherKey:="UserId", IsUnique:=true, IsForeignKey:=false)>  _
    Public Property aspnet_Membership() As aspnet_Membership
        Get
            Return Me._aspnet_Membership.Entity
        End Get
        Set
            ' Unlike the UserData association setters, this one copies no key and has no
            ' first-assignment test. Assigning Nothing to an empty reference therefore raises no
            ' events and leaves it unassigned.
            If (Object.Equals(Me._aspnet_Membership.Entity, value) = false) Then
                Me.SendPropertyChanging
                Me._aspnet_Membership.Entity = value
                Me.SendPropertyChanged("aspnet_Membership")
            End If
        End Set
    End Property

    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' Raised before each field write, so a listener can capture the old values first.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub
    
    ''' <summary>
    ''' Each call builds new arguments with the changed property's name.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
