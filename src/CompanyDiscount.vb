' Maps one row of the dbo.CompanyDiscount table to an object for LINQ to SQL. Each row pairs a
' group code and a product id with a discount value and a deleted flag. Every property setter
' first compares the incoming value with its backing field. Only when they differ does it raise
' PropertyChanging, store the value, and then raise PropertyChanged with the property name. That
' fixed order lets a listener such as a DataContext change tracker read the old value before the
' field is overwritten and the new value afterwards.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq.Expressions


<Table(Name:="dbo.CompanyDiscount")>  _
Public Class CompanyDiscount
    Implements INotifyPropertyChanging, INotifyPropertyChanged
    
    ''' <summary>
    ''' One shared instance with an empty property name is reused for every PropertyChanging
    ''' notification from every instance, so a handler cannot tell from it which property is about
    ''' to change.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
    
    Private _Id As Integer
    
    Private _Groupcode As String
    
    Private _ProductId As Long
    
    Private _Discount As Double
    
    Private _Deleted As Boolean
    
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' IsDbGenerated with AutoSync.OnInsert means the database assigns the identity on insert and
    ''' LINQ to SQL writes it back into this property, so a new unsaved object holds 0 until then.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
    Public Property Id() As Integer
        Get
            Return Me._Id
        End Get
        Set
            If ((Me._Id = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._Id = value
                Me.SendPropertyChanged("Id")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Groupcode", DbType:="NVarChar(50) NOT NULL", CanBeNull:=false)>  _
    Public Property Groupcode() As String
        Get
            Return Me._Groupcode
        End Get
        Set
            ' Shared String.Equals treats two Nothing values as equal and compares ordinally, so
            ' changing "a" to "A", or Nothing to an empty string, raises both events. The setter
            ' does not enforce the column's NOT NULL or 50-character limits.
            If (String.Equals(Me._Groupcode, value) = false) Then
                Me.SendPropertyChanging
                Me._Groupcode = value
                Me.SendPropertyChanged("Groupcode")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProductId", DbType:="BigInt NOT NULL")>  _
    Public Property ProductId() As Long
        Get
            Return Me._ProductId
        End Get
        Set
            If ((Me._ProductId = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ProductId = value
                Me.SendPropertyChanged("ProductId")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Discount", DbType:="Float NOT NULL")>  _
    Public Property Discount() As Double
        Get
            Return Me._Discount
        End Get
        Set
            ' Plain Double equality is used here, so assigning 0.5 over 0.5 does nothing, but NaN
            ' never equals itself, so assigning NaN raises both events every time.
            If ((Me._Discount = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._Discount = value
                Me.SendPropertyChanged("Discount")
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
    
    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        ' PropertyChangingEvent is the hidden delegate field behind the event; checking it skips
        ' the raise when no handler is attached.
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        ' A new args object is built on each call and carries the name the setter passed, so
        ' handlers can filter on it.
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
