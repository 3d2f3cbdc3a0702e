' Maps database tables to classes for LINQ to SQL. Each class carries a Table attribute naming its
' table, and each mapped property carries a Column attribute whose Storage names the private field
' the DataContext reads and writes directly. The five classes with columns share one pattern: a
' setter compares the new value with its field and, only on a difference, raises PropertyChanging,
' stores the value, then raises PropertyChanged with the property's name, so a listener sees the
' entity before and after each change. StratusConfiguration also owns an EntitySet of
' StratusRateCard rows joined on its ID, whose attach and detach callbacks keep each card's
' back-reference in step with the set. The classes from CommissionType on declare a table name and
' no members.
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

''' <summary>
''' Row of dbo.UserImports. ID comes from the database on insert. Username, FileName and
''' UsersXMLString are NOT NULL strings, so they must not be Nothing when an insert is submitted.
''' DateActioned, SuccessfulRecords, FailureLog and PortedCSV may stay Nothing and are stored as
''' NULL.
''' </summary>
<Table(Name:="dbo.UserImports")> _
Public Class UserImport
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

#Region "INotifyPropertyChanged"
    ''' <summary>
    ''' Raised before a mapped value changes. A DataContext tracking this object subscribes here so
    ''' it can copy the original values at the first change and later build an UPDATE from the
    ''' difference.
    ''' </summary>
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler _
         Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler _
         Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' One args object is shared by every UserImport and reused for each changing notice, so
    ''' raising PropertyChanging allocates nothing. Unlike PropertyChanged, it does not carry the
    ''' name of the property about to change.
    ''' </summary>
    Private Shared emptyChangingEventArgs As New System.ComponentModel.PropertyChangingEventArgs(String.Empty)

    ''' <summary>
    ''' Reads the event's hidden backing delegate and raises only when a handler is attached. It is
    ''' Overridable, so a subclass can add its own step, but skipping the base call would hide the
    ''' change from any tracker listening here.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If Not (Me.PropertyChangingEvent Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Same guard as SendPropertyChanging, which here also skips building a
    ''' PropertyChangedEventArgs when nobody listens. Each setter passes its property name as a
    ''' literal, so renaming a property means changing that string too.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If Not (Me.PropertyChangedEvent Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Backing fields named by each Column's Storage. When loading rows or syncing generated
    ''' values, LINQ to SQL writes these fields directly, so data arriving from the database raises
    ''' no change events.
    ''' </summary>
    Private _ID As Int32
    Private _Username As String
    Private _CompanyID As Long
    Private _FileName As String
    Private _UsersXMLString As String
    Private _UserRecords As Int32
    Private _DateOfUpload As Date
    Private _DateActioned As Date?
    Private _SuccessfulRecords As Int32?
    Private _FailureLog As String
    Private _PortedCSV As Boolean?

    ''' <summary>
    ''' IDENTITY key. IsDbGenerated leaves it out of the INSERT, and AutoSync.OnInsert reads the new
    ''' value back into _ID afterwards, so a new object shows 0 until SubmitChanges has run.
    ''' </summary>
    <Column(Storage:="_ID", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
    Public Property ID() As Int32
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Int32)
            ' Events fire only on a real difference. Assigning the value already held does nothing
            ' and does not by itself mark the entity as changed.
            If (Me._ID <> value) Then
                ' Changing is raised before the field is written, so a listener still sees the old
                ' value; Changed follows once the new value is in place.
                Me.SendPropertyChanging()
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' NVarChar(50) NOT NULL. The setter checks neither length nor Nothing; both limits are
    ''' enforced only by the database when changes are submitted.
    ''' </summary>
    <Column(Storage:="_Username", DbType:="NVarChar(50) NOT NULL", CanBeNull:=False)>
    Public Property Username() As String
        Get
            Return Me._Username
        End Get
        Set(ByVal value As String)
            ' The shared String.Equals accepts Nothing on either side and compares
            ' case-sensitively, so replacing "abc" with "ABC" counts as a change and raises both
            ' events.
            If (String.Equals(Me._Username, value) = False) Then
                Me.SendPropertyChanging()
                Me._Username = value
                Me.SendPropertyChanged("Username")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A plain Long, so it can never be Nothing and holds 0 on a new object until set. This matches
    ''' the BigInt NOT NULL column.
    ''' </summary>
    <Column(Storage:="_CompanyID", DbType:="BigInt NOT NULL")>
    Public Property CompanyID() As Long
        Get
            Return Me._CompanyID
        End Get
        Set(ByVal value As Long)
            If (Me._CompanyID <> value) Then
                Me.SendPropertyChanging()
                Me._CompanyID = value
                Me.SendPropertyChanged("CompanyID")
            End If
        End Set
    End Property

    <Column(Storage:="_FileName", DbType:="NVarChar(MAX) NOT NULL", CanBeNull:=False)>
    Public Property FileName() As String
        Get
            Return Me._FileName
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._FileName, value) = False) Then
                Me.SendPropertyChanging()
                Me._FileName = value
                Me.SendPropertyChanged("FileName")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text columns cannot be compared in a WHERE clause, so UpdateCheck.Never leaves this column
    ''' out of the optimistic-concurrency check. A concurrent edit to only this column is not
    ''' detected when the row is updated.
    ''' </summary>
    <Column(Storage:="_UsersXMLString", DbType:="Text NOT NULL", CanBeNull:=False, UpdateCheck:=UpdateCheck.Never)>
    Public Property UsersXMLString() As String
        Get
            Return Me._UsersXMLString
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._UsersXMLString, value) = False) Then
                Me.SendPropertyChanging()
                Me._UsersXMLString = value
                Me.SendPropertyChanged("UsersXMLString")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int NOT NULL held as a non-nullable Int32. No code here relates it to SuccessfulRecords or
    ''' to the contents of UsersXMLString.
    ''' </summary>
    <Column(Storage:="_UserRecords", DbType:="Int NOT NULL")>
    Public Property UserRecords() As Int32
        Get
            Return Me._UserRecords
        End Get
        Set(ByVal value As Int32)
            If (Me._UserRecords <> value) Then
                Me.SendPropertyChanging()
                Me._UserRecords = value
                Me.SendPropertyChanged("UserRecords")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A SQL Date keeps no time of day, so a value set with a time reads back as midnight after a
    ''' reload. The setter still compares full ticks, so 10:00 and 11:00 on the same day count as
    ''' different and raise events.
    ''' </summary>
    <Column(Storage:="_DateOfUpload", DbType:="Date NOT NULL")>
    Public Property DateOfUpload() As Date
        Get
            Return Me._DateOfUpload
        End Get
        Set(ByVal value As Date)
            If ((Me._DateOfUpload = value) = False) Then
                Me.SendPropertyChanging()
                Me._DateOfUpload = value
                Me.SendPropertyChanged("DateOfUpload")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable Date. Nothing is written as NULL, unlike DateOfUpload, which cannot be empty.
    ''' </summary>
    <Column(Storage:="_DateActioned", DbType:="Date")>
    Public Property DateActioned() As Date?
        Get
            Return Me._DateActioned
        End Get
        Set(ByVal value As Date?)
            ' Nullable Equals treats two Nothing values as equal and Nothing against any date as
            ' unequal. Clearing a set date therefore raises both events, while clearing one that
            ' is already Nothing raises none.
            If (Me._DateActioned.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._DateActioned = value
                Me.SendPropertyChanged("DateActioned")
            End If
        End Set
    End Property

    ''' <summary>
    ''' No rule here ties this to UserRecords; any Int32 or Nothing is accepted.
    ''' </summary>
    <Column(Storage:="_SuccessfulRecords", DbType:="Int")>
    Public Property SuccessfulRecords() As Int32?
        Get
            Return Me._SuccessfulRecords
        End Get
        Set(ByVal value As Int32?)
            If (Me._SuccessfulRecords.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._SuccessfulRecords = value
                Me.SendPropertyChanged("SuccessfulRecords")
            End If
        End Set
    End Property

    ''' <summary>
    ''' NText, like UsersXMLString, is left out of concurrency checks. Because the column is
    ''' nullable, Nothing is stored as NULL.
    ''' </summary>
    <Column(Storage:="_FailureLog", DbType:="NText", UpdateCheck:=UpdateCheck.Never)>
    Public Property FailureLog() As String
        Get
            Return Me._FailureLog
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._FailureLog, value) = False) Then
                Me.SendPropertyChanging()
                Me._FailureLog = value
                Me.SendPropertyChanged("FailureLog")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds three states: True, False and Nothing (NULL). Equals keeps them apart, so going from
    ''' Nothing to False raises change events.
    ''' </summary>
    <Column(Storage:="_PortedCSV", DbType:="Bit")>
    Public Property PortedCSV() As Boolean?
        Get
            Return Me._PortedCSV
        End Get
        Set(ByVal value As Boolean?)
            If (Me._PortedCSV.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._PortedCSV = value
                Me.SendPropertyChanged("PortedCSV")
            End If
        End Set
    End Property

End Class

''' <summary>
''' Row of dbo.GroupCodeLimit, keyed by a BigInt identity. Every other column is nullable, GroupCode
''' included, so any of them may be Nothing after a load.
''' </summary>
<Table(Name:="dbo.GroupCodeLimit")> _
Public Class GroupCodeLimit
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

#Region "INotifyPropertyChanged"
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler _
         Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler _
         Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Each entity class keeps its own shared changing-args instance; none is shared across
    ''' classes.
    ''' </summary>
    Private Shared emptyChangingEventArgs As New System.ComponentModel.PropertyChangingEventArgs(String.Empty)

    Protected Overridable Sub SendPropertyChanging()
        If Not (Me.PropertyChangingEvent Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If Not (Me.PropertyChangedEvent Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Int64 here against Int32 in UserImport, matching BigInt. Code that narrows this value to
    ''' Int32 overflows past 2,147,483,647.
    ''' </summary>
    Private _ID As Int64
    Private _GroupCode As String
    Private _Limit As Double?
    Private _Balance As Double?
    Private _Suspended As Boolean?
    Private _Date_Updated As Date?
    Private _Updated_By As String
    Private _Credit_Level As Integer?

    <Column(Storage:="_ID", AutoSync:=AutoSync.OnInsert, DbType:="BigInt NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
    Public Property ID() As Int64
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Int64)
            If (Me._ID <> value) Then
                Me.SendPropertyChanging()
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' NVarChar(500) without NOT NULL, so Nothing is stored as NULL. The setter enforces no length.
    ''' </summary>
    <Column(Storage:="_GroupCode", DbType:="NVarChar(500)")>
    Public Property GroupCode() As String
        Get
            Return Me._GroupCode
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._GroupCode, value) = False) Then
                Me.SendPropertyChanging()
                Me._GroupCode = value
                Me.SendPropertyChanged("GroupCode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Float maps to Double, and Equals compares exact values. Setting 0.1 + 0.2, which is
    ''' 0.30000000000000004, over a stored 0.3 counts as a change. Unlike =, Equals treats NaN as
    ''' equal to NaN, so setting NaN again raises nothing.
    ''' </summary>
    <Column(Storage:="_Limit", DbType:="Float")>
    Public Property Limit() As Double?
        Get
            Return Me._Limit
        End Get
        Set(ByVal value As Double?)
            If (Me._Limit.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._Limit = value
                Me.SendPropertyChanged("Limit")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored independently of Limit. Nothing here compares Balance against Limit or keeps either
    ''' within bounds.
    ''' </summary>
    <Column(Storage:="_Balance", DbType:="Float")>
    Public Property Balance() As Double?
        Get
            Return Me._Balance
        End Get
        Set(ByVal value As Double?)
            If (Me._Balance.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._Balance = value
                Me.SendPropertyChanged("Balance")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Three-state Bit like PortedCSV. Nothing, True and False are all distinct to the setter.
    ''' </summary>
    <Column(Storage:="_Suspended", DbType:="Bit")>
    Public Property Suspended() As Boolean?
        Get
            Return Me._Suspended
        End Get
        Set(ByVal value As Boolean?)
            If (Me._Suspended.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._Suspended = value
                Me.SendPropertyChanged("Suspended")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A DateTime column keeps the time of day, unlike the Date columns of UserImport. SQL DateTime
    ''' rounds to about a three-hundredth of a second, so a value read back can differ in its last
    ''' milliseconds, and setting the original value again then raises events.
    ''' </summary>
    <Column(Storage:="_Date_Updated", DbType:="DateTime")>
    Public Property Date_Updated() As Date?
        Get
            Return Me._Date_Updated
        End Get
        Set(ByVal value As Date?)
            If (Me._Date_Updated.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._Date_Updated = value
                Me.SendPropertyChanged("Date_Updated")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Neither this nor Date_Updated is filled by any code in this class when other properties
    ''' change.
    ''' </summary>
    <Column(Storage:="_Updated_By", DbType:="NVarChar(MAX)")>
    Public Property Updated_By() As String
        Get
            Return Me._Updated_By
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Updated_By, value) = False) Then
                Me.SendPropertyChanging()
                Me._Updated_By = value
                Me.SendPropertyChanged("Updated_By")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer? is the same type as Int32?, and Nothing maps to NULL.
    ''' </summary>
    <Column(Storage:="_Credit_Level", DbType:="Int")> _
    Public Property Credit_Level() As Integer?
        Get
            Return Me._Credit_Level
        End Get
        Set(ByVal value As Integer?)
            If (Me._Credit_Level.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._Credit_Level = value
                Me.SendPropertyChanged("Credit_Level")
            End If
        End Set
    End Property
End Class

''' <summary>
''' Row of dbo.Fax_AuditTrail. Every column is NOT NULL, so each string property needs a value
''' before an insert, unlike AuditTrail, whose columns other than ID are nullable.
''' </summary>
<Table(Name:="dbo.Fax_AuditTrail")> _
Public Class Fax_AuditTrail
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

#Region "INotifyPropertyChanged"
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler _
         Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler _
         Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Private Shared emptyChangingEventArgs As New System.ComponentModel.PropertyChangingEventArgs(String.Empty)

    Protected Overridable Sub SendPropertyChanging()
        If Not (Me.PropertyChangingEvent Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If Not (Me.PropertyChangedEvent Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
#End Region

    ''' <summary>
    ''' The key field and property are spelled Id, with a lower-case d, so queries use Id here but
    ''' ID on the other classes.
    ''' </summary>
    Private _Id As Long
    Private _FaxHandleID As Long
    Private _Username As String
    Private _Firstname As String
    Private _Surname As String
    Private _Action As String
    Private _Date_Time As String

    <Column(Storage:="_Id", AutoSync:=AutoSync.OnInsert, DbType:="BigInt NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
    Public Property Id() As Long
        Get
            Return Me._Id
        End Get
        Set(ByVal value As Long)
            If (Me._Id <> value) Then
                Me.SendPropertyChanging()
                Me._Id = value
                Me.SendPropertyChanged("Id")
            End If
        End Set
    End Property

    ''' <summary>
    ''' BigInt NOT NULL, held as Long and 0 on a new object. No Association is declared, so this
    ''' value carries no typed link to another class.
    ''' </summary>
    <Column(Storage:="_FaxHandleID", DbType:="BigInt NOT NULL")> _
    Public Property FaxHandleID() As Long
        Get
            Return Me._FaxHandleID
        End Get
        Set(ByVal value As Long)
            If (Me._FaxHandleID <> value) Then
                Me.SendPropertyChanging()
                Me._FaxHandleID = value
                Me.SendPropertyChanged("FaxHandleID")
            End If
        End Set
    End Property

    <Column(Storage:="_Username", DbType:="NVarChar(50) NOT NULL", CanBeNull:=False)> _
    Public Property Username() As String
        Get
            Return Me._Username
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Username, value) = False) Then
                Me.SendPropertyChanging()
                Me._Username = value
                Me.SendPropertyChanged("Username")
            End If
        End Set
    End Property

    <Column(Storage:="_Firstname", DbType:="NVarChar(50) NOT NULL", CanBeNull:=False)> _
    Public Property Firstname() As String
        Get
            Return Me._Firstname
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Firstname, value) = False) Then
                Me.SendPropertyChanging()
                Me._Firstname = value
                Me.SendPropertyChanged("Firstname")
            End If
        End Set
    End Property

    <Column(Storage:="_Surname", DbType:="NVarChar(50) NOT NULL", CanBeNull:=False)> _
    Public Property Surname() As String
        Get
            Return Me._Surname
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Surname, value) = False) Then
                Me.SendPropertyChanging()
                Me._Surname = value
                Me.SendPropertyChanged("Surname")
            End If
        End Set
    End Property

    <Column(Storage:="_Action", DbType:="NVarChar(50) NOT NULL", CanBeNull:=False)> _
    Public Property Action() As String
        Get
            Return Me._Action
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Action, value) = False) Then
                Me.SendPropertyChanging()
                Me._Action = value
                Me.SendPropertyChanged("Action")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Held as text in NVarChar(50), not as a date. The setter neither parses nor formats, so the
    ''' stored form is whatever string the caller supplies, and sorting on it in a query orders by
    ''' characters, placing "10" before "9".
    ''' </summary>
    <Column(Storage:="_Date_Time", DbType:="NVarChar(50) NOT NULL", CanBeNull:=False)> _
    Public Property Date_Time() As String
        Get
            Return Me._Date_Time
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Date_Time, value) = False) Then
                Me.SendPropertyChanging()
                Me._Date_Time = value
                Me.SendPropertyChanged("Date_Time")
            End If
        End Set
    End Property

End Class

''' <summary>
''' Row of dbo.StratusConfiguration that also exposes its StratusRateCard rows through an EntitySet.
''' An instance built with New starts with an empty set wired to this object; the set may be filled
''' from the database through the Association mapping.
''' </summary>
<Table(Name:="dbo.StratusConfiguration")>
Public Class StratusConfiguration
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

#Region "INotifyPropertyChanged"
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler _
         Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler _
         Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Private Shared emptyChangingEventArgs As New System.ComponentModel.PropertyChangingEventArgs(String.Empty)

    Protected Overridable Sub SendPropertyChanging()
        If Not (Me.PropertyChangingEvent Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If Not (Me.PropertyChangedEvent Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
#End Region

    Private _ID As Int32
    ''' <summary>
    ''' Nullable BigInt held as Long?, so Nothing means NULL rather than 0.
    ''' </summary>
    Private _BusyHourPages As Long?
    Private _MinimumUseageFee As Decimal?
    Private _ChannelsPurchased As Int32?
    Private _ChannelsAllocated As Int32?
    Private _Level As String

    ''' <summary>
    ''' Owned collection of rate cards. It is created once in New and never swapped, because the
    ''' StratusRateCards setter copies into it.
    ''' </summary>
    Private _StratusRateCards As EntitySet(Of StratusRateCard)

    ''' <summary>
    ''' Builds the EntitySet with attach and detach callbacks bound to this instance. Without them,
    ''' adding a card to the set would not update that card's StratusConfiguration, and the two
    ''' sides of the relation would disagree.
    ''' </summary>
    Public Sub New()
        Me._StratusRateCards = New EntitySet(Of StratusRateCard)(AddressOf Me.attach_StratusRateCards, AddressOf Me.detach_StratusRateCards)
    End Sub

    <Column(Storage:="_ID", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
    Public Property ID() As Int32
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Int32)
            If (Me._ID <> value) Then
                Me.SendPropertyChanging()
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    <Column(Storage:="_BusyHourPages", DbType:="BigInt")>
    Public Property BusyHourPages() As Long?
        Get
            Return Me._BusyHourPages
        End Get
        Set(ByVal value As Long?)
            If (Me._BusyHourPages.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._BusyHourPages = value
                Me.SendPropertyChanged("BusyHourPages")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Money maps to Decimal?. Decimal.Equals compares numeric value, not scale, so setting 1.00
    ''' over a stored 1.0 raises no events.
    ''' </summary>
    <Column(Storage:="_MinimumUseageFee", DbType:="Money")>
    Public Property MinimumUseageFee() As Decimal?
        Get
            Return Me._MinimumUseageFee
        End Get
        Set(ByVal value As Decimal?)
            If (Me._MinimumUseageFee.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._MinimumUseageFee = value
                Me.SendPropertyChanged("MinimumUseageFee")
            End If
        End Set
    End Property

    ''' <summary>
    ''' ChannelsPurchased and ChannelsAllocated are independent nullable Ints. No code here checks
    ''' one against the other.
    ''' </summary>
    <Column(Storage:="_ChannelsPurchased", DbType:="Int")>
    Public Property ChannelsPurchased() As Int32?
        Get
            Return Me._ChannelsPurchased
        End Get
        Set(ByVal value As Int32?)
            If (Me._ChannelsPurchased.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._ChannelsPurchased = value
                Me.SendPropertyChanged("ChannelsPurchased")
            End If
        End Set
    End Property

    <Column(Storage:="_ChannelsAllocated", DbType:="Int")>
    Public Property ChannelsAllocated() As Int32?
        Get
            Return Me._ChannelsAllocated
        End Get
        Set(ByVal value As Int32?)
            If (Me._ChannelsAllocated.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._ChannelsAllocated = value
                Me.SendPropertyChanged("ChannelsAllocated")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The bracketed Name makes LINQ to SQL write the column as [Level] in its SQL, the quoted form
    ''' of the identifier. The property itself is still named Level.
    ''' </summary>
    <Column(Storage:="_Level", Name:="[Level]", DbType:="NVarChar(50)")> _
    Public Property Level() As String
        Get
            Return Me._Level
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Level, value) = False) Then
                Me.SendPropertyChanging()
                Me._Level = value
                Me.SendPropertyChanged("Level")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Joins cards whose ProductConfiguration equals this ID. ThisKey and OtherKey must name mapped
    ''' members on each side, and a card whose ProductConfiguration matches no configuration appears
    ''' in no set.
    ''' </summary>
    <Association(Name:="StratusConfiguration_StratusRateCard", Storage:="_StratusRateCards", ThisKey:="ID", OtherKey:="ProductConfiguration")>
    Public Property StratusRateCards As EntitySet(Of StratusRateCard)
        Get
            Return Me._StratusRateCards
        End Get
        Set(value As EntitySet(Of StratusRateCard))
            ' Assign copies the items of value into the existing set instead of replacing the
            ' field, so the attach and detach callbacks bound in New stay in place.
            Me._StratusRateCards.Assign(value)
        End Set
    End Property

    ''' <summary>
    ''' Runs when a card is added to StratusRateCards. It raises this entity's changing notice so a
    ''' tracker records it, then points the card's StratusConfiguration at this instance.
    ''' </summary>
    Private Sub attach_StratusRateCards(ByVal entity As StratusRateCard)
        Me.SendPropertyChanging()
        entity.StratusConfiguration = Me
    End Sub

    ''' <summary>
    ''' Runs when a card is removed from the set. The card's StratusConfiguration becomes Nothing;
    ''' nothing here deletes the card itself.
    ''' </summary>
    Private Sub detach_StratusRateCards(ByVal entity As StratusRateCard)
        Me.SendPropertyChanging()
        entity.StratusConfiguration = Nothing
    End Sub
End Class

''' <summary>
''' Row of dbo.AuditTrail. Apart from the identity ID, every column is nullable, so a row can be
''' inserted with only some of them set.
''' </summary>
<Table(Name:="dbo.AuditTrail")>
Public Class AuditTrail
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

#Region "INotifyPropertyChanged"
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler _
         Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler _
         Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Private Shared emptyChangingEventArgs As New System.ComponentModel.PropertyChangingEventArgs(String.Empty)

    Protected Overridable Sub SendPropertyChanging()
        If Not (Me.PropertyChangingEvent Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If Not (Me.PropertyChangedEvent Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
#End Region

    Private _ID As Int32
    Private _Username As String
    ''' <summary>
    ''' Nullable Int64 here, whereas UserImport holds CompanyID as a non-nullable Long. Nothing is
    ''' stored as NULL.
    ''' </summary>
    Private _CompanyID As Int64?
    ''' <summary>
    ''' UniqueIdentifier maps to Guid?. Nullable Equals compares the full Guid value, and Nothing
    ''' differs from every Guid.
    ''' </summary>
    Private _UserID As Guid?
    Private _GroupCode As String
    Private _TemplateName As String
    Private _Action As String
    Private _ActionBy As String
    Private _Data As String
    Private _Date As DateTime?

    <Column(Storage:="_ID", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
    Public Property ID() As Int32
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Int32)
            If (Me._ID <> value) Then
                Me.SendPropertyChanging()
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    <Column(Storage:="_Username", DbType:="NVarChar(MAX)")>
    Public Property Username() As String
        Get
            Return Me._Username
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Username, value) = False) Then
                Me.SendPropertyChanging()
                Me._Username = value
                Me.SendPropertyChanged("Username")
            End If
        End Set
    End Property

    <Column(Storage:="_CompanyID", DbType:="BigInt")>
    Public Property CompanyID() As Int64?
        Get
            Return Me._CompanyID
        End Get
        Set(ByVal value As Int64?)
            If (Me._CompanyID.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._CompanyID = value
                Me.SendPropertyChanged("CompanyID")
            End If
        End Set
    End Property

    <Column(Storage:="_UserID", DbType:="UniqueIdentifier")>
    Public Property UserID() As Guid?
        Get
            Return Me._UserID
        End Get
        Set(ByVal value As Guid?)
            If (Me._UserID.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._UserID = value
                Me.SendPropertyChanged("UserID")
            End If
        End Set
    End Property

    <Column(Storage:="_GroupCode", DbType:="NVarChar(MAX)")>
    Public Property GroupCode() As String
        Get
            Return Me._GroupCode
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._GroupCode, value) = False) Then
                Me.SendPropertyChanging()
                Me._GroupCode = value
                Me.SendPropertyChanged("GroupCode")
            End If
        End Set
    End Property

    <Column(Storage:="_TemplateName", DbType:="NVarChar(MAX)")>
    Public Property TemplateName() As String
        Get
            Return Me._TemplateName
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._TemplateName, value) = False) Then
                Me.SendPropertyChanging()
                Me._TemplateName = value
                Me.SendPropertyChanged("TemplateName")
            End If
        End Set
    End Property

    <Column(Storage:="_Action", DbType:="NVarChar(MAX)")>
    Public Property Action() As String
        Get
            Return Me._Action
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Action, value) = False) Then
                Me.SendPropertyChanging()
                Me._Action = value
                Me.SendPropertyChanged("Action")
            End If
        End Set
    End Property

    <Column(Storage:="_ActionBy", DbType:="NVarChar(MAX)")>
    Public Property ActionBy() As String
        Get
            Return Me._ActionBy
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._ActionBy, value) = False) Then
                Me.SendPropertyChanging()
                Me._ActionBy = value
                Me.SendPropertyChanged("ActionBy")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A Text column kept out of the concurrency check like UsersXMLString. Two edits that touch
    ''' only Data can overwrite each other without a conflict being reported.
    ''' </summary>
    <Column(Storage:="_Data", DbType:="Text", UpdateCheck:=UpdateCheck.Never)>
    Public Property Data() As String
        Get
            Return Me._Data
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._Data, value) = False) Then
                Me.SendPropertyChanging()
                Me._Data = value
                Me.SendPropertyChanged("Data")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date is a Visual Basic keyword, so the property name is bracketed. Column Name fixes the
    ''' database column as Date, and the setter passes "Date" as the property name in its notice.
    ''' </summary>
    <Column(Name:="Date", Storage:="_Date", DbType:="DateTime")>
    Public Property [Date]() As DateTime?
        Get
            Return Me._Date
        End Get
        Set(ByVal value As DateTime?)
            If (Me._Date.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._Date = value
                Me.SendPropertyChanged("Date")
            End If
        End Set
    End Property

End Class

''' <summary>
''' The tables below are mapped for DBDataContext's properties; this service reads none of their columns.
''' </summary>
<Table(Name:="dbo.CommissionType")> _
Public Class CommissionType
End Class

''' <summary>
''' Each class from here on has only its Table attribute: no Column members and no change notices.
''' None of the tracking above applies to them, and an instance carries no row values.
''' </summary>
<Table(Name:="dbo.CompanyType")> _
Public Class CompanyType
End Class

<Table(Name:="dbo.Direction")> _
Public Class Direction
End Class

<Table(Name:="dbo.Level")> _
Public Class Level
End Class

<Table(Name:="dbo.ProductLevel")> _
Public Class ProductLevel
End Class

<Table(Name:="dbo.vProductLevel")> _
Public Class vProductLevel
End Class

<Table(Name:="dbo.CompanyFax")> _
Public Class CompanyFax
End Class

<Table(Name:="dbo.International")> _
Public Class International
End Class

<Table(Name:="dbo.ProductStartsWith")> _
Public Class ProductStartsWith
End Class

<Table(Name:="dbo.companyadmin")> _
Public Class companyadmin
End Class

<Table(Name:="dbo.activeuser")> _
Public Class activeuser
End Class

<Table(Name:="dbo.UserGrid")> _
Public Class UserGrid
End Class

<Table(Name:="dbo.MergeField")> _
Public Class MergeField
End Class

<Table(Name:="dbo.bfuser")> _
Public Class bfuser
End Class

<Table(Name:="dbo.admin")> _
Public Class admin
End Class

<Table(Name:="dbo.companyagency")> _
Public Class companyagency
End Class

<Table(Name:="dbo.Status")> _
Public Class Status
End Class

<Table(Name:="dbo.FaxCommission")> _
Public Class FaxCommission
End Class

<Table(Name:="dbo.companyagency2")> _
Public Class companyagency2
End Class

<Table(Name:="dbo.FaxFolder")> _
Public Class FaxFolder
End Class

<Table(Name:="dbo.FaxInFolder")> _
Public Class FaxInFolder
End Class

<Table(Name:="dbo.MinimumBilling")> _
Public Class MinimumBilling
End Class

<Table(Name:="dbo.SalesPersonGroupCode")> _
Public Class SalesPersonGroupCode
End Class

<Table(Name:="dbo.SalesPerson")> _
Public Class SalesPerson
End Class

<Table(Name:="dbo.RecurrenceDefination")> _
Public Class RecurrenceDefination
End Class

<Table(Name:="dbo.ReportParameter")> _
Public Class ReportParameter
End Class

<Table(Name:="dbo.CompanyProductStat")> _
Public Class CompanyProductStat
End Class

<Table(Name:="dbo.PeriodType")> _
Public Class PeriodType
End Class

<Table(Name:="dbo.Fax")> _
Public Class Fax
End Class

<Table(Name:="dbo.Batch")> _
Public Class Batch
End Class

''' <summary>
''' Like Batch, it declares no properties, so reading or writing any column of dbo.BatchFax through
''' it is impossible.
''' </summary>
<Table(Name:="dbo.BatchFax")> _
Public Class BatchFax
End Class
