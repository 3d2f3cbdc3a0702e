''' <summary>
''' Maps one rate card, joining a Stratus configuration to a destination.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.StratusRateCard")>  _
Public Class StratusRateCard
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' One shared empty-named PropertyChangingEventArgs is reused for the keys and for both
    ''' associations.
    ''' </summary>
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ID As Integer
    
    ''' <summary>
    ''' This is a nullable foreign key to StratusConfiguration.ID, where Nothing means no
    ''' configuration. It is kept in step with _StratusConfiguration by the association setter
    ''' below.
    ''' </summary>
    Private _ProductConfiguration As System.Nullable(Of Integer)
    
    ''' <summary>
    ''' This is a nullable foreign key to StratusDestination.ID. The StratusDestination setter
    ''' writes it directly so that it always matches the assigned destination.
    ''' </summary>
    Private _DestinationID As System.Nullable(Of Integer)
    
    ''' <summary>
    ''' This holds the parent configuration once it is loaded or assigned. Its
    ''' HasLoadedOrAssignedValue decides whether the raw key may still be changed.
    ''' </summary>
    Private _StratusConfiguration As System.Data.Linq.EntityRef(Of StratusConfiguration)
    
    Private _StratusDestination As System.Data.Linq.EntityRef(Of StratusDestination)
    
    ''' <summary>
    ''' Both references start as default, empty EntityRef values, so HasLoadedOrAssignedValue is
    ''' False. The key properties can then be set freely until a parent entity is loaded or
    ''' assigned.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me._StratusConfiguration = CType(Nothing,System.Data.Linq.EntityRef(Of StratusConfiguration))
        Me._StratusDestination = CType(Nothing,System.Data.Linq.EntityRef(Of StratusDestination))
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

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProductConfiguration", DbType:="Int")>  _
    Public Property ProductConfiguration() As System.Nullable(Of Integer)
        Get
            Return Me._ProductConfiguration
        End Get
        Set
            ' Nullable Equals treats two Nothing values as equal and compares numbers by value.
            ' Nothing to 3 raises events, while 3 to 3 does not.
            If (Me._ProductConfiguration.Equals(value) = false) Then
                ' Once a configuration is loaded or assigned, the key can only change through the
                ' StratusConfiguration property. Setting it directly throws, because the reference
                ' would otherwise point at a different row than the key.
                If Me._StratusConfiguration.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._ProductConfiguration = value
                Me.SendPropertyChanged("ProductConfiguration")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DestinationID", DbType:="Int")>  _
    Public Property DestinationID() As System.Nullable(Of Integer)
        Get
            Return Me._DestinationID
        End Get
        Set
            If (Me._DestinationID.Equals(value) = false) Then
                ' This uses the same rule as for the configuration key. After a destination is
                ' loaded or assigned, DestinationID cannot be set on its own.
                If Me._StratusDestination.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging
                Me._DestinationID = value
                Me.SendPropertyChanged("DestinationID")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="StratusConfiguration_StratusRateCard", Storage:="_StratusConfiguration", ThisKey:="ProductConfiguration", OtherKey:="ID", IsForeignKey:=true)>  _
    Public Property StratusConfiguration() As StratusConfiguration
        Get
            Return Me._StratusConfiguration.Entity
        End Get
        Set
            Dim previousValue As StratusConfiguration = Me._StratusConfiguration.Entity
            ' The OrElse branch also lets the first assignment through when nothing has been
            ' loaded yet, even if the value equals the current Nothing. That marks the reference
            ' as assigned.
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._StratusConfiguration.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                ' The reference is cleared before the card leaves the old parent's
                ' StratusRateCards, so that by the time that collection is updated, the card no
                ' longer points back at the old parent.
                If (Not (previousValue) Is Nothing) Then
                    Me._StratusConfiguration.Entity = Nothing
                    previousValue.StratusRateCards.Remove(Me)
                End If
                Me._StratusConfiguration.Entity = value
                If (Not (value) Is Nothing) Then
                    value.StratusRateCards.Add(Me)
                    ' This writes the field, not the ProductConfiguration property, because the
                    ' property would throw now that a value is assigned. For example, moving a
                    ' card from configuration 3 to configuration 7 removes it from 3's list, adds
                    ' it to 7's, and sets the key to 7.
                    Me._ProductConfiguration = value.ID
                Else
                    ' Assigning Nothing detaches the card, and the key becomes Nothing instead of
                    ' keeping the old ID.
                    Me._ProductConfiguration = CType(Nothing,System.Nullable(Of Integer))
                End If
                Me.SendPropertyChanged("StratusConfiguration")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="StratusDestination_StratusRateCard", Storage:="_StratusDestination", ThisKey:="DestinationID", OtherKey:="ID", IsForeignKey:=true)>  _
    Public Property StratusDestination() As StratusDestination
        Get
            Return Me._StratusDestination.Entity
        End Get
        Set
            Dim previousValue As StratusDestination = Me._StratusDestination.Entity
            ' The condition mirrors the configuration setter. It runs on a real change or on the
            ' first assignment before any destination has been loaded.
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._StratusDestination.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                If (Not (previousValue) Is Nothing) Then
                    Me._StratusDestination.Entity = Nothing
                    previousValue.StratusRateCards.Remove(Me)
                End If
                Me._StratusDestination.Entity = value
                If (Not (value) Is Nothing) Then
                    value.StratusRateCards.Add(Me)
                    ' The key is set from the new destination's ID through the field, bypassing
                    ' the guard in DestinationID. Passing Nothing instead clears the key on the
                    ' Else branch.
                    Me._DestinationID = value.ID
                Else
                    Me._DestinationID = CType(Nothing,System.Nullable(Of Integer))
                End If
                Me.SendPropertyChanged("StratusDestination")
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
    ''' This is raised once per association or key change, after both the reference and its key have
    ''' been updated.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
