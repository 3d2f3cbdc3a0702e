''' <summary>
''' Maps one product type. Its Stratus destinations point at it through their ProductType column.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.ProductType")>  _
Public Class ProductType
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' Shared args with an empty name are reused for each changing notification, so a listener
    ''' cannot tell which member of this product type is changing.
    ''' </summary>
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ID As Integer
    
    Private _StratusDestinations As System.Data.Linq.EntitySet(Of StratusDestination)
    
    Public Sub New()
        MyBase.New
        ' The callbacks tie membership to the back reference: adding a destination sets its
        ' ProductType1 to this product type, and removing it sets ProductType1 to Nothing.
        Me._StratusDestinations = New System.Data.Linq.EntitySet(Of StratusDestination)(AddressOf Me.attach_StratusDestinations, AddressOf Me.detach_StratusDestinations)
    End Sub
    
    ''' <summary>
    ''' The database assigns ID on insert and AutoSync OnInsert copies it back; until then an
    ''' unsaved product type holds 0.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set
            ' Equal values skip both events; a real change raises changing, writes the field, then
            ' raises changed with "ID".
            If ((Me._ID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Joins this product type's ID to the ProductType column of each StratusDestination.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="ProductType_StratusDestination", Storage:="_StratusDestinations", ThisKey:="ID", OtherKey:="ProductType")>  _
    Public Property StratusDestinations() As System.Data.Linq.EntitySet(Of StratusDestination)
        Get
            Return Me._StratusDestinations
        End Get
        Set
            ' Assign fills the existing set with the given items rather than replacing the
            ' instance, so the attach and detach callbacks still apply.
            Me._StratusDestinations.Assign(value)
        End Set
    End Property

    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
    
    ''' <summary>
    ''' Changing is raised on this product type first, then the destination's ProductType1 is
    ''' pointed back at it.
    ''' </summary>
    Private Sub attach_StratusDestinations(ByVal entity As StratusDestination)
        Me.SendPropertyChanging
        entity.ProductType1 = Me
    End Sub
    
    Private Sub detach_StratusDestinations(ByVal entity As StratusDestination)
        Me.SendPropertyChanging
        entity.ProductType1 = Nothing
    End Sub
End Class
