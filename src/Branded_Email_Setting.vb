' Maps one row of the dbo.Branded_Email_Settings table to a LINQ to SQL entity, so a DataContext
' can read, track and write its columns. Every property setter follows the same order: compare
' with the stored value, raise PropertyChanging, assign the field, then raise PropertyChanged with
' the property name. Change tracking relies on that order. The Name_ID column is the foreign key
' behind the Branded_Email_Name association. Both are kept in step through a shared EntityRef, so
' once the related name object has been loaded or assigned, the key can only be changed through
' the association.
Option Strict On
Option Explicit On

#Region " dbo.Branded_Email_Settings "
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
<Table(Name:="dbo.Branded_Email_Settings")>  _
Public Class Branded_Email_Setting
    Implements INotifyPropertyChanging, INotifyPropertyChanged
    
    ''' <summary>
    ''' One shared instance with an empty property name is reused for every PropertyChanging event,
    ''' so listeners learn that some change is coming but not which property.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
    
    Private _ID As Long
    
    Private _Company_ID As Long
    
    Private _Name_ID As Long
    
    Private _Template As String
    
    Private _Alias As String
    
    Private _Subject As String
    
    Private _Fax_FileNaming_Convention As String
    
    Private _Month_String As String
    
    Private _Day_String As String
    
    Private _Time_String As String

    Private _Priority As Long

    Private _Updated_By As String

	Private _Disabled As Boolean

    Private _Date_Updated As Date
	''' <summary>
	''' Holds the related Branded_Email_Name once it is loaded or assigned; Name_ID carries the same
	''' link as a raw key.
	''' </summary>
	Private _Branded_Email_Name As EntityRef(Of Branded_Email_Name)
	
	Public Sub New()
		MyBase.New
		' A fresh EntityRef starts with HasLoadedOrAssignedValue false, which is what lets Name_ID
		' be set directly on a new entity.
		Me._Branded_Email_Name = New EntityRef(Of Branded_Email_Name)
    End Sub
	
	''' <summary>
	''' The database generates the identity, and AutoSync.OnInsert copies it back into _ID after the
	''' insert is submitted.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ID", AutoSync:=AutoSync.OnInsert, DbType:="BigInt NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
	Public Property ID() As Long
		Get
			Return Me._ID
		End Get
		Set
			' Unchanged values return early, so assigning the same ID raises no events and does
			' not mark the entity as modified.
			If ((Me._ID = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._ID = value
				Me.SendPropertyChanged("ID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Company_ID", DbType:="BigInt NOT NULL")>  _
	Public Property Company_ID() As Long
		Get
			Return Me._Company_ID
		End Get
		Set
			If ((Me._Company_ID = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._Company_ID = value
				Me.SendPropertyChanged("Company_ID")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Name_ID", DbType:="BigInt NOT NULL")>  _
	Public Property Name_ID() As Long
		Get
			Return Me._Name_ID
		End Get
		Set
            ' Changing the raw key is allowed only while the association is untouched; otherwise
            ' Name_ID and the loaded parent object would disagree.
            If ((Me._Name_ID = value) = False) Then
                If Me._Branded_Email_Name.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException()
                End If
				Me.SendPropertyChanging
				Me._Name_ID = value
				Me.SendPropertyChanged("Name_ID")
			End If
		End Set
	End Property
	
	''' <summary>
	''' UpdateCheck.Never leaves this Text column out of the optimistic concurrency comparison when
	''' updates are submitted.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Template", DbType:="Text NOT NULL", CanBeNull:=false, UpdateCheck:=UpdateCheck.Never)>  _
	Public Property Template() As String
		Get
			Return Me._Template
		End Get
		Set
            ' The shared String.Equals treats two Nothing values as equal and does not throw when
            ' either side is Nothing.
            If (String.Equals(Me._Template, value) = False) Then
				Me.SendPropertyChanging
				Me._Template = value
				Me.SendPropertyChanged("Template")
			End If
		End Set
	End Property
	
	''' <summary>
	''' Alias is a reserved word in Visual Basic, so the property is bracketed and the column name
	''' is given explicitly.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Name:="Alias", Storage:="_Alias", DbType:="VarChar(100)")>  _
	Public Property [Alias]() As String
		Get
			Return Me._Alias
		End Get
		Set
            If (String.Equals(Me._Alias, value) = False) Then
				Me.SendPropertyChanging
				Me._Alias = value
				Me.SendPropertyChanged("Alias")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Subject", DbType:="VarChar(100)")>  _
	Public Property Subject() As String
		Get
			Return Me._Subject
		End Get
		Set
            If (String.Equals(Me._Subject, value) = False) Then
				Me.SendPropertyChanging
				Me._Subject = value
				Me.SendPropertyChanged("Subject")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Fax_FileNaming_Convention", DbType:="VarChar(200)")>  _
	Public Property Fax_FileNaming_Convention() As String
		Get
			Return Me._Fax_FileNaming_Convention
		End Get
		Set
            If (String.Equals(Me._Fax_FileNaming_Convention, value) = False) Then
				Me.SendPropertyChanging
				Me._Fax_FileNaming_Convention = value
				Me.SendPropertyChanged("Fax_FileNaming_Convention")
			End If
		End Set
	End Property
	
	''' <summary>
	''' CanBeNull False matches the NOT NULL column; a Nothing value here fails only when changes
	''' are submitted, not when the property is set.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Month_String", DbType:="VarChar(200) NOT NULL", CanBeNull:=false)>  _
	Public Property Month_String() As String
		Get
			Return Me._Month_String
		End Get
		Set
            If (String.Equals(Me._Month_String, value) = False) Then
				Me.SendPropertyChanging
				Me._Month_String = value
				Me.SendPropertyChanged("Month_String")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Day_String", DbType:="VarChar(200) NOT NULL", CanBeNull:=false)>  _
	Public Property Day_String() As String
		Get
			Return Me._Day_String
		End Get
		Set
            If (String.Equals(Me._Day_String, value) = False) Then
				Me.SendPropertyChanging
				Me._Day_String = value
				Me.SendPropertyChanged("Day_String")
			End If
		End Set
	End Property
	
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Time_String", DbType:="VarChar(200) NOT NULL", CanBeNull:=false)>  _
	Public Property Time_String() As String
		Get
			Return Me._Time_String
		End Get
		Set
            If (String.Equals(Me._Time_String, value) = False) Then
				Me.SendPropertyChanging
				Me._Time_String = value
				Me.SendPropertyChanged("Time_String")
			End If
		End Set
	End Property

	''' <summary>
	''' Priority is stored as given; no range or ordering rule is enforced by this class.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Priority", DbType:="BigInt NOT NULL")>
	Public Property Priority() As Long
		Get
			Return Me._Priority
		End Get
		Set
			If ((Me._Priority = value) = False) Then
				Me.SendPropertyChanging()
				Me._Priority = value
				Me.SendPropertyChanged("Priority")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Updated_By", DbType:="VarChar(100) NOT NULL", CanBeNull:=False)>
	Public Property Updated_By() As String
		Get
			Return Me._Updated_By
		End Get
		Set
			If (String.Equals(Me._Updated_By, value) = False) Then
				Me.SendPropertyChanging()
				Me._Updated_By = value
				Me.SendPropertyChanged("Updated_By")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Disabled", DbType:="Bit NOT NULL")>
	Public Property Disabled() As Boolean
		Get
			Return Me._Disabled
		End Get
		Set
			If ((Me._Disabled = value) = False) Then
				Me.SendPropertyChanging()
				Me._Disabled = value
				Me.SendPropertyChanged("Disabled")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Date_Updated", DbType:="DateTime NOT NULL")>
	Public Property Date_Updated() As Date
		Get
			Return Me._Date_Updated
		End Get
		Set
			' Date.Compare returning 0 counts as equal, so only a genuinely different timestamp
			' raises events.
			If ((Date.Compare(Me._Date_Updated, value) = 0) = False) Then
				Me.SendPropertyChanging
				Me._Date_Updated = value
				Me.SendPropertyChanged("Date_Updated")
			End If
		End Set
	End Property
	
	''' <summary>
	''' Links Name_ID on this row to ID on Branded_Email_Name, with this side holding the foreign
	''' key.
	''' </summary>
	<Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Branded_Email_Name_Branded_Email_Setting", Storage:="_Branded_Email_Name", ThisKey:="Name_ID", OtherKey:="ID", IsForeignKey:=true)>  _
	Public Property Branded_Email_Name() As Branded_Email_Name
		Get
			Return Me._Branded_Email_Name.Entity
		End Get
		Set
			Dim previousValue As Branded_Email_Name = Me._Branded_Email_Name.Entity
            ' The OrElse makes a first assignment go through even when it equals the current
            ' value. For example, setting Nothing on a new entity has previous Nothing and value
            ' Nothing, but HasLoadedOrAssignedValue is false, so the block runs and marks the
            ' reference as assigned.
            If ((Object.Equals(previousValue, value) = false)  _
                OrElse (Me._Branded_Email_Name.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging()
                ' The entity is detached from the old parent's Branded_Email_Settings collection
                ' before it joins the new one, so it is never listed under two parents.
                If (Not (previousValue) Is Nothing) Then
                    Me._Branded_Email_Name.Entity = Nothing
                    previousValue.Branded_Email_Settings.Remove(Me)
                End If
                Me._Branded_Email_Name.Entity = value
                If (Not (value) Is Nothing) Then
                    value.Branded_Email_Settings.Add(Me)
                    ' Writes the field directly rather than the Name_ID property, because that
                    ' setter would now throw, the association having just been assigned.
                    Me._Name_ID = value.ID
                Else
                    ' Nothing converts to 0 for a Long, so clearing the association leaves Name_ID
                    ' at 0.
                    Me._Name_ID = Nothing
                End If
                Me.SendPropertyChanged("Branded_Email_Name")
            End If
		End Set
	End Property
	
	Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging
	
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
	
	Protected Overridable Sub SendPropertyChanging()
        ' PropertyChangingEvent is the backing delegate Visual Basic creates for the event; the
        ' check skips raising it when nobody is subscribed.
        If ((Me.PropertyChangingEvent Is Nothing)  _
                    = false) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
	End Sub
	
    ''' <summary>
    ''' Overridable, so a subclass can extend notification, but each setter calls it only after the
    ''' field has been assigned.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If ((Me.PropertyChangedEvent Is Nothing) = False) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

#End Region
