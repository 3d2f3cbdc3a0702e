''' <summary>
''' Maps one name of a branded e-mail, shared by the settings of each company that brands it.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Branded_Email_Names")>  _
Public Class Branded_Email_Name
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' These PropertyChanging args carry no property name and are shared across all instances,
    ''' reused for every raise.
    ''' </summary>
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ID As Long
    
    ''' <summary>
    ''' Holds the settings whose Name_ID equals this ID. The callbacks passed in the constructor
    ''' keep each child's back-reference pointing at the set's owner.
    ''' </summary>
    Private _Branded_Email_Settings As System.Data.Linq.EntitySet(Of Branded_Email_Setting)
    
    Public Sub New()
        MyBase.New
        Me._Branded_Email_Settings = New System.Data.Linq.EntitySet(Of Branded_Email_Setting)(AddressOf Me.attach_Branded_Email_Settings, AddressOf Me.detach_Branded_Email_Settings)
    End Sub
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="BigInt NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
    Public Property ID() As Long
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

    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Branded_Email_Name_Branded_Email_Setting", Storage:="_Branded_Email_Settings", ThisKey:="ID", OtherKey:="Name_ID")>  _
    Public Property Branded_Email_Settings() As System.Data.Linq.EntitySet(Of Branded_Email_Setting)
        Get
            Return Me._Branded_Email_Settings
        End Get
        Set
            ' Assign replaces the contents of the set, not the set itself. The instance built in
            ' the constructor, with its attach and detach callbacks, therefore stays in place.
            Me._Branded_Email_Settings.Assign(value)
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
    ''' Runs when a setting is added to the set. The owner raises PropertyChanging first so a
    ''' tracking DataContext sees it as modified; then the child's Branded_Email_Name is pointed at
    ''' this object so both sides of the association agree.
    ''' </summary>
    Private Sub attach_Branded_Email_Settings(ByVal entity As Branded_Email_Setting)
        Me.SendPropertyChanging
        entity.Branded_Email_Name = Me
    End Sub
    
    ''' <summary>
    ''' Mirrors the attach callback: on removal from the set, the child's Branded_Email_Name is
    ''' cleared to Nothing.
    ''' </summary>
    Private Sub detach_Branded_Email_Settings(ByVal entity As Branded_Email_Setting)
        Me.SendPropertyChanging
        entity.Branded_Email_Name = Nothing
    End Sub
End Class
