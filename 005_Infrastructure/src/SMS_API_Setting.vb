' Groups SMS gateway settings, a quiet-hours check and a minimal HTTP POST helper.
' CheckGatewayAccess posts to the check URL through WebRequest.MakeWebRequest and turns any
' exception into False. SMSConstraint compares configured block hours with the server clock's
' local hour. SMSLength and the reminder days are fixed numbers returned as strings.
Imports System.Configuration

Public Class SMSAPISetting
    Public Shared ReadOnly Property SMSUserID() As String
        Get
            Return ConfigurationManager.AppSettings.Get("SMSUserName")
        End Get
    End Property
    Public Shared ReadOnly Property SMSUserPassword() As String
        Get
            Return ConfigurationManager.AppSettings.Get("SMSUserPassword")
        End Get
    End Property
    Public Shared ReadOnly Property SMSDisplayName() As String
        Get
            Return ConfigurationManager.AppSettings.Get("SMSDisplayName")
        End Get
    End Property
    Public Shared ReadOnly Property SMSGatewayURL() As String
        Get
            Return ConfigurationManager.AppSettings.Get("SMSGatewayURL")
        End Get
    End Property
    Public Shared ReadOnly Property SMSLength() As String
        Get
            ' The Integer 160 is returned as the String "160". Callers must convert it back to
            ' count characters.
            Return 160
        End Get
    End Property
    Public Shared ReadOnly Property AccountExpiryReminderBeforDays() As String
        Get
            ' Fixed at 30 and returned as "30", not read from configuration.
            Return 30
        End Get
    End Property
    Public Shared ReadOnly Property SMSGatewayURLToCheck() As String
        Get
            Return ConfigurationManager.AppSettings.Get("SMSGatewayURLToCheck")

        End Get
    End Property


    Public Shared Function CheckGatewayAccess() As Boolean

        ' Any failure returns False. This includes a missing URL setting, which the Uri
        ' constructor rejects, a network error and an HTTP error status. A reply of any content
        ' counts as reachable.
        Try
            WebRequest.MakeWebRequest(SMSGatewayURLToCheck)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
Public Class SMSConstraint
    Public ReadOnly Property SMSBlockFromTime() As String
        Get
            Return ConfigurationManager.AppSettings.Get("SMSBlockFromTime")
        End Get
    End Property
    Public ReadOnly Property SMSBlockToTime() As String
        Get
            Return ConfigurationManager.AppSettings.Get("SMSBlockToTime")
        End Get
    End Property
    Public Function IsSMSAllowed() As Boolean
        Dim CurrentHour As Integer
        ' Uses the server's local time, so the block hours are in the server's time zone.
        Dim CurrentTime As DateTime = Date.Now
        CurrentHour = CurrentTime.Hour
        ' Only hours strictly between the bounds are blocked. With From 21 and To 23, hour 22
        ' is blocked while 21 and 23 are allowed; with From 22 and To 6, across midnight, 23 to 5.
        If (CurrentHour > SMSBlockFromTime And CurrentHour < SMSBlockToTime) Or
           (CInt(SMSBlockFromTime) > CInt(SMSBlockToTime) And (CurrentHour > SMSBlockFromTime Or CurrentHour < SMSBlockToTime)) Then
            Return False
        Else
            Return True
        End If
    End Function
End Class

''' <summary>
''' This class shares its name with System.Net.WebRequest, so that type must be fully qualified
''' inside it.
''' </summary>
Public Class WebRequest

    Public Shared Function MakeWebRequest(ByVal strURL As String) As String
        Dim strPostData As String = ""
        Dim myWriter As System.IO.StreamWriter

        Dim pageURI As New System.Uri(strURL)
        ' Converting to HttpWebRequest only works for http or https URLs. Other schemes throw
        ' InvalidCastException.
        Dim myWebRequest As System.Net.HttpWebRequest = System.Net.WebRequest.Create(pageURI.AbsoluteUri)
        myWebRequest.Method = "POST"
        myWebRequest.ContentType = "application/x-www-form-urlencoded"
        ' The empty form body is written and the stream is closed before GetResponse. The request
        ' cannot complete while the stream is open.
        myWriter = New System.IO.StreamWriter(myWebRequest.GetRequestStream)
        myWriter.Write(strPostData)
        myWriter.Close()

        ' An HTTP error status throws WebException instead of returning a response.
        Dim myWebResponse As System.Net.HttpWebResponse = myWebRequest.GetResponse
        Dim MyReader As System.IO.StreamReader = New System.IO.StreamReader(myWebResponse.GetResponseStream)
        ' Only the first line of the reply is returned. An empty body gives Nothing.
        Dim strReturn As String = MyReader.ReadLine()
        MyReader.Close()
        Return strReturn
    End Function

End Class
