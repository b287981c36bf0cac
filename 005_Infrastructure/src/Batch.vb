Imports System.Configuration

''' <summary>
''' The batch size set in the settings; 0 when the setting is missing.
''' </summary>
Public Class Batch
    Public Shared ReadOnly Property BatchSize() As Integer
        Get
            Return Val(ConfigurationManager.AppSettings.Get("BatchSize"))
        End Get
    End Property
End Class
