''' <summary>
''' Maps one kind of server address: an alternate address of a fax server, or an extension server.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.ServerType")>  _
Public Class ServerType
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' As in the other mapped classes, one shared empty-named PropertyChangingEventArgs serves
    ''' every ServerType. A listener cannot tell which of the two flags is about to change.
    ''' </summary>
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    ''' <summary>
    ''' This is the database-generated identity. It stays 0 on a new object until an insert is
    ''' submitted and AutoSync.OnInsert copies the generated value back.
    ''' </summary>
    Private _ID As Integer
    
    ''' <summary>
    ''' This flag and _IsExtension are separate Bit NOT NULL columns. Nothing here makes them
    ''' exclusive, so a row can have both set, neither set, or either one, and readers must handle
    ''' all four combinations.
    ''' </summary>
    Private _IsAlternate As Boolean
    
    Private _IsExtension As Boolean
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set
            ' This is an Integer value comparison. Reassigning the same ID is a no-op with no
            ' events.
            If ((Me._ID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IsAlternate", DbType:="Bit NOT NULL")>  _
    Public Property IsAlternate() As Boolean
        Get
            Return Me._IsAlternate
        End Get
        Set
            ' This is a Boolean comparison. Setting True when True is already stored raises
            ' nothing, so only a real flip from False to True or back is reported.
            If ((Me._IsAlternate = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._IsAlternate = value
                Me.SendPropertyChanged("IsAlternate")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IsExtension", DbType:="Bit NOT NULL")>  _
    Public Property IsExtension() As Boolean
        Get
            Return Me._IsExtension
        End Get
        Set
            ' This setter works the same way as the IsAlternate setter, independently of it.
            ' Setting one flag never changes or checks the other.
            If ((Me._IsExtension = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._IsExtension = value
                Me.SendPropertyChanged("IsExtension")
            End If
        End Set
    End Property

    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' Each setter calls this before writing its field, so listeners see the row while it still
    ''' holds the old value.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub
    
    ''' <summary>
    ''' The event args are only allocated when a PropertyChanged handler is attached.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
