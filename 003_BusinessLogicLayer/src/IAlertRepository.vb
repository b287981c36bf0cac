' Declares the alert storage operations: saving and updating single alerts, cancelling by alert
' type, and the View Alert queries that read alerts and counts by queue or tray id.
Imports EntityFramework

Public Interface IAlertRepository

    ''' <summary>
    ''' Parameters declared with no As clause, here and below, are Object, as are the results of
    ''' functions with no return type.
    ''' </summary>
    Function SaveAlert(ByVal Alert) As Integer
    Function UpdateAlertStatus(ByVal Alert) As Integer
    Function ClearDatabase() As Integer
    Function EmailUnsubscribeInsert(ByVal Contact As Contact)
    Function DNDNumbersInsert(ByVal Contact As Contact)
    Function CancelAlerts(ByVal AlertType As Integer) As Integer

#Region "View Alert"
    Function GetAlertsList(ByVal AlertQueue) As List(Of Object)
    Function GetAlertsListCount(ByVal AlertQueue As AlertQueue, ByVal GUID As Integer) As Integer
    Function GetAlertTrayDetails(ByVal GUID As Integer) As DataTable
    Function GetAlertsInQueue(ByVal TrayID As Integer)
    Function GetAlertsSuccess(ByVal TrayID As Integer)
    Function GetAlertsFailure(ByVal TrayID As Integer)
    Function CreateAlertsTempTables(ByVal AlertQueue)
    Function UpdateAlertsBatch(ByVal AlertQueue)
#End Region

End Interface
