Imports System.Net.Security
Imports System.Net
Imports System.Net.Mail
Imports System.Security.Cryptography.X509Certificates
Public Class EmailAgent
    Private mySmtpClient As SmtpClient
    Private MailMessage As MailMessage
    Public Sub New(ByVal EmailAccount As EmailAccount)

        Try
            Dim fromCredential As New System.Net.NetworkCredential(EmailAccount.EMailID, EmailAccount.EmailPassword)
            ' The port, SSLEnable and DefaultCredinatial are converted implicitly, so a
            ' non-numeric port or non-Boolean text throws at this point, and reaches the caller.
            mySmtpClient = New SmtpClient(EmailAccount.MyMailServer, EmailAccount.MyMailServerPort)
            mySmtpClient.EnableSsl = EmailAccount.SSLEnable
            mySmtpClient.UseDefaultCredentials = EmailAccount.DefaultCredinatial
            ' This is assigned after UseDefaultCredentials, so the account credential is the
            ' one used. Setting UseDefaultCredentials later would replace it.
            mySmtpClient.Credentials = fromCredential
            ' Only "IIS" and "Specified" select a pickup directory; any other value, including
            ' Nothing, uses network delivery. "Specified" writes to the PickupDirectoryLocation setting.
            If (EmailAccount.SMTPDeliveryMethod = "IIS") Then
                mySmtpClient.DeliveryMethod = SmtpDeliveryMethod.PickupDirectoryFromIis
            ElseIf (EmailAccount.SMTPDeliveryMethod = "Specified") Then
                mySmtpClient.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory
                mySmtpClient.PickupDirectoryLocation = EmailSettings.PickupDirectoryLocation
            Else
                mySmtpClient.DeliveryMethod = SmtpDeliveryMethod.Network
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub
    Public Function EmailRequest(ByVal objMailMessage As MailMessage) As Boolean
        ' This callback is process-wide, so it applies to every TLS connection in the
        ' application. It accepts only certificates with no policy errors.
        ServicePointManager.ServerCertificateValidationCallback = _
              AddressOf ValidateServerCertificate

        ' Send is synchronous and throws on failure, so True is returned only after a
        ' successful send.
        mySmtpClient.Send(objMailMessage)
        Return True
    End Function

    Private Function ValidateServerCertificate(ByVal sender As Object, _
         ByVal certificate As X509Certificate, _
         ByVal chain As X509Chain, _
         ByVal sslPolicyErrors As SslPolicyErrors) As Boolean
        Return sslPolicyErrors = SslPolicyErrors.None
    End Function
    Private Shared Sub SendCompletedCallback(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    End Sub
End Class
