Imports System.Text.RegularExpressions
Imports Microsoft.ApplicationBlocks.Data
Imports System.DirectoryServices
Imports System.Reflection

Module general
    ''' <summary>
    ''' Returns valemail only when it passes EmailAddressCheck. Otherwise, including when valemail
    ''' is Nothing, it returns ConSettings.FromEmail.
    ''' </summary>
    Public Function isEmail(ByVal valemail As String) As String

        Dim strReturn As String = ConSettings.FromEmail

        If valemail IsNot Nothing Then
            If EMailAddressCheck(valemail) Then
                strReturn = valemail
            Else
                strReturn = ConSettings.FromEmail
            End If
        Else
            strReturn = ConSettings.FromEmail
        End If

        Return strReturn

    End Function

    Public Function EmailAddressCheck(ByVal sEmailAddress As String) As Boolean
        Dim sPattern As String = "^[a-zA-Z][\w\.-]*[a-zA-Z0-9]@[a-zA-Z0-9][\w\.-]*[a-zA-Z0-9]\.[a-zA-Z][a-zA-Z\.]*[a-zA-Z]$"
        ' Regex.Match throws on Nothing, which is why isEmail checks for Nothing before calling
        ' this.
        Dim oMatch As Match = Regex.Match(sEmailAddress, sPattern)
        If oMatch.Success Then
            Return True
        Else
            Return False
        End If
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToDataTable(Of T)(ByVal collection As IEnumerable(Of T)) As DataTable
        Dim dt As New DataTable()
        Dim itemType As Type = GetType(T)
        Dim pia As PropertyInfo() = itemType.GetProperties()

        'Inspect the properties and create the columns in the DataTable
        For Each pi As PropertyInfo In pia
            ' A column added by name only is String-typed, so each property value is stored as
            ' text.
            dt.Columns.Add(pi.Name)
        Next

        'Populate the data table
        For Each item As T In collection
            Dim dr As DataRow = dt.NewRow()
            dr.BeginEdit()
            For Each pi As PropertyInfo In pia
                dr(pi.Name) = pi.GetValue(item, Nothing)
            Next
            dr.EndEdit()
            dt.Rows.Add(dr)
        Next

        Return dt
    End Function
    ''' <summary>
    ''' Reads one setting column for a company and walks up the ParentID chain until some ancestor
    ''' has a non-blank value.
    ''' </summary>
    Public Function GetCompanySettingInfo(ByVal ID As Integer, ByVal sSetting As String) As String
        Dim dt As DataTable
        Try
            dt = SqlHelper.ExecuteDataset(ConSettings.Ccnn, "GetSetting", ID).Tables(0)
        Catch
            Throw
        End Try
        Dim vValue, vValueParent
        Dim sReturn As String
        Try
            vValue = dt.Rows(0).Item(sSetting)
            vValueParent = dt.Rows(0).Item("ParentID")
            Try
                ' A blank or space-only value becomes DBNull, so the loop treats it as missing.
                ' Trim(" ") removes only spaces.
                If vValue.ToString.Trim(" ") = "" Then vValue = DBNull.Value
            Catch
            End Try

            ' VB's Or and And evaluate both sides. For example, if company 5 has a blank value and
            ' ParentID 2, then row 2 is fetched, and this repeats until a value is found or
            ' ParentID is DBNull.
            Do While (vValue Is DBNull.Value Or vValue.ToString.Trim(" ") = "") And vValueParent IsNot DBNull.Value

                dt = SqlHelper.ExecuteDataset(ConSettings.Ccnn, "GetSetting", vValueParent).Tables(0)


                vValue = dt.Rows(0).Item(sSetting)
                vValueParent = dt.Rows(0).Item("ParentID")
            Loop
            Try
                If vValue.ToString.Trim(" ") = "" Then vValue = DBNull.Value
            Catch
            End Try
            ' If no ancestor has a value, converting DBNull to String throws, the bare Catch
            ' swallows it, and the result is Nothing. An empty result or an unknown column also
            ' ends in Nothing.
            sReturn = vValue
        Catch ex As Data.SqlClient.SqlException
            Throw
        Catch

        End Try
        Return sReturn

    End Function
    ''' <summary>
    ''' This mirrors GetCompanySettingInfo, but it reads through the GetCompanyInfo procedure.
    ''' </summary>
    Public Function GetCompanyInfo(ByVal ID As Integer, ByVal sSetting As String) As String
        Dim dt As DataTable
        Try
            dt = SqlHelper.ExecuteDataset(ConSettings.Ccnn, "GetCompanyInfo", ID).Tables(0)
        Catch
            Throw
        End Try
        Dim vValue, vValueParent
        Dim sReturn As String
        Try
            vValue = dt.Rows(0).Item(sSetting)
            vValueParent = dt.Rows(0).Item("ParentID")
            Try
                If vValue.ToString.Trim(" ") = "" Then vValue = DBNull.Value
            Catch
            End Try

            Do While (vValue Is DBNull.Value Or vValue.ToString.Trim(" ") = "") And vValueParent IsNot DBNull.Value

                dt = SqlHelper.ExecuteDataset(ConSettings.Ccnn, "GetCompanyInfo", vValueParent).Tables(0)


                vValue = dt.Rows(0).Item(sSetting)
                vValueParent = dt.Rows(0).Item("ParentID")
            Loop
            Try
                If vValue.ToString.Trim(" ") = "" Then vValue = DBNull.Value
            Catch
            End Try
            sReturn = vValue
        Catch ex As Data.SqlClient.SqlException
            Throw
        Catch

        End Try
        Return sReturn

    End Function
    ''' <summary>
    ''' The source becomes Appname &amp; "_Log", and it is registered under a log named with a
    ''' further "_Log", so "X" gives source "X_Log" in log "X_Log_Log". The function returns True or
    ''' False as Object.
    ''' </summary>
    Function CaptureEvent(ByVal Appname As String, ByVal Entry As String, ByVal EventType As EventLogEntryType)
        Dim alog As New EventLog
        Appname = Appname & "_Log"
        Try
            Try
                If Not System.Diagnostics.EventLog.SourceExists(Appname) Then System.Diagnostics.EventLog.CreateEventSource(Appname, Appname & "_Log")
            Catch _err As Exception
                ' If SourceExists itself throws, the source is created directly. A failure there
                ' reaches the outer Catch, and the function returns False.
                System.Diagnostics.EventLog.CreateEventSource(Appname, Appname & "_Log")
            End Try
            alog.Source = Appname
            EventLog.WriteEntry(Appname, Entry, EventType)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Module
