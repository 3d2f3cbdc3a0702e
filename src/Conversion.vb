''' <summary>
''' Maps one conversion row: fax numbers of a number bank between StartNumber and EndNumber get
''' Code followed by their last NumberOfDigits digits as the DID number.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Conversion")>  _
Public Class Conversion
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' These PropertyChanging args carry no property name and are shared by every Conversion for
    ''' every raise.
    ''' </summary>
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _ID As Integer
    
    ''' <summary>
    ''' NumberBank is a plain integer column with no association, so nothing on this object checks
    ''' that the bank exists.
    ''' </summary>
    Private _NumberBank As Integer
    
    ''' <summary>
    ''' StartNumber and EndNumber map BigInt columns to Long. The setters accept any pair, so
    ''' nothing here keeps StartNumber at or below EndNumber.
    ''' </summary>
    Private _StartNumber As Long
    
    Private _EndNumber As Long
    
    Private _Code As String
    
    Private _NumberOfDigits As Integer
    
    ''' <summary>
    ''' The database fills this identity at insert, and AutoSync.OnInsert copies it back after
    ''' SubmitChanges.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_ID", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set
            If ((Me._ID = value)  _
                        = false) Then
                ' Raised before the field changes so a tracking DataContext can record the
                ' original value first. An equal value raises nothing.
                Me.SendPropertyChanging
                Me._ID = value
                Me.SendPropertyChanged("ID")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_NumberBank", DbType:="Int NOT NULL")>  _
    Public Property NumberBank() As Integer
        Get
            Return Me._NumberBank
        End Get
        Set
            If ((Me._NumberBank = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._NumberBank = value
                Me.SendPropertyChanged("NumberBank")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_StartNumber", DbType:="BigInt NOT NULL")>  _
    Public Property StartNumber() As Long
        Get
            Return Me._StartNumber
        End Get
        Set
            ' A plain Long comparison: setting the current value is ignored, and any other value,
            ' including 0 or a negative number, is stored and raises both events.
            If ((Me._StartNumber = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._StartNumber = value
                Me.SendPropertyChanged("StartNumber")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_EndNumber", DbType:="BigInt NOT NULL")>  _
    Public Property EndNumber() As Long
        Get
            Return Me._EndNumber
        End Get
        Set
            If ((Me._EndNumber = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._EndNumber = value
                Me.SendPropertyChanged("EndNumber")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Code", DbType:="NVarChar(20)")>  _
    Public Property Code() As String
        Get
            Return Me._Code
        End Get
        Set
            ' String.Equals compares ordinally and treats Nothing and "" as different. The
            ' 20-character limit comes from the column and is enforced only by the database on
            ' submit.
            If (String.Equals(Me._Code, value) = false) Then
                Me.SendPropertyChanging
                Me._Code = value
                Me.SendPropertyChanged("Code")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_NumberOfDigits", DbType:="Int NOT NULL")>  _
    Public Property NumberOfDigits() As Integer
        Get
            Return Me._NumberOfDigits
        End Get
        Set
            ' Any Integer is accepted here, including 0 or negative values. The setter imposes no
            ' range.
            If ((Me._NumberOfDigits = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._NumberOfDigits = value
                Me.SendPropertyChanged("NumberOfDigits")
            End If
        End Set
    End Property

    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub
    
    ''' <summary>
    ''' The event args carrying the property name are allocated only when a handler is attached.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
