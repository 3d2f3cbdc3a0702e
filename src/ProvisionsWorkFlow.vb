''' <summary>
''' Maps one provisioning record of a user: which steps (invite, accept, number, RightFax,
''' confirmation) have been done.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.ProvisionsWorkflow")>  _
Public Class ProvisionsWorkFlow
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' One shared args instance with an empty property name serves every changing notification from
    ''' this class, so listeners learn only that the record is about to change.
    ''' </summary>
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ID As Integer
    
    ''' <summary>
    ''' The user is held as a Guid, while the company is held as a Long that maps to a BigInt
    ''' column.
    ''' </summary>
    Private _UserID As System.Guid
    
    ''' <summary>
    ''' Username is the only nullable column here, so it alone may hold Nothing.
    ''' </summary>
    Private _Username As String
    
    Private _CompanyID As Long
    
    ''' <summary>
    ''' Each of these five flags maps to a Bit NOT NULL column and starts False on a new record, so
    ''' a fresh row reads as no step done yet.
    ''' </summary>
    Private _Invite As Boolean
    
    Private _Accept As Boolean
    
    Private _NumberBank As Boolean
    
    Private _RightFax As Boolean
    
    Private _Confirmed As Boolean
    
    ''' <summary>
    ''' ID is an identity key the database fills on insert; AutoSync OnInsert copies the generated
    ''' value back, so a new record reads 0 before submit.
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

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UserID", DbType:="UniqueIdentifier NOT NULL")>  _
    Public Property UserID() As System.Guid
        Get
            Return Me._UserID
        End Get
        Set
            ' Guids compare by value, so assigning an equal Guid raises no events.
            If ((Me._UserID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._UserID = value
                Me.SendPropertyChanged("UserID")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Username", DbType:="NVarChar(256)")>  _
    Public Property Username() As String
        Get
            Return Me._Username
        End Get
        Set
            ' String.Equals compares ordinally and accepts Nothing on either side: Nothing to
            ' Nothing is no change, and "Bob" to "bob" counts as a change and raises both events.
            If (String.Equals(Me._Username, value) = false) Then
                Me.SendPropertyChanging
                Me._Username = value
                Me.SendPropertyChanged("Username")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CompanyID", DbType:="BigInt NOT NULL")>  _
    Public Property CompanyID() As Long
        Get
            Return Me._CompanyID
        End Get
        Set
            ' Setting the same company number raises nothing; otherwise changing, write, then
            ' changed with "CompanyID", the same order used by every setter here.
            If ((Me._CompanyID = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._CompanyID = value
                Me.SendPropertyChanged("CompanyID")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Invite", DbType:="Bit NOT NULL")>  _
    Public Property Invite() As Boolean
        Get
            Return Me._Invite
        End Get
        Set
            ' The flags are independent: the setters only skip a write when the value is unchanged
            ' and do not check any other flag, so any step can be set or cleared in any order.
            If ((Me._Invite = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._Invite = value
                Me.SendPropertyChanged("Invite")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Accept", DbType:="Bit NOT NULL")>  _
    Public Property Accept() As Boolean
        Get
            Return Me._Accept
        End Get
        Set
            If ((Me._Accept = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._Accept = value
                Me.SendPropertyChanged("Accept")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_NumberBank", DbType:="Bit NOT NULL")>  _
    Public Property NumberBank() As Boolean
        Get
            Return Me._NumberBank
        End Get
        Set
            If ((Me._NumberBank = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._NumberBank = value
                Me.SendPropertyChanged("NumberBank")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RightFax", DbType:="Bit NOT NULL")>  _
    Public Property RightFax() As Boolean
        Get
            Return Me._RightFax
        End Get
        Set
            If ((Me._RightFax = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._RightFax = value
                Me.SendPropertyChanged("RightFax")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Confirmed", DbType:="Bit NOT NULL")>  _
    Public Property Confirmed() As Boolean
        Get
            Return Me._Confirmed
        End Get
        Set
            ' Setting Confirmed to True does not touch the other four flags; each flag is stored
            ' and reported on its own.
            If ((Me._Confirmed = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._Confirmed = value
                Me.SendPropertyChanged("Confirmed")
            End If
        End Set
    End Property

    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        ' Events are raised only when a handler is attached; with none attached the setters just
        ' write the field.
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub
    
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            ' A new changed args object carries the property name, unlike the shared unnamed args
            ' used for changing.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
