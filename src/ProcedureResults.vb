''' <summary>
''' Defines row classes that LINQ to SQL fills from stored-procedure result sets, with one class per
''' result shape and one property per returned column. Each ColumnAttribute names its private
''' backing field through Storage, so when rows are read the values go straight into the fields. The
''' column read is the one given by Name, or the property name when Name is absent. Setters assign
''' only when the new value differs from the stored one, comparing strings with the shared
''' String.Equals and nullable values with Nullable.Equals. No class raises change events and no
''' class shares state with another, so each instance is an independent holder of one row.
''' </summary>
Public Class GetAllCompaniesByCompanyAndGroupCodeResult
    ''' <summary>
    ''' Nullable because the BigInt column is not declared NOT NULL; a NULL from the procedure
    ''' leaves HasValue False instead of turning into 0.
    ''' </summary>
    Private _ID As System.Nullable(Of Long)

    ''' <summary>
    ''' Backing field named by the Storage argument of Company_Name; renaming the field without
    ''' changing that string leaves LINQ to SQL with no member to fill.
    ''' </summary>
    Private _Company_Name As String

    Private _Contact_Person As String

    Private _Reference As String

    Private _Group_Code As String

    Private _Created_By As String

    Private _Date_Created As System.Nullable(Of Date)

    Private _Date_Last_Updated As String

    Private _Last_Updated As System.Nullable(Of Date)

    Private _Suspended As System.Nullable(Of Boolean)

    Private _Deleted As System.Nullable(Of Boolean)

    ''' <summary>
    ''' LINQ to SQL needs a parameterless constructor to create an instance for each row before it
    ''' writes the column values into the fields.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' No Name is given, so the column matched is the one called ID, the property name; DbType
    ''' BigInt matches the 64-bit Long.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ID", DbType:="BigInt")>
    Public Property ID() As System.Nullable(Of Long)
        Get
            Return Me._ID
        End Get
        Set(ByVal value As System.Nullable(Of Long))
            ' Nullable.Equals is true when both sides are Nothing, or when both hold the same
            ' number. Assigning Nothing over Nothing, or 5 over 5, therefore leaves the field
            ' untouched.
            If (Me._ID.Equals(value) = False) Then
                Me._ID = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The column name contains a space, so Name is bracketed and the result column must be called
    ''' Company Name exactly. VarChar is non-Unicode in SQL Server, unlike the NVarChar columns
    ''' beside it, though the value arrives as a .NET String either way.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Name:="[Company Name]", Storage:="_Company_Name", DbType:="VarChar(500)")>
    Public Property Company_Name() As String
        Get
            Return Me._Company_Name
        End Get
        Set(ByVal value As String)
            ' The shared String.Equals accepts Nothing on either side and compares ordinally and
            ' case-sensitively. Nothing against an empty string counts as a change, and so does
            ' abc against ABC.
            If (String.Equals(Me._Company_Name, value) = False) Then
                Me._Company_Name = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' As with every String member here, a NULL column value is stored as Nothing, and the
    ''' NVarChar(500) width is not enforced by the setter.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Name:="[Contact Person]", Storage:="_Contact_Person", DbType:="NVarChar(500)")>
    Public Property Contact_Person() As String
        Get
            Return Me._Contact_Person
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Contact_Person, value) = False) Then
                Me._Contact_Person = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' With no Name argument, the result column must be named Reference, exactly as the property
    ''' is.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Reference", DbType:="NVarChar(50)")>
    Public Property Reference() As String
        Get
            Return Me._Reference
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Reference, value) = False) Then
                Me._Reference = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Group Code is also the only column of GetAllGroupCodesByCompaniesByCompanyResult, where it
    ''' is mapped with the same Name, Storage pattern and NVarChar(500) type.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Name:="[Group Code]", Storage:="_Group_Code", DbType:="NVarChar(500)")>
    Public Property Group_Code() As String
        Get
            Return Me._Group_Code
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Group_Code, value) = False) Then
                Me._Group_Code = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Mapped as plain NVarChar(500) text, so the value is kept exactly as the procedure returns
    ''' it, with no lookup or parsing in this class.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Name:="[Created By]", Storage:="_Created_By", DbType:="NVarChar(500)")>
    Public Property Created_By() As String
        Get
            Return Me._Created_By
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Created_By, value) = False) Then
                Me._Created_By = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' A DateTime column is read into Nullable(Of Date); a NULL gives Nothing rather than
    ''' Date.MinValue.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Name:="[Date Created]", Storage:="_Date_Created", DbType:="DateTime")>
    Public Property Date_Created() As System.Nullable(Of Date)
        Get
            Return Me._Date_Created
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            If (Me._Date_Created.Equals(value) = False) Then
                Me._Date_Created = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike Last_Updated, this column is text (NVarChar(500)). It holds whatever string the
    ''' procedure returns and orders as text: ordinally '10' sorts before '9' because the character
    ''' 1 precedes 9.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Name:="[Date Last Updated]", Storage:="_Date_Last_Updated", DbType:="NVarChar(500)")>
    Public Property Date_Last_Updated() As String
        Get
            Return Me._Date_Last_Updated
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Date_Last_Updated, value) = False) Then
                Me._Date_Last_Updated = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Last Updated is the DateTime counterpart of Date_Last_Updated; the two are independent
    ''' fields, and nothing here keeps them in step.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Name:="[Last Updated]", Storage:="_Last_Updated", DbType:="DateTime")>
    Public Property Last_Updated() As System.Nullable(Of Date)
        Get
            Return Me._Last_Updated
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            If (Me._Last_Updated.Equals(value) = False) Then
                Me._Last_Updated = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' A Bit column is read as Nullable(Of Boolean), which gives three states: True, False, and
    ''' Nothing when the column is NULL.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Suspended", DbType:="Bit")>
    Public Property Suspended() As System.Nullable(Of Boolean)
        Get
            Return Me._Suspended
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._Suspended.Equals(value) = False) Then
                Me._Suspended = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same three-state Bit mapping as Suspended. A VB If on a Deleted value of Nothing takes the
    ''' Else branch, the same as False.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Deleted", DbType:="Bit")>
    Public Property Deleted() As System.Nullable(Of Boolean)
        Get
            Return Me._Deleted
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._Deleted.Equals(value) = False) Then
                Me._Deleted = value
            End If
        End Set
    End Property
End Class

''' <summary>
''' A single-column row carrying one Group Code string per result row.
''' </summary>
Public Class GetAllGroupCodesByCompaniesByCompanyResult
    Private _Group_Code As String

    Public Sub New()
        MyBase.New()
    End Sub

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Name:="[Group Code]", Storage:="_Group_Code", DbType:="NVarChar(500)")>
    Public Property Group_Code() As String
        Get
            Return Me._Group_Code
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Group_Code, value) = False) Then
                Me._Group_Code = value
            End If
        End Set
    End Property
End Class

''' <summary>
''' Row holding a user Guid, a fax string and a user name; Userid is the only value-type member, and
''' it is nullable.
''' </summary>
Public Class GetOutboundOnlyResult
    Private _Userid As System.Nullable(Of Guid)

    Private _Fax As String

    Private _Username As String

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' UniqueIdentifier maps to Guid; Nothing here means the procedure returned NULL for this
    ''' column.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Userid", DbType:="UniqueIdentifier")>
    Public Property Userid() As System.Nullable(Of Guid)
        Get
            Return Me._Userid
        End Get
        Set(ByVal value As System.Nullable(Of Guid))
            ' When both sides hold a value, Nullable(Of Guid).Equals compares the Guid values; two
            ' Nothing values also count as equal, so no assignment happens.
            If (Me._Userid.Equals(value) = False) Then
                Me._Userid = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fax is free text up to 500 characters; assigning it runs no format or digit check.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Fax", DbType:="NVarChar(500)")>
    Public Property Fax() As String
        Get
            Return Me._Fax
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Fax, value) = False) Then
                Me._Fax = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Username is NVarChar(50) in this row but NVarChar(256) NOT NULL in
    ''' GetAllUsersByCompanyAndUsernameOneLevelResult. The setter checks neither length.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Username", DbType:="NVarChar(50)")>
    Public Property Username() As String
        Get
            Return Me._Username
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Username, value) = False) Then
                Me._Username = value
            End If
        End Set
    End Property
End Class

''' <summary>
''' Wide row of template and setting columns. Most are long text (NText or Text) marked
''' UpdateCheck.Never, while the e-mail addresses and the page title are bounded VarChar or NVarChar
''' columns with no UpdateCheck setting.
''' </summary>
Public Class GetTemplateContentResult
    Private _Application_Notification_Expiry As System.Nullable(Of Date)

    Private _Application_Notification As String

    Private _Terms_And_Conditions As String

    Private _Login_Template As String

    Private _Support_Email_Address As String

    Private _Administrator_Email_Address As String

    Private _From_Email_Address As String

    Private _Product_Request_Email_Address As String

    Private _Fax_Notification_Body As String

    Private _Page_Title As String

    Private _Technical_Support As String

    Private _Website_Header As String

    Private _Product_Activation_Email As String

    Private _Product_Request_Email As String

    Private _Welcome_Email As String

    Private _Invitation_Email_Body As String

    Private _Email_Footer As String

    Private _Email_Header As String

    Private _Sixty_Day_Notification_Email As String

    Private _Ninety_Day_Notification_Email As String

    Private _Deleted_Notification_Email As String

    Private _Contacts_Email_Template As String

    Private _Eighty_Percent_Limit_Email As String

    Private _Ninety_Percent_Limit_Email As String

    Private _NinetyFive_Percent_Limit_Email As String

    Private _Exceeded_Limit_Email As String

    Private _Eighty_Percent_Limit_Email_Company As String

    Private _Ninety_Percent_Limit_Email_Company As String

    Private _NinetyFive_Percent_Limit_Email_Company As String

    Private _Exceeded_Limit_Email_Company As String

    Private _Eighty_Percent_Limit_Email_Group As String

    Private _Ninety_Percent_Limit_Email_Group As String

    Private _NinetyFive_Percent_Limit_Email_Group As String

    Private _Exceeded_Limit_Email_Group As String

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The SQL date type has no time of day, so a value arrives as a Date with its time at
    ''' midnight; a NULL gives Nothing.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Application_Notification_Expiry", DbType:="Date")>
    Public Property Application_Notification_Expiry() As System.Nullable(Of Date)
        Get
            Return Me._Application_Notification_Expiry
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            If (Me._Application_Notification_Expiry.Equals(value) = False) Then
                Me._Application_Notification_Expiry = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' UpdateCheck.Never keeps this column out of LINQ to SQL's optimistic-concurrency comparison.
    ''' SQL Server cannot compare NText values with =, so no such check could be built for it.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Application_Notification", DbType:="NText", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Application_Notification() As String
        Get
            Return Me._Application_Notification
        End Get
        Set(ByVal value As String)
            ' Any difference counts as a change, even a single trailing space or a letter whose
            ' case differs, because the comparison is ordinal.
            If (String.Equals(Me._Application_Notification, value) = False) Then
                Me._Application_Notification = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same long-text mapping as Application_Notification; the whole string is held in the field,
    ''' with no paging or truncation.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Terms_And_Conditions", DbType:="NText", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Terms_And_Conditions() As String
        Get
            Return Me._Terms_And_Conditions
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Terms_And_Conditions, value) = False) Then
                Me._Terms_And_Conditions = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Login_Template", DbType:="NText", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Login_Template() As String
        Get
            Return Me._Login_Template
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Login_Template, value) = False) Then
                Me._Login_Template = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The address columns here are NVarChar(50); the setter checks neither the 50-character bound
    ''' nor the address format.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Support_Email_Address", DbType:="NVarChar(50)")>
    Public Property Support_Email_Address() As String
        Get
            Return Me._Support_Email_Address
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Support_Email_Address, value) = False) Then
                Me._Support_Email_Address = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Administrator_Email_Address", DbType:="NVarChar(50)")>
    Public Property Administrator_Email_Address() As String
        Get
            Return Me._Administrator_Email_Address
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Administrator_Email_Address, value) = False) Then
                Me._Administrator_Email_Address = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_From_Email_Address", DbType:="NVarChar(50)")>
    Public Property From_Email_Address() As String
        Get
            Return Me._From_Email_Address
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._From_Email_Address, value) = False) Then
                Me._From_Email_Address = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other three address columns, this one is VarChar(500): non-Unicode and ten times
    ''' wider.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Product_Request_Email_Address", DbType:="VarChar(500)")>
    Public Property Product_Request_Email_Address() As String
        Get
            Return Me._Product_Request_Email_Address
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Product_Request_Email_Address, value) = False) Then
                Me._Product_Request_Email_Address = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Fax_Notification_Body", DbType:="NText", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Fax_Notification_Body() As String
        Get
            Return Me._Fax_Notification_Body
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Fax_Notification_Body, value) = False) Then
                Me._Fax_Notification_Body = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Page_Title is bounded VarChar(500) rather than long text, so it sets no UpdateCheck and
    ''' takes LINQ to SQL's default of Always.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Page_Title", DbType:="VarChar(500)")>
    Public Property Page_Title() As String
        Get
            Return Me._Page_Title
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Page_Title, value) = False) Then
                Me._Page_Title = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Technical_Support", DbType:="NText", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Technical_Support() As String
        Get
            Return Me._Technical_Support
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Technical_Support, value) = False) Then
                Me._Technical_Support = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Website_Header", DbType:="NText", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Website_Header() As String
        Get
            Return Me._Website_Header
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Website_Header, value) = False) Then
                Me._Website_Header = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Product_Activation_Email", DbType:="NText", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Product_Activation_Email() As String
        Get
            Return Me._Product_Activation_Email
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Product_Activation_Email, value) = False) Then
                Me._Product_Activation_Email = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Product_Request_Email", DbType:="NText", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Product_Request_Email() As String
        Get
            Return Me._Product_Request_Email
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Product_Request_Email, value) = False) Then
                Me._Product_Request_Email = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Welcome_Email", DbType:="NText", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Welcome_Email() As String
        Get
            Return Me._Welcome_Email
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Welcome_Email, value) = False) Then
                Me._Welcome_Email = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Invitation_Email_Body", DbType:="NText", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Invitation_Email_Body() As String
        Get
            Return Me._Invitation_Email_Body
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Invitation_Email_Body, value) = False) Then
                Me._Invitation_Email_Body = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Email_Footer", DbType:="NText", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Email_Footer() As String
        Get
            Return Me._Email_Footer
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Email_Footer, value) = False) Then
                Me._Email_Footer = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Email_Header", DbType:="NText", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Email_Header() As String
        Get
            Return Me._Email_Header
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Email_Header, value) = False) Then
                Me._Email_Header = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text, not NText: the stored column is non-Unicode, though the value arrives as a .NET String
    ''' just as the NText ones do.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Sixty_Day_Notification_Email", DbType:="Text", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Sixty_Day_Notification_Email() As String
        Get
            Return Me._Sixty_Day_Notification_Email
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Sixty_Day_Notification_Email, value) = False) Then
                Me._Sixty_Day_Notification_Email = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Ninety_Day_Notification_Email", DbType:="Text", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Ninety_Day_Notification_Email() As String
        Get
            Return Me._Ninety_Day_Notification_Email
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Ninety_Day_Notification_Email, value) = False) Then
                Me._Ninety_Day_Notification_Email = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Deleted_Notification_Email", DbType:="Text", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Deleted_Notification_Email() As String
        Get
            Return Me._Deleted_Notification_Email
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Deleted_Notification_Email, value) = False) Then
                Me._Deleted_Notification_Email = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Contacts_Email_Template", DbType:="NText", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Contacts_Email_Template() As String
        Get
            Return Me._Contacts_Email_Template
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Contacts_Email_Template, value) = False) Then
                Me._Contacts_Email_Template = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The limit e-mails form three sets of four columns: an unsuffixed set plus Company and Group
    ''' sets. Each set has eighty, ninety and ninety-five percent variants and an exceeded variant,
    ''' and every one is a separate Text column marked UpdateCheck.Never.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Eighty_Percent_Limit_Email", DbType:="Text", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Eighty_Percent_Limit_Email() As String
        Get
            Return Me._Eighty_Percent_Limit_Email
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Eighty_Percent_Limit_Email, value) = False) Then
                Me._Eighty_Percent_Limit_Email = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Ninety_Percent_Limit_Email", DbType:="Text", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Ninety_Percent_Limit_Email() As String
        Get
            Return Me._Ninety_Percent_Limit_Email
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Ninety_Percent_Limit_Email, value) = False) Then
                Me._Ninety_Percent_Limit_Email = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_NinetyFive_Percent_Limit_Email", DbType:="Text", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property NinetyFive_Percent_Limit_Email() As String
        Get
            Return Me._NinetyFive_Percent_Limit_Email
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._NinetyFive_Percent_Limit_Email, value) = False) Then
                Me._NinetyFive_Percent_Limit_Email = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Exceeded_Limit_Email", DbType:="Text", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Exceeded_Limit_Email() As String
        Get
            Return Me._Exceeded_Limit_Email
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Exceeded_Limit_Email, value) = False) Then
                Me._Exceeded_Limit_Email = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' First column of the Company set. With no Name given, its column name carries the _Company
    ''' suffix, so a procedure returning only the unsuffixed names fills only the plain set.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Eighty_Percent_Limit_Email_Company", DbType:="Text", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Eighty_Percent_Limit_Email_Company() As String
        Get
            Return Me._Eighty_Percent_Limit_Email_Company
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Eighty_Percent_Limit_Email_Company, value) = False) Then
                Me._Eighty_Percent_Limit_Email_Company = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Ninety_Percent_Limit_Email_Company", DbType:="Text", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Ninety_Percent_Limit_Email_Company() As String
        Get
            Return Me._Ninety_Percent_Limit_Email_Company
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Ninety_Percent_Limit_Email_Company, value) = False) Then
                Me._Ninety_Percent_Limit_Email_Company = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_NinetyFive_Percent_Limit_Email_Company", DbType:="Text", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property NinetyFive_Percent_Limit_Email_Company() As String
        Get
            Return Me._NinetyFive_Percent_Limit_Email_Company
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._NinetyFive_Percent_Limit_Email_Company, value) = False) Then
                Me._NinetyFive_Percent_Limit_Email_Company = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Exceeded_Limit_Email_Company", DbType:="Text", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Exceeded_Limit_Email_Company() As String
        Get
            Return Me._Exceeded_Limit_Email_Company
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Exceeded_Limit_Email_Company, value) = False) Then
                Me._Exceeded_Limit_Email_Company = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' First column of the Group set, mapped the same way under the _Group suffix.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Eighty_Percent_Limit_Email_Group", DbType:="Text", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Eighty_Percent_Limit_Email_Group() As String
        Get
            Return Me._Eighty_Percent_Limit_Email_Group
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Eighty_Percent_Limit_Email_Group, value) = False) Then
                Me._Eighty_Percent_Limit_Email_Group = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Ninety_Percent_Limit_Email_Group", DbType:="Text", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Ninety_Percent_Limit_Email_Group() As String
        Get
            Return Me._Ninety_Percent_Limit_Email_Group
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Ninety_Percent_Limit_Email_Group, value) = False) Then
                Me._Ninety_Percent_Limit_Email_Group = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_NinetyFive_Percent_Limit_Email_Group", DbType:="Text", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property NinetyFive_Percent_Limit_Email_Group() As String
        Get
            Return Me._NinetyFive_Percent_Limit_Email_Group
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._NinetyFive_Percent_Limit_Email_Group, value) = False) Then
                Me._NinetyFive_Percent_Limit_Email_Group = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Last column of this row. Adding a column means adding a new field, a property, and an
    ''' attribute whose Storage names that field.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Exceeded_Limit_Email_Group", DbType:="Text", UpdateCheck:=Global.System.Data.Linq.Mapping.UpdateCheck.Never)>
    Public Property Exceeded_Limit_Email_Group() As String
        Get
            Return Me._Exceeded_Limit_Email_Group
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Exceeded_Limit_Email_Group, value) = False) Then
                Me._Exceeded_Limit_Email_Group = value
            End If
        End Set
    End Property
End Class

''' <summary>
''' Name and ID pair; ID is a plain Integer because its column is declared NOT NULL.
''' </summary>
Public Class NumberbankWithNumbersbyCompanyResult
    Private _Name As String

    ''' <summary>
    ''' A non-nullable Integer holds 0 until a row fills it, and it has no way to represent a NULL
    ''' from the procedure.
    ''' </summary>
    Private _ID As Integer

    Public Sub New()
        MyBase.New()
    End Sub

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Name", DbType:="NVarChar(50)")>
    Public Property Name() As String
        Get
            Return Me._Name
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Name, value) = False) Then
                Me._Name = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ID", DbType:="Int NOT NULL")>
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            ' A plain = on Integer takes the place of the Equals call used for the nullable
            ' members; setting 7 when 7 is already stored changes nothing.
            If ((Me._ID = value) _
                        = False) Then
                Me._ID = value
            End If
        End Set
    End Property
End Class

''' <summary>
''' The widest user row here, with identity, contact, audit and setting columns; CreateDate,
''' Username and password are the members declared NOT NULL.
''' </summary>
Public Class GetAllUsersByCompanyAndUsernameOneLevelResult
    Private _UserID As System.Nullable(Of Guid)

    ''' <summary>
    ''' No Name is given for this column, so the lower-case property name fullname is the column
    ''' name LINQ to SQL reads.
    ''' </summary>
    Private _fullname As String

    Private _Reference As String

    Private _Fax As String

    Private _Phone As String

    Private _CreatedBy As String

    Private _UpdatedBy As String

    ''' <summary>
    ''' DateUpdated is NVarChar(50) text while CreateDate is a DateTime, so the two cannot be
    ''' compared without first parsing this string.
    ''' </summary>
    Private _DateUpdated As String

    ''' <summary>
    ''' A plain Date with no Nullable wrapper, matching DateTime NOT NULL; until a row fills it, it
    ''' holds Date.MinValue.
    ''' </summary>
    Private _CreateDate As Date

    Private _CompanyID As System.Nullable(Of Long)

    Private _FormatID As System.Nullable(Of Integer)

    Private _Deleted As System.Nullable(Of Boolean)

    Private _SendLoginDetails As System.Nullable(Of Boolean)

    Private _NumberBank As String

    Private _Username As String

    Private _password As String

    Private _Name As String

    Private _Email As String

    Public Sub New()
        MyBase.New()
    End Sub

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UserID", DbType:="UniqueIdentifier")>
    Public Property UserID() As System.Nullable(Of Guid)
        Get
            Return Me._UserID
        End Get
        Set(ByVal value As System.Nullable(Of Guid))
            If (Me._UserID.Equals(value) = False) Then
                Me._UserID = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_fullname", DbType:="NVarChar(1001)")>
    Public Property fullname() As String
        Get
            Return Me._fullname
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._fullname, value) = False) Then
                Me._fullname = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Reference", DbType:="NVarChar(50)")>
    Public Property Reference() As String
        Get
            Return Me._Reference
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Reference, value) = False) Then
                Me._Reference = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Fax", DbType:="NVarChar(500)")>
    Public Property Fax() As String
        Get
            Return Me._Fax
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Fax, value) = False) Then
                Me._Fax = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Phone", DbType:="NVarChar(50)")>
    Public Property Phone() As String
        Get
            Return Me._Phone
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Phone, value) = False) Then
                Me._Phone = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CreatedBy", DbType:="NVarChar(50)")>
    Public Property CreatedBy() As String
        Get
            Return Me._CreatedBy
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._CreatedBy, value) = False) Then
                Me._CreatedBy = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_UpdatedBy", DbType:="NVarChar(50)")>
    Public Property UpdatedBy() As String
        Get
            Return Me._UpdatedBy
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._UpdatedBy, value) = False) Then
                Me._UpdatedBy = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_DateUpdated", DbType:="NVarChar(50)")>
    Public Property DateUpdated() As String
        Get
            Return Me._DateUpdated
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._DateUpdated, value) = False) Then
                Me._DateUpdated = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CreateDate", DbType:="DateTime NOT NULL")>
    Public Property CreateDate() As Date
        Get
            Return Me._CreateDate
        End Get
        Set(ByVal value As Date)
            ' Date equality compares ticks only and ignores Kind. A Utc value and a Local value
            ' with the same ticks count as equal, and the stored Kind is kept.
            If ((Me._CreateDate = value) _
                        = False) Then
                Me._CreateDate = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' CompanyID is a nullable BigInt, the same 64-bit width as the ID column of
    ''' GetAllCompaniesByCompanyAndGroupCodeResult.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CompanyID", DbType:="BigInt")>
    Public Property CompanyID() As System.Nullable(Of Long)
        Get
            Return Me._CompanyID
        End Get
        Set(ByVal value As System.Nullable(Of Long))
            If (Me._CompanyID.Equals(value) = False) Then
                Me._CompanyID = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' FormatID is a nullable Int; it is Nothing whenever the procedure returns NULL.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_FormatID", DbType:="Int")>
    Public Property FormatID() As System.Nullable(Of Integer)
        Get
            Return Me._FormatID
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If (Me._FormatID.Equals(value) = False) Then
                Me._FormatID = value
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Deleted", DbType:="Bit")>
    Public Property Deleted() As System.Nullable(Of Boolean)
        Get
            Return Me._Deleted
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._Deleted.Equals(value) = False) Then
                Me._Deleted = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read as Nullable(Of Boolean). Use HasValue and Value, or GetValueOrDefault, when Nothing
    ''' must be told apart from False.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_SendLoginDetails", DbType:="Bit")>
    Public Property SendLoginDetails() As System.Nullable(Of Boolean)
        Get
            Return Me._SendLoginDetails
        End Get
        Set(ByVal value As System.Nullable(Of Boolean))
            If (Me._SendLoginDetails.Equals(value) = False) Then
                Me._SendLoginDetails = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' NumberBank is a text column (NVarChar(500)) here, unlike the Integer ID in
    ''' NumberbankWithNumbersbyCompanyResult.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_NumberBank", DbType:="NVarChar(500)")>
    Public Property NumberBank() As String
        Get
            Return Me._NumberBank
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._NumberBank, value) = False) Then
                Me._NumberBank = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' CanBeNull:=False declares the column non-nullable to LINQ to SQL, matching the NOT NULL in
    ''' DbType; the setter itself still accepts Nothing.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Username", DbType:="NVarChar(256) NOT NULL", CanBeNull:=False)>
    Public Property Username() As String
        Get
            Return Me._Username
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Username, value) = False) Then
                Me._Username = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Mapped like Username, as NVarChar(128) NOT NULL with CanBeNull:=False. The value is stored
    ''' exactly as the procedure returns it, and this class applies no transformation.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_password", DbType:="NVarChar(128) NOT NULL", CanBeNull:=False)>
    Public Property password() As String
        Get
            Return Me._password
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._password, value) = False) Then
                Me._password = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Name here is VarChar(500), non-Unicode, whereas most text columns of this row are NVarChar.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Name", DbType:="VarChar(500)")>
    Public Property Name() As String
        Get
            Return Me._Name
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Name, value) = False) Then
                Me._Name = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Email is NVarChar(256) and nullable; it is the last mapped member of this row.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Email", DbType:="NVarChar(256)")>
    Public Property Email() As String
        Get
            Return Me._Email
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Email, value) = False) Then
                Me._Email = value
            End If
        End Set
    End Property
End Class

''' <summary>
''' One row of GetFaxByRefAndEmail: the fax number of the user with that reference and e-mail.
''' </summary>
Public Class GetFaxByRefAndEmailResult
    ''' <summary>
    ''' The only column of this row; at NVarChar(100) it is narrower than the NVarChar(500) Fax
    ''' columns in the other rows.
    ''' </summary>
    Private _Fax As String

    Public Sub New()
        MyBase.New()
    End Sub

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Fax", DbType:="NVarChar(100)")>
    Public Property Fax() As String
        Get
            Return Me._Fax
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Fax, value) = False) Then
                Me._Fax = value
            End If
        End Set
    End Property
End Class

''' <summary>
''' The result rows below are mapped for DBDataContext's procedures; this service calls none of them.
''' </summary>
Public Class GetMinutesAndCommissionByCompanyAndProductResult
End Class

''' <summary>
''' Declares no fields or properties, so the compiler-supplied parameterless constructor is its only
''' member and an instance holds no column values.
''' </summary>
Public Class GetAllInactiveUsersByCompanyResult
End Class

Public Class GetAllUsersByCompanyAndUsernameResult
End Class

Public Class GetAllUsersByCompanyResult
End Class

Public Class GetAllUsersByCompanyAndEmailResult
End Class

Public Class GetAllUsersByCompanyAndFaxResult
End Class

Public Class GetAllUsersByCompanyAndSurnameResult
End Class

Public Class GetInactiveUsersByCompanyResult
End Class

Public Class GetTop10UsersByCompanyResult
End Class

Public Class GetUsersByCompanyResult
End Class

Public Class GetAllAgentsByCompanyResult
End Class

Public Class GetFaxesByAllCompanyResult
End Class

Public Class GetFaxesByCompanyResult
End Class

Public Class GetMinutesAndCommissionByThisCompanyAndProductResult
End Class

Public Class GetAllCompaniesByCompanyResult
End Class

Public Class GetAllErrorLogByCompanyResult
End Class

Public Class GetErrorLogByCompanyResult
End Class

Public Class GetAllItemizedBillByCompanyResult
End Class

Public Class GetItemizedBillResult
End Class

Public Class GetAllUsersAndCompanyByCompanyAndGroupCodeResult
End Class

Public Class GetAllCompaniesByCompanyUplineResult
End Class

Public Class GetStratusCompanyRateSheetResult
End Class

Public Class GetInactiveUserManagementReportByCompanyResult
End Class

Public Class SelectLevelOneAgentsOfCubeResult
End Class

''' <summary>
''' Also has no members, so no column a procedure returns has a property here to be written into.
''' </summary>
Public Class GetBrandedEmailSettingsByCompanyResult
End Class
