' Maps one row of the dbo.Company_Discount_Audit table for LINQ to SQL, keyed by a
' database-generated 64-bit id. Each row holds a group code, an action, who performed it, a
' free-text data payload and a timestamp. Every setter follows one pattern: it returns early when
' the new value equals the stored one. Otherwise it raises PropertyChanging, assigns the field,
' and raises PropertyChanged naming the property. The events carry no old or new values, so
' anything tracking changes must read the property itself on either side of the assignment.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq.Expressions


<Table(Name:="dbo.Company_Discount_Audit")>  _
Public Class Company_Discount_Audit
    Implements INotifyPropertyChanging, INotifyPropertyChanged
    
    ''' <summary>
    ''' Shared across all instances; the empty name tells PropertyChanging handlers only that
    ''' something on the object is changing.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
    
    Private _Id As Long
    
    Private _Groupcode As String
    
    Private _Action As String
    
    Private _ActionBy As String
    
    Private _Data As String
    
    Private _Date As DateTime
    
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' Storage names the field LINQ to SQL reads and writes directly, so rows loaded from the
    ''' database and the identity copied back after an insert fill _Id without raising either event.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Id", AutoSync:=AutoSync.OnInsert, DbType:="BigInt NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
    Public Property Id() As Long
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
    
    ''' <summary>
    ''' Group code is the only column this table shares with CompanyDiscount. The setter accepts
    ''' Nothing even though the column is NOT NULL, so a missing value only fails when the row is
    ''' saved.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Groupcode", DbType:="NVarChar(50) NOT NULL", CanBeNull:=false)>  _
    Public Property Groupcode() As String
        Get
            Return Me._Groupcode
        End Get
        Set
            If (String.Equals(Me._Groupcode, value) = false) Then
                Me.SendPropertyChanging
                Me._Groupcode = value
                Me.SendPropertyChanged("Groupcode")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Action", DbType:="NVarChar(50) NOT NULL", CanBeNull:=false)>  _
    Public Property Action() As String
        Get
            Return Me._Action
        End Get
        Set
            If (String.Equals(Me._Action, value) = false) Then
                Me.SendPropertyChanging
                Me._Action = value
                Me.SendPropertyChanged("Action")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' NVarChar(50) caps the stored name at 50 characters. A longer string passes this setter
    ''' unchanged and is only rejected by the database on submit.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ActionBy", DbType:="NVarChar(50) NOT NULL", CanBeNull:=false)>  _
    Public Property ActionBy() As String
        Get
            Return Me._ActionBy
        End Get
        Set
            If (String.Equals(Me._ActionBy, value) = false) Then
                Me.SendPropertyChanging
                Me._ActionBy = value
                Me.SendPropertyChanged("ActionBy")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' UpdateCheck.Never leaves this Text column out of the optimistic-concurrency comparison on
    ''' update, since SQL Server's text type cannot be compared with equality. A concurrent edit
    ''' that touches only Data is therefore not detected.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Data", DbType:="Text NOT NULL", CanBeNull:=false, UpdateCheck:=UpdateCheck.Never)>  _
    Public Property Data() As String
        Get
            Return Me._Data
        End Get
        Set
            If (String.Equals(Me._Data, value) = false) Then
                Me.SendPropertyChanging
                Me._Data = value
                Me.SendPropertyChanged("Data")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Date is a Visual Basic keyword, so the property name is bracketed, and Name:="Date" states
    ''' the column name explicitly.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Date", Name:="Date", DbType:="DateTime NOT NULL")>  _
    Public Property [Date]() As DateTime
        Get
            Return Me._Date
        End Get
        Set
            ' DateTime equality compares ticks only, so assigning the same instant with a
            ' different Kind, such as local versus UTC, raises no events and keeps the old Kind.
            If ((Me._Date = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._Date = value
                Me.SendPropertyChanged("Date")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        ' The name passed is the literal from the setter, "Date", which matches the column name
        ' rather than the bracketed identifier.
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
