''' <summary>
''' Maps one row of dbo.aspnet_Membership. Passwords are stored clear, so Password is the user's own.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.aspnet_Membership")>  _
Public Class aspnet_Membership
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' Shared by every instance and sent with each PropertyChanging event, which therefore names no
    ''' property.
    ''' </summary>
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    ''' <summary>
    ''' Primary key. The aspnet_User association for aspnet_Membership matches it against
    ''' aspnet_User.UserId.
    ''' </summary>
    Private _UserId As System.Guid
    
    Private _Email As String
    
    Private _Password As String
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UserId", DbType:="UniqueIdentifier NOT NULL", IsPrimaryKey:=true)>  _
    Public Property UserId() As System.Guid
        Get
            Return Me._UserId
        End Get
        Set
            ' This class holds no reference to guard, so unlike the key setters in UserData it can
            ' change at any time. An equal Guid raises nothing.
            If ((Me._UserId = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._UserId = value
                Me.SendPropertyChanged("UserId")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Email", DbType:="NVarChar(256)")>  _
    Public Property Email() As String
        Get
            Return Me._Email
        End Get
        Set
            If (String.Equals(Me._Email, value) = false) Then
                Me.SendPropertyChanging
                Me._Email = value
                Me.SendPropertyChanged("Email")
            End If
        End Set
    End Property

    ''' <summary>
    ''' CanBeNull False tells LINQ to SQL the column may not hold NULL. The setter itself still
    ''' accepts Nothing, and String.Equals treats Nothing and an empty string as different.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Password", DbType:="NVarChar(128) NOT NULL", CanBeNull:=false)>  _
    Public Property Password() As String
        Get
            Return Me._Password
        End Get
        Set
            If (String.Equals(Me._Password, value) = false) Then
                Me.SendPropertyChanging
                Me._Password = value
                Me.SendPropertyChanged("Password")
            End If
        End Set
    End Property

    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    ''' <summary>
    ''' Raised before every field write, so the change tracker can record the old values first.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub
    
    ''' <summary>
    ''' Each call builds new arguments holding the name of the property that changed.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
