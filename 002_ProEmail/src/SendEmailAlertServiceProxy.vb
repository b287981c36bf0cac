' Wraps a SendAlertService for email alerts: the constructor sets the queue's error log path from
' app settings, builds a Busy email Scheduler record and passes it with the data-access objects to
' the service. SendAlerts picks the async or synchronous path from the MuiltProcessing setting;
' CancelAlerts cancels email-type alerts.
Imports BusinessLogicLayer
Imports DataAccessLayer
Imports System.Configuration

Public Class SendEmailAlertServiceProxy

#Region "Variables"

    Dim SendAlertService As SendAlertService

    Dim alertDl As AlertDL

    Dim ProjectDL As IProject

    Dim AlertQueue As AlertQueue

    Dim Scheduler As Scheduler


    Private Alert As Alert
    Dim AlertTrayDL As AlertTrayDL = New AlertTrayDL
    Dim contactDL As IContacts
    Dim SchedulerDL As New SchedulerDL
    Dim Contacts As List(Of Object)
    Private EmailAccount As EmailAcountDL = New EmailAcountDL
#End Region

    Public Sub New(ByVal objAlertQueue As AlertQueue)
        alertDl = New AlertDL

        AlertQueue = objAlertQueue

        AlertQueue.ErrorLogTextFilePath = ConfigurationManager.AppSettings("SchedulerEXEPath")

        ' Must run before the service is built, because Scheduler is passed to its constructor and
        ' would otherwise still be Nothing.
        SetScheduler()

        SendAlertService = New SendAlertService(alertDl, AlertQueue, EmailAccount, AlertTrayDL, SchedulerDL, Scheduler)

    End Sub

    Public Sub SetScheduler()
        Scheduler = New Scheduler()

        ' Id 0 and zero alert counts describe a fresh run; both timestamps start at the current
        ' time.
        Scheduler.Id = 0
        Scheduler.StartedOn = Now()
        Scheduler.ScheduleFor = Infrastructure.ScheduleType.Email
        Scheduler.CompletedOn = Now()
        Scheduler.Status = Infrastructure.SchedulerStatus.Busy
        Scheduler.TotalAlerts = 0
        Scheduler.SuccessfullAlerts = 0
    End Sub

    Public Function CancelAlerts()
        Return SendAlertService.CancelAlerts(Infrastructure.AlertType.Email)
    End Function

    Public Sub SendAlerts()
        If IsNothing(ConfigurationManager.AppSettings("MuiltProcessing")) = False Then
            ' Only a value equal to 1 selects the async path; any other value, like a missing key,
            ' falls back to the synchronous send.
            If ConfigurationManager.AppSettings("MuiltProcessing") = 1 Then
                SendAlertService.SendAlertsAsync()
            Else
                SendAlertService.SendAlerts()
            End If

        Else
            SendAlertService.SendAlerts()
        End If
    End Sub
End Class
