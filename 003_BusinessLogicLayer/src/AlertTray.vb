Imports EntityFramework
Imports DataAccessLayer
Imports Infrastructure
Imports System.Data.SqlClient
Imports System.IO
''' <summary>
''' One tray is a batch of queued calls or e-mails. TrayStatus is 1 while open, 2 when released, 3
''' when terminated, and 4 when discarded or flushed after a server restart.
''' </summary>
Public Class AlertTray

    Dim IAlertTray As IAlertTrayRepository
#Region " Constructor "
    Sub New()
        StartedOn = Date.Now
        ScheduledOn = Date.Now
        ' 01/01/1900 marks a tray that is not yet completed. Day and month are both 01, so the
        ' culture's date order gives the same date.
        CompletedOn = CDate("01/01/1900")
        TrayStatus = AlertTrayStatus.Busy
        SuccessInNos = 0
        FailureInNos = 0
        Remark = "In Progress"
        ' Priority is a String, so this stores "0".
        Priority = 0
        CurrentCallStatus = 0
        Me.ErrorLogTextFilePath = ErrorLogTextFilePath
        ' Runs last so that BatchSize and TrayUpdateBatchSize are set on every new tray.
        MinimumBatchSizeRule()
    End Sub
#End Region

    Public Property TrayId() As Integer

    Public Property TrayStatus() As Integer

    Public Property SuccessInNos() As Integer

    Public Property Pending() As Integer

    Public Property FailureInNos() As Integer

    Public Property ProcessedBy() As String

    Public Property ScheduledOn() As Date

    Public Property StartedOn() As Date

    Public Property CompletedOn() As Date

    Public Property Remark() As String = ""

    Public Property CurrentCallStatus() As Integer

    Public Property TrayFor() As Integer

    Public Property TotalRecordsForTray() As Integer

    Public Property TotalBatchesInTray() As Integer

    Public Property BatchSize() As Integer

    Public Property Category() As Integer

    Public Property Type() As Integer

    Public Property ErrorLogTextFilePath() As String

    Public Property Contacts() As List(Of Object)

    Public Property TrayUpdateBatchSize() As Integer

    Public Property AllowedAlerts() As Integer

    Public Property EmailAccountID() As Integer

    Public Property HTMLFilePath() As String

    Public Property EmbeddedImage() As EmbeddeImage

    Public Property Priority() As String
  
#Region "Batch Size Rules"

    ''' <summary>
    ''' BatchSize never falls below 150. A setting of 100 gives 150, and a setting of 500 gives 500.
    ''' TrayUpdateBatchSize is always 150.
    ''' </summary>
    Public Sub MinimumBatchSizeRule()
        Me.TrayUpdateBatchSize = 150
        'Check Batchsize is defined in the settings and its value is greater 150 then only use
        If Infrastructure.Batch.BatchSize >= 150 Then
            Me.BatchSize = Infrastructure.Batch.BatchSize
        Else
            'Else batchsize should be equal to 150
            BatchSize = 150
        End If
    End Sub

#End Region

#Region "Alert Tray Functions"

    Public Function CheckTrayAvailability(ByVal AlertTrayDL As AlertTrayDL) As Boolean
        Return AlertTrayDL.CheckAlertTrayAvailability()
    End Function

    ''' <summary>
    ''' TrayId must come back from InsertUpdate before the embedded image is saved, because the
    ''' image is tied to it. For Type 4, EmbeddedImage must be set beforehand or this throws
    ''' NullReferenceException.
    ''' </summary>
    Public Sub BookAlertTray(ByVal AlertTrayDL As AlertTrayDL)
        'Insert Or Update Tray Information in tblAlertTray 
        Me.TrayId = AlertTrayDL.InsertUpdate(Me)
        'If tray type is Email then only check for embedded image
        If Type = AlertType.EmbeddedEmail Then
            EmbeddedImage.TrayID = TrayId
            EmbeddedImage.EmbeddeImageID = AlertTrayDL.AddEmbededImageToTray(EmbeddedImage)
        End If
    End Sub

    Public Sub PrepareAlertTrayCurrentStatus()
        ' Pending drops for every call. A status other than 1 or 2 counts as neither success nor
        ' failure.
        Me.Pending -= 1
        Select Case CurrentCallStatus
            Case 1
                'if the call is answered and saved with some disposition 
                Me.SuccessInNos += 1
            Case CallStatus.Fail
                'If the call is Failed i.e. cannot dial call was Busy or No answered
                Me.FailureInNos += 1
        End Select
    End Sub

    ''' <summary>
    ''' For TrayFor 0, 1000 records with BatchSize 150 gives 1000/150 = 6.67, rounded up to 7
    ''' batches. BatchSize is at least 150, so there is no division by zero. Other TrayFor values
    ''' leave TotalBatchesInTray unchanged.
    ''' </summary>
    Public Sub CalculateBatchSize()
        Select Case Me.TrayFor
            Case 0
                'UI lead batcjsize different than all others
                Me.TotalBatchesInTray = System.Math.Ceiling(Me.TotalRecordsForTray / Me.BatchSize)
            Case 1
                ' Any nonzero record count gives exactly one batch, and no records none.
                Me.TotalBatchesInTray = System.Math.Ceiling(Me.TotalRecordsForTray / System.Math.Max(Me.TotalRecordsForTray, 1))
        End Select

    End Sub

    Public Sub FlushTrayForServerRestart()
        'This function will be called in case if Server is restarted 

        'CompleteOn is date on which tray is finished up
        Me.TrayStatus = AlertTrayStatus.Flushed
        ' Shares status 4 with TrayDiscarded, so only Remark tells the two apart.
        Me.Remark = "Server Restarted"
        Me.CompletedOn = Date.Now

    End Sub

    Public Sub TrayDiscarded()
        'CompleteOn is date on which tray is finished up
        Me.TrayStatus = AlertTrayStatus.Canceled
        Me.Remark = "Process Canceled"
        Me.CompletedOn = Date.Now

    End Sub

    Public Sub ReleaseAlertTray()
        'Tray has been excuted ie. status= 2
        'Remak the process is excuted successfully
        'CompleteOn is date on which tray is finished up
        Me.TrayStatus = AlertTrayStatus.Success
        Me.Remark = "Processed Successfully"
        Me.CompletedOn = Date.Now

    End Sub

    Public Sub TerminateAlertTray()
        'Tray has been excuted and canceled ie. Status = 3
        'CompleteOn is date on which tray is finished up
        Me.TrayStatus = AlertTrayStatus.Failed
        ' Remark is left as it was.
        Me.CompletedOn = Date.Now
    End Sub

    Public Sub UpdateAlertTrayReport()
    End Sub

    Public Sub CreateAlertTrayErrorLog(ByVal Message As String)
        ' One file per month and year, named with the current culture's month name. The path is
        ' joined as is, so ErrorLogTextFilePath must end with a directory separator.
        Dim RepositoryPath As String = Me.ErrorLogTextFilePath & "TrayErrorLog" & MonthName(Date.Now.Month).Trim() & Year(Date.Today) & ".txt"
        If Not File.Exists(RepositoryPath) Then
            Dim sw As StreamWriter = File.CreateText(RepositoryPath)
            sw.WriteLine(Message)
            sw.Flush()
            sw.Close()
        Else
            Dim sw As StreamWriter = File.AppendText(RepositoryPath)
            ' Only appended entries get the blank line and the "Logged At" header. The first
            ' message in a new file has neither.
            sw.WriteLine("                                                                                         ")
            sw.WriteLine("Logged At:" & Now & "********************************************************************")
            sw.WriteLine(Message)
            sw.Flush()
            sw.Close()
        End If
    End Sub

    Public Function IsCancelTrayRequested() As Boolean
    End Function

    Public Function CancelAlertTray(ByVal AlertTrayDL As AlertTrayDL) As Integer
        ' TrayId must already be set, as BookAlertTray does.
        Return AlertTrayDL.DiscardAlertTray(Me.TrayId)
    End Function

#End Region

End Class
