Option Strict On
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq.Expressions



<Table(Name:="dbo.Setting")>  _
Public Class Setting
	Implements INotifyPropertyChanging, INotifyPropertyChanged
	
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
	
	Private _ID As Integer
	
	Private _CompanyID As Long
	
	Private _LastDate As System.Nullable(Of Date)
	
	Private _Email_Header As String
	
	Private _Email_Footer As String
	
	Private _Invitation_Email_Body As String
	
	Private _Welcome_Email As String
	
	Private _Product_Request_Email As String
	
	Private _Product_Activation_Email As String
	
	Private _Website_Header As String
	
	Private _Technical_Support As String
	
	Private _Page_Title As String
	
	Private _Fax_Notification_Body As String
	
	Private _Product_Request_Email_Address As String
	
	Private _From_Email_Address As String
	
	Private _Administrator_Email_Address As String
	
	Private _Support_Email_Address As String
	
	Private _Login_Template As String
	
	Private _Terms_And_Conditions As String
	
	Private _Application_Notification As String
	
	Private _Application_Notification_Expiry As System.Nullable(Of Date)
	
	Private _Sixty_Day_Notification_Email As String
	
	Private _Ninety_Day_Notification_Email As String
	
	Private _Deleted_Notification_Email As String
	
	Private _LoginStyle As System.Nullable(Of Integer)
	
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
	
	Private _External_Campaign As String
	
	Private _Delivery_Default_Email As String
	
	Private _Delivery_Morning_Email As String
	
	Private _Delivery_Afternoon_Email As String
	
	Private _Delivery_Evening_Email As String
	
	Private _Notification_Default_Email As String
	
	Private _Notification_Morning_Email As String
	
	Private _Notification_Afternoon_Email As String
	
	Private _Notification_Evening_Email As String
	
	Private _Fax_Delivery_Template As String
	
	Private _Fax_Notification_Template As String
	
	Private _Fax_Delivery_Subject As String
	
	Private _Fax_Notification_Subject As String
	
	Private _Fax_FileNaming_Convention As String
	
	Private _User_Restriction As System.Nullable(Of Boolean)
	
	Private _External_Id As System.Nullable(Of Boolean)
	
	Private _Company As EntityRef(Of Company)
	
	Public Sub New()
		MyBase.New
		Me._Company = CType(Nothing,EntityRef(Of Company))
	End Sub
	
	<Column(Storage:="_ID", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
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
	
	<Column(Storage:="_CompanyID", DbType:="BigInt NOT NULL")>  _
	Public Property CompanyID() As Long
		Get
			Return Me._CompanyID
		End Get
		Set
			If ((Me._CompanyID = value)  _
						= false) Then
				If Me._Company.HasLoadedOrAssignedValue Then
					Throw New ForeignKeyReferenceAlreadyHasValueException
				End If
				Me.SendPropertyChanging
				Me._CompanyID = value
				Me.SendPropertyChanged("CompanyID")
			End If
		End Set
	End Property
	
	<Column(Storage:="_LastDate", DbType:="DateTime")>  _
	Public Property LastDate() As System.Nullable(Of Date)
		Get
			Return Me._LastDate
		End Get
		Set
			If (Me._LastDate.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._LastDate = value
				Me.SendPropertyChanged("LastDate")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Email_Header", DbType:="NText", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Email_Header() As String
		Get
			Return Me._Email_Header
		End Get
		Set
			If (String.Equals(Me._Email_Header, value) = false) Then
				Me.SendPropertyChanging
				Me._Email_Header = value
				Me.SendPropertyChanged("Email_Header")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Email_Footer", DbType:="NText", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Email_Footer() As String
		Get
			Return Me._Email_Footer
		End Get
		Set
			If (String.Equals(Me._Email_Footer, value) = false) Then
				Me.SendPropertyChanging
				Me._Email_Footer = value
				Me.SendPropertyChanged("Email_Footer")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Invitation_Email_Body", DbType:="NText", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Invitation_Email_Body() As String
		Get
			Return Me._Invitation_Email_Body
		End Get
		Set
			If (String.Equals(Me._Invitation_Email_Body, value) = false) Then
				Me.SendPropertyChanging
				Me._Invitation_Email_Body = value
				Me.SendPropertyChanged("Invitation_Email_Body")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Welcome_Email", DbType:="NText", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Welcome_Email() As String
		Get
			Return Me._Welcome_Email
		End Get
		Set
			If (String.Equals(Me._Welcome_Email, value) = false) Then
				Me.SendPropertyChanging
				Me._Welcome_Email = value
				Me.SendPropertyChanged("Welcome_Email")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Product_Request_Email", DbType:="NText", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Product_Request_Email() As String
		Get
			Return Me._Product_Request_Email
		End Get
		Set
			If (String.Equals(Me._Product_Request_Email, value) = false) Then
				Me.SendPropertyChanging
				Me._Product_Request_Email = value
				Me.SendPropertyChanged("Product_Request_Email")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Product_Activation_Email", DbType:="NText", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Product_Activation_Email() As String
		Get
			Return Me._Product_Activation_Email
		End Get
		Set
			If (String.Equals(Me._Product_Activation_Email, value) = false) Then
				Me.SendPropertyChanging
				Me._Product_Activation_Email = value
				Me.SendPropertyChanged("Product_Activation_Email")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Website_Header", DbType:="NText", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Website_Header() As String
		Get
			Return Me._Website_Header
		End Get
		Set
			If (String.Equals(Me._Website_Header, value) = false) Then
				Me.SendPropertyChanging
				Me._Website_Header = value
				Me.SendPropertyChanged("Website_Header")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Technical_Support", DbType:="NText", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Technical_Support() As String
		Get
			Return Me._Technical_Support
		End Get
		Set
			If (String.Equals(Me._Technical_Support, value) = false) Then
				Me.SendPropertyChanging
				Me._Technical_Support = value
				Me.SendPropertyChanged("Technical_Support")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Page_Title", DbType:="VarChar(500)")>  _
	Public Property Page_Title() As String
		Get
			Return Me._Page_Title
		End Get
		Set
			If (String.Equals(Me._Page_Title, value) = false) Then
				Me.SendPropertyChanging
				Me._Page_Title = value
				Me.SendPropertyChanged("Page_Title")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Fax_Notification_Body", DbType:="NText", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Fax_Notification_Body() As String
		Get
			Return Me._Fax_Notification_Body
		End Get
		Set
			If (String.Equals(Me._Fax_Notification_Body, value) = false) Then
				Me.SendPropertyChanging
				Me._Fax_Notification_Body = value
				Me.SendPropertyChanged("Fax_Notification_Body")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Product_Request_Email_Address", DbType:="VarChar(500)")>  _
	Public Property Product_Request_Email_Address() As String
		Get
			Return Me._Product_Request_Email_Address
		End Get
		Set
			If (String.Equals(Me._Product_Request_Email_Address, value) = false) Then
				Me.SendPropertyChanging
				Me._Product_Request_Email_Address = value
				Me.SendPropertyChanged("Product_Request_Email_Address")
			End If
		End Set
	End Property
	
	<Column(Storage:="_From_Email_Address", DbType:="NVarChar(50)")>  _
	Public Property From_Email_Address() As String
		Get
			Return Me._From_Email_Address
		End Get
		Set
			If (String.Equals(Me._From_Email_Address, value) = false) Then
				Me.SendPropertyChanging
				Me._From_Email_Address = value
				Me.SendPropertyChanged("From_Email_Address")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Administrator_Email_Address", DbType:="NVarChar(50)")>  _
	Public Property Administrator_Email_Address() As String
		Get
			Return Me._Administrator_Email_Address
		End Get
		Set
			If (String.Equals(Me._Administrator_Email_Address, value) = false) Then
				Me.SendPropertyChanging
				Me._Administrator_Email_Address = value
				Me.SendPropertyChanged("Administrator_Email_Address")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Support_Email_Address", DbType:="NVarChar(50)")>  _
	Public Property Support_Email_Address() As String
		Get
			Return Me._Support_Email_Address
		End Get
		Set
			If (String.Equals(Me._Support_Email_Address, value) = false) Then
				Me.SendPropertyChanging
				Me._Support_Email_Address = value
				Me.SendPropertyChanged("Support_Email_Address")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Login_Template", DbType:="NText", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Login_Template() As String
		Get
			Return Me._Login_Template
		End Get
		Set
			If (String.Equals(Me._Login_Template, value) = false) Then
				Me.SendPropertyChanging
				Me._Login_Template = value
				Me.SendPropertyChanged("Login_Template")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Terms_And_Conditions", DbType:="NText", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Terms_And_Conditions() As String
		Get
			Return Me._Terms_And_Conditions
		End Get
		Set
			If (String.Equals(Me._Terms_And_Conditions, value) = false) Then
				Me.SendPropertyChanging
				Me._Terms_And_Conditions = value
				Me.SendPropertyChanged("Terms_And_Conditions")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Application_Notification", DbType:="NText", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Application_Notification() As String
		Get
			Return Me._Application_Notification
		End Get
		Set
			If (String.Equals(Me._Application_Notification, value) = false) Then
				Me.SendPropertyChanging
				Me._Application_Notification = value
				Me.SendPropertyChanged("Application_Notification")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Application_Notification_Expiry", DbType:="Date")>  _
	Public Property Application_Notification_Expiry() As System.Nullable(Of Date)
		Get
			Return Me._Application_Notification_Expiry
		End Get
		Set
			If (Me._Application_Notification_Expiry.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._Application_Notification_Expiry = value
				Me.SendPropertyChanged("Application_Notification_Expiry")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Sixty_Day_Notification_Email", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Sixty_Day_Notification_Email() As String
		Get
			Return Me._Sixty_Day_Notification_Email
		End Get
		Set
			If (String.Equals(Me._Sixty_Day_Notification_Email, value) = false) Then
				Me.SendPropertyChanging
				Me._Sixty_Day_Notification_Email = value
				Me.SendPropertyChanged("Sixty_Day_Notification_Email")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Ninety_Day_Notification_Email", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Ninety_Day_Notification_Email() As String
		Get
			Return Me._Ninety_Day_Notification_Email
		End Get
		Set
			If (String.Equals(Me._Ninety_Day_Notification_Email, value) = false) Then
				Me.SendPropertyChanging
				Me._Ninety_Day_Notification_Email = value
				Me.SendPropertyChanged("Ninety_Day_Notification_Email")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Deleted_Notification_Email", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Deleted_Notification_Email() As String
		Get
			Return Me._Deleted_Notification_Email
		End Get
		Set
			If (String.Equals(Me._Deleted_Notification_Email, value) = false) Then
				Me.SendPropertyChanging
				Me._Deleted_Notification_Email = value
				Me.SendPropertyChanged("Deleted_Notification_Email")
			End If
		End Set
	End Property
	
	<Column(Storage:="_LoginStyle", DbType:="Int")>  _
	Public Property LoginStyle() As System.Nullable(Of Integer)
		Get
			Return Me._LoginStyle
		End Get
		Set
			If (Me._LoginStyle.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._LoginStyle = value
				Me.SendPropertyChanged("LoginStyle")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Contacts_Email_Template", DbType:="NText", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Contacts_Email_Template() As String
		Get
			Return Me._Contacts_Email_Template
		End Get
		Set
			If (String.Equals(Me._Contacts_Email_Template, value) = false) Then
				Me.SendPropertyChanging
				Me._Contacts_Email_Template = value
				Me.SendPropertyChanged("Contacts_Email_Template")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Eighty_Percent_Limit_Email", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Eighty_Percent_Limit_Email() As String
		Get
			Return Me._Eighty_Percent_Limit_Email
		End Get
		Set
			If (String.Equals(Me._Eighty_Percent_Limit_Email, value) = false) Then
				Me.SendPropertyChanging
				Me._Eighty_Percent_Limit_Email = value
				Me.SendPropertyChanged("Eighty_Percent_Limit_Email")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Ninety_Percent_Limit_Email", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Ninety_Percent_Limit_Email() As String
		Get
			Return Me._Ninety_Percent_Limit_Email
		End Get
		Set
			If (String.Equals(Me._Ninety_Percent_Limit_Email, value) = false) Then
				Me.SendPropertyChanging
				Me._Ninety_Percent_Limit_Email = value
				Me.SendPropertyChanged("Ninety_Percent_Limit_Email")
			End If
		End Set
	End Property
	
	<Column(Storage:="_NinetyFive_Percent_Limit_Email", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property NinetyFive_Percent_Limit_Email() As String
		Get
			Return Me._NinetyFive_Percent_Limit_Email
		End Get
		Set
			If (String.Equals(Me._NinetyFive_Percent_Limit_Email, value) = false) Then
				Me.SendPropertyChanging
				Me._NinetyFive_Percent_Limit_Email = value
				Me.SendPropertyChanged("NinetyFive_Percent_Limit_Email")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Exceeded_Limit_Email", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Exceeded_Limit_Email() As String
		Get
			Return Me._Exceeded_Limit_Email
		End Get
		Set
			If (String.Equals(Me._Exceeded_Limit_Email, value) = false) Then
				Me.SendPropertyChanging
				Me._Exceeded_Limit_Email = value
				Me.SendPropertyChanged("Exceeded_Limit_Email")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Eighty_Percent_Limit_Email_Company", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Eighty_Percent_Limit_Email_Company() As String
		Get
			Return Me._Eighty_Percent_Limit_Email_Company
		End Get
		Set
			If (String.Equals(Me._Eighty_Percent_Limit_Email_Company, value) = false) Then
				Me.SendPropertyChanging
				Me._Eighty_Percent_Limit_Email_Company = value
				Me.SendPropertyChanged("Eighty_Percent_Limit_Email_Company")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Ninety_Percent_Limit_Email_Company", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Ninety_Percent_Limit_Email_Company() As String
		Get
			Return Me._Ninety_Percent_Limit_Email_Company
		End Get
		Set
			If (String.Equals(Me._Ninety_Percent_Limit_Email_Company, value) = false) Then
				Me.SendPropertyChanging
				Me._Ninety_Percent_Limit_Email_Company = value
				Me.SendPropertyChanged("Ninety_Percent_Limit_Email_Company")
			End If
		End Set
	End Property
	
	<Column(Storage:="_NinetyFive_Percent_Limit_Email_Company", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property NinetyFive_Percent_Limit_Email_Company() As String
		Get
			Return Me._NinetyFive_Percent_Limit_Email_Company
		End Get
		Set
			If (String.Equals(Me._NinetyFive_Percent_Limit_Email_Company, value) = false) Then
				Me.SendPropertyChanging
				Me._NinetyFive_Percent_Limit_Email_Company = value
				Me.SendPropertyChanged("NinetyFive_Percent_Limit_Email_Company")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Exceeded_Limit_Email_Company", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Exceeded_Limit_Email_Company() As String
		Get
			Return Me._Exceeded_Limit_Email_Company
		End Get
		Set
			If (String.Equals(Me._Exceeded_Limit_Email_Company, value) = false) Then
				Me.SendPropertyChanging
				Me._Exceeded_Limit_Email_Company = value
				Me.SendPropertyChanged("Exceeded_Limit_Email_Company")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Eighty_Percent_Limit_Email_Group", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Eighty_Percent_Limit_Email_Group() As String
		Get
			Return Me._Eighty_Percent_Limit_Email_Group
		End Get
		Set
			If (String.Equals(Me._Eighty_Percent_Limit_Email_Group, value) = false) Then
				Me.SendPropertyChanging
				Me._Eighty_Percent_Limit_Email_Group = value
				Me.SendPropertyChanged("Eighty_Percent_Limit_Email_Group")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Ninety_Percent_Limit_Email_Group", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Ninety_Percent_Limit_Email_Group() As String
		Get
			Return Me._Ninety_Percent_Limit_Email_Group
		End Get
		Set
			If (String.Equals(Me._Ninety_Percent_Limit_Email_Group, value) = false) Then
				Me.SendPropertyChanging
				Me._Ninety_Percent_Limit_Email_Group = value
				Me.SendPropertyChanged("Ninety_Percent_Limit_Email_Group")
			End If
		End Set
	End Property
	
	<Column(Storage:="_NinetyFive_Percent_Limit_Email_Group", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property NinetyFive_Percent_Limit_Email_Group() As String
		Get
			Return Me._NinetyFive_Percent_Limit_Email_Group
		End Get
		Set
			If (String.Equals(Me._NinetyFive_Percent_Limit_Email_Group, value) = false) Then
				Me.SendPropertyChanging
				Me._NinetyFive_Percent_Limit_Email_Group = value
				Me.SendPropertyChanged("NinetyFive_Percent_Limit_Email_Group")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Exceeded_Limit_Email_Group", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Exceeded_Limit_Email_Group() As String
		Get
			Return Me._Exceeded_Limit_Email_Group
		End Get
		Set
			If (String.Equals(Me._Exceeded_Limit_Email_Group, value) = false) Then
				Me.SendPropertyChanging
				Me._Exceeded_Limit_Email_Group = value
				Me.SendPropertyChanged("Exceeded_Limit_Email_Group")
			End If
		End Set
	End Property
	
	<Column(Storage:="_External_Campaign", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property External_Campaign() As String
		Get
			Return Me._External_Campaign
		End Get
		Set
			If (String.Equals(Me._External_Campaign, value) = false) Then
				Me.SendPropertyChanging
				Me._External_Campaign = value
				Me.SendPropertyChanged("External_Campaign")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Delivery_Default_Email", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Delivery_Default_Email() As String
		Get
			Return Me._Delivery_Default_Email
		End Get
		Set
			If (String.Equals(Me._Delivery_Default_Email, value) = false) Then
				Me.SendPropertyChanging
				Me._Delivery_Default_Email = value
				Me.SendPropertyChanged("Delivery_Default_Email")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Delivery_Morning_Email", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Delivery_Morning_Email() As String
		Get
			Return Me._Delivery_Morning_Email
		End Get
		Set
			If (String.Equals(Me._Delivery_Morning_Email, value) = false) Then
				Me.SendPropertyChanging
				Me._Delivery_Morning_Email = value
				Me.SendPropertyChanged("Delivery_Morning_Email")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Delivery_Afternoon_Email", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Delivery_Afternoon_Email() As String
		Get
			Return Me._Delivery_Afternoon_Email
		End Get
		Set
			If (String.Equals(Me._Delivery_Afternoon_Email, value) = false) Then
				Me.SendPropertyChanging
				Me._Delivery_Afternoon_Email = value
				Me.SendPropertyChanged("Delivery_Afternoon_Email")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Delivery_Evening_Email", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Delivery_Evening_Email() As String
		Get
			Return Me._Delivery_Evening_Email
		End Get
		Set
			If (String.Equals(Me._Delivery_Evening_Email, value) = false) Then
				Me.SendPropertyChanging
				Me._Delivery_Evening_Email = value
				Me.SendPropertyChanged("Delivery_Evening_Email")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Notification_Default_Email", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Notification_Default_Email() As String
		Get
			Return Me._Notification_Default_Email
		End Get
		Set
			If (String.Equals(Me._Notification_Default_Email, value) = false) Then
				Me.SendPropertyChanging
				Me._Notification_Default_Email = value
				Me.SendPropertyChanged("Notification_Default_Email")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Notification_Morning_Email", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Notification_Morning_Email() As String
		Get
			Return Me._Notification_Morning_Email
		End Get
		Set
			If (String.Equals(Me._Notification_Morning_Email, value) = false) Then
				Me.SendPropertyChanging
				Me._Notification_Morning_Email = value
				Me.SendPropertyChanged("Notification_Morning_Email")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Notification_Afternoon_Email", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Notification_Afternoon_Email() As String
		Get
			Return Me._Notification_Afternoon_Email
		End Get
		Set
			If (String.Equals(Me._Notification_Afternoon_Email, value) = false) Then
				Me.SendPropertyChanging
				Me._Notification_Afternoon_Email = value
				Me.SendPropertyChanged("Notification_Afternoon_Email")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Notification_Evening_Email", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Notification_Evening_Email() As String
		Get
			Return Me._Notification_Evening_Email
		End Get
		Set
			If (String.Equals(Me._Notification_Evening_Email, value) = false) Then
				Me.SendPropertyChanging
				Me._Notification_Evening_Email = value
				Me.SendPropertyChanged("Notification_Evening_Email")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Fax_Delivery_Template", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Fax_Delivery_Template() As String
		Get
			Return Me._Fax_Delivery_Template
		End Get
		Set
			If (String.Equals(Me._Fax_Delivery_Template, value) = false) Then
				Me.SendPropertyChanging
				Me._Fax_Delivery_Template = value
				Me.SendPropertyChanged("Fax_Delivery_Template")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Fax_Notification_Template", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Fax_Notification_Template() As String
		Get
			Return Me._Fax_Notification_Template
		End Get
		Set
			If (String.Equals(Me._Fax_Notification_Template, value) = false) Then
				Me.SendPropertyChanging
				Me._Fax_Notification_Template = value
				Me.SendPropertyChanged("Fax_Notification_Template")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Fax_Delivery_Subject", DbType:="NVarChar(100)")>  _
	Public Property Fax_Delivery_Subject() As String
		Get
			Return Me._Fax_Delivery_Subject
		End Get
		Set
			If (String.Equals(Me._Fax_Delivery_Subject, value) = false) Then
				Me.SendPropertyChanging
				Me._Fax_Delivery_Subject = value
				Me.SendPropertyChanged("Fax_Delivery_Subject")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Fax_Notification_Subject", DbType:="NVarChar(100)")>  _
	Public Property Fax_Notification_Subject() As String
		Get
			Return Me._Fax_Notification_Subject
		End Get
		Set
			If (String.Equals(Me._Fax_Notification_Subject, value) = false) Then
				Me.SendPropertyChanging
				Me._Fax_Notification_Subject = value
				Me.SendPropertyChanged("Fax_Notification_Subject")
			End If
		End Set
	End Property
	
	<Column(Storage:="_Fax_FileNaming_Convention", DbType:="NVarChar(100)")>  _
	Public Property Fax_FileNaming_Convention() As String
		Get
			Return Me._Fax_FileNaming_Convention
		End Get
		Set
			If (String.Equals(Me._Fax_FileNaming_Convention, value) = false) Then
				Me.SendPropertyChanging
				Me._Fax_FileNaming_Convention = value
				Me.SendPropertyChanged("Fax_FileNaming_Convention")
			End If
		End Set
	End Property
	
	<Column(Storage:="_User_Restriction", DbType:="Bit")>  _
	Public Property User_Restriction() As System.Nullable(Of Boolean)
		Get
			Return Me._User_Restriction
		End Get
		Set
			If (Me._User_Restriction.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._User_Restriction = value
				Me.SendPropertyChanged("User_Restriction")
			End If
		End Set
	End Property
	
	<Column(Storage:="_External_Id", DbType:="Bit")>  _
	Public Property External_Id() As System.Nullable(Of Boolean)
		Get
			Return Me._External_Id
		End Get
		Set
			If (Me._External_Id.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._External_Id = value
				Me.SendPropertyChanged("External_Id")
			End If
		End Set
	End Property
	
	<Association(Name:="Company_Setting", Storage:="_Company", ThisKey:="CompanyID", OtherKey:="ID", IsForeignKey:=true)>  _
	Public Property Company() As Company
		Get
			Return Me._Company.Entity
		End Get
		Set
			Dim previousValue As Company = Me._Company.Entity
			If ((Object.Equals(previousValue, value) = false)  _
						OrElse (Me._Company.HasLoadedOrAssignedValue = false)) Then
				Me.SendPropertyChanging
				If (Not (previousValue) Is Nothing) Then
					Me._Company.Entity = Nothing
					previousValue.Settings.Remove(Me)
				End If
				Me._Company.Entity = value
				If (Not (value) Is Nothing) Then
					value.Settings.Add(Me)
					Me._CompanyID = value.ID
				Else
					Me._CompanyID = CType(Nothing,Long)
				End If
				Me.SendPropertyChanged("Company")
			End If
		End Set
	End Property
	
	Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
	
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
	
	Protected Overridable Sub SendPropertyChanging()
		If (Not (Me.PropertyChangingEvent) Is Nothing) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
		If (Not (Me.PropertyChangedEvent) Is Nothing) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
End Class
