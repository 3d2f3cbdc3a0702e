' Maps one row of dbo.SystemEmailTemplates for LINQ to SQL, holding an identity key, a template
' name and the template body. Setters compare, raise PropertyChanging, write, then raise
' PropertyChanged, so only real changes reach change tracking.
Imports System.Data.Linq

<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.SystemEmailTemplates")>  _
Public Class SystemEmailTemplate
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _id As Integer
    
    Private _TemplateName As String
    
    Private _Template As String
    
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' The key here is lower-case id. The database generates it, and AutoSync.OnInsert copies it
    ''' back into _id after insert.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set
            If ((Me._id = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_TemplateName", DbType:="NVarChar(MAX) NOT NULL", CanBeNull:=false)>  _
    Public Property TemplateName() As String
        Get
            Return Me._TemplateName
        End Get
        Set
            If (String.Equals(Me._TemplateName, value) = false) Then
                Me.SendPropertyChanging
                Me._TemplateName = value
                Me.SendPropertyChanged("TemplateName")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' SQL Server cannot compare Text values with =, so UpdateCheck.Never keeps this column out of
    ''' the optimistic concurrency check on update and delete. Conflicting edits are then detected
    ''' only through the other columns.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Template", DbType:="Text NOT NULL", CanBeNull:=false, UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>  _
    Public Property Template() As String
        Get
            Return Me._Template
        End Get
        Set
            If (String.Equals(Me._Template, value) = false) Then
                Me.SendPropertyChanging
                Me._Template = value
                Me.SendPropertyChanged("Template")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' Passes the same shared args for every property, as held by emptyChangingEventArgs above.
    ''' </summary>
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
End Class
