Imports System
Imports Infrastructure

''' <summary>
''' This class handles SMS alerts
''' </summary>
Public Class SMSAlert
    Private smsAPISettings As SMSAPISetting
    ''' <summary>
    ''' These initialisers read the shared SMSAPISetting values when each instance is created. A
    ''' Nothing setting makes Trim throw at construction.
    ''' </summary>
    Dim SMSGatewayURL As String = SMSAPISetting.SMSGatewayURL.Trim()
    Dim SMSUserID As String = SMSAPISetting.SMSUserID.Trim()
    Dim SMSUserPassword As String = SMSAPISetting.SMSUserPassword.Trim()

    Dim webResponse As String
    Dim urlQueryString As String
    Dim arrResult() As String

    Public Property SE_id As Integer

    Public Property From_Mobile() As String

    Public Property To_Mobile() As String

    Public Property SMS_msg() As String

    Public Property SMSResponseStatus() As Integer

    Public Property SMSResponseRemark() As String

    ''' <summary>
    ''' Default constructor
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Invokes the web request and gets the status
    ''' </summary>
    Public Function InvokeSMSAlert() As String
        ' Each value is URL-encoded, so "&", "+", "#" and "%" reach the gateway as they were written.
        ' SMS_msg must be set, or Trim throws.
        urlQueryString = "?UserName=" & Uri.EscapeDataString(Trim(Me.SMSUserID)) & "&Password=" & Uri.EscapeDataString(Trim(Me.SMSUserPassword)) & "&FromNo=" & Uri.EscapeDataString(Trim(Me.From_Mobile)) & "&ToNo=" & Uri.EscapeDataString(Trim(Me.To_Mobile)) & "&Message=" & Uri.EscapeDataString(Me.SMS_msg.Trim) & "&UmsgID=" & Me.SE_id
        urlQueryString = SMSGatewayURL + urlQueryString
        webResponse = WebRequest.MakeWebRequest(urlQueryString)
        Return webResponse
    End Function

    ''' <summary>
    ''' This function converts the response string into status value
    ''' </summary>
    ''' <param name="webResponse"></param>
    Public Sub ConvertAlerWebResponse(ByVal webResponse As String)
        If webResponse = String.Empty Then
            ' An empty response is treated as status 0 with a failure remark.
            webResponse = "0;Message Failed"
        End If
        ' The response is read as "status;remark", so "1;Sent" gives status 1 and remark "Sent". A
        ' response without a semicolon makes arrResult(1) throw.
        arrResult = webResponse.Split(";")
        Me.SMSResponseStatus = Convert.ToInt32(arrResult(0))
        Me.SMSResponseRemark = arrResult(1)
    End Sub
    Public Function GetSMSUserDetails() As String
        ' Builds the same balance query as SMSUser.GetSMSUserDetails.
        urlQueryString = "?CheckUserValidityAndBalance=1&UserName=" & Uri.EscapeDataString(SMSAPISetting.SMSUserID.Trim) & "&Password=" & Uri.EscapeDataString(SMSAPISetting.SMSUserPassword.Trim) & ""
        Dim URL As String = SMSGatewayURL + urlQueryString
        webResponse = WebRequest.MakeWebRequest(URL)
        Return webResponse
    End Function
End Class
