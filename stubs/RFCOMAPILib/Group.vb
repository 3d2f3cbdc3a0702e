' Stand-in for the RightFax COM API's group object (RFCOMAPILib.Group), written from its callers in
' this service (src/ADHelper.vb FixGroup; src/Users.vb, which hands it to User.MemberOfGroup): only the
' properties they set, and Save. A group is a row of the RightFax database's groups table.
Imports System.Data

Public Class Group
    Private Shared ReadOnly Columns As RowColumn() = {
        New RowColumn("notifytype", SqlDbType.Int),
        New RowColumn("faxagedeleted", SqlDbType.Int),
        New RowColumn("faxagefailed", SqlDbType.Int),
        New RowColumn("faxageincomplete", SqlDbType.Int),
        New RowColumn("faxagenew", SqlDbType.Int),
        New RowColumn("faxagereceived", SqlDbType.Int),
        New RowColumn("faxagesent", SqlDbType.Int)
    }

    Private ReadOnly _server As FaxServer
    Friend ReadOnly Store As New RowStore("groups", New RowColumn("groupid", SqlDbType.NVarChar), Columns)

    Friend Sub New(server As FaxServer)
        _server = server
    End Sub

    Public Property ID As String
        Get
            Return Store.GetString("groupid")
        End Get
        Set(value As String)
            Store.SetValue("groupid", value)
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

    ''' <summary>Days a deleted fax is kept (the service sets "30").</summary>
    Public Property FaxAgeDeleted As Integer
        Get
            Return Store.GetInt32("faxagedeleted")
        End Get
        Set(value As Integer)
            Store.SetValue("faxagedeleted", value)
        End Set
    End Property

    Public Property FaxAgeFailed As Integer
        Get
            Return Store.GetInt32("faxagefailed")
        End Get
        Set(value As Integer)
            Store.SetValue("faxagefailed", value)
        End Set
    End Property

    Public Property FaxAgeIncomplete As Integer
        Get
            Return Store.GetInt32("faxageincomplete")
        End Get
        Set(value As Integer)
            Store.SetValue("faxageincomplete", value)
        End Set
    End Property

    Public Property FaxAgeNew As Integer
        Get
            Return Store.GetInt32("faxagenew")
        End Get
        Set(value As Integer)
            Store.SetValue("faxagenew", value)
        End Set
    End Property

    Public Property FaxAgeReceived As Integer
        Get
            Return Store.GetInt32("faxagereceived")
        End Get
        Set(value As Integer)
            Store.SetValue("faxagereceived", value)
        End Set
    End Property

    Public Property FaxAgeSent As Integer
        Get
            Return Store.GetInt32("faxagesent")
        End Get
        Set(value As Integer)
            Store.SetValue("faxagesent", value)
        End Set
    End Property

    ''' <summary>
    ''' Writes the group to the groups table of the server's RightFax database: updates the row with its
    ''' ID when there is one, else inserts it. Throws a COMException when the server is not open, the
    ''' group has no ID, or the database refuses the row.
    ''' </summary>
    Public Sub Save()
        Store.Save(_server.Connection, "Group")
    End Sub
End Class
