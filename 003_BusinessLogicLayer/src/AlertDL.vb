' Reads and writes alert records and their related contact lists through stored procedures, as the
' IAlertRepository implementation. Each method creates its own SQLHelper and a dictionary keyed by
' the procedure's parameter names, then runs exactly one procedure and hands back its result.
' Alerts travel both ways through the same set of columns: SaveAlert writes the properties that
' GetAlertsList later reads back into Alert objects. GetAlertsList and GetAlertsListCount turn a
' queue's alert type into the Is_SMS, Is_Mail and Is_Popup flags. UpdateAlertStatus routes a
' processed alert to the e-mail or the SMS status update.
Imports System.Data.SqlClient
Imports BusinessLogicLayer
Imports Infrastructure

''' <summary>
''' Several members take a parameter with no declared type (Alert, AlertQueue), so their property
''' reads are late bound and resolved at run time; a missing property fails only when that call
''' runs.
''' </summary>
Public Class AlertDL
    Implements IAlertRepository

    Private connectionString As String

    Public Sub a()

    End Sub
    ''' <summary>
    ''' Maps 34 alert properties onto the insert procedure's parameters and returns whatever
    ''' ExecuteStoredProcedure returns.
    ''' </summary>
    Public Function SaveAlert(ByVal Alert) As Integer Implements IAlertRepository.SaveAlert
        Dim sqlHelp As New SQLHelper
        Dim sp As String
        Dim parameterlist As Dictionary(Of String, Object)
        sp = "SP_Web_Alerts_Insert"
        parameterlist = New Dictionary(Of String, Object)
        parameterlist.Add("@From_email", Alert.From_email.ToString)
        parameterlist.Add("@To_email", Alert.To_email)
        parameterlist.Add("@From_Mobile", Alert.From_Mobile)
        parameterlist.Add("@To_Mobile", Alert.To_Mobile)
        parameterlist.Add("@SE_Type", Alert.SE_Type)
        parameterlist.Add("@SMS_msg", Alert.SMS_msg)
        parameterlist.Add("@Submit_date", Alert.Submit_date)
        parameterlist.Add("@Sent_Date", Alert.Sent_Date)
        ' Some parameter names differ from the property names: EmailStatus goes to @Status,
        ' CCEmail to @CC_Email, BCCEmail to @BCC_Email and TrayUsed to @TrayId; GetAlertsList maps
        ' the same columns back, so a rename has to be made in both places.
        parameterlist.Add("@Status", Alert.EmailStatus)
        parameterlist.Add("@Submittedby", Alert.Submittedby)
        parameterlist.Add("@email_msg", Alert.email_msg)
        parameterlist.Add("@Attach1", Alert.Attach1)
        parameterlist.Add("@Attach2", Alert.Attach2)
        parameterlist.Add("@emailsubject", Alert.emailsubject)
        parameterlist.Add("@Name", Alert.Name)
        parameterlist.Add("@RemarK", Alert.Remark)
        parameterlist.Add("@SETypeinfo_Id", Alert.SETypeinfo_Id)
        parameterlist.Add("@Alert_Type", Alert.Alert_Type)
        parameterlist.Add("@Is_SMS", Alert.Is_SMS)
        parameterlist.Add("@Is_Mail", Alert.Is_Mail)
        parameterlist.Add("@Is_Popup", Alert.Is_Popup)
        parameterlist.Add("@Close_Date", Alert.Close_Date)
        parameterlist.Add("@Alert_to", Alert.Alert_to)
        parameterlist.Add("@Alert_From", Alert.Alert_From)
        parameterlist.Add("@Module_Name", Alert.Module_Name)
        parameterlist.Add("@Schedule_Date", Alert.schedule_date)
        parameterlist.Add("@GroupBy", Alert.GroupBy)
        parameterlist.Add("@GroupOf", Alert.GroupOf)
        parameterlist.Add("@CC_Email", Alert.CCEmail)
        parameterlist.Add("@BCC_Email", Alert.BCCEmail)
        parameterlist.Add("@SMSstatus", Alert.SmsStatus)
        parameterlist.Add("@SMSRemark", Alert.SmsRemark)
        parameterlist.Add("@SMSCount", Alert.SMSCount)
        parameterlist.Add("@TrayId", Alert.TrayUsed)

        Return sqlHelp.ExecuteStoredProcedure(sp, parameterlist, Nothing)
    End Function

    ''' <summary>
    ''' Takes no parameters, so Nothing is passed as the parameter list.
    ''' </summary>
    Public Function ClearDatabase() As Integer Implements IAlertRepository.ClearDatabase
        Dim sqlHelp As New SQLHelper
        Dim sp As String

        sp = "SP_Web_MarketingAlertDelete"

        Return sqlHelp.ExecuteStoredProcedure(sp, Nothing, Nothing)

    End Function

    ''' <summary>
    ''' The row is identified by SE_id; the e-mail status, sent date and remark are written from the
    ''' same Alert.
    ''' </summary>
    Public Function UpdateEmailAlertStatus(ByVal Alert As Alert) As Integer
        Dim sqlHelp As New SQLHelper
        Dim sp As String
        Dim parameterlist As Dictionary(Of String, Object)
        sp = "SP_Web_AlertUpdate"
        parameterlist = New Dictionary(Of String, Object)
        parameterlist.Add("@SE_id", Alert.SE_id)
        parameterlist.Add("@Status", Alert.EmailStatus)
        parameterlist.Add("@SendDate", Alert.Sent_Date)
        parameterlist.Add("@Remark", Alert.Remark)

        Return sqlHelp.ExecuteStoredProcedure(sp, parameterlist, Nothing)

    End Function
    ''' <summary>
    ''' Sends the same SE_id and sent date as the e-mail update, but writes SmsStatus and SmsRemark
    ''' instead of EmailStatus and Remark.
    ''' </summary>
    Public Function UpdateSMSAlertStatus(ByVal Alert As Alert) As Integer
        Dim sqlHelp As New SQLHelper
        Dim sp As String
        Dim parameterlist As Dictionary(Of String, Object)
        sp = "SP_Web_AlertUpdate_SmsStatus"
        parameterlist = New Dictionary(Of String, Object)
        parameterlist.Add("@SE_id", Alert.SE_id)
        parameterlist.Add("@SmsStatus", Alert.SmsStatus)
        parameterlist.Add("@SendDate", Alert.Sent_Date)
        parameterlist.Add("@SmsRemark", Alert.SmsRemark)

        Return sqlHelp.ExecuteStoredProcedure(sp, parameterlist, Nothing)

    End Function
    ''' <summary>
    ''' For example, an alert whose Alert_Type is AlertType.SMS goes to
    ''' SP_Web_AlertUpdate_SmsStatus, while HTMLEmail goes to SP_Web_AlertUpdate. A type that
    ''' matches no case leaves result at Integer's default of 0, and no procedure runs.
    ''' </summary>
    Public Function UpdateAlertStatus(ByVal Alert) As Integer Implements IAlertRepository.UpdateAlertStatus
        Dim result As Integer
        ' The e-mail types (text, HTML, embedded image), AppPopup and WebCommunication share one
        ' status column set, so all go through the email update; only SMS writes the separate SMS
        ' status and remark.
        Select Case Alert.Alert_Type
            Case AlertType.Email, AlertType.HTMLEmail, AlertType.EmbeddedEmail
                result = UpdateEmailAlertStatus(CType(Alert, Alert))
            Case AlertType.AppPopup
                result = UpdateEmailAlertStatus(CType(Alert, Alert))
            Case AlertType.WebCommunication
                result = UpdateEmailAlertStatus(CType(Alert, Alert))
            Case AlertType.SMS
                result = UpdateSMSAlertStatus(CType(Alert, Alert))
        End Select
        Return result
    End Function
    Public Function EmailUnsubscribeInsert(ByVal Contact As Contact) Implements IAlertRepository.EmailUnsubscribeInsert
        Dim sqlHelp As New SQLHelper
        Dim sp As String
        Dim parameterlist As Dictionary(Of String, Object)
        sp = "SP_Web_EmailUnsubscriber_Insert"
        parameterlist = New Dictionary(Of String, Object)
        parameterlist.Add("@Unsubscriber_Id", 0)
        parameterlist.Add("@UnsubscriberName", Contact.Name)
        parameterlist.Add("@EmailID", Contact.EmailId)
        parameterlist.Add("@Remark", Contact.Remark)
        Return sqlHelp.ExecuteStoredProcedure(sp, parameterlist, Nothing)

    End Function
    Public Function DNDNumbersInsert(ByVal Contact As Contact) Implements IAlertRepository.DNDNumbersInsert
        Dim sqlHelp As New SQLHelper
        Dim sp As String
        Dim parameterlist As Dictionary(Of String, Object)
        sp = "SP_Web_DNDPhoneNumbers_Insert"
        parameterlist = New Dictionary(Of String, Object)
        parameterlist.Add("@DND_Id", 0)
        parameterlist.Add("@Name", Contact.Name)
        parameterlist.Add("@DND_MobileNo", Contact.MobileNo)
        parameterlist.Add("@Remark", "")
        Return sqlHelp.ExecuteStoredProcedure(sp, parameterlist, Nothing)

    End Function

    ''' <summary>
    ''' Asks sp_Web_GetAlerts for pending alerts of one channel and builds a new Alert for each row
    ''' of the first result set, returned as a List(Of Object).
    ''' </summary>
    Public Function GetAlertsList(ByVal AlertQueue) As List(Of Object) Implements IAlertRepository.GetAlertsList
        Dim IS_SMS As Integer = 0
        Dim IS_EMAIL As Integer = 0
        Dim IS_POPUP As Integer = 0
        ' For example, AlertType.SMS sends @Is_SMS=1 and @Is_Mail=0, while AlertType.AppPopup or
        ' WebCommunication sends @Is_SMS=0 and @Is_Mail=1. No case sets IS_POPUP, so @Is_Popup is
        ' 0 for every type. Any other type, such as HTMLEmail, leaves all three flags at 0.
        Select Case AlertQueue.AlertType
            Case AlertType.SMS
                IS_SMS = 1
            Case AlertType.Email
                IS_EMAIL = 1
            Case AlertType.AppPopup
                IS_EMAIL = 1
            Case AlertType.WebCommunication
                IS_EMAIL = 1
        End Select

        Dim ds As New DataSet
        Dim list As New List(Of Object)
        Dim sp As String = "sp_Web_GetAlerts"
        Dim oSQlHelper As New SQLHelper
        Dim paraDic As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

        paraDic.Add("@Is_SMS", IS_SMS)
        paraDic.Add("@Is_Mail", IS_EMAIL)
        paraDic.Add("@Is_Popup", IS_POPUP)

        ds = oSQlHelper.GetMultipleResultSets(sp, paraDic, Nothing)

        ' When the procedure returns no table, the list comes back empty rather than Nothing.
        If ds.Tables.Count > 0 Then

            For Each i As DataRow In ds.Tables(0).Rows
                Dim Alert As New Alert
                ' CInt and CDate throw InvalidCastException on DBNull, so the procedure must
                ' return values in the numeric and date columns (for example Sent_Date and
                ' Close_Date) of every row it sends.
                Alert.SE_id = CInt(i.Item("SE_id"))
                Alert.From_email = i.Item("From_email")
                Alert.To_email = i.Item("To_email")
                Alert.From_Mobile = i.Item("From_Mobile")
                Alert.To_Mobile = i.Item("To_Mobile")
                Alert.SE_Type = CInt(i.Item("SE_Type"))
                Alert.SMS_msg = i.Item("SMS_msg")
                Alert.Submit_date = CDate(i.Item("Submit_date"))
                Alert.Sent_Date = CDate(i.Item("Sent_Date"))
                Alert.Submittedby = i.Item("Submittedby")
                Alert.email_msg = i.Item("email_msg")
                Alert.Attach1 = i.Item("Attach1")
                Alert.Attach2 = i.Item("Attach2")
                Alert.emailsubject = i.Item("emailsubject")
                Alert.Name = i.Item("Name")
                Alert.Remark = i.Item("Remark")
                Alert.SETypeinfo_Id = CInt(i.Item("SETypeinfo_Id"))
                Alert.Alert_Type = CInt(i.Item("Alert_Type"))
                Alert.Is_SMS = CInt(i.Item("Is_SMS"))
                Alert.Is_Mail = CInt(i.Item("Is_Mail"))
                Alert.Is_Popup = CInt(i.Item("Is_Popup"))
                Alert.Close_Date = CDate(i.Item("Close_Date"))
                Alert.Alert_to = CInt(i.Item("Alert_to"))
                Alert.Alert_From = CInt(i.Item("Alert_From"))
                Alert.Module_Name = i.Item("Module_Name")
                Alert.schedule_date = CDate(i.Item("schedule_date"))
                Alert.GroupBy = i.Item("GroupBy")
                Alert.GroupOf = i.Item("GroupOf")
                Alert.CCEmail = i.Item("CC_Email")
                Alert.BCCEmail = i.Item("BCC_Email")
                Alert.SmsStatus = CInt(i.Item("SMSStatus"))
                Alert.SmsRemark = i.Item("SMSRemark")
                Alert.SMSCount = i.Item("SMSCount")
                ' The TrayId column fills TrayUsed, matching the @TrayId parameter that SaveAlert
                ' writes.
                Alert.TrayUsed = i.Item("TrayId")
                list.Add(Alert)
            Next
        End If
        Return list
    End Function
    ''' <summary>
    ''' Returns the first column of the first row of the first result set as the count. That result
    ''' set is expected to hold at least one row.
    ''' </summary>
    Public Function GetAlertsListCount(ByVal AlertQueue As AlertQueue, ByVal GUID As Integer) As Integer Implements IAlertRepository.GetAlertsListCount
        Dim IS_SMS As Integer = 0
        Dim IS_EMAIL As Integer = 0
        Dim IS_POPUP As Integer = 0
        ' The same flags as GetAlertsList, so the count matches the list.
        Select Case AlertQueue.AlertType
            Case AlertType.SMS
                IS_SMS = 1
            Case AlertType.Email
                IS_EMAIL = 1
            Case AlertType.AppPopup
                IS_EMAIL = 1
            Case AlertType.WebCommunication
                IS_EMAIL = 1
        End Select
        Dim ds As New DataSet
        Dim sp As String = "sp_Web_GetAlertsCount"
        Dim oSQlHelper As New SQLHelper
        Dim paraDic As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

        paraDic.Add("@Is_SMS", IS_SMS)
        paraDic.Add("@Is_Mail", IS_EMAIL)
        paraDic.Add("@Is_Popup", IS_POPUP)
        ' Unlike the list query, the count is also filtered by the caller's GUID.
        paraDic.Add("@GUID", GUID)

        ds = oSQlHelper.GetMultipleResultSets(sp, paraDic, Nothing)
        ' When no table comes back, the function falls through the If and returns Integer's
        ' default, 0.
        If ds.Tables.Count > 0 Then
            Return CInt(ds.Tables(0).Rows(0)(0))
        End If
    End Function

    ''' <summary>
    ''' Returns the procedure's single result table for the given GUID unchanged, without mapping it
    ''' to objects.
    ''' </summary>
    Public Function GetAlertTrayDetails(ByVal GUID As Integer) As DataTable Implements IAlertRepository.GetAlertTrayDetails
        Dim objsql As New SQLHelper
        objsql = New SQLHelper()
        Dim sp As String = "SP_Web_GetTrayDetails"
        Dim parameterlist As Dictionary(Of String, Object)
        parameterlist = New Dictionary(Of String, Object)
        parameterlist.Add("@GUID", GUID)
        Return objsql.GetSingleTableResultSet(sp, parameterlist, Nothing)
    End Function

    ''' <summary>
    ''' Passes the queue's AlertType straight to sp_web_CreateTempAlerts and returns the helper's
    ''' result as Object.
    ''' </summary>
    Public Function CreateAlertsTempTables(ByVal AlertQueue) Implements IAlertRepository.CreateAlertsTempTables
        Dim sqlHelp As New SQLHelper
        Dim sp As String
        Dim parameterlist As Dictionary(Of String, Object)
        sp = "sp_web_CreateTempAlerts"
        parameterlist = New Dictionary(Of String, Object)
        parameterlist.Add("@AlertType", AlertQueue.AlertType)
        Return sqlHelp.ExecuteStoredProcedure(sp, parameterlist, Nothing)
    End Function

    ''' <summary>
    ''' Like CreateAlertsTempTables, sends only the queue's AlertType, here to
    ''' sp_web_UpdateAlertBatch.
    ''' </summary>
    Public Function UpdateAlertsBatch(ByVal AlertQueue) Implements IAlertRepository.UpdateAlertsBatch
        Dim sqlHelp As New SQLHelper
        Dim sp As String
        Dim parameterlist As Dictionary(Of String, Object)
        sp = "sp_web_UpdateAlertBatch"
        parameterlist = New Dictionary(Of String, Object)
        parameterlist.Add("@AlertType", AlertQueue.AlertType)
        Return sqlHelp.ExecuteStoredProcedure(sp, parameterlist, Nothing)
    End Function

    ''' <summary>
    ''' Together with GetAlertsInQueue and GetAlertsSuccess, reads one value for a tray through
    ''' GetSingleResult; the three methods differ only in the procedure they name.
    ''' </summary>
    Public Function GetAlertsFailure(ByVal TrayID As Integer) Implements IAlertRepository.GetAlertsFailure
        Dim sqlHelp As New SQLHelper
        Dim sp As String
        Dim parameterlist As Dictionary(Of String, Object)
        sp = "SP_Web_GetAlertsFailure"
        parameterlist = New Dictionary(Of String, Object)
        parameterlist.Add("@TrayId", TrayID)
        Return sqlHelp.GetSingleResult(sp, parameterlist, Nothing)
    End Function

    Public Function GetAlertsInQueue(ByVal TrayID As Integer) Implements IAlertRepository.GetAlertsInQueue
        Dim sqlHelp As New SQLHelper
        Dim sp As String
        Dim parameterlist As Dictionary(Of String, Object)
        sp = "SP_Web_GetAlertsInQueue"
        parameterlist = New Dictionary(Of String, Object)
        parameterlist.Add("@TrayId", TrayID)
        Return sqlHelp.GetSingleResult(sp, parameterlist, Nothing)
    End Function

    Public Function GetAlertsSuccess(ByVal TrayID As Integer) Implements IAlertRepository.GetAlertsSuccess
        Dim sqlHelp As New SQLHelper
        Dim sp As String
        Dim parameterlist As Dictionary(Of String, Object)
        sp = "SP_Web_GetAlertsSuccess"
        parameterlist = New Dictionary(Of String, Object)
        parameterlist.Add("@TrayId", TrayID)
        Return sqlHelp.GetSingleResult(sp, parameterlist, Nothing)
    End Function

    Public Function CancelAlerts(ByVal AlertType As Integer) As Integer Implements IAlertRepository.CancelAlerts
        Dim sqlHelp As New SQLHelper
        Dim sp As String
        Dim parameterlist As Dictionary(Of String, Object)
        sp = "SP_Web_CancelAlerts"
        parameterlist = New Dictionary(Of String, Object)
        parameterlist.Add("@Alerttype", AlertType)
        Return sqlHelp.ExecuteStoredProcedure(sp, parameterlist, Nothing)
    End Function

End Class
