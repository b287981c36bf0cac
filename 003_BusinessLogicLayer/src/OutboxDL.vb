' Reads alert-outbox data through SQLHelper stored procedures and shapes it for the web layer.
' Four lookup methods each run a parameterless procedure, take its first result table and turn
' every row into an Outbox name or id/name pair, wrapped in an outer List(Of Object).
' GetAlertBrowseDetails sends fourteen positional filter strings plus paging and GUID to the
' browse procedure and returns typed Alert rows with a total count. GetAlertBrowseDetailsforExport
' sends the same filters and paging to the same procedure and copies rows into a string-column
' DataTable. Each method builds its own SQLHelper, so the class keeps no state between calls.
Imports System.Data.SqlClient
Imports BusinessLogicLayer
Imports Infrastructure

Public Class OutboxDL
    ''' <summary>
    ''' Returns a one-item list whose only element is the List(Of Outbox) of module names, so
    ''' callers take index 0 and cast it; an empty result table still yields that one element,
    ''' holding an empty inner list.
    ''' </summary>
    Public Function GetModuleNameList() As List(Of Object)
        Dim dt As New DataTable
        Dim lst As New List(Of Outbox)
        Dim lstModule As New List(Of Object)
        Dim obj As Outbox

        Dim strSPName As String = "sp_webGetModuleNames"
        Dim objSql As New SQLHelper
        dt = objSql.GetMultipleResultSets(strSPName).Tables(0)

        For Each row As DataRow In dt.Rows
            obj = New Outbox
            ' A NULL Module_name becomes an empty string, so Name is never Nothing for the caller.
            If Not IsDBNull(row("Module_name")) Then
                obj.Name = row("Module_name")
            Else
                obj.Name = ""
            End If
            lst.Add(obj)
        Next
        ' The inner list is added as a single element rather than spread out, so lstModule.Count
        ' is always 1.
        lstModule.Add(lst)
        Return lstModule
    End Function
    ''' <summary>
    ''' Follows the GetModuleNameList pattern for the submittedby column of sp_webGetSubmittedBy,
    ''' again giving one inner list with NULLs turned into empty strings.
    ''' </summary>
    Public Function GetSubmittedByList() As List(Of Object)

        Dim dt As New DataTable
        Dim lst As New List(Of Outbox)
        Dim lstSubmittedBy As New List(Of Object)
        Dim obj As Outbox

        Dim strSPName As String = "sp_webGetSubmittedBy"
        Dim objSql As New SQLHelper
        dt = objSql.GetMultipleResultSets(strSPName).Tables(0)

        For Each row As DataRow In dt.Rows
            obj = New Outbox
            If Not IsDBNull(row("submittedby")) Then
                obj.Name = row("submittedby")
            Else
                obj.Name = ""
            End If
            lst.Add(obj)
        Next
        lstSubmittedBy.Add(lst)
        Return lstSubmittedBy
    End Function
    Public Function GetEmailStatusList() As List(Of Object)
        Dim dt As New DataTable
        Dim lst As New List(Of Outbox)
        Dim lstEmailStatus As New List(Of Object)
        Dim obj As Outbox

        Dim strSPName As String = "sp_webGetEmailStatusList"
        Dim objSql As New SQLHelper
        dt = objSql.GetMultipleResultSets(strSPName).Tables(0)
        ' There is no DBNull check on Status_Code or Description_Browse here, unlike the name
        ' lists, so both columns are expected to hold values on every row.
        For Each row As DataRow In dt.Rows
            obj = New Outbox
            obj.Id = row("Status_Code")
            obj.Name = row("Description_Browse")
            lst.Add(obj)
        Next
        lstEmailStatus.Add(lst)
        Return lstEmailStatus
    End Function
    ''' <summary>
    ''' Mirrors GetEmailStatusList for SMS statuses: each row gives an Id from Status_Code and a
    ''' Name from Description_Browse, returned as one wrapped list.
    ''' </summary>
    Public Function GetSMSStatusList() As List(Of Object)
        Dim dt As New DataTable
        Dim lst As New List(Of Outbox)
        Dim lstSMSStatus As New List(Of Object)
        Dim obj As Outbox

        Dim strSPName As String = "sp_webGetSMSStatusList"
        Dim objSql As New SQLHelper
        dt = objSql.GetMultipleResultSets(strSPName).Tables(0)
        For Each row As DataRow In dt.Rows
            obj = New Outbox
            obj.Id = row("Status_Code")
            obj.Name = row("Description_Browse")
            lst.Add(obj)
        Next
        lstSMSStatus.Add(lst)
        Return lstSMSStatus
    End Function
    ''' <summary>
    ''' filterList is read by position, indexes 0 through 13, so it needs at least fourteen entries
    ''' or indexing throws before the query runs. The result list holds the List(Of Alert) at index
    ''' 0 and the total count at index 1.
    ''' </summary>
    Public Function GetAlertBrowseDetails(ByVal filterList As List(Of String), ByVal pageIndex As Integer, ByVal pageSize As Integer, ByVal GUID As Integer) As List(Of Object)
        Dim ds As New DataSet
        Dim obj As New Alert
        Dim lst As New List(Of Alert)
        Dim count As Integer
        Dim lstAlertBrowse As New List(Of Object)

        Dim strSPName As String = "SP_Web_GetAlertBrowseDetails"
        Dim objSql As New SQLHelper
        obj = New Alert
        count = 0
        Dim dic As New Dictionary(Of String, Object)
        ' Position fixes meaning: 0 and 1 bound the schedule date, 2 and 3 the submit date, 4 and
        ' 5 the sent date, 6 is the module, 7 the submitter, 8 and 9 the email and SMS status, 10
        ' and 11 the SMS and email flags, 12 and 13 the mobile number and email.
        dic.Add("@ScheduleFromDate", filterList(0))
        dic.Add("@ScheduleToDate", filterList(1))
        dic.Add("@SubmittedFromDate", filterList(2))
        dic.Add("@SubmittedToDate", filterList(3))
        dic.Add("@SentFromDate", filterList(4))
        dic.Add("@SentToDate", filterList(5))
        dic.Add("@Module_Name", filterList(6))
        dic.Add("@SubmittedBy", filterList(7))
        dic.Add("@EmailStatus", filterList(8))
        dic.Add("@SMSStatus", filterList(9))
        dic.Add("@IsSMS", filterList(10))
        dic.Add("@IsEmail", filterList(11))
        dic.Add("@MobileNo", filterList(12))
        dic.Add("@Email", filterList(13))
        dic.Add("@PageIndex", pageIndex)
        dic.Add("@PageSize", pageSize)
        dic.Add("@GUID", GUID)
        ds = objSql.GetMultipleResultSets(strSPName, dic)
        ' Rows are mapped only when the procedure returns at least two result sets: the first
        ' holds the page of rows and the second the total.
        If ds.Tables.Count > 1 Then
            For Each row As DataRow In ds.Tables(0).Rows
                ' Several columns land in fields of other names: Row_num in SE_id, event in
                ' Attach1, status in GroupOf and SMSStatus in GroupBy, so callers read email
                ' status from GroupOf and SMS status from GroupBy.
                obj = New Alert
                obj.SE_id = row("Row_num")
                If Not IsDBNull(row("event")) Then
                    obj.Attach1 = row("event")
                Else
                    obj.Attach1 = ""
                End If
                If Not IsDBNull(row("Submittedby")) Then
                    obj.Submittedby = row("Submittedby")
                Else
                    obj.Submittedby = ""
                End If
                ' NULL dates become Nothing, while NULL text columns become empty strings.
                If Not IsDBNull(row("Submit_date")) Then
                    obj.Submit_date = row("Submit_date")
                Else
                    obj.Submit_date = Nothing
                End If
                If Not IsDBNull(row("Schedule_Date")) Then
                    obj.schedule_date = row("Schedule_Date")
                Else
                    obj.schedule_date = Nothing
                End If
                If Not IsDBNull(row("Sent_Date")) Then
                    obj.Sent_Date = row("Sent_Date")
                Else
                    obj.Sent_Date = Nothing
                End If
                If Not IsDBNull(row("To_email")) Then
                    obj.To_email = row("To_email")
                Else
                    obj.To_email = ""
                End If
                If Not IsDBNull(row("email_msg")) Then
                    obj.email_msg = row("email_msg")
                Else
                    obj.email_msg = ""
                End If
                If Not IsDBNull(row("status")) Then
                    obj.GroupOf = row("status")
                Else
                    obj.GroupOf = ""
                End If
                If Not IsDBNull(row("To_Mobile")) Then
                    obj.To_Mobile = row("To_Mobile")
                Else
                    obj.To_Mobile = ""
                End If
                If Not IsDBNull(row("SMS_msg")) Then
                    obj.SMS_msg = row("SMS_msg")
                Else
                    obj.SMS_msg = ""
                End If

                If Not IsDBNull(row("SMSStatus")) Then
                    obj.GroupBy = row("SMSStatus")
                Else
                    obj.GroupBy = ""
                End If
                If Not IsDBNull(row("Remark")) Then
                    obj.Remark = row("Remark")
                Else
                    obj.Remark = ""
                End If
                If Not IsDBNull(row("SMSRemark")) Then
                    obj.SmsRemark = row("SMSRemark")

                Else
                    obj.SmsRemark = ""
                End If

                ' A NULL SMSCount becomes 0, the only numeric default in this mapping.
                If Not IsDBNull(row("SMSCount")) Then
                    obj.SMSCount = row("SMSCount")
                Else
                    obj.SMSCount = 0
                End If

                lst.Add(obj)
            Next
        End If

        ' The total is the first cell of the second result set, converted through its string form;
        ' a cell holding 137 gives "137" and then 137.
        count = System.Convert.ToInt32(ds.Tables(1).Rows(0)(0).ToString)
        ' Order matters to callers: the Alert list goes in first and the count second.
        lstAlertBrowse.Add(lst)
        lstAlertBrowse.Add(count)
        Return lstAlertBrowse
    End Function
    Public Function GetAlertBrowseDetailsforExport(ByVal filterList As List(Of String), ByVal pageIndex As Integer, ByVal pageSize As Integer) As DataTable
        Dim ds As New DataSet
        Dim objSql As New SQLHelper
        Dim strSPName As String = "SP_Web_GetAlertBrowseDetails"

        Dim dic As New Dictionary(Of String, Object)
        Dim dr As DataRow
        Dim dt As New DataTable

        dic.Add("@ScheduleFromDate", filterList(0))
        dic.Add("@ScheduleToDate", filterList(1))
        dic.Add("@SubmittedFromDate", filterList(2))
        dic.Add("@SubmittedToDate", filterList(3))
        dic.Add("@SentFromDate", filterList(4))
        dic.Add("@SentToDate", filterList(5))
        dic.Add("@Module_Name", filterList(6))
        dic.Add("@SubmittedBy", filterList(7))
        dic.Add("@EmailStatus", filterList(8))
        dic.Add("@SMSStatus", filterList(9))
        dic.Add("@IsSMS", filterList(10))
        dic.Add("@IsEmail", filterList(11))
        dic.Add("@MobileNo", filterList(12))
        dic.Add("@Email", filterList(13))
        dic.Add("@PageIndex", pageIndex)
        dic.Add("@PageSize", pageSize)
        ds = objSql.GetMultipleResultSets(strSPName, dic)
        ' Columns added by name alone are String columns, so dates and SMSCount are held as text.
        ' Rows below address these exact names, so renaming a column here needs the matching
        ' dr(...) lines changed too.
        dt.Columns.Add("SrNo")
        dt.Columns.Add("event")
        dt.Columns.Add("Submittted By")
        dt.Columns.Add("Submitted Date")
        dt.Columns.Add("Schedule Date")
        dt.Columns.Add("Sent Date")
        dt.Columns.Add("To Email")
        dt.Columns.Add("Email Message")
        dt.Columns.Add("Email Status")
        dt.Columns.Add("To Mobile")
        dt.Columns.Add("SMS Message")
        dt.Columns.Add("Sms Status")
        dt.Columns.Add("Remark")
        dt.Columns.Add("SMSCount")
        ' Only the first result set is copied; with fewer than two result sets the returned table
        ' has its columns but no rows.
        If ds.Tables.Count > 1 Then
            For Each row As DataRow In ds.Tables(0).Rows
                dr = dt.NewRow
                dr("SrNo") = row("Row_num")
                If Not IsDBNull(row("event")) Then
                    dr("event") = row("event")
                Else
                    dr("event") = ""
                End If
                If Not IsDBNull(row("Submittedby")) Then
                    dr("Submittted By") = row("Submittedby")
                Else
                    dr("Submittted By") = ""
                End If
                If Not IsDBNull(row("Submit_date")) Then
                    dr("Submitted Date") = row("Submit_date")
                Else
                    dr("Submitted Date") = ""
                End If
                If Not IsDBNull(row("Schedule_Date")) Then
                    dr("Schedule Date") = row("Schedule_Date")
                Else
                    dr("Schedule Date") = ""
                End If
                ' Unlike the other date columns, a NULL Sent_Date is set to Nothing instead of an
                ' empty string.
                If Not IsDBNull(row("Sent_Date")) Then
                    dr("Sent Date") = row("Sent_Date")
                Else
                    dr("Sent Date") = Nothing
                End If
                If Not IsDBNull(row("To_email")) Then
                    dr("To Email") = row("To_email")
                Else
                    dr("To Email") = ""
                End If
                If Not IsDBNull(row("email_msg")) Then
                    dr("Email Message") = row("email_msg")
                Else
                    dr("Email Message") = ""
                End If
                If Not IsDBNull(row("status")) Then
                    dr("Email Status") = row("status")
                Else
                    dr("Email Status") = ""
                End If
                If Not IsDBNull(row("To_Mobile")) Then
                    dr("To Mobile") = row("To_Mobile")
                Else
                    dr("To Mobile") = ""
                End If
                If Not IsDBNull(row("SMS_msg")) Then
                    dr("SMS Message") = row("SMS_msg")
                Else
                    dr("SMS Message") = ""
                End If
                If Not IsDBNull(row("SMSStatus")) Then
                    dr("Sms Status") = row("SMSStatus")
                Else
                    dr("Sms Status") = ""
                End If
                If Not IsDBNull(row("Remark")) Then
                    dr("Remark") = row("Remark")
                Else
                    dr("Remark") = ""
                End If
                ' A NULL SMSCount is written as 0, which the string column holds as "0".
                If Not IsDBNull(row("SMSCount")) Then
                    dr("SMSCount") = row("SMSCount")
                Else
                    dr("SMSCount") = 0
                End If
                dt.Rows.Add(dr)
            Next
        End If
        ' Rows keep the order of the procedure's first result set.
        Return dt
    End Function
End Class
