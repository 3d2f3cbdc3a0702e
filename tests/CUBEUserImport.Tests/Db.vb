Imports System.Configuration
Imports System.Data.SqlClient

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Reads and writes the databases behind the SQL Server stand-in for the tests, and builds
''' UserImports rows the way the portal writes them.
''' </summary>
Module Db
    Public ReadOnly CubeCnn As String = ConfigurationManager.ConnectionStrings("CUBEUserImport.My.MySettings.CubeCnn").ConnectionString
    Public ReadOnly RightfaxCnn As String = ConfigurationManager.ConnectionStrings("CUBEUserImport.My.MySettings.RightfaxCnn").ConnectionString

    ''' <summary>Runs a query whose values are @p0, @p1, ... and returns its first result table.</summary>
    Public Function Query(ByVal cnn As String, ByVal sql As String, ParamArray values() As Object) As DataTable
        Using con As New SqlConnection(cnn), cmd As New SqlCommand(sql, con)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
            Next
            Dim dt As New DataTable
            con.Open()
            dt.Load(cmd.ExecuteReader())
            Return dt
        End Using
    End Function

    Public Function Unique(ByVal prefix As String) As String
        Return prefix & Guid.NewGuid.ToString("N").Substring(0, 8)
    End Function

    ''' <summary>One user row of an upload; the columns the portal writes, all as text.</summary>
    Public Function UserRow(ByVal reference As String, Optional ByVal inbound As Boolean = True, Optional ByVal outbound As Boolean = True,
                            Optional ByVal sendInvitation As Boolean = False, Optional ByVal adUser As String = "",
                            Optional ByVal username As String = "", Optional ByVal fax As String = "", Optional ByVal type As String = "") As Dictionary(Of String, String)
        Return New Dictionary(Of String, String) From {
            {"Reference", reference}, {"Name", "Name" & reference}, {"Surname", "Surname"}, {"Phone", "0215551234"},
            {"Email", reference & "@example.com"}, {"Fax", fax}, {"Administrator", "false"}, {"Inbound", inbound.ToString},
            {"Outbound", outbound.ToString}, {"Password", "Secret12"}, {"Username", If(username = "", reference, username)},
            {"SendInvitation", sendInvitation.ToString}, {"SendLogin", "true"}, {"NumberBank", "86"}, {"ADUser", adUser}, {"Type", type}}
    End Function

    ''' <summary>Puts in a pending UserImports row for the users, as uploaded by "uploader", and returns its ID.</summary>
    Public Function AddImport(ByVal companyID As Integer, ByVal ported As Boolean, ParamArray users() As Dictionary(Of String, String)) As Integer
        Dim dt As New DataTable("Users")
        For Each column In users(0).Keys
            dt.Columns.Add(column)
        Next
        For Each u In users
            dt.Rows.Add(u.Values.ToArray)
        Next
        Dim ds As New DataSet
        ds.Tables.Add(dt)
        Return CInt(Query(CubeCnn, "insert into UserImports (Username, CompanyID, FileName, UsersXMLString, UserRecords, DateOfUpload, PortedCSV) " &
                                   "values (@p0, @p1, @p2, @p3, @p4, @p5, @p6)" & vbLf & vbLf & "select convert(int, scope_identity()) as ID",
                                   "uploader", companyID, "users.csv", ds.GetXml, users.Length, Today, ported).Rows(0)(0))
    End Function

    ''' <summary>The "User Import Actioned" e-mail body that CheckForImports wrote for the import's log.</summary>
    Public Function ImportLog(ByVal marker As String) As String
        Dim dt = Query(CubeCnn, "select BodyText from ScheduledEmails where Subject = 'User Import Actioned' and BodyText like @p0", "%" & marker & "%")
        Return If(dt.Rows.Count = 0, "", CStr(dt.Rows(0)(0)))
    End Function

    ''' <summary>The entry files of Mono's local event log (MONO_EVENTLOG_TYPE=local:folder).</summary>
    Public Function EventLogFiles() As String()
        Dim folder = Environment.GetEnvironmentVariable("MONO_EVENTLOG_TYPE").Substring("local:".Length)
        Return IO.Directory.GetFiles(folder, "*.log", IO.SearchOption.AllDirectories)
    End Function

    ''' <summary>A membership user with password Pass1234 and its saved UserData row.</summary>
    Public Function SavedUser(ByVal companyID As Long, ByVal fax As String) As UserData
        ConSettings.GetConnectionValues()
        Dim name = Unique("u")
        Dim key = CType(Web.Security.Membership.CreateUser(name, "Pass1234", name & "@example.com").ProviderUserKey, Guid)
        Dim ud As New UserData With {.Userid = key, .Username = name, .Firstname = "Rita", .Surname = "Fax", .Fax = fax, .NumberBank = "1",
                                     .CompanyID = companyID, .CompanyTypeID = 1, .FormatID = 1, .NotificationEmail = name & "@example.com", .DateUpdated = Now}
        Dim db As New DBDataContext(CubeCnn)
        db.UserDatas.InsertOnSubmit(ud)
        db.SubmitChanges()
        Return ud
    End Function
End Module
