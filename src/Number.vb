''' <summary>
''' Maps one fax number of a number bank. A number is free while UserID is null; allocating it
''' records the user, the company, when and by whom.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Numbers")>  _
Public Class Number
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' Every Number shares this one object as the argument of each PropertyChanging event, so the
    ''' event names no property.
    ''' </summary>
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ID As Integer
    
    Private _NumberBankID As Integer
    
    Private _Fax As String
    
    Private _UserID As System.Nullable(Of System.Guid)
    
    Private _CompanyID As System.Nullable(Of Long)
    
    Private _DateAllocated As System.Nullable(Of Date)
    
    Private _AllocatedBy As String
    
    ''' <summary>
    ''' The database generates this value on insert, and AutoSync.OnInsert reads it back into _ID.
    ''' It stays 0 until the row is submitted.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set
            If ((Me._ID = value)  _
                        = false) Then
                ' The changing notice comes before the field is written so a tracking DataContext
                ' sees the old value first. Each setter in this class keeps this changing, write,
                ' changed order.
                Me.SendPropertyChanging
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A plain Integer maps this Int NOT NULL column, so a new Number holds 0 here until a bank ID
    ''' is assigned. Nothing in this class checks that the bank exists.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_NumberBankID", DbType:="Int NOT NULL")>  _
    Public Property NumberBankID() As Integer
        Get
            Return Me._NumberBankID
        End Get
        Set
            If ((Me._NumberBankID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._NumberBankID = value
                Me.SendPropertyChanged("NumberBankID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' CanBeNull:=False declares the column non-null, but the setter itself does not refuse
    ''' Nothing.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Fax", DbType:="NVarChar(50) NOT NULL", CanBeNull:=false)>  _
    Public Property Fax() As String
        Get
            Return Me._Fax
        End Get
        Set
            If (String.Equals(Me._Fax, value) = false) Then
                Me.SendPropertyChanging
                Me._Fax = value
                Me.SendPropertyChanged("Fax")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UserID", DbType:="UniqueIdentifier")>  _
    Public Property UserID() As System.Nullable(Of System.Guid)
        Get
            Return Me._UserID
        End Get
        Set
            ' Nullable.Equals counts two empty values as equal, so clearing an already free number
            ' raises no events. Setting a Guid over Nothing does raise them.
            If (Me._UserID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._UserID = value
                Me.SendPropertyChanged("UserID")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CompanyID", DbType:="BigInt")>  _
    Public Property CompanyID() As System.Nullable(Of Long)
        Get
            Return Me._CompanyID
        End Get
        Set
            ' Nullable(Of Long) matches BigInt. The same Equals rule applies as for UserID, so
            ' Nothing over Nothing is no change.
            If (Me._CompanyID.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._CompanyID = value
                Me.SendPropertyChanged("CompanyID")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DateAllocated", DbType:="DateTime")>  _
    Public Property DateAllocated() As System.Nullable(Of Date)
        Get
            Return Me._DateAllocated
        End Get
        Set
            ' DateTime equality compares ticks and ignores Kind. A Local and a Utc value with
            ' equal ticks count as the same, so no events fire and the stored Kind is kept.
            If (Me._DateAllocated.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._DateAllocated = value
                Me.SendPropertyChanged("DateAllocated")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AllocatedBy", DbType:="NVarChar(150)")>  _
    Public Property AllocatedBy() As String
        Get
            Return Me._AllocatedBy
        End Get
        Set
            ' The comparison is ordinal and accepts Nothing. NVarChar(150) is only the declared
            ' column width, and the setter enforces no length.
            If (String.Equals(Me._AllocatedBy, value) = false) Then
                Me.SendPropertyChanging
                Me._AllocatedBy = value
                Me.SendPropertyChanged("AllocatedBy")
            End If
        End Set
    End Property

    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        ' PropertyChangingEvent is the hidden delegate field VB creates for the event. Testing it
        ' skips raising when no handler is attached.
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        ' The Nothing check also avoids allocating a new PropertyChangedEventArgs on every write
        ' when nobody listens.
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
