' Loads the SMS gateway account's profile, quota and validity period when an instance is
' constructed. The constructor reads the URL and credentials from SMSAPISetting, calls the gateway
' once, parses the reply into properties and sets IsAccountExpired. Later expiry and balance
' checks reuse those cached values and make no new request.
Imports System
Imports Infrastructure
Imports Microsoft.VisualBasic

Public Class SMSUser

    Private smsAPISettings As SMSAPISetting

#Region "User Properties"

    Public Property SMSGatewayURL As String
    Public Property UserID As String
    Public Property UserPassword As String
    Public Property SMSLimit As Integer
    Public Property DisplayName As String
    Public Property ContactNo As String
    Public Property EmailID As String
    Public Property SMSUsed As String
    Public Property SMSBalance As Integer
    Public Property SMSReminderLimit As Integer
    Public Property StartedOnDate As Date
    Public Property ExpiresOnDate As Date
    Public Property IsAccountExpired As Boolean

#End Region

    Private webResponse As String
    Private urlQueryString As String
    Private arrResult() As String
    Public Sub New()
        UserID = -1
        UserPassword = -1
        ' This must be set before GetSMSUserDetails runs, because that method appends its query
        ' string to this URL.
        SMSGatewayURL = SMSAPISetting.SMSGatewayURL.Trim()
        UserID = SMSAPISetting.SMSUserID.Trim()
        UserPassword = SMSAPISetting.SMSUserPassword.Trim()

        Dim userInfo As String = GetSMSUserDetails()
        ConvertcheckUserBalanceWebResponse(userInfo)
        IsUserAccountExpired()

    End Sub

    ''' <summary>
    ''' Get SMS gateway server URL call to to get user status responce.
    ''' </summary>
    ''' <returns>user status responce</returns>
    Public Function GetSMSUserDetails() As String
        ' Credentials are read from SMSAPISetting again, not from UserID and UserPassword. Each
        ' value is escaped so that characters such as & or + arrive intact.
        urlQueryString = "?CheckUserValidityAndBalance=1&UserName=" & Uri.EscapeDataString(SMSAPISetting.SMSUserID.Trim) & "&Password=" & Uri.EscapeDataString(SMSAPISetting.SMSUserPassword.Trim) & ""
        Dim URL As String = SMSGatewayURL + urlQueryString
        webResponse = WebRequest.MakeWebRequest(URL)
        Return webResponse
    End Function

    ''This function convert user policy satus.
    ''call by constructore, to success latest collect user data.
    Public Sub ConvertcheckUserBalanceWebResponse(ByVal webResponse As String)
        If (Not webResponse Is String.Empty) Then
            arrResult = webResponse.Split(";")
            ' The reply is split on ';', and each value is the text after the first '=' up to any
            ' second '='. At least 4 fields are needed to fill name, contact and email from
            ' positions 1 to 3.
            If arrResult.Length > 3 Then
                Me.DisplayName = arrResult(1).Split("=")(1)
                Me.ContactNo = arrResult(2).Split("=")(1)
                Me.EmailID = arrResult(3).Split("=")(1)
            End If

            ' Quota and dates need at least 10 fields and are converted implicitly, so a
            ' non-numeric or non-date value throws. With fewer fields they stay 0 and
            ' Date.MinValue, which makes IsUserAccountExpired report the account as expired.
            If arrResult.Length > 9 Then
                Me.SMSLimit = arrResult(4).Split("=")(1)
                Me.SMSUsed = arrResult(5).Split("=")(1)
                Me.SMSBalance = arrResult(6).Split("=")(1)
                Me.SMSReminderLimit = arrResult(7).Split("=")(1)
                Me.StartedOnDate = arrResult(8).Split("=")(1)
                Me.ExpiresOnDate = arrResult(9).Split("=")(1)
            End If

        End If
    End Sub

    ''This function used to check Is validity expires within the configured reminder days or not
    Public Function IsAccountTobeExipre() As Boolean
        ' This returns True when expiry falls within the reminder window or has already passed.
        ' For example, with 7 reminder days and expiry 5 days ahead, Today+7 is not before expiry,
        ' so the result is True.
        If Not (Today.AddDays(SMSAPISetting.AccountExpiryReminderBeforDays) < ExpiresOnDate) Then
            Return True

        Else
            Return False
        End If

    End Function

    Public Function AccountTobeExipreInDays() As Integer
        ' This gives whole days left and turns negative once expired, for example -1 on the day
        ' after expiry.
        Return (ExpiresOnDate - Today).Days
    End Function

    Public Sub IsUserAccountExpired()

        ' The check compares against today's date at midnight, so the expiry day itself still
        ' counts as valid.
        If (DateTime.Now.Date >= StartedOnDate And DateTime.Now.Date <= ExpiresOnDate) Then
            IsAccountExpired = False
        Else
            IsAccountExpired = True
        End If

    End Sub

    Public Function IsAbletoConnectSMSGateway() As Boolean


        Return SMSAPISetting.CheckGatewayAccess()
    End Function

    Public Function IsReminderLimitcrossed() As Boolean
        ' The comparison is strictly less: a balance of 100 with a limit of 100 gives False, and
        ' 99 gives True.
        If (Me.SMSBalance < Me.SMSReminderLimit) Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
