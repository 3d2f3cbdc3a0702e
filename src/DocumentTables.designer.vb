Option Strict On
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq.Expressions


<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.CoverPage")>  _
Partial Public Class CoverPage
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
	
	Private _CoverPageID As Integer
	
	Private _CoverPage As String
	
	Private _HTMLContent As String
	
	Private _CompanyID As System.Nullable(Of System.Int64)
	
	Private _Deleted As System.Nullable(Of Boolean)
	
	Private _IsDefault As System.Nullable(Of Boolean)
	
	Private _Company As EntityRef(Of Company)
	
	Public Sub New()
		MyBase.New
		Me._Company = New EntityRef(Of Company)
	End Sub
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CoverPageID", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
	Public Property CoverPageID() As Integer
		Get
			Return Me._CoverPageID
		End Get
		Set
			If ((Me._CoverPageID = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._CoverPageID = value
				Me.SendPropertyChanged("CoverPageID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CoverPage", DbType:="NVarChar(500)")>  _
	Public Property CoverPage() As String
		Get
			Return Me._CoverPage
		End Get
		Set
			If (String.Equals(Me._CoverPage, value) = false) Then
				Me.SendPropertyChanging
				Me._CoverPage = value
				Me.SendPropertyChanged("CoverPage")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_HTMLContent", DbType:="NText", UpdateCheck:=UpdateCheck.Never)>  _
	Public Property HTMLContent() As String
		Get
			Return Me._HTMLContent
		End Get
		Set
			If (String.Equals(Me._HTMLContent, value) = false) Then
				Me.SendPropertyChanging
				Me._HTMLContent = value
				Me.SendPropertyChanged("HTMLContent")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CompanyID", DbType:="BigInt")>  _
	Public Property CompanyID() As System.Nullable(Of System.Int64)
		Get
			Return Me._CompanyID
		End Get
		Set
			If (Me._CompanyID.Equals(value) = false) Then
				If Me._Company.HasLoadedOrAssignedValue Then
					Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
				End If
				Me.SendPropertyChanging
				Me._CompanyID = value
				Me.SendPropertyChanged("CompanyID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Deleted", DbType:="Bit")>  _
	Public Property Deleted() As System.Nullable(Of Boolean)
		Get
			Return Me._Deleted
		End Get
		Set
			If (Me._Deleted.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._Deleted = value
				Me.SendPropertyChanged("Deleted")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_IsDefault", DbType:="Bit")>  _
	Public Property IsDefault() As System.Nullable(Of Boolean)
		Get
			Return Me._IsDefault
		End Get
		Set
			If (Me._IsDefault.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._IsDefault = value
				Me.SendPropertyChanged("IsDefault")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Company_CoverPage", Storage:="_Company", ThisKey:="CompanyID", OtherKey:="ID", IsForeignKey:=true)>  _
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
					previousValue.CoverPages.Remove(Me)
				End If
				Me._Company.Entity = value
				If (Not (value) Is Nothing) Then
					value.CoverPages.Add(Me)
					Me._CompanyID = value.ID
				Else
					Me._CompanyID = Nothing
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
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If (Not (Me.PropertyChangedEvent) Is Nothing) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
End Class

<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.UserOCR")>  _
Partial Public Class UserOCR
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
	
	Private _ID As Long
	
	Private _Username As String
	
	Private _Reference As String
	
	Private _RouteUsername As String
	
	Private _UserOCR1 As EntityRef(Of UserOCR)
	
	Private _UserOCR As EntityRef(Of UserOCR)
	
	Public Sub New()
		MyBase.New
		Me._UserOCR1 = New EntityRef(Of UserOCR)
		Me._UserOCR = New EntityRef(Of UserOCR)
	End Sub
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ID", AutoSync:=AutoSync.OnInsert, DbType:="BigInt NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
	Public Property ID() As Long
		Get
			Return Me._ID
		End Get
		Set
			If ((Me._ID = value)  _
						= false) Then
				If Me._UserOCR.HasLoadedOrAssignedValue Then
					Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
				End If
				Me.SendPropertyChanging
				Me._ID = value
				Me.SendPropertyChanged("ID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Username", DbType:="NVarChar(500)")>  _
	Public Property Username() As String
		Get
			Return Me._Username
		End Get
		Set
			If (String.Equals(Me._Username, value) = false) Then
				Me.SendPropertyChanging
				Me._Username = value
				Me.SendPropertyChanged("Username")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Reference", DbType:="NVarChar(500)")>  _
	Public Property Reference() As String
		Get
			Return Me._Reference
		End Get
		Set
			If (String.Equals(Me._Reference, value) = false) Then
				Me.SendPropertyChanging
				Me._Reference = value
				Me.SendPropertyChanged("Reference")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_RouteUsername", DbType:="NVarChar(500)")>  _
	Public Property RouteUsername() As String
		Get
			Return Me._RouteUsername
		End Get
		Set
			If (String.Equals(Me._RouteUsername, value) = false) Then
				Me.SendPropertyChanging
				Me._RouteUsername = value
				Me.SendPropertyChanged("RouteUsername")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="UserOCR_UserOCR", Storage:="_UserOCR1", ThisKey:="ID", OtherKey:="ID", IsUnique:=true, IsForeignKey:=false)>  _
	Public Property UserOCR1() As UserOCR
		Get
			Return Me._UserOCR1.Entity
		End Get
		Set
			Dim previousValue As UserOCR = Me._UserOCR1.Entity
			If ((Object.Equals(previousValue, value) = false)  _
						OrElse (Me._UserOCR1.HasLoadedOrAssignedValue = false)) Then
				Me.SendPropertyChanging
				If (Not (previousValue) Is Nothing) Then
					Me._UserOCR1.Entity = Nothing
					previousValue.UserOCR = Nothing
				End If
				Me._UserOCR1.Entity = value
				If (Not (value) Is Nothing) Then
					value.UserOCR = Me
				End If
				Me.SendPropertyChanged("UserOCR1")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="UserOCR_UserOCR", Storage:="_UserOCR", ThisKey:="ID", OtherKey:="ID", IsForeignKey:=true)>  _
	Public Property UserOCR() As UserOCR
		Get
			Return Me._UserOCR.Entity
		End Get
		Set
			Dim previousValue As UserOCR = Me._UserOCR.Entity
			If ((Object.Equals(previousValue, value) = false)  _
						OrElse (Me._UserOCR.HasLoadedOrAssignedValue = false)) Then
				Me.SendPropertyChanging
				If (Not (previousValue) Is Nothing) Then
					Me._UserOCR.Entity = Nothing
					previousValue.UserOCR1 = Nothing
				End If
				Me._UserOCR.Entity = value
				If (Not (value) Is Nothing) Then
					value.UserOCR1 = Me
					Me._ID = value.ID
				Else
					Me._ID = Nothing
				End If
				Me.SendPropertyChanged("UserOCR")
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
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If (Not (Me.PropertyChangedEvent) Is Nothing) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
End Class

<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.FileCleanup")>  _
Partial Public Class FileCleanup
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
	
	Private _Date2Process As System.Nullable(Of Date)
	
	Private _ProcessedDate As System.Nullable(Of Date)
	
	Private _Folder As String
	
	Private _Processed As System.Nullable(Of Boolean)
	
	Private _FilecleanupID As Integer
	
	Public Sub New()
		MyBase.New
	End Sub
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Date2Process", DbType:="Date")>  _
	Public Property Date2Process() As System.Nullable(Of Date)
		Get
			Return Me._Date2Process
		End Get
		Set
			If (Me._Date2Process.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._Date2Process = value
				Me.SendPropertyChanged("Date2Process")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProcessedDate", DbType:="DateTime")>  _
	Public Property ProcessedDate() As System.Nullable(Of Date)
		Get
			Return Me._ProcessedDate
		End Get
		Set
			If (Me._ProcessedDate.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._ProcessedDate = value
				Me.SendPropertyChanged("ProcessedDate")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Folder", DbType:="NVarChar(255)")>  _
	Public Property Folder() As String
		Get
			Return Me._Folder
		End Get
		Set
			If (String.Equals(Me._Folder, value) = false) Then
				Me.SendPropertyChanging
				Me._Folder = value
				Me.SendPropertyChanged("Folder")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Processed", DbType:="Bit")>  _
	Public Property Processed() As System.Nullable(Of Boolean)
		Get
			Return Me._Processed
		End Get
		Set
			If (Me._Processed.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._Processed = value
				Me.SendPropertyChanged("Processed")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_FilecleanupID", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
	Public Property FilecleanupID() As Integer
		Get
			Return Me._FilecleanupID
		End Get
		Set
			If ((Me._FilecleanupID = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._FilecleanupID = value
				Me.SendPropertyChanged("FilecleanupID")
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
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If (Not (Me.PropertyChangedEvent) Is Nothing) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
End Class

<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.FileCleanup")>  _
Partial Public Class FileCleanup1
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
	
	Private _Date2Process As System.Nullable(Of Date)
	
	Private _ProcessedDate As System.Nullable(Of Date)
	
	Private _Folder As String
	
	Private _Processed As System.Nullable(Of Boolean)
	
	Private _FilecleanupID As Integer
	
	Public Sub New()
		MyBase.New
	End Sub
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Date2Process", DbType:="Date")>  _
	Public Property Date2Process() As System.Nullable(Of Date)
		Get
			Return Me._Date2Process
		End Get
		Set
			If (Me._Date2Process.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._Date2Process = value
				Me.SendPropertyChanged("Date2Process")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProcessedDate", DbType:="DateTime")>  _
	Public Property ProcessedDate() As System.Nullable(Of Date)
		Get
			Return Me._ProcessedDate
		End Get
		Set
			If (Me._ProcessedDate.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._ProcessedDate = value
				Me.SendPropertyChanged("ProcessedDate")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Folder", DbType:="NVarChar(255)")>  _
	Public Property Folder() As String
		Get
			Return Me._Folder
		End Get
		Set
			If (String.Equals(Me._Folder, value) = false) Then
				Me.SendPropertyChanging
				Me._Folder = value
				Me.SendPropertyChanged("Folder")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Processed", DbType:="Bit")>  _
	Public Property Processed() As System.Nullable(Of Boolean)
		Get
			Return Me._Processed
		End Get
		Set
			If (Me._Processed.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._Processed = value
				Me.SendPropertyChanged("Processed")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_FilecleanupID", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
	Public Property FilecleanupID() As Integer
		Get
			Return Me._FilecleanupID
		End Get
		Set
			If ((Me._FilecleanupID = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._FilecleanupID = value
				Me.SendPropertyChanged("FilecleanupID")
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
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If (Not (Me.PropertyChangedEvent) Is Nothing) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
End Class

<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Append2File")>  _
Partial Public Class Append2File
	Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
	
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
	
	Private _ID As Long
	
	Private _Name As String
	
	Private _CodeField As String
	
	Private _Filename As String
	
	Private _Processed As System.Nullable(Of Boolean)
	
	Private _CreateDate As System.Nullable(Of Date)
	
	Private _ProcessedDate As System.Nullable(Of Date)
	
	Public Sub New()
		MyBase.New
	End Sub
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ID", AutoSync:=AutoSync.OnInsert, DbType:="BigInt NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
	Public Property ID() As Long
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
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Name", DbType:="VarChar(50)")>  _
	Public Property Name() As String
		Get
			Return Me._Name
		End Get
		Set
			If (String.Equals(Me._Name, value) = false) Then
				Me.SendPropertyChanging
				Me._Name = value
				Me.SendPropertyChanged("Name")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CodeField", DbType:="VarChar(50)")>  _
	Public Property CodeField() As String
		Get
			Return Me._CodeField
		End Get
		Set
			If (String.Equals(Me._CodeField, value) = false) Then
				Me.SendPropertyChanging
				Me._CodeField = value
				Me.SendPropertyChanged("CodeField")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Filename", DbType:="VarChar(50)")>  _
	Public Property Filename() As String
		Get
			Return Me._Filename
		End Get
		Set
			If (String.Equals(Me._Filename, value) = false) Then
				Me.SendPropertyChanging
				Me._Filename = value
				Me.SendPropertyChanged("Filename")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Processed", DbType:="Bit")>  _
	Public Property Processed() As System.Nullable(Of Boolean)
		Get
			Return Me._Processed
		End Get
		Set
			If (Me._Processed.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._Processed = value
				Me.SendPropertyChanged("Processed")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_CreateDate", DbType:="DateTime")>  _
	Public Property CreateDate() As System.Nullable(Of Date)
		Get
			Return Me._CreateDate
		End Get
		Set
			If (Me._CreateDate.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._CreateDate = value
				Me.SendPropertyChanged("CreateDate")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ProcessedDate", DbType:="DateTime")>  _
	Public Property ProcessedDate() As System.Nullable(Of Date)
		Get
			Return Me._ProcessedDate
		End Get
		Set
			If (Me._ProcessedDate.Equals(value) = false) Then
				Me.SendPropertyChanging
				Me._ProcessedDate = value
				Me.SendPropertyChanged("ProcessedDate")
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
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If (Not (Me.PropertyChangedEvent) Is Nothing) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
End Class
