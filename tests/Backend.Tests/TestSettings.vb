Imports System.Configuration

''' <summary>
''' Changes one app setting of the test host's configuration file, as an operator edits the
''' settings of the program. Tests that do this share the "App settings" collection.
''' </summary>
Public Module TestSettings
    Public Sub SetAppSetting(ByVal key As String, ByVal value As String)
        Dim config As Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
        config.AppSettings.Settings.Remove(key)
        config.AppSettings.Settings.Add(key, value)
        config.Save()
        ConfigurationManager.RefreshSection("appSettings")
    End Sub
End Module
