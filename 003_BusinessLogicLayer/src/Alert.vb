Imports Infrastructure

''' <summary>
''' One e-mail or SMS alert to one contact, as saved in the alert tables, with the EmailAlert or
''' SMSAlert that sends it. PrepareAlert fills the recipient, InvokeAlert sends, PostAlertAction
''' sets the status that UpdateAlertStatus then saves.
''' </summary>
Public Class Alert
    Public Property SE_id As Integer
    Public Property SE_Type As Integer
    Public Property SETypeinfo_Id As Integer
    Public Property TrayUsed As Integer
    Public Property Alert_Type As Integer
    Public Property Alert_From As Integer
    Public Property Alert_to As Integer
    Public Property Name As String
    Public Property To_email As String
    Public Property From_email As String
    Public Property CCEmail As String
    Public Property BCCEmail As String
    Public Property To_Mobile As String
    Public Property From_Mobile As String
    Public Property emailsubject As String
    Public Property email_msg As String
    Public Property SMS_msg As String
    Public Property SMSCount As Integer
    Public Property Attach1 As String
    Public Property Attach2 As String
    Public Property HtmlRootFilePath As String
    Public Property Module_Name As String
    Public Property Is_Mail As Integer
    Public Property Is_SMS As Integer
    Public Property Is_Popup As Integer
    Public Property GroupBy As String
    Public Property GroupOf As String
    Public Property schedule_date As Date
    Public Property Submit_date As Date
    Public Property Submittedby As String
    Public Property Sent_Date As Date
    Public Property Close_Date As Date
    Public Property Remark As String
    Public Property EmailStatus As Integer
    Public Property SmsStatus As Integer
    Public Property SmsRemark As String
    Public Property EmailAccount As EmailAccount
    Public Property EmailAlert As EmailAlert
    Public Property smsAlert As SMSAlert

    ''' <summary>
    ''' Set only in the email branch of InvokeAlert and read only by PostAlertAction, so
    ''' PostAlertAction must run after InvokeAlert on the same instance; otherwise an email alert is
    ''' recorded with EmailStatus No.
    ''' </summary>
    Private EmailSent As Boolean

    ''' <summary>
    ''' Copies the recipient from the contact, with the contact id going into SETypeinfo_Id; nothing
    ''' here checks for an empty email or mobile number.
    ''' </summary>
    Public Sub PrepareAlert(ByVal objContact As Contact)
        Me.SETypeinfo_Id = objContact.ContactId
        Me.Name = objContact.Name
        Me.To_email = objContact.EmailId
        Me.To_Mobile = objContact.MobileNo
    End Sub

    ''' <summary>
    ''' Types 2, 3 and 4 go out through EmailAlert, whose message CreateEmailMessage has made;
    ''' any other type through SMSAlert.
    ''' </summary>
    Public Sub InvokeAlert()
        ' Uses Or rather than OrElse, so all three comparisons are evaluated. EmailAlert must be
        ' set for the email types and smsAlert for every other type, or the call throws
        ' NullReferenceException.
        If Alert_Type = AlertType.Email Or Alert_Type = AlertType.HTMLEmail Or Alert_Type = AlertType.EmbeddedEmail Then
            ' The receiver name, unsubscribe part and alternative view are applied to EmailAlert
            ' before InvokeEmailAlert, whose Boolean result is kept for PostAlertAction.
            EmailAlert.AddReciverName()
            EmailAlert.AddUnsubscriber()
            EmailAlert.PrepareAlternativeView()
            EmailSent = EmailAlert.InvokeEmailAlert()
        Else
            ' These three values are pushed onto smsAlert on every call, so changes made to this
            ' Alert after a previous send are still picked up.
            smsAlert.SE_id = SE_id
            smsAlert.From_Mobile = From_Mobile
            smsAlert.SMS_msg = SMS_msg
            ' The raw response from InvokeSMSAlert goes straight to ConvertAlerWebResponse, which
            ' fills the SMSResponseStatus and SMSResponseRemark that PostAlertAction later reads.
            smsAlert.ConvertAlerWebResponse(smsAlert.InvokeSMSAlert())
        End If
    End Sub

    ''' <summary>
    ''' Only sets fields on this object and writes nothing to the database. Sent_Date is stamped
    ''' with local time whether the send succeeded or not.
    ''' </summary>
    Public Sub PostAlertAction(ByVal AlertRepository As IAlertRepository)
        Sent_Date = Date.Now
        If Alert_Type = AlertType.Email Or Alert_Type = AlertType.HTMLEmail Or Alert_Type = AlertType.EmbeddedEmail Then
            ' IIf evaluates both branches and returns Object, which is converted to the Integer
            ' EmailStatus.
            EmailStatus = IIf(EmailSent, Utility.BitYesNo.Yes, Utility.BitYesNo.No)
        Else
            SmsStatus = smsAlert.SMSResponseStatus
            SmsRemark = smsAlert.SMSResponseRemark
        End If
    End Sub
End Class
