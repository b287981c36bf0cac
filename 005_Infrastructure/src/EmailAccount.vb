''' <summary>
''' Holds one sender account's SMTP settings for EmailAgent, whose constructor builds an SmtpClient
''' from them. The port, SSL and default-credential values are kept as text and converted to number
''' or Boolean there. The unsubscribe URL is shared by all instances.
''' </summary>
Public Class EmailAccount
    Public Property EmailAccountID() As Integer
    Public Property EMailID() As String
    Public Property EmailPassword() As String
    Public Property DisplayName() As String
    Public Property Subject() As String
    Public Property MyMailServer() As String
    Public Property MyMailServerPort() As String
    Public Property SSLEnable() As String
    Public Property DefaultCredinatial() As String
    Public Property SMTPDeliveryMethod() As String
    Public Property LoginId() As String
    Public Property AccessTo() As Integer
    Public Property AccessToName() As String

    Public Shared ReadOnly Property UnsubscribeEmailURL() As String
        Get
            ' Returns Nothing when the UnsubscribeURL key is absent.
            Return Configuration.ConfigurationManager.AppSettings.Get("UnsubscribeURL")
        End Get
    End Property

    Public Function IsAccountVerified() As Boolean

    End Function

End Class
