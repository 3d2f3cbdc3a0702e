' Exposes a SQL Server database to LINQ to SQL through one DataContext subclass: its read-only
' properties return typed Table(Of T) objects for querying and change tracking, and its attributed
' functions call stored procedures and one scalar SQL function. Every constructor passes a
' connection and a MappingSource to the base DataContext. That mapping reads the Database, Table,
' Function and Parameter attributes to decide which SQL object each entity type and method stands
' for. Table edits queued on an instance are written only when SubmitChanges is called on that
' same instance, while each procedure wrapper runs its call as soon as it is invoked. Option
' Strict On is why each Object-typed ReturnValue is converted with an explicit CType.
Option Strict On

Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Reflection

''' <summary>
''' AttributeMappingSource reads this attribute to name the database in the mapping model it builds
''' for DBDataContext.
''' </summary>
<Database(Name:="CubeWWix22")> _
Public Class DBDataContext
    Inherits System.Data.Linq.DataContext

    ''' <summary>
    ''' One instance serves every context built through the first two constructors. The attribute
    ''' model for this context type is therefore built once and reused, instead of being read again
    ''' by reflection for each new context. Nothing in the class assigns it again after type
    ''' initialisation.
    ''' </summary>
    Private Shared mappingSource As MappingSource = New AttributeMappingSource

    ''' <summary>
    ''' Accepts a connection string or a database file path. The base class opens and closes the
    ''' connection as queries and SubmitChanges need it, and pairs it with the shared attribute
    ''' mapping.
    ''' </summary>
    Public Sub New(ByVal connection As String)
        MyBase.New(connection, mappingSource)
    End Sub

    ''' <summary>
    ''' Uses a connection the caller has already built. If that connection is already open, the
    ''' context leaves it open rather than closing it after each operation, so the caller stays
    ''' responsible for its lifetime.
    ''' </summary>
    Public Sub New(ByVal connection As System.Data.IDbConnection)
        MyBase.New(connection, mappingSource)
    End Sub

    ''' <summary>
    ''' Inside this constructor the parameter named mappingSource shadows the Shared field, so the
    ''' caller's mapping replaces the attribute mapping. If that mapping leaves out any entity type
    ''' or function used below, the matching property or call fails at run time.
    ''' </summary>
    Public Sub New(ByVal connection As String, ByVal mappingSource As MappingSource)
        MyBase.New(connection, mappingSource)
    End Sub

    ''' <summary>
    ''' Combines a connection owned by the caller with a mapping the caller chooses, such as an
    ''' XmlMappingSource. This lets the same entity classes point at differently named SQL objects
    ''' without changing their attributes.
    ''' </summary>
    Public Sub New(ByVal connection As System.Data.IDbConnection, ByVal mappingSource As MappingSource)
        MyBase.New(connection, mappingSource)
    End Sub

    ''' <summary>
    ''' Each table property asks the base context for the Table(Of T) of its entity type. The
    ''' context keeps one Table per type, so repeated reads return the same object, with the same
    ''' identity cache and pending inserts and deletes. Queries written against it are deferred and
    ''' reach the database only when they are enumerated.
    ''' </summary>
    Public ReadOnly Property CommissionTypes() As Table(Of CommissionType)
        Get
            ' GetTable throws if CommissionType is not mapped as a table by the active mapping
            ' source. That failure appears on the first read of this property, not when the
            ' context is constructed.
            Return Me.GetTable(Of CommissionType)()
        End Get
    End Property

    Public ReadOnly Property CompanyTypes() As Table(Of CompanyType)
        Get
            Return Me.GetTable(Of CompanyType)()
        End Get
    End Property

    Public ReadOnly Property Directions() As Table(Of Direction)
        Get
            Return Me.GetTable(Of Direction)()
        End Get
    End Property

    Public ReadOnly Property Formats() As Table(Of Format)
        Get
            Return Me.GetTable(Of Format)()
        End Get
    End Property

    Public ReadOnly Property Levels() As Table(Of Level)
        Get
            Return Me.GetTable(Of Level)()
        End Get
    End Property

    ''' <summary>
    ''' The property has the same name as its entity type Users. Inside GetTable(Of ...) the name is
    ''' read in a type position, so the argument means the entity class and not this property.
    ''' </summary>
    Public ReadOnly Property Users() As Table(Of Users)
        Get
            Return Me.GetTable(Of Users)()
        End Get
    End Property

    Public ReadOnly Property ProductLevels() As Table(Of ProductLevel)
        Get
            Return Me.GetTable(Of ProductLevel)()
        End Get
    End Property

    Public ReadOnly Property vProductLevels() As Table(Of vProductLevel)
        Get
            ' As with every table here, rows can be updated or deleted through SubmitChanges only
            ' if the entity's mapping marks a primary key; without one the table can only be read
            ' and inserted into.
            Return Me.GetTable(Of vProductLevel)()
        End Get
    End Property

    Public ReadOnly Property ProductTypes() As Table(Of ProductType)
        Get
            Return Me.GetTable(Of ProductType)()
        End Get
    End Property

    Public ReadOnly Property CompanyFaxes() As Table(Of CompanyFax)
        Get
            Return Me.GetTable(Of CompanyFax)()
        End Get
    End Property

    Public ReadOnly Property Internationals() As Table(Of International)
        Get
            Return Me.GetTable(Of International)()
        End Get
    End Property

    Public ReadOnly Property ProductStartsWiths() As Table(Of ProductStartsWith)
        Get
            Return Me.GetTable(Of ProductStartsWith)()
        End Get
    End Property

    Public ReadOnly Property companyadmins() As Table(Of companyadmin)
        Get
            ' Property names keep the casing of their entity types, so lowercase entities such as
            ' companyadmin give lowercase properties; callers must match that spelling in other
            ' languages that are case-sensitive.
            Return Me.GetTable(Of companyadmin)()
        End Get
    End Property

    Public ReadOnly Property activeusers() As Table(Of activeuser)
        Get
            Return Me.GetTable(Of activeuser)()
        End Get
    End Property

    Public ReadOnly Property UserGrids() As Table(Of UserGrid)
        Get
            Return Me.GetTable(Of UserGrid)()
        End Get
    End Property

    ''' <summary>
    ''' Error is a reserved word in Visual Basic, so the brackets are needed. They only escape the
    ''' name, and the type argument still names the entity class Error.
    ''' </summary>
    Public ReadOnly Property Errors() As Table(Of [Error])
        Get
            Return Me.GetTable(Of [Error])()
        End Get
    End Property

    Public ReadOnly Property MergeFields() As Table(Of MergeField)
        Get
            Return Me.GetTable(Of MergeField)()
        End Get
    End Property

    Public ReadOnly Property bfusers() As Table(Of bfuser)
        Get
            Return Me.GetTable(Of bfuser)()
        End Get
    End Property

    Public ReadOnly Property admins() As Table(Of admin)
        Get
            Return Me.GetTable(Of admin)()
        End Get
    End Property

    Public ReadOnly Property companyagencies() As Table(Of companyagency)
        Get
            Return Me.GetTable(Of companyagency)()
        End Get
    End Property

    Public ReadOnly Property ProvisionsWorkFlows() As Table(Of ProvisionsWorkFlow)
        Get
            Return Me.GetTable(Of ProvisionsWorkFlow)()
        End Get
    End Property

    Public ReadOnly Property Status() As Table(Of Status)
        Get
            ' As with Users, the property and its entity type share the name Status, and the type
            ' argument resolves to the class.
            Return Me.GetTable(Of Status)()
        End Get
    End Property

    Public ReadOnly Property FaxCommissions() As Table(Of FaxCommission)
        Get
            Return Me.GetTable(Of FaxCommission)()
        End Get
    End Property

    Public ReadOnly Property companyagency2s() As Table(Of companyagency2)
        Get
            Return Me.GetTable(Of companyagency2)()
        End Get
    End Property

    Public ReadOnly Property aspnet_Users() As Table(Of aspnet_User)
        Get
            Return Me.GetTable(Of aspnet_User)()
        End Get
    End Property

    Public ReadOnly Property aspnet_Memberships() As Table(Of aspnet_Membership)
        Get
            Return Me.GetTable(Of aspnet_Membership)()
        End Get
    End Property

    Public ReadOnly Property FaxFolders() As Table(Of FaxFolder)
        Get
            Return Me.GetTable(Of FaxFolder)()
        End Get
    End Property

    Public ReadOnly Property FaxInFolders() As Table(Of FaxInFolder)
        Get
            Return Me.GetTable(Of FaxInFolder)()
        End Get
    End Property

    Public ReadOnly Property MinimumBillings() As Table(Of MinimumBilling)
        Get
            Return Me.GetTable(Of MinimumBilling)()
        End Get
    End Property

    Public ReadOnly Property SalesPersonGroupCodes() As Table(Of SalesPersonGroupCode)
        Get
            Return Me.GetTable(Of SalesPersonGroupCode)()
        End Get
    End Property

    Public ReadOnly Property Servers() As Table(Of Server)
        Get
            Return Me.GetTable(Of Server)()
        End Get
    End Property

    Public ReadOnly Property ServerTypes() As Table(Of ServerType)
        Get
            Return Me.GetTable(Of ServerType)()
        End Get
    End Property

    Public ReadOnly Property SalesPersons() As Table(Of SalesPerson)
        Get
            Return Me.GetTable(Of SalesPerson)()
        End Get
    End Property

    Public ReadOnly Property RecurrenceDefinations() As Table(Of RecurrenceDefination)
        Get
            Return Me.GetTable(Of RecurrenceDefination)()
        End Get
    End Property

    Public ReadOnly Property ReportParameters() As Table(Of ReportParameter)
        Get
            Return Me.GetTable(Of ReportParameter)()
        End Get
    End Property

    Public ReadOnly Property AlternateServers() As Table(Of AlternateServer)
        Get
            Return Me.GetTable(Of AlternateServer)()
        End Get
    End Property

    Public ReadOnly Property CompanyProductStats() As Table(Of CompanyProductStat)
        Get
            Return Me.GetTable(Of CompanyProductStat)()
        End Get
    End Property

    Public ReadOnly Property PeriodTypes() As Table(Of PeriodType)
        Get
            Return Me.GetTable(Of PeriodType)()
        End Get
    End Property

    Public ReadOnly Property Faxes() As Table(Of Fax)
        Get
            Return Me.GetTable(Of Fax)()
        End Get
    End Property

    Public ReadOnly Property Batches() As Table(Of Batch)
        Get
            Return Me.GetTable(Of Batch)()
        End Get
    End Property

    Public ReadOnly Property BatchFaxes() As Table(Of BatchFax)
        Get
            Return Me.GetTable(Of BatchFax)()
        End Get
    End Property

    Public ReadOnly Property Conversions() As Table(Of Conversion)
        Get
            Return Me.GetTable(Of Conversion)()
        End Get
    End Property

    Public ReadOnly Property Invitations() As Table(Of Invitation)
        Get
            Return Me.GetTable(Of Invitation)()
        End Get
    End Property

    Public ReadOnly Property ReleaseNotes() As Table(Of ReleaseNote)
        Get
            Return Me.GetTable(Of ReleaseNote)()
        End Get
    End Property

    Public ReadOnly Property Manuals() As Table(Of Manual)
        Get
            Return Me.GetTable(Of Manual)()
        End Get
    End Property

    Public ReadOnly Property StratusDestinations() As Table(Of StratusDestination)
        Get
            Return Me.GetTable(Of StratusDestination)()
        End Get
    End Property

    Public ReadOnly Property SystemEmailTemplates() As Table(Of SystemEmailTemplate)
        Get
            Return Me.GetTable(Of SystemEmailTemplate)()
        End Get
    End Property

    Public ReadOnly Property StratusRateCards() As Table(Of StratusRateCard)
        Get
            Return Me.GetTable(Of StratusRateCard)()
        End Get
    End Property

    Public ReadOnly Property Numbers() As Table(Of Number)
        Get
            Return Me.GetTable(Of Number)()
        End Get
    End Property

    Public ReadOnly Property NumberBanks() As Table(Of NumberBank)
        Get
            Return Me.GetTable(Of NumberBank)()
        End Get
    End Property

    Public ReadOnly Property UserImports() As Table(Of UserImport)
        Get
            Return Me.GetTable(Of UserImport)()
        End Get
    End Property

    Public ReadOnly Property GroupCodeLimits() As Table(Of GroupCodeLimit)
        Get
            Return Me.GetTable(Of GroupCodeLimit)()
        End Get
    End Property

    Public ReadOnly Property Fax_AuditTrails() As Table(Of Fax_AuditTrail)
        Get
            Return Me.GetTable(Of Fax_AuditTrail)()
        End Get
    End Property

    Public ReadOnly Property StratusConfigurations() As Table(Of StratusConfiguration)
        Get
            Return Me.GetTable(Of StratusConfiguration)()
        End Get
    End Property

    Public ReadOnly Property AuditTrails() As Table(Of AuditTrail)
        Get
            Return Me.GetTable(Of AuditTrail)()
        End Get
    End Property

    Public ReadOnly Property CoverPages() As Table(Of CoverPage)
        Get
            Return Me.GetTable(Of CoverPage)()
        End Get
    End Property

    Public ReadOnly Property UserOCRs() As Table(Of UserOCR)
        Get
            Return Me.GetTable(Of UserOCR)()
        End Get
    End Property

    Public ReadOnly Property FileCleanups() As Table(Of FileCleanup)
        Get
            Return Me.GetTable(Of FileCleanup)()
        End Get
    End Property

    Public ReadOnly Property FileCleanup1s() As Table(Of FileCleanup1)
        Get
            ' FileCleanup1 is a separate entity type from FileCleanup, so it has its own Table
            ' instance, identity cache and pending changes.
            Return Me.GetTable(Of FileCleanup1)()
        End Get
    End Property

    Public ReadOnly Property Append2Files() As Table(Of Append2File)
        Get
            Return Me.GetTable(Of Append2File)()
        End Get
    End Property

    Public ReadOnly Property ScheduledEmails() As Table(Of ScheduledEmail)
        Get
            Return Me.GetTable(Of ScheduledEmail)()
        End Get
    End Property

    Public ReadOnly Property Credit_Audits() As Table(Of Credit_Audit)
        Get
            Return Me.GetTable(Of Credit_Audit)()
        End Get
    End Property

    Public ReadOnly Property Company_Discount_Audits() As Table(Of Company_Discount_Audit)
        Get
            Return Me.GetTable(Of Company_Discount_Audit)()
        End Get
    End Property

    Public ReadOnly Property CompanyDiscounts() As Table(Of CompanyDiscount)
        Get
            Return Me.GetTable(Of CompanyDiscount)()
        End Get
    End Property

    Public ReadOnly Property Products() As Table(Of Product)
        Get
            Return Me.GetTable(Of Product)()
        End Get
    End Property

    Public ReadOnly Property Branded_Email_Names() As Table(Of Branded_Email_Name)
        Get
            Return Me.GetTable(Of Branded_Email_Name)()
        End Get
    End Property

    Public ReadOnly Property Branded_Email_Settings() As Table(Of Branded_Email_Setting)
        Get
            Return Me.GetTable(Of Branded_Email_Setting)()
        End Get
    End Property

    Public ReadOnly Property Settings() As Table(Of Setting)
        Get
            Return Me.GetTable(Of Setting)()
        End Get
    End Property

    Public ReadOnly Property Settings_Globals() As Table(Of Settings_Global)
        Get
            Return Me.GetTable(Of Settings_Global)()
        End Get
    End Property

    Public ReadOnly Property Companies() As Table(Of Company)
        Get
            ' When SubmitChanges finds no transaction already in progress, it wraps all pending
            ' changes across these tables in one transaction. Either every queued insert, update
            ' and delete is written, or none is.
            Return Me.GetTable(Of Company)()
        End Get
    End Property


    Public ReadOnly Property UserDatas() As Table(Of UserData)
        Get
            Return Me.GetTable(Of UserData)()
        End Get
    End Property

    ''' <summary>
    ''' Every wrapper below follows one pattern. The Function attribute names the stored procedure,
    ''' and the method's own metadata lets the base context read that attribute and each Parameter
    ''' attribute. Arguments are then bound by position, so their order in the ExecuteMethodCall
    ''' call must match the declared parameter order. The procedure runs at once, not when a result
    ''' is enumerated.
    ''' </summary>
    <[Function](Name:="dbo.AddPrirenexAdministrator")> _
    Public Function AddPrirenexAdministrator(<Parameter(Name:="Username", DbType:="VarChar(500)")> ByVal username As String) As Integer
        ' GetCurrentMethod returns a MethodBase, so the CType to MethodInfo is needed under Option
        ' Strict. The call must stay inside this method, because moving it to a helper would hand
        ' over the helper's attributes instead.
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), username)
        ' For a wrapper declared As Integer, ReturnValue holds the procedure's RETURN status, not
        ' a row count and not any rows it selects. A procedure that ends without an explicit
        ' RETURN value gives 0.
        Return CType(result.ReturnValue,Integer)
    End Function

    <[Function](Name:="dbo.AddGod")> _
    Public Function AddGod(<Parameter(Name:="Username", DbType:="VarChar(500)")> ByVal username As String) As Integer
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), username)
        Return CType(result.ReturnValue,Integer)
    End Function

    <[Function](Name:="dbo.ImportFaxes")> _
    Public Function ImportFaxes() As Integer
        ' This procedure takes no parameters. Like every call here, it runs under the context's
        ' CommandTimeout, which defaults to 30 seconds, so a long-running procedure needs that
        ' property raised before the call.
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo))
        Return CType(result.ReturnValue,Integer)
    End Function

    ''' <summary>
    ''' Nullable parameters let callers pass Nothing, which is sent as SQL NULL; the procedure
    ''' decides how it treats a NULL ID or date. The ISingleResult reads its result set forward only
    ''' and can be enumerated once. A second enumeration throws, so a caller that needs the rows
    ''' twice should copy them with ToList first.
    ''' </summary>
    <[Function](Name:="dbo.GetMinutesAndCommissionByCompanyAndProduct")> _
    Public Function GetMinutesAndCommissionByCompanyAndProduct(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer), <Parameter(Name:="ProductID", DbType:="Int")> ByVal productID As System.Nullable(Of Integer), <Parameter(Name:="StartDate", DbType:="DateTime")> ByVal startDate As System.Nullable(Of Date), <Parameter(Name:="EndDate", DbType:="DateTime")> ByVal endDate As System.Nullable(Of Date)) As ISingleResult(Of GetMinutesAndCommissionByCompanyAndProductResult)
        ' The arguments go in the declared order CompanyID, ProductID, StartDate, EndDate.
        ' Swapping startDate and endDate would still compile and bind, because both are
        ' Nullable(Of Date).
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID, productID, startDate, endDate)
        ' Rows are read from the open data reader as the caller enumerates. The context must
        ' therefore still be alive and not disposed until the caller has finished reading them.
        Return CType(result.ReturnValue,ISingleResult(Of GetMinutesAndCommissionByCompanyAndProductResult))
    End Function

    <[Function](Name:="dbo.GetAllInactiveUsersByCompany")> _
    Public Function GetAllInactiveUsersByCompany(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer)) As ISingleResult(Of GetAllInactiveUsersByCompanyResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID)
        Return CType(result.ReturnValue,ISingleResult(Of GetAllInactiveUsersByCompanyResult))
    End Function

    <[Function](Name:="dbo.GetAllUsersByCompanyAndUsername")> _
    Public Function GetAllUsersByCompanyAndUsername(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer), <Parameter(Name:="Username", DbType:="NVarChar(150)")> ByVal username As String) As ISingleResult(Of GetAllUsersByCompanyAndUsernameResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID, username)
        Return CType(result.ReturnValue,ISingleResult(Of GetAllUsersByCompanyAndUsernameResult))
    End Function

    <[Function](Name:="dbo.GetAllUsersByCompany")> _
    Public Function GetAllUsersByCompany(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer)) As ISingleResult(Of GetAllUsersByCompanyResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID)
        Return CType(result.ReturnValue,ISingleResult(Of GetAllUsersByCompanyResult))
    End Function

    ''' <summary>
    ''' The user lookups by company all take CompanyID first and differ only in the single text
    ''' filter they pass. Each one maps its rows to its own result class.
    ''' </summary>
    <[Function](Name:="dbo.GetAllUsersByCompanyAndEmail")> _
    Public Function GetAllUsersByCompanyAndEmail(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer), <Parameter(Name:="Email", DbType:="NVarChar(500)")> ByVal email As String) As ISingleResult(Of GetAllUsersByCompanyAndEmailResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID, email)
        Return CType(result.ReturnValue,ISingleResult(Of GetAllUsersByCompanyAndEmailResult))
    End Function

    <[Function](Name:="dbo.GetAllUsersByCompanyAndFax")> _
    Public Function GetAllUsersByCompanyAndFax(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer), <Parameter(Name:="Fax", DbType:="NVarChar(500)")> ByVal fax As String) As ISingleResult(Of GetAllUsersByCompanyAndFaxResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID, fax)
        Return CType(result.ReturnValue,ISingleResult(Of GetAllUsersByCompanyAndFaxResult))
    End Function

    <[Function](Name:="dbo.GetAllUsersByCompanyAndSurname")> _
    Public Function GetAllUsersByCompanyAndSurname(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer), <Parameter(Name:="Surname", DbType:="NVarChar(500)")> ByVal surname As String) As ISingleResult(Of GetAllUsersByCompanyAndSurnameResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID, surname)
        Return CType(result.ReturnValue,ISingleResult(Of GetAllUsersByCompanyAndSurnameResult))
    End Function

    <[Function](Name:="dbo.GetInactiveUsersByCompany")> _
    Public Function GetInactiveUsersByCompany(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer)) As ISingleResult(Of GetInactiveUsersByCompanyResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID)
        Return CType(result.ReturnValue,ISingleResult(Of GetInactiveUsersByCompanyResult))
    End Function

    <[Function](Name:="dbo.GetTop10UsersByCompany")> _
    Public Function GetTop10UsersByCompany(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer)) As ISingleResult(Of GetTop10UsersByCompanyResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID)
        Return CType(result.ReturnValue,ISingleResult(Of GetTop10UsersByCompanyResult))
    End Function

    <[Function](Name:="dbo.GetUsersByCompany")> _
    Public Function GetUsersByCompany(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer)) As ISingleResult(Of GetUsersByCompanyResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID)
        Return CType(result.ReturnValue,ISingleResult(Of GetUsersByCompanyResult))
    End Function

    <[Function](Name:="dbo.GetAllAgentsByCompany")> _
    Public Function GetAllAgentsByCompany(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer)) As ISingleResult(Of GetAllAgentsByCompanyResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID)
        Return CType(result.ReturnValue,ISingleResult(Of GetAllAgentsByCompanyResult))
    End Function

    <[Function](Name:="dbo.GetFaxesByAllCompany")> _
    Public Function GetFaxesByAllCompany(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer), <Parameter(Name:="StartDate", DbType:="DateTime")> ByVal startDate As System.Nullable(Of Date), <Parameter(Name:="EndDate", DbType:="DateTime")> ByVal endDate As System.Nullable(Of Date)) As ISingleResult(Of GetFaxesByAllCompanyResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID, startDate, endDate)
        Return CType(result.ReturnValue,ISingleResult(Of GetFaxesByAllCompanyResult))
    End Function

    <[Function](Name:="dbo.GetFaxesByCompany")> _
    Public Function GetFaxesByCompany(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer), <Parameter(Name:="StartDate", DbType:="DateTime")> ByVal startDate As System.Nullable(Of Date), <Parameter(Name:="EndDate", DbType:="DateTime")> ByVal endDate As System.Nullable(Of Date)) As ISingleResult(Of GetFaxesByCompanyResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID, startDate, endDate)
        Return CType(result.ReturnValue,ISingleResult(Of GetFaxesByCompanyResult))
    End Function

    <[Function](Name:="dbo.GetMinutesAndCommissionByThisCompanyAndProduct")> _
    Public Function GetMinutesAndCommissionByThisCompanyAndProduct(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer), <Parameter(Name:="ProductID", DbType:="Int")> ByVal productID As System.Nullable(Of Integer), <Parameter(Name:="StartDate", DbType:="DateTime")> ByVal startDate As System.Nullable(Of Date), <Parameter(Name:="EndDate", DbType:="DateTime")> ByVal endDate As System.Nullable(Of Date), <Parameter(Name:="LevelID", DbType:="Int")> ByVal levelID As System.Nullable(Of Integer)) As ISingleResult(Of GetMinutesAndCommissionByThisCompanyAndProductResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID, productID, startDate, endDate, levelID)
        Return CType(result.ReturnValue,ISingleResult(Of GetMinutesAndCommissionByThisCompanyAndProductResult))
    End Function

    <[Function](Name:="dbo.GetAllCompaniesByCompany")> _
    Public Function GetAllCompaniesByCompany(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer)) As ISingleResult(Of GetAllCompaniesByCompanyResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID)
        Return CType(result.ReturnValue,ISingleResult(Of GetAllCompaniesByCompanyResult))
    End Function

    <[Function](Name:="dbo.GetAllErrorLogByCompany")> _
    Public Function GetAllErrorLogByCompany(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer), <Parameter(Name:="StartDate", DbType:="DateTime")> ByVal startDate As System.Nullable(Of Date), <Parameter(Name:="EndDate", DbType:="DateTime")> ByVal endDate As System.Nullable(Of Date)) As ISingleResult(Of GetAllErrorLogByCompanyResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID, startDate, endDate)
        Return CType(result.ReturnValue,ISingleResult(Of GetAllErrorLogByCompanyResult))
    End Function

    <[Function](Name:="dbo.GetErrorLogByCompany")> _
    Public Function GetErrorLogByCompany(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer), <Parameter(Name:="StartDate", DbType:="DateTime")> ByVal startDate As System.Nullable(Of Date), <Parameter(Name:="EndDate", DbType:="DateTime")> ByVal endDate As System.Nullable(Of Date)) As ISingleResult(Of GetErrorLogByCompanyResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID, startDate, endDate)
        Return CType(result.ReturnValue,ISingleResult(Of GetErrorLogByCompanyResult))
    End Function

    <[Function](Name:="dbo.UpdateAllCompanyGroupCode")> _
    Public Function UpdateAllCompanyGroupCode(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer), <Parameter(Name:="NewGC", DbType:="NVarChar(150)")> ByVal newGC As String) As Integer
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID, newGC)
        Return CType(result.ReturnValue,Integer)
    End Function

    <[Function](Name:="dbo.ModifyUserGroupCode")> _
    Public Function ModifyUserGroupCode(<Parameter(Name:="UserName", DbType:="NVarChar(150)")> ByVal userName As String, <Parameter(Name:="Fax", DbType:="NVarChar(150)")> ByVal fax As String, <Parameter(Name:="Email", DbType:="NVarChar(150)")> ByVal email As String, <Parameter(Name:="GroupID", DbType:="VarChar(22)")> ByVal groupID As String) As Integer
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), userName, fax, email, groupID)
        Return CType(result.ReturnValue,Integer)
    End Function

    <[Function](Name:="dbo.GetAllItemizedBillByCompany")> _
    Public Function GetAllItemizedBillByCompany(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer), <Parameter(Name:="GCode", DbType:="NVarChar(150)")> ByVal gCode As String, <Parameter(Name:="StartDate", DbType:="DateTime")> ByVal startDate As System.Nullable(Of Date), <Parameter(Name:="EndDate", DbType:="DateTime")> ByVal endDate As System.Nullable(Of Date)) As ISingleResult(Of GetAllItemizedBillByCompanyResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID, gCode, startDate, endDate)
        Return CType(result.ReturnValue,ISingleResult(Of GetAllItemizedBillByCompanyResult))
    End Function

    <[Function](Name:="dbo.GetItemizedBill")> _
    Public Function GetItemizedBill(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer), <Parameter(Name:="StartDate", DbType:="DateTime")> ByVal startDate As System.Nullable(Of Date), <Parameter(Name:="EndDate", DbType:="DateTime")> ByVal endDate As System.Nullable(Of Date), <Parameter(Name:="UserID", DbType:="NVarChar(100)")> ByVal userID As String) As ISingleResult(Of GetItemizedBillResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID, startDate, endDate, userID)
        Return CType(result.ReturnValue,ISingleResult(Of GetItemizedBillResult))
    End Function

    <[Function](Name:="dbo.GetAllUsersAndCompanyByCompanyAndGroupCode")> _
    Public Function GetAllUsersAndCompanyByCompanyAndGroupCode(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer), <Parameter(Name:="GroupID", DbType:="NVarChar(150)")> ByVal groupID As String, <Parameter(Name:="NewGC", DbType:="NVarChar(150)")> ByVal newGC As String, <Parameter(Name:="Subs", DbType:="Bit")> ByVal subs As System.Nullable(Of Boolean)) As ISingleResult(Of GetAllUsersAndCompanyByCompanyAndGroupCodeResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID, groupID, newGC, subs)
        Return CType(result.ReturnValue,ISingleResult(Of GetAllUsersAndCompanyByCompanyAndGroupCodeResult))
    End Function

    ''' <summary>
    ''' IsComposable marks this as a SQL function that can appear inside LINQ queries. A call in a
    ''' Where or Select clause is translated to SQL and runs on the server for each row.
    ''' </summary>
    <[Function](Name:="dbo.udf_StripHTML",IsComposable:=true)> _
    Public Function udf_StripHTML(<Parameter(Name:="HTMLText", DbType:="VarChar(MAX)")> ByVal hTMLText As String) As String
        ' When called directly, the function runs as a single scalar SELECT, and its value comes
        ' straight back in ReturnValue, so no result variable is kept. A NULL result arrives as
        ' Nothing.
        Return CType(Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), hTMLText).ReturnValue,String)
    End Function

    <[Function](Name:="dbo.GetAllCompaniesByCompanyUpline")> _
    Public Function GetAllCompaniesByCompanyUpline(<Parameter(Name:="CompanyID", DbType:="BigInt")> ByVal companyID As System.Nullable(Of Long)) As ISingleResult(Of GetAllCompaniesByCompanyUplineResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID)
        Return CType(result.ReturnValue,ISingleResult(Of GetAllCompaniesByCompanyUplineResult))
    End Function

    <[Function](Name:="dbo.UpdateSetting")> _
    Public Function UpdateSetting(<Parameter(DbType:="BigInt")> ByVal id As System.Nullable(Of Long), <Parameter(DbType:="NVarChar(500)")> ByVal setting As String, <Parameter(DbType:="NText")> ByVal content As String) As Integer
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), id, setting, content)
        Return CType(result.ReturnValue,Integer)
    End Function

    <[Function](Name:="dbo.GetFaxByRefAndEmail")> _
    Public Function GetFaxByRefAndEmail(<Parameter(Name:="Reference", DbType:="NVarChar(200)")> ByVal reference As String, <Parameter(Name:="Email", DbType:="NVarChar(200)")> ByVal email As String) As ISingleResult(Of GetFaxByRefAndEmailResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), reference, email)
        Return CType(result.ReturnValue,ISingleResult(Of GetFaxByRefAndEmailResult))
    End Function

    <[Function](Name:="dbo.GetStratusCompanyRateSheet")> _
    Public Function GetStratusCompanyRateSheet(<Parameter(Name:="CompanyID", DbType:="BigInt")> ByVal companyID As System.Nullable(Of Long)) As ISingleResult(Of GetStratusCompanyRateSheetResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID)
        Return CType(result.ReturnValue,ISingleResult(Of GetStratusCompanyRateSheetResult))
    End Function

    <[Function](Name:="dbo.GetAllCompaniesByCompanyAndGroupCode")> _
    Public Function GetAllCompaniesByCompanyAndGroupCode(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer), <Parameter(Name:="GroupCode", DbType:="NVarChar(10)")> ByVal groupCode As String) As ISingleResult(Of GetAllCompaniesByCompanyAndGroupCodeResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID, groupCode)
        Return CType(result.ReturnValue,ISingleResult(Of GetAllCompaniesByCompanyAndGroupCodeResult))
    End Function

    <[Function](Name:="dbo.GetAllGroupCodesByCompaniesByCompany")> _
    Public Function GetAllGroupCodesByCompaniesByCompany(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer)) As ISingleResult(Of GetAllGroupCodesByCompaniesByCompanyResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID)
        Return CType(result.ReturnValue,ISingleResult(Of GetAllGroupCodesByCompaniesByCompanyResult))
    End Function

    <[Function](Name:="dbo.GetOutboundOnly")> _
    Public Function GetOutboundOnly(<Parameter(Name:="CompanyID", DbType:="BigInt")> ByVal companyID As System.Nullable(Of Long)) As ISingleResult(Of GetOutboundOnlyResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID)
        Return CType(result.ReturnValue,ISingleResult(Of GetOutboundOnlyResult))
    End Function

    <[Function](Name:="dbo.GetTemplateContent")> _
    Public Function GetTemplateContent(<Parameter(Name:="ID", DbType:="BigInt")> ByVal iD As System.Nullable(Of Long)) As ISingleResult(Of GetTemplateContentResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), iD)
        Return CType(result.ReturnValue,ISingleResult(Of GetTemplateContentResult))
    End Function

    <[Function](Name:="dbo.NumberbankWithNumbersbyCompany")> _
    Public Function NumberbankWithNumbersbyCompany(<Parameter(DbType:="BigInt")> ByVal id As System.Nullable(Of Long)) As ISingleResult(Of NumberbankWithNumbersbyCompanyResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), id)
        Return CType(result.ReturnValue,ISingleResult(Of NumberbankWithNumbersbyCompanyResult))
    End Function

    <[Function](Name:="dbo.GetAllUsersByCompanyAndUsernameOneLevel")> _
    Public Function GetAllUsersByCompanyAndUsernameOneLevel(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer), <Parameter(Name:="Username", DbType:="NVarChar(150)")> ByVal username As String, <Parameter(DbType:="Int")> ByVal lid As System.Nullable(Of Integer)) As ISingleResult(Of GetAllUsersByCompanyAndUsernameOneLevelResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID, username, lid)
        Return CType(result.ReturnValue,ISingleResult(Of GetAllUsersByCompanyAndUsernameOneLevelResult))
    End Function

    <[Function](Name:="dbo.GetInactiveUserManagementReportByCompany")> _
    Public Function GetInactiveUserManagementReportByCompany(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer)) As ISingleResult(Of GetInactiveUserManagementReportByCompanyResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID)
        Return CType(result.ReturnValue,ISingleResult(Of GetInactiveUserManagementReportByCompanyResult))
    End Function

    <[Function](Name:="dbo.SelectLevelOneAgentsOfCube")> _
    Public Function SelectLevelOneAgentsOfCube() As ISingleResult(Of SelectLevelOneAgentsOfCubeResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo))
        Return CType(result.ReturnValue,ISingleResult(Of SelectLevelOneAgentsOfCubeResult))
    End Function

    <[Function](Name:="dbo.GetBrandedEmailSettingsByCompany")> _
    Public Function GetBrandedEmailSettingsByCompany(<Parameter(Name:="CompanyID", DbType:="Int")> ByVal companyID As System.Nullable(Of Integer)) As ISingleResult(Of GetBrandedEmailSettingsByCompanyResult)
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), companyID)
        Return CType(result.ReturnValue,ISingleResult(Of GetBrandedEmailSettingsByCompanyResult))
    End Function

End Class
