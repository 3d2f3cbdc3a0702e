' Maps one row of the dbo.ScheduledEmails table for LINQ to SQL. Each row holds recipients, a
' subject, optional body text, a format and a file path, the time to send, a sent flag, an
' optional error message and an optional time it was sent. Each setter ignores an assignment equal
' to the current value. Otherwise it brackets the field update with PropertyChanging and
' PropertyChanged, raised in that order. Receipients and Subject are the only NOT NULL strings.
' FilePath, BodyText, Format and ErrorMessage accept NULL and load as Nothing.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq.Expressions


<Table(Name:="dbo.ScheduledEmails")>  _
Public Class ScheduledEmail
    Implements INotifyPropertyChanging, INotifyPropertyChanged
    
    ''' <summary>
    ''' A single shared args object with an empty name is used for every PropertyChanging raised by
    ''' this class.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
    
    Private _id As Integer
    
    Private _FilePath As String
    
    Private _Receipients As String
    
    Private _Subject As String
    
    Private _BodyText As String
    
    Private _Format As String
    
    Private _DateTimeToSend As DateTime
    
    Private _Sent As Boolean
    
    Private _ErrorMessage As String
    
    Private _SentAtDateTime As Nullable(Of DateTime)
    
    Public Sub New()
        MyBase.New
    End Sub
    
    ''' <summary>
    ''' The key is spelled id in lower case, and its PropertyChanged name is "id". An unsaved object
    ''' holds 0 until the database assigns the identity on insert.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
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
    
    ''' <summary>
    ''' This is the only column here with no NOT NULL and no CanBeNull setting. It allows up to 500
    ''' characters, which the setter does not check.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_FilePath", DbType:="NVarChar(500)")>  _
    Public Property FilePath() As String
        Get
            Return Me._FilePath
        End Get
        Set
            If (String.Equals(Me._FilePath, value) = false) Then
                Me.SendPropertyChanging
                Me._FilePath = value
                Me.SendPropertyChanged("FilePath")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' The name keeps the spelling Receipients in the property, field and notification string, so
    ''' any binding or handler must use that spelling. Text columns like this one are excluded from
    ''' the update concurrency check.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Receipients", DbType:="Text NOT NULL", CanBeNull:=false, UpdateCheck:=UpdateCheck.Never)>  _
    Public Property Receipients() As String
        Get
            Return Me._Receipients
        End Get
        Set
            If (String.Equals(Me._Receipients, value) = false) Then
                Me.SendPropertyChanging
                Me._Receipients = value
                Me.SendPropertyChanged("Receipients")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Subject", DbType:="NVarChar(150) NOT NULL", CanBeNull:=false)>  _
    Public Property Subject() As String
        Get
            Return Me._Subject
        End Get
        Set
            If (String.Equals(Me._Subject, value) = false) Then
                Me.SendPropertyChanging
                Me._Subject = value
                Me.SendPropertyChanged("Subject")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' BodyText is nullable Text and excluded from concurrency checks, so changes to it alone are
    ''' not compared against the stored row on update.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_BodyText", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
    Public Property BodyText() As String
        Get
            Return Me._BodyText
        End Get
        Set
            If (String.Equals(Me._BodyText, value) = false) Then
                Me.SendPropertyChanging
                Me._BodyText = value
                Me.SendPropertyChanged("BodyText")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' NChar(10) is fixed-length, so a value such as "abc" is stored padded with spaces to 10
    ''' characters. After a reload, String.Equals against the unpadded "abc" reports a change.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Format", DbType:="NChar(10)")>  _
    Public Property Format() As String
        Get
            Return Me._Format
        End Get
        Set
            If (String.Equals(Me._Format, value) = false) Then
                Me.SendPropertyChanging
                Me._Format = value
                Me.SendPropertyChanged("Format")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' SQL Server datetime stores time in steps of about 3.33 ms. A value saved and reloaded can
    ''' therefore differ in its milliseconds from the one assigned.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DateTimeToSend", DbType:="DateTime NOT NULL")>  _
    Public Property DateTimeToSend() As DateTime
        Get
            Return Me._DateTimeToSend
        End Get
        Set
            If ((Me._DateTimeToSend = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._DateTimeToSend = value
                Me.SendPropertyChanged("DateTimeToSend")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Sent", DbType:="Bit NOT NULL")>  _
    Public Property Sent() As Boolean
        Get
            Return Me._Sent
        End Get
        Set
            ' Sent defaults to False on a new object, so assigning False before the first save
            ' raises no events.
            If ((Me._Sent = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._Sent = value
                Me.SendPropertyChanged("Sent")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ErrorMessage", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
    Public Property ErrorMessage() As String
        Get
            Return Me._ErrorMessage
        End Get
        Set
            ' ErrorMessage is nullable Text. Setting Nothing over Nothing is silent, but setting
            ' an empty string over Nothing raises both events.
            If (String.Equals(Me._ErrorMessage, value) = false) Then
                Me.SendPropertyChanging
                Me._ErrorMessage = value
                Me.SendPropertyChanged("ErrorMessage")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SentAtDateTime", DbType:="DateTime")>  _
    Public Property SentAtDateTime() As Nullable(Of DateTime)
        Get
            Return Me._SentAtDateTime
        End Get
        Set
            ' Equals is used because = on nullables yields Nothing when either side is empty. With
            ' Equals, Nothing over Nothing is equal, while Nothing to a value is not.
            If (Me._SentAtDateTime.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._SentAtDateTime = value
                Me.SendPropertyChanged("SentAtDateTime")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        ' PropertyChangingEvent is the delegate behind the event; it stays Nothing until a handler
        ' subscribes.
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        ' Passes the exact name string from each setter, including the lower-case "id" and the
        ' spelling "Receipients".
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
