' Declares tray operations keyed mostly by an Integer tray id: saving a tray, reading its report,
' HTML file path and embedded images, and updating, marking pending or discarding it.
Imports EntityFramework
Public Interface IAlertTrayRepository
    Function InsertUpdate(ByVal AlertTray As Object) As Integer
    Function CheckAlertTrayAvailability() As Boolean
    Function GetAlertTrayReport(ByVal AlertTray) As AlertTray
    Function SaveTrayException(ByVal ErrorLogger As Infrastructure.ErrorLogger) As Integer
    Function GetHtmlFilePath(ByVal TrayId As Integer) As String
    Function UpdateAlertTray(ByVal TrayId As Integer, ByVal UpdateFor As Integer, ByVal AlertType As Integer)
    Function UpdatePendingAlertTray(ByVal TrayId As Integer, ByVal Pending As Integer)
    Function DiscardAlertTray(ByVal TrayId As Integer)
    Function AddEmbededImageToTray(ByVal Image) As Integer
    Function GetEmbededImageForTray(ByVal TrayID As Integer)
End Interface
