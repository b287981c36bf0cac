' Exposes mail settings from appSettings as shared read-only properties, and each getter reads its
' key again on every access. The names mostly match EmailAccount's properties, but every value
' here stays raw text. Only PickupDirectoryLocation is read directly by EmailAgent, when an
' account's delivery method is "Specified". A missing key yields Nothing rather than an error.
Imports System.Configuration
Imports System.Linq.Expressions

Public Class EmailSettings
    Public Shared ReadOnly Property DisplayName() As String
        Get
            Return ConfigurationManager.AppSettings("DisplayName")
        End Get
    End Property
    ''' <summary>
    ''' The property name and the key differ: this reads "FromEmailID".
    ''' </summary>
    Public Shared ReadOnly Property FromMailID() As String
        Get
            Return ConfigurationManager.AppSettings("FromEmailID")
        End Get
    End Property
    Public Shared ReadOnly Property EmailPassword() As String
        Get
            Return ConfigurationManager.AppSettings("EmailPassword")
        End Get
    End Property
    Public Shared ReadOnly Property Subject() As String
        Get
            Return ConfigurationManager.AppSettings("Subject")
        End Get
    End Property
    Public Shared ReadOnly Property MyMailServer() As String
        Get
            Return ConfigurationManager.AppSettings("MyMailServer")
        End Get
    End Property
    ''' <summary>
    ''' Text only. EmailAccount's matching port is converted to Integer by EmailAgent, so
    ''' non-numeric text fails there.
    ''' </summary>
    Public Shared ReadOnly Property MyMailServerPort() As String
        Get
            Return ConfigurationManager.AppSettings("MyMailServerPort")
        End Get
    End Property
    ''' <summary>
    ''' Kept as text. EmailAgent converts the account's copy to Boolean, so only text such as "True"
    ''' or "False" converts.
    ''' </summary>
    Public Shared ReadOnly Property SSLEnable() As String
        Get
            Return ConfigurationManager.AppSettings("SSLEnable")
        End Get
    End Property
    Public Shared ReadOnly Property DefaultCredinatial() As String
        Get
            Return ConfigurationManager.AppSettings("DefaultCredinatial")
        End Get
    End Property
    Public Shared ReadOnly Property SMTPDeliveryMethod() As String
        Get
            Return ConfigurationManager.AppSettings("SMTPDeliveryMethod")
        End Get
    End Property
    ''' <summary>
    ''' Applies only with delivery method "Specified". With "IIS" or network delivery it is never
    ''' read.
    ''' </summary>
    Public Shared ReadOnly Property PickupDirectoryLocation() As String
        Get
            Return ConfigurationManager.AppSettings("PickupDirectoryLocation")
        End Get
    End Property
    Public Shared ReadOnly Property DocumentUploadPath() As String
        Get
            Return ConfigurationManager.AppSettings("DocumentUploadPath")
        End Get
    End Property
    ''' <summary>
    ''' Reading the unsubscription URL
    ''' </summary>
    Public Shared ReadOnly Property UnsubscribeEmailURL() As String
        Get
            ' Reads the same key as EmailAccount.UnsubscribeEmailURL, so both always agree.
            Return ConfigurationManager.AppSettings.Get("UnsubscribeURL")
        End Get
    End Property

End Class
