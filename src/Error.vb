''' <summary>
''' Maps one row of dbo.Errors, the error log that Err writes.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Errors")>  _
Public Class [Error]
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' The class name is bracketed because Error is a Visual Basic keyword. These shared
    ''' PropertyChanging args carry no property name and are reused for every raise.
    ''' </summary>
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ID As Integer
    
    Private _Details As String
    
    Private _Message As String
    
    Private _ErrorDate As Date
    
    ''' <summary>
    ''' This plain column has no association behind it. Nothing stores NULL, and a value is not
    ''' checked against any Company row on this object.
    ''' </summary>
    Private _CompanyID As System.Nullable(Of Long)
    
    Private _Username As String
    
    ''' <summary>
    ''' The database fills this identity at insert, and AutoSync.OnInsert copies it back after
    ''' SubmitChanges.
    ''' </summary>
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

    ''' <summary>
    ''' Details and Message are NVarChar(MAX), so their columns impose no length limit.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Details", DbType:="NVarChar(MAX)")>  _
    Public Property Details() As String
        Get
            Return Me._Details
        End Get
        Set
            If (String.Equals(Me._Details, value) = false) Then
                Me.SendPropertyChanging
                Me._Details = value
                Me.SendPropertyChanged("Details")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Message", DbType:="NVarChar(MAX)")>  _
    Public Property Message() As String
        Get
            Return Me._Message
        End Get
        Set
            If (String.Equals(Me._Message, value) = false) Then
                Me.SendPropertyChanging
                Me._Message = value
                Me.SendPropertyChanged("Message")
            End If
        End Set
    End Property

    ''' <summary>
    ''' ErrorDate is NOT NULL, and the default Date value lies below SQL Server's datetime range. An
    ''' Error submitted without setting it therefore fails at insert.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ErrorDate", DbType:="DateTime NOT NULL")>  _
    Public Property ErrorDate() As Date
        Get
            Return Me._ErrorDate
        End Get
        Set
            ' DateTime equality compares ticks and ignores Kind, so the same instant with a
            ' different Kind raises no events.
            If ((Me._ErrorDate = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._ErrorDate = value
                Me.SendPropertyChanged("ErrorDate")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CompanyID", DbType:="BigInt")>  _
    Public Property CompanyID() As System.Nullable(Of Long)
        Get
            Return Me._CompanyID
        End Get
        Set
            ' Nullable(Of Long).Equals treats two Nothing values as equal, while Nothing to 5 is a
            ' change that raises both events.
            If (Me._CompanyID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._CompanyID = value
                Me.SendPropertyChanged("CompanyID")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Username", DbType:="NVarChar(256)")>  _
    Public Property Username() As String
        Get
            Return Me._Username
        End Get
        Set
            ' String.Equals compares ordinally and treats Nothing and "" as different.
            If (String.Equals(Me._Username, value) = false) Then
                Me.SendPropertyChanging
                Me._Username = value
                Me.SendPropertyChanged("Username")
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
    ''' The event args carrying the property name are allocated only when a handler is attached.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
