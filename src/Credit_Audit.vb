' Maps one row of the dbo.Credit_Audit table for LINQ to SQL. Each row records a type, a suspended
' flag, an optional payment amount, when the entry was actioned, a transaction id, a username and
' a value string. Each setter raises PropertyChanging before storing a value and PropertyChanged
' after, and only when the value actually differs, so assigning an equal value is silent. Payment
' is the only nullable column, and its setter is the only one that compares with Nullable.Equals
' instead of =.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq.Expressions


<Table(Name:="dbo.Credit_Audit")>  _
Public Class Credit_Audit
    Implements INotifyPropertyChanging, INotifyPropertyChanged
    
    ''' <summary>
    ''' Reused for every PropertyChanging notification raised by any Credit_Audit instance.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
    
    Private _ID As Long
    
    Private _Type As String
    
    Private _Suspended As Boolean
    
    Private _Payment As Nullable(Of Double)
    
    Private _Date_Actioned As DateTime
    
    Private _TransId As String
    
    Private _Username As String
    
    Private _Value As String
    
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' The key is spelled ID in upper case here, and its notification uses "ID", so handlers that
    ''' match on property names must use that exact casing.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ID", AutoSync:=AutoSync.OnInsert, DbType:="BigInt NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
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
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Type", DbType:="NVarChar(50) NOT NULL", CanBeNull:=false)>  _
    Public Property Type() As String
        Get
            Return Me._Type
        End Get
        Set
            ' The comparison is ordinal and case-sensitive, so changing "x" to "X" counts as a
            ' change and raises both events.
            If (String.Equals(Me._Type, value) = false) Then
                Me.SendPropertyChanging
                Me._Type = value
                Me.SendPropertyChanged("Type")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Suspended", DbType:="Bit NOT NULL")>  _
    Public Property Suspended() As Boolean
        Get
            Return Me._Suspended
        End Get
        Set
            ' Boolean comparison means setting False on a new object does nothing, because the
            ' field already defaults to False.
            If ((Me._Suspended = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._Suspended = value
                Me.SendPropertyChanged("Suspended")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' DbType Float without NOT NULL lets the column hold NULL, which loads as a Payment with no
    ''' value. SQL float is 64-bit, matching Double.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Payment", DbType:="Float")>  _
    Public Property Payment() As Nullable(Of Double)
        Get
            Return Me._Payment
        End Get
        Set
            ' = on two nullables yields Nothing when either side is empty, not True or False.
            ' Equals treats two empty values as equal, so Nothing over Nothing is silent, while
            ' Nothing to 0 or 0 to Nothing raises both events.
            If (Me._Payment.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._Payment = value
                Me.SendPropertyChanged("Payment")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Date_Actioned", DbType:="DateTime NOT NULL")>  _
    Public Property Date_Actioned() As DateTime
        Get
            Return Me._Date_Actioned
        End Get
        Set
            ' Date_Actioned is NOT NULL, so an object never assigned a value carries DateTime's
            ' default of year 1. That value lies below SQL Server's datetime range, so saving it
            ' fails.
            If ((Me._Date_Actioned = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._Date_Actioned = value
                Me.SendPropertyChanged("Date_Actioned")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_TransId", DbType:="NVarChar(100) NOT NULL", CanBeNull:=false)>  _
    Public Property TransId() As String
        Get
            Return Me._TransId
        End Get
        Set
            ' TransId and the two columns after it allow 100 characters. The setter does no length
            ' check, so overlong values only fail at submit.
            If (String.Equals(Me._TransId, value) = false) Then
                Me.SendPropertyChanging
                Me._TransId = value
                Me.SendPropertyChanged("TransId")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Username", DbType:="NVarChar(100) NOT NULL", CanBeNull:=false)>  _
    Public Property Username() As String
        Get
            Return Me._Username
        End Get
        Set
            If (String.Equals(Me._Username, value) = false) Then
                Me.SendPropertyChanging
                Me._Username = value
                Me.SendPropertyChanged("Username")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Value", DbType:="NVarChar(100) NOT NULL", CanBeNull:=false)>  _
    Public Property Value() As String
        Get
            Return Me._Value
        End Get
        Set
            ' Inside this setter, value is the setter's parameter, not the Value property, because
            ' the parameter shadows the member. The field is reached through Me._Value.
            If (String.Equals(Me._Value, value) = false) Then
                Me.SendPropertyChanging
                Me._Value = value
                Me.SendPropertyChanged("Value")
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
        ' A fresh PropertyChangedEventArgs is allocated only when at least one handler is
        ' attached.
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
