' Stand-in for the RightFax COM API's user object (RFCOMAPILib.User), written from its callers in this
' service (src/Users.vb createRFUser, createRFUserAD; src/ADHelper.vb FixGroup): only the properties
' they set and read, and Save. A user is a row of the RightFax database's users table; its group is
' stored as the group's ID (users.groupid).
Imports System.Data

Public Class User
    Private Shared ReadOnly Columns As RowColumn() = {
        New RowColumn("username", SqlDbType.NVarChar),
        New RowColumn("personalvoicenumber", SqlDbType.NVarChar),
        New RowColumn("personalfaxnumber", SqlDbType.NVarChar),
        New RowColumn("generalfaxnumber", SqlDbType.NVarChar),
        New RowColumn("emailaddress", SqlDbType.NVarChar),
        New RowColumn("password", SqlDbType.NVarChar),
        New RowColumn("userdidnumber", SqlDbType.NVarChar),
        New RowColumn("routeinfo", SqlDbType.NVarChar),
        New RowColumn("routetype", SqlDbType.Int),
        New RowColumn("notifyinfo", SqlDbType.NVarChar),
        New RowColumn("notifytype", SqlDbType.Int),
        New RowColumn("defaultfromname", SqlDbType.NVarChar),
        New RowColumn("isntauthenticationrequired", SqlDbType.Bit),
        New RowColumn("groupid", SqlDbType.NVarChar),
        New RowColumn("routefmt", SqlDbType.Int),
        New RowColumn("webclientimageformat", SqlDbType.Int)
    }

    Private ReadOnly _server As FaxServer
    Friend ReadOnly Store As New RowStore("users", New RowColumn("userid", SqlDbType.NVarChar), Columns)
    Private _group As Group

    Friend Sub New(server As FaxServer)
        _server = server
    End Sub

    Public Property ID As String
        Get
            Return Store.GetString("userid")
        End Get
        Set(value As String)
            Store.SetValue("userid", value)
        End Set
    End Property

    Public Property UserName As String
        Get
            Return Store.GetString("username")
        End Get
        Set(value As String)
            Store.SetValue("username", value)
        End Set
    End Property

    Public Property PersonalVoiceNumber As String
        Get
            Return Store.GetString("personalvoicenumber")
        End Get
        Set(value As String)
            Store.SetValue("personalvoicenumber", value)
        End Set
    End Property

    Public Property PersonalFaxNumber As String
        Get
            Return Store.GetString("personalfaxnumber")
        End Get
        Set(value As String)
            Store.SetValue("personalfaxnumber", value)
        End Set
    End Property

    Public Property GeneralFaxNumber As String
        Get
            Return Store.GetString("generalfaxnumber")
        End Get
        Set(value As String)
            Store.SetValue("generalfaxnumber", value)
        End Set
    End Property

    Public Property EmailAddress As String
        Get
            Return Store.GetString("emailaddress")
        End Get
        Set(value As String)
            Store.SetValue("emailaddress", value)
        End Set
    End Property

    Public Property Password As String
        Get
            Return Store.GetString("password")
        End Get
        Set(value As String)
            Store.SetValue("password", value)
        End Set
    End Property

    ''' <summary>The user's DID (inbound) number, as digits; stored in users.userdidnumber.</summary>
    Public Property DIDNumber As String
        Get
            Return Store.GetString("userdidnumber")
        End Get
        Set(value As String)
            Store.SetValue("userdidnumber", value)
        End Set
    End Property

    Public Property RouteInfo As String
        Get
            Return Store.GetString("routeinfo")
        End Get
        Set(value As String)
            Store.SetValue("routeinfo", value)
        End Set
    End Property

    ''' <summary>How received faxes are routed (the service passes 5, 11, 12, 14 and others).</summary>
    Public Property RouteType As Integer
        Get
            Return Store.GetInt32("routetype")
        End Get
        Set(value As Integer)
            Store.SetValue("routetype", value)
        End Set
    End Property

    Public Property NotifyInfo As String
        Get
            Return Store.GetString("notifyinfo")
        End Get
        Set(value As String)
            Store.SetValue("notifyinfo", value)
        End Set
    End Property

    Public Property NotifyType As NotifyType
        Get
            Return CType(Store.GetInt32("notifytype"), NotifyType)
        End Get
        Set(value As NotifyType)
            Store.SetValue("notifytype", CInt(value))
        End Set
    End Property

    Public Property DefaultFromName As String
        Get
            Return Store.GetString("defaultfromname")
        End Get
        Set(value As String)
            Store.SetValue("defaultfromname", value)
        End Set
    End Property

    Public Property IsNTAuthenticationRequired As BoolType
        Get
            Dim v = Store.GetValue("isntauthenticationrequired")
            Return If(v IsNot Nothing AndAlso CBool(v), BoolType.True, BoolType.False)
        End Get
        Set(value As BoolType)
            Store.SetValue("isntauthenticationrequired", value <> BoolType.False)
        End Set
    End Property

    ''' <summary>
    ''' The user's group (a Group of the same server, as FaxServer.Group gives it). Stored as the group's
    ''' ID, taken when the user is saved. Reading it for a saved user looks the group up; Nothing when
    ''' the user has none or the group is gone.
    ''' </summary>
    Public Property MemberOfGroup As Group
        Get
            If _group Is Nothing Then
                Dim gid = Store.GetString("groupid")
                If Not String.IsNullOrEmpty(gid) Then
                    Try
                        _group = _server.Group(gid)
                    Catch
                        Return Nothing
                    End Try
                End If
            End If
            Return _group
        End Get
        Set(value As Group)
            _group = value
            Store.SetValue("groupid", If(value Is Nothing, Nothing, value.ID))
        End Set
    End Property

    Public Property RouteFormat As UserRouteFormatType
        Get
            Return CType(Store.GetInt32("routefmt"), UserRouteFormatType)
        End Get
        Set(value As UserRouteFormatType)
            Store.SetValue("routefmt", CInt(value))
        End Set
    End Property

    Public Property WebClientImageFormat As UserRouteFormatType
        Get
            Return CType(Store.GetInt32("webclientimageformat"), UserRouteFormatType)
        End Get
        Set(value As UserRouteFormatType)
            Store.SetValue("webclientimageformat", CInt(value))
        End Set
    End Property

    ''' <summary>
    ''' Writes the user to the users table of the server's RightFax database: updates the row with its
    ''' ID when there is one, else inserts it. Throws a COMException when the server is not open, the
    ''' user has no ID, or the database refuses the row.
    ''' </summary>
    Public Sub Save()
        Dim cnn = _server.Connection
        If _group IsNot Nothing AndAlso Not String.Equals(_group.ID, Store.GetString("groupid"), StringComparison.Ordinal) Then
            Store.SetValue("groupid", _group.ID)
        End If
        Store.Save(cnn, "User")
    End Sub
End Class
