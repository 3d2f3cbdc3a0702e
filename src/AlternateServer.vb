''' <summary>
''' Maps one address of a fax server. The addresses of a server are tried in Priority order.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.AlternateServers")>  _
Public Class AlternateServer
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' One instance is shared by every AlternateServer and reused for each PropertyChanging raise.
    ''' Its property name is empty, so a listener learns that some property of the sender is about
    ''' to change, but not which one.
    ''' </summary>
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ID As Integer
    
    Private _ServerID As Integer
    
    Private _ServerTypeID As Integer
    
    Private _IPAddress As String
    
    Private _Priority As Integer
    
    Private _ConnectionString As String
    
    Private _ServerGUID As System.Guid
    
    ''' <summary>
    ''' Holds the related Server. It stays unloaded and unassigned until LINQ to SQL loads it or the
    ''' Server setter assigns it, and that state decides whether ServerID may still be written
    ''' directly.
    ''' </summary>
    Private _Server As System.Data.Linq.EntityRef(Of Server)
    
    Private _ServerType As System.Data.Linq.EntityRef(Of ServerType)
    
    ''' <summary>
    ''' EntityRef is a structure, so CType(Nothing, ...) yields the default, empty reference whose
    ''' HasLoadedOrAssignedValue is False. ServerID and ServerTypeID stay writable until a related
    ''' entity is loaded or assigned.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me._Server = CType(Nothing,System.Data.Linq.EntityRef(Of Server))
        Me._ServerType = CType(Nothing,System.Data.Linq.EntityRef(Of ServerType))
    End Sub
    
    ''' <summary>
    ''' The database fills this identity at insert, and AutoSync.OnInsert copies it back after
    ''' SubmitChanges, so a new object reads 0 until then.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set
            If ((Me._ID = value)  _
                        = false) Then
                ' PropertyChanging is raised before the field changes so a tracking DataContext
                ' can record the original values first. Setting an equal value skips both events
                ' and records no change.
                Me.SendPropertyChanging
                Me._ID = value
                Me.SendPropertyChanged("ID")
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
                ' Once the Server reference is loaded or assigned, the key may only follow it. A
                ' different ID written here would leave ServerID and Server disagreeing, so this
                ' throws, and the change must go through the Server property. Re-setting the
                ' current ID exits at the equality test and never throws.
                If Me._Server.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._ServerID = value
                Me.SendPropertyChanged("ServerID")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ServerTypeID", DbType:="Int NOT NULL")>  _
    Public Property ServerTypeID() As Integer
        Get
            Return Me._ServerTypeID
        End Get
        Set
            If ((Me._ServerTypeID = value)  _
                        = false) Then
                If Me._ServerType.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._ServerTypeID = value
                Me.SendPropertyChanged("ServerTypeID")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IPAddress", DbType:="NVarChar(100)")>  _
    Public Property IPAddress() As String
        Get
            Return Me._IPAddress
        End Get
        Set
            ' String.Equals compares ordinally and treats Nothing and an empty string as
            ' different. Changing Nothing to "" therefore still raises both events and counts as a
            ' change.
            If (String.Equals(Me._IPAddress, value) = false) Then
                Me.SendPropertyChanging
                Me._IPAddress = value
                Me.SendPropertyChanged("IPAddress")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Priority", DbType:="Int NOT NULL")>  _
    Public Property Priority() As Integer
        Get
            Return Me._Priority
        End Get
        Set
            If ((Me._Priority = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._Priority = value
                Me.SendPropertyChanged("Priority")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ConnectionString", DbType:="NVarChar(500)")>  _
    Public Property ConnectionString() As String
        Get
            Return Me._ConnectionString
        End Get
        Set
            If (String.Equals(Me._ConnectionString, value) = false) Then
                Me.SendPropertyChanging
                Me._ConnectionString = value
                Me.SendPropertyChanged("ConnectionString")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ServerGUID", DbType:="UniqueIdentifier NOT NULL")>  _
    Public Property ServerGUID() As System.Guid
        Get
            Return Me._ServerGUID
        End Get
        Set
            If ((Me._ServerGUID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ServerGUID = value
                Me.SendPropertyChanged("ServerGUID")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Server_AlternateServer", Storage:="_Server", ThisKey:="ServerID", OtherKey:="ID", IsForeignKey:=true)>  _
    Public Property Server() As Server
        Get
            Return Me._Server.Entity
        End Get
        Set
            Dim previousValue As Server = Me._Server.Entity
            ' Runs when the entity differs or when the reference has never been loaded or
            ' assigned. Even assigning Nothing to an untouched reference marks it assigned, and
            ' from then on direct ServerID writes throw.
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._Server.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                Me._Server.Entity = value
                ' The key is copied into the backing field, not through ServerID, so that setter's
                ' throw is bypassed and no ServerID events fire. Assigning a Server whose ID is 7
                ' leaves ServerID at 7; assigning Nothing resets it to 0, the Integer default.
                If (Not (value) Is Nothing) Then
                    Me._ServerID = value.ID
                Else
                    Me._ServerID = CType(Nothing,Integer)
                End If
                Me.SendPropertyChanged("Server")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="ServerType_AlternateServer", Storage:="_ServerType", ThisKey:="ServerTypeID", OtherKey:="ID", IsForeignKey:=true)>  _
    Public Property ServerType() As ServerType
        Get
            Return Me._ServerType.Entity
        End Get
        Set
            Dim previousValue As ServerType = Me._ServerType.Entity
            ' Follows the same pattern as Server: on a real change or a first assignment it stores
            ' the entity and copies its ID into _ServerTypeID, or 0 for Nothing, so ServerTypeID
            ' keeps matching ServerType.
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._ServerType.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                Me._ServerType.Entity = value
                If (Not (value) Is Nothing) Then
                    Me._ServerTypeID = value.ID
                Else
                    Me._ServerTypeID = CType(Nothing,Integer)
                End If
                Me.SendPropertyChanged("ServerType")
            End If
        End Set
    End Property

    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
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
End Class
