' Stand-in for the RightFax COM API's fax server object (RFCOMAPILib.FaxServer and its coclass
' FaxServerClass), written from its callers in this service (src/Users.vb FaxServer, createRFUser,
' createRFUserAD; src/ADHelper.vb FaxServer, FixGroup). No COM here: OpenServer opens the fax server's
' own database, "RightFax", on the SQL Server that ServerName names, with System.Data.SqlClient; its
' users and groups are rows of the users and groups tables there.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Public Class FaxServer
    Private Const E_FAIL As Integer = &H80004005
    ''' <summary>The fax server's own database on its SQL Server.</summary>
    Private Const DatabaseName As String = "RightFax"

    Private _connection As SqlConnection

    ''' <summary>Host name or address of the SQL Server that holds the RightFax database.</summary>
    Public Property ServerName As String
    ''' <summary>Kept, not used: the stand-in always talks SqlClient.</summary>
    Public Property Protocol As CommunicationProtocolType
    Public Property AuthorizationUserID As String
    Public Property AuthorizationUserPassword As String
    ''' <summary>[True]: integrated security instead of AuthorizationUserID / AuthorizationUserPassword.</summary>
    Public Property UseNTAuthentication As BoolType

    ''' <summary>
    ''' Opens the RightFax database on ServerName (closing any connection this object already had).
    ''' Throws a COMException when there is no server name or the database cannot be reached.
    ''' </summary>
    Public Sub OpenServer()
        CloseServer()
        If String.IsNullOrWhiteSpace(ServerName) Then
            Throw New COMException("No fax server name was given.", E_FAIL)
        End If
        Dim b As New SqlConnectionStringBuilder()
        b.DataSource = ServerName.Trim()
        b.InitialCatalog = DatabaseName
        If UseNTAuthentication = BoolType.True Then
            b.IntegratedSecurity = True
        Else
            b.UserID = If(AuthorizationUserID, "")
            b.Password = If(AuthorizationUserPassword, "")
        End If
        Dim cnn As New SqlConnection(b.ConnectionString)
        Try
            cnn.Open()
            ' The database must be the fax server's: it has the users table.
            Using cmd As New SqlCommand("SELECT COUNT(*) FROM users", cnn)
                cmd.ExecuteScalar()
            End Using
        Catch ex As Exception
            cnn.Dispose()
            Throw New COMException("Could not open fax server '" & ServerName & "': " & ex.Message, ex)
        End Try
        _connection = cnn
    End Sub

    ''' <summary>Closes the server. Never throws; closing a server that is not open does nothing.</summary>
    Public Sub CloseServer()
        Dim cnn = _connection
        _connection = Nothing
        If cnn IsNot Nothing Then
            Try
                cnn.Dispose()
            Catch
            End Try
        End If
    End Sub

    ''' <summary>The open connection; throws a COMException when the server is not open.</summary>
    Friend ReadOnly Property Connection As SqlConnection
        Get
            Dim cnn = _connection
            If cnn Is Nothing OrElse cnn.State <> ConnectionState.Open Then
                Throw New COMException("The fax server is not open.", E_FAIL)
            End If
            Return cnn
        End Get
    End Property

    ''' <summary>The saved user with this ID; throws a COMException when there is none or the server is not open.</summary>
    Public Function User(id As String) As User
        Dim u As New User(Me)
        If Not Find(u.Store, id) Then
            Throw New COMException("User '" & id & "' does not exist on the fax server.", E_FAIL)
        End If
        Return u
    End Function

    ''' <summary>The saved group with this ID; throws a COMException when there is none or the server is not open.</summary>
    Public Function Group(id As String) As Group
        Dim g As New Group(Me)
        If Not Find(g.Store, id) Then
            Throw New COMException("Group '" & id & "' does not exist on the fax server.", E_FAIL)
        End If
        Return g
    End Function

    ''' <summary>A new, unsaved User (co_User) or Group (otGroup) of this server.</summary>
    Public Function CreateObject(type As CreateObjectType) As Object
        Select Case type
            Case CreateObjectType.co_User
                Return New User(Me)
            Case CreateObjectType.otGroup
                Return New Group(Me)
            Case Else
                Throw New COMException("Objects of type " & CInt(type).ToString() & " cannot be created.", E_FAIL)
        End Select
    End Function

    ''' <summary>Reads the row with this key into the store; False when there is none.</summary>
    Private Function Find(store As RowStore, id As String) As Boolean
        Dim cnn = Connection
        If String.IsNullOrEmpty(id) Then Return False
        Try
            Using cmd As New SqlCommand(store.SelectSql(), cnn)
                cmd.Parameters.Add(RowStore.NewParameter("@p0", SqlDbType.NVarChar, id))
                Using r = cmd.ExecuteReader()
                    If Not r.Read() Then Return False
                    store.Load(r)
                End Using
            End Using
        Catch ex As SqlException
            Throw New COMException("Could not read " & store.Table & " of the fax server: " & ex.Message, ex)
        End Try
        Return True
    End Function
End Class

''' <summary>The coclass of FaxServer: `New FaxServerClass` is the same server object.</summary>
Public Class FaxServerClass
    Inherits FaxServer
End Class
