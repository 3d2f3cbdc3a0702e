''' <summary>
''' Maps one row of dbo.StratusDestinations to an object for LINQ to SQL. The row holds a
''' destination name, a regular-expression column, a deleted flag and two nullable foreign keys,
''' Product and ProductType. Each key is paired with a reference property, Product1 or ProductType1,
''' whose setter updates the key and the other side's StratusDestinations collection; the bare key
''' setter throws once its reference is loaded or assigned. StratusRateCards holds the cards whose
''' DestinationID equals this ID. Adding or removing a card runs the attach or detach callback,
''' which points the card at this destination or clears that link.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.StratusDestinations")>  _
Public Class StratusDestination
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ID As Integer
    
    Private _Product As System.Nullable(Of Integer)
    
    Private _DestinationName As String
    
    Private _RegularExpression As String
    
    Private _ProductType As System.Nullable(Of Integer)
    
    Private _Deleted As System.Nullable(Of Boolean)
    
    ''' <summary>
    ''' The callbacks given in the constructor run for each card added to or removed from this set.
    ''' </summary>
    Private _StratusRateCards As System.Data.Linq.EntitySet(Of StratusRateCard)
    
    Private _ProductType1 As System.Data.Linq.EntityRef(Of ProductType)
    
    Private _Product1 As System.Data.Linq.EntityRef(Of Product)
    
    Public Sub New()
        MyBase.New
        ' Wiring attach and detach here means every change to the set, including those made by
        ' Assign, passes through those two methods.
        Me._StratusRateCards = New System.Data.Linq.EntitySet(Of StratusRateCard)(AddressOf Me.attach_StratusRateCards, AddressOf Me.detach_StratusRateCards)
        ' Default references with nothing loaded or assigned, so Product and ProductType stay
        ' directly writable until Product1 or ProductType1 is loaded or assigned.
        Me._ProductType1 = CType(Nothing,System.Data.Linq.EntityRef(Of ProductType))
        Me._Product1 = CType(Nothing,System.Data.Linq.EntityRef(Of Product))
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set
            If ((Me._ID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Product", DbType:="Int")>  _
    Public Property Product() As System.Nullable(Of Integer)
        Get
            Return Me._Product
        End Get
        Set
            If (Me._Product.Equals(value) = false) Then
                ' Throws before any event if Product1 is already loaded or assigned; the key must
                ' then be changed through Product1 so reference and key cannot disagree.
                If Me._Product1.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._Product = value
                Me.SendPropertyChanged("Product")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DestinationName", DbType:="NVarChar(500)")>  _
    Public Property DestinationName() As String
        Get
            Return Me._DestinationName
        End Get
        Set
            If (String.Equals(Me._DestinationName, value) = false) Then
                Me.SendPropertyChanging
                Me._DestinationName = value
                Me.SendPropertyChanged("DestinationName")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' NChar(100) is fixed-length, so SQL Server pads stored values with trailing spaces to 100
    ''' characters. A value read back may therefore differ from the one set, and re-assigning the
    ''' unpadded string counts as a change.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RegularExpression", DbType:="NChar(100)")>  _
    Public Property RegularExpression() As String
        Get
            Return Me._RegularExpression
        End Get
        Set
            If (String.Equals(Me._RegularExpression, value) = false) Then
                Me.SendPropertyChanging
                Me._RegularExpression = value
                Me.SendPropertyChanged("RegularExpression")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProductType", DbType:="Int")>  _
    Public Property ProductType() As System.Nullable(Of Integer)
        Get
            Return Me._ProductType
        End Get
        Set
            If (Me._ProductType.Equals(value) = false) Then
                If Me._ProductType1.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._ProductType = value
                Me.SendPropertyChanged("ProductType")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Deleted", DbType:="Bit")>  _
    Public Property Deleted() As System.Nullable(Of Boolean)
        Get
            Return Me._Deleted
        End Get
        Set
            If (Me._Deleted.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Deleted = value
                Me.SendPropertyChanged("Deleted")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="StratusDestination_StratusRateCard", Storage:="_StratusRateCards", ThisKey:="ID", OtherKey:="DestinationID")>  _
    Public Property StratusRateCards() As System.Data.Linq.EntitySet(Of StratusRateCard)
        Get
            Return Me._StratusRateCards
        End Get
        Set
            ' Assign replaces the set's contents with the given cards, so each card removed goes
            ' through detach_StratusRateCards and each card added through attach_StratusRateCards.
            Me._StratusRateCards.Assign(value)
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="ProductType_StratusDestination", Storage:="_ProductType1", ThisKey:="ProductType", OtherKey:="ID", IsForeignKey:=true)>  _
    Public Property ProductType1() As ProductType
        Get
            Return Me._ProductType1.Entity
        End Get
        Set
            Dim previousValue As ProductType = Me._ProductType1.Entity
            ' This setter also runs when the value is unchanged but nothing has been assigned yet,
            ' so assigning Nothing to a fresh object marks the reference assigned and locks
            ' ProductType.
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._ProductType1.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If (Not (previousValue) Is Nothing) Then
                    Me._ProductType1.Entity = Nothing
                    previousValue.StratusDestinations.Remove(Me)
                End If
                Me._ProductType1.Entity = value
                If (Not (value) Is Nothing) Then
                    value.StratusDestinations.Add(Me)
                    Me._ProductType = value.ID
                Else
                    ' An empty Nullable, not 0, so the nullable column holds NULL when the
                    ' destination has no product type.
                    Me._ProductType = New System.Nullable(Of Integer)()
                End If
                Me.SendPropertyChanged("ProductType1")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Product_StratusDestination", Storage:="_Product1", ThisKey:="Product", OtherKey:="ID", IsForeignKey:=true)>  _
    Public Property Product1() As Product
        Get
            Return Me._Product1.Entity
        End Get
        Set
            Dim previousValue As Product = Me._Product1.Entity
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._Product1.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If (Not (previousValue) Is Nothing) Then
                    Me._Product1.Entity = Nothing
                    previousValue.StratusDestinations.Remove(Me)
                End If
                Me._Product1.Entity = value
                If (Not (value) Is Nothing) Then
                    value.StratusDestinations.Add(Me)
                    ' The field is written directly because the Product setter would now throw.
                    ' Product takes the new product's ID, e.g. 12 for a product whose ID is 12,
                    ' and no separate Product event is raised.
                    Me._Product = value.ID
                Else
                    Me._Product = New System.Nullable(Of Integer)()
                End If
                Me.SendPropertyChanged("Product1")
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
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
    
    ''' <summary>
    ''' Called by the EntitySet when a card is added; it raises this object's PropertyChanging, then
    ''' sets the card's StratusDestination reference to this destination.
    ''' </summary>
    Private Sub attach_StratusRateCards(ByVal entity As StratusRateCard)
        Me.SendPropertyChanging
        entity.StratusDestination = Me
    End Sub
    
    ''' <summary>
    ''' Called when a card is removed from the set; setting the card's reference to Nothing breaks
    ''' the link from the card's side.
    ''' </summary>
    Private Sub detach_StratusRateCards(ByVal entity As StratusRateCard)
        Me.SendPropertyChanging
        entity.StratusDestination = Nothing
    End Sub
End Class
