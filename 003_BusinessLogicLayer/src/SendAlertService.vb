' Sends a batch of queued alerts as e-mail or SMS and records the outcome of each one. SendAlerts
' works through the list one item at a time. It reuses one e-mail or SMS agent per tray through a
' shared queue. SendAlertsAsync instead builds a fresh agent for each item and hands it to a
' Dispatcher on its own thread, tracked by DispatchPool. Both methods create temporary tables and
' save the Scheduler before loading the list. They store each alert's status in the data layer,
' then set the Scheduler to Ideal and update the batch.
Imports Infrastructure
Imports System.Net
Imports System.Net.Mail
Imports System.Threading
Imports DataAccessLayer

Public Class SendAlertService
    Dim Alert As Alert
    Dim objAlertDL As AlertDL
    Dim AlertQueue As AlertQueue
    Dim Scheduler As Scheduler
    Dim AlertTrayDL As AlertTrayDL
    Dim EmailAccountDL As EmailAcountDL
    Dim objAlertTrayService As AlertTrayService
    Dim ErrorHandler As Infrastructure.IErrorHandler
    ''' <summary>
    ''' Holds the account fetched most recently. SendAlerts sets it once per tray, and
    ''' SendAlertsAsync sets it once per e-mail item.
    ''' </summary>
    Dim objEmailAccount As Infrastructure.EmailAccount
    Dim SchedulerDL As SchedulerDL
    Dim _objMailMessage As MailMessage
    Dim _EmailAgent As Infrastructure.EmailAgent
    Dim _Exceptioncount As Integer
    Dim errorLog As Infrastructure.ErrorLogger

    Public Property objMailMessage() As MailMessage
        Get
            Return _objMailMessage
        End Get
        Set(ByVal value As MailMessage)
            _objMailMessage = value
        End Set
    End Property
    Public Property EmailAgent() As Infrastructure.EmailAgent

        Get
            Return _EmailAgent
        End Get
        Set(ByVal value As Infrastructure.EmailAgent)
            _EmailAgent = value
        End Set
    End Property

    Public Property Exceptioncount() As Integer

        Get
            Return _Exceptioncount
        End Get
        Set(ByVal value As Integer)
            _Exceptioncount = value
        End Set
    End Property

    ''' <summary>
    ''' Sets every dependency that SendAlerts and SendAlertsAsync read. It is the only constructor
    ''' that stores EmailAccountDL, which both methods call for each e-mail item.
    ''' </summary>
    Public Sub New(ByVal objalertRepository As AlertDL, ByVal objAlertQueue As AlertQueue, ByVal objEmailAccount As EmailAcountDL, ByVal objAlertTrayDL As AlertTrayDL, ByVal ObjSchedulerDL As SchedulerDL, ByVal objScheduler As Scheduler)

        Me.AlertQueue = objAlertQueue
        'Establish Service Connections for sending Alerts
        objAlertDL = objalertRepository
        EmailAccountDL = objEmailAccount
        AlertTrayDL = objAlertTrayDL
        SchedulerDL = ObjSchedulerDL
        'Save New Scheduler
        Me.Scheduler = objScheduler
    End Sub
    ''' <summary>
    ''' Does the same as the first constructor, except that it takes no e-mail account repository,
    ''' so EmailAccountDL stays Nothing on instances built here.
    ''' </summary>
    Public Sub New(ByVal objalertRepository As IAlertRepository, ByVal objAlertQueue As AlertQueue, ByVal objAlertTrayDL As IAlertTrayRepository, ByVal ObjSchedulerDL As ISchesulerRepository, ByVal objScheduler As Scheduler)

        Me.AlertQueue = objAlertQueue
        'Establish Service Connections for sending Alerts
        objAlertDL = objalertRepository
        AlertTrayDL = objAlertTrayDL
        SchedulerDL = ObjSchedulerDL
        'Save New Scheduler
        Me.Scheduler = objScheduler
    End Sub
    ''' <summary>
    ''' Sets only the alert repository and the queue, which is what CancelAlerts needs. The tray,
    ''' scheduler and account repositories used by the send methods stay unset.
    ''' </summary>
    Public Sub New(ByVal objalertRepository As IAlertRepository, ByVal objAlertQueue As AlertQueue)

        Me.AlertQueue = objAlertQueue
        'Establish Service Connections for sending Alerts
        objAlertDL = objalertRepository
    End Sub

    ''' <summary>
    ''' Passes the tray type straight to the repository and returns its count unchanged.
    ''' </summary>
    Public Function CancelAlerts(ByVal TrayType As Integer) As Integer
        Return objAlertDL.CancelAlerts(TrayType)
    End Function

    ''' <summary>
    ''' Builds an EmailAlert from one alert: a new EmailAgent on the alert's account, then the
    ''' sender, body, attachments, type, subject and HTML root path. In SendAlerts the alert passed
    ''' in is the first of its tray. The object is then reused for the tray's later items, and
    ''' CreateRecipant replaces only the recipient, copies and subject.
    ''' </summary>
    Private Function CreateNewEmailAlert(ByVal Alert As Alert) As EmailAlert
        Dim objEmailAlert As New EmailAlert()
        objEmailAlert.EmailAgent = New Infrastructure.EmailAgent(Alert.EmailAccount)
        objEmailAlert.Sender = Alert.From_email
        objEmailAlert.Message = Alert.email_msg
        objEmailAlert.DisplayName = Alert.EmailAccount.DisplayName
        objEmailAlert.AttachmentFile1 = Alert.Attach1
        objEmailAlert.AttachmentFile2 = Alert.Attach2
        objEmailAlert.EmailType = Alert.Alert_Type
        objEmailAlert.Subject = Alert.emailsubject
        objEmailAlert.HTMLRootFilePath = Alert.HtmlRootFilePath
        objEmailAlert.AddNewLineCharacter()
        ' Only EmbeddedEmail alerts fetch a tray image, looked up by TrayUsed. The fetch happens
        ' before ComposeMessage, which is the last call before the object is returned.
        If Alert.Alert_Type = AlertType.EmbeddedEmail Then
            objEmailAlert.EmbeddeImage = AlertTrayDL.GetEmbededImageForTray(Alert.TrayUsed)
        End If
        objEmailAlert.ComposeMessage()
        Return objEmailAlert
    End Function

    ''' <summary>
    ''' Points the prepared agent at this alert's recipient. For the three e-mail types it sets the
    ''' name and address, calls CreateEmailMessage, then fills To, CC, BCC and Subject on the
    ''' resulting MailMessage. For any other type only the SMS number is set. The alert is changed
    ''' in place, and neither send method reads the returned value.
    ''' </summary>
    Private Function CreateRecipant(ByRef alert As Alert)
        If alert.Alert_Type = AlertType.Email Or alert.Alert_Type = AlertType.HTMLEmail Or alert.Alert_Type = AlertType.EmbeddedEmail Then
            alert.EmailAlert.RecipientEmailID = alert.To_email
            alert.EmailAlert.RecipientName = alert.Name
            alert.EmailAlert.CreateEmailMessage()
            ' Clearing To first means the message carries only this item's address, even when the
            ' same EmailAlert was used for an earlier item.
            alert.EmailAlert.objMailMessage.To.Clear()
            alert.EmailAlert.objMailMessage.To.Add(alert.To_email.Trim())
            ' The copies the alert was saved with go out with it.
            If alert.CCEmail <> "" Then alert.EmailAlert.objMailMessage.CC.Add(alert.CCEmail)
            If alert.BCCEmail <> "" Then alert.EmailAlert.objMailMessage.Bcc.Add(alert.BCCEmail)
            ' Subject is set for each item after the message is created, so items sharing a pooled
            ' EmailAlert still get their own subject.
            alert.EmailAlert.objMailMessage.Subject = alert.emailsubject
        Else
            ' Any type outside the three e-mail types is treated as SMS, so smsAlert must already
            ' be set by the caller.
            alert.smsAlert.To_Mobile = alert.To_Mobile
        End If
        Return alert
    End Function
    ''' <summary>
    ''' Sends the batch in sequence. Items of one tray share a single agent: the tray's first item
    ''' builds it, and each item dequeues it, uses it and enqueues it back, so the queue holds one
    ''' object between items. A tray change is detected only against the previous item. A tray that
    ''' appears in two separate runs of the list therefore gets a new agent each time.
    ''' </summary>
    Public Sub SendAlerts()
        ' Starts at 0, so the first item takes the new-tray branch unless its TrayUsed is 0.
        Dim intCurrentTray As Integer = 0
        Dim Id As Integer
        Dim Path As String
        Dim result As Integer
        Dim clearEmailPool As Integer = 0
        'Create Alert Temporary Tables on Database
        objAlertDL.CreateAlertsTempTables(AlertQueue)

        'Save New Scheduler
        Me.Scheduler.Id = SchedulerDL.InsertUpdate(Me.Scheduler)
        'Load Batch Items
        Dim alertList As List(Of Object) = objAlertDL.GetAlertsList(AlertQueue)
        Path = ""
        ' With an empty list the loop is skipped, but the Scheduler is still set to Ideal and the
        ' batch is still updated below.
        If alertList.Count > 0 Then
            For Each Item As Alert In alertList
                ' Each catch below returns the agent to the pool and stores a status for the item,
                ' and the loop then moves on to the next alert.
                Try
                    'Check if Any Alert is Generated under different Alert Tray
                    'then update the AlertQueue accordingly; Implies Single and Multiple Alert Tray detection
                    If intCurrentTray <> Item.TrayUsed Then
                        intCurrentTray = Item.TrayUsed
                        ' Drops the previous tray's agent first, so that no item of this tray can
                        ' take it, even when this tray's agent cannot be made.
                        objPool.Clear()
                        If Item.Alert_Type = AlertType.Email Or Item.Alert_Type = AlertType.HTMLEmail Or Item.Alert_Type = AlertType.EmbeddedEmail Then
                            'Create EmailAgent for each AlertTray
                            Id = EmailAccountDL.GetEmailAccountID(Item.TrayUsed)
                            objEmailAccount = EmailAccountDL.GetEmailAccountDetail(Id)
                            Item.EmailAccount = objEmailAccount
                            Item.EmailAccount.Subject = Item.emailsubject
                            'HTML file path fetch for this tray if type =3; 
                            If Item.Alert_Type = AlertType.HTMLEmail Then
                                Path = AlertTrayDL.GetHtmlFilePath1(Item.TrayUsed)
                                Item.HtmlRootFilePath = Path
                            End If

                            ' Built from this first item, so its body, sender and attachments are
                            ' the ones the tray's later items reuse.
                            Item.EmailAlert = CreateNewEmailAlert(Item)
                            Item.EmailAlert.EmailAccount = Item.EmailAccount

                        Else
                            ' SMS items of a new tray get a fresh SMSAlert, which later items of
                            ' the same tray take from the pool.
                            Item.smsAlert = New SMSAlert()

                        End If
                    Else
                        'SET the AlertTracker to same AlertTray as the Pool AlertTray is same
                        'Allocate the same Emailagent from the pool
                        If Item.Alert_Type = AlertType.Email Or Item.Alert_Type = AlertType.HTMLEmail Or Item.Alert_Type = AlertType.EmbeddedEmail Then
                            'Return the Same Email Account from the Pool
                            Item.EmailAlert = objPool.Dequeue()

                        Else
                            ' Takes the object that the previous item of this tray enqueued; both
                            ' alert types share the same queue.
                            Item.smsAlert = objPool.Dequeue()

                        End If
                    End If

                    ' Runs in both branches, so a reused agent gets this item's recipient before
                    ' it is invoked.
                    CreateRecipant(Item)

                    If clearEmailPool = 4 Then
                        Item.EmailStatus = EmailStatus.Cancelled
                        Item.SmsStatus = CurrentSmsStatus.Cancelled
                    Else
                        ' An exception from InvokeAlert skips PostAlertAction and the status
                        ' update below, and the matching catch stores its own status instead.
                        Item.InvokeAlert()
                    End If


                    ' Called before UpdateAlertStatus, so any changes it makes to Item are part of
                    ' the saved status.
                    Item.PostAlertAction(objAlertDL)

                    'Update Alert Status


                    result = objAlertDL.UpdateAlertStatus(Item)

                    'Against Item Enqueue again for Utilizing it again
                    ' By the same types that took it: 2, 3 and 4 the e-mail agent, any other the SMS one.
                    If Not (Item.Alert_Type = AlertType.Email Or Item.Alert_Type = AlertType.HTMLEmail Or Item.Alert_Type = AlertType.EmbeddedEmail) Then
                        objPool.Enqueue(Item.smsAlert)
                    Else
                        objPool.Enqueue(Item.EmailAlert)

                    End If
                Catch wex As WebException
                    If Not (Item.Alert_Type = AlertType.Email Or Item.Alert_Type = AlertType.HTMLEmail Or Item.Alert_Type = AlertType.EmbeddedEmail) Then
                        objPool.Enqueue(Item.smsAlert)
                    Else
                        objPool.Enqueue(Item.EmailAlert)
                    End If
                    Dim errorLog As New Infrastructure.ErrorLogger
                    ' Joins the message, DebugInfo and stack trace. For the message "timeout" the
                    ' text starts "[Invoking Alert Web Exception MSG:timeout]; [DEBUG_INFO:Error
                    ' Contact:".
                    errorLog.ErrorMessageDescription = "[Invoking Alert Web Exception MSG:" & wex.Message.ToString().Trim() & "]; " & DebugInfo(Item) & "]; [STACK_TRACE: " & wex.StackTrace.ToString().Trim & "]"
                    AlertQueue.CreateAlertTrayErrorLog(errorLog.ErrorMessageDescription)
                    AlertTrayDL.SaveTrayException(errorLog)
                    Item.EmailStatus = EmailStatus.Pending
                    Item.SmsStatus = CurrentSmsStatus.Pending
                    Item.Remark = "Web Exception"
                    Item.SmsRemark = "Web Exception"
                    result = objAlertDL.UpdateAlertStatus(Item)
                Catch rex As SmtpFailedRecipientException
                    If Not (Item.Alert_Type = AlertType.Email Or Item.Alert_Type = AlertType.HTMLEmail Or Item.Alert_Type = AlertType.EmbeddedEmail) Then
                        objPool.Enqueue(Item.smsAlert)
                    Else
                        objPool.Enqueue(Item.EmailAlert)
                    End If
                    ' Only the e-mail fields change here; SmsStatus and SmsRemark keep the values
                    ' they had.
                    Item.EmailStatus = EmailStatus.InvalidRecipent
                    Item.Remark = "Invalid Reciepent"
                    result = objAlertDL.UpdateAlertStatus(Item)
                    Dim errorLog As New Infrastructure.ErrorLogger
                    errorLog.ErrorMessageDescription = "[Invoking Alert  Other Exception MSG:" & rex.Message.ToString().Trim() & "]; " & DebugInfo(Item) & "]; [STACK_TRACE: " & rex.StackTrace.ToString().Trim & "]"
                    AlertQueue.CreateAlertTrayErrorLog(errorLog.ErrorMessageDescription)
                Catch ef As SmtpException
                    If Not (Item.Alert_Type = AlertType.Email Or Item.Alert_Type = AlertType.HTMLEmail Or Item.Alert_Type = AlertType.EmbeddedEmail) Then
                        objPool.Enqueue(Item.smsAlert)
                    Else
                        objPool.Enqueue(Item.EmailAlert)
                    End If
                    Dim errorLog As New Infrastructure.ErrorLogger
                    errorLog.ErrorMessageDescription = "[Invoking Alert  SmtpException MSG:" & ef.Message.ToString().Trim() & "]; " & DebugInfo(Item) & "]; [STACK_TRACE: " & ef.StackTrace.ToString().Trim & "]"
                    AlertQueue.CreateAlertTrayErrorLog(errorLog.ErrorMessageDescription)
                    ' Only an SMTP error whose text contains this phrase marks the recipient
                    ' invalid. Any other SmtpException leaves the e-mail Pending.
                    If ef.Message.Contains("Syntax error in parameters or arguments") Then
                        Item.EmailStatus = EmailStatus.InvalidRecipent
                    Else
                        Item.EmailStatus = EmailStatus.Pending

                    End If
                    Item.Remark = "Smtp Exception"
                    result = objAlertDL.UpdateAlertStatus(Item)
                Catch ex As Exception
                    If Not (Item.Alert_Type = AlertType.Email Or Item.Alert_Type = AlertType.HTMLEmail Or Item.Alert_Type = AlertType.EmbeddedEmail) Then
                        objPool.Enqueue(Item.smsAlert)
                    Else
                        objPool.Enqueue(Item.EmailAlert)
                    End If
                    Dim errorLog As New Infrastructure.ErrorLogger
                    errorLog.ErrorMessageDescription = "[Invoking Alert  Other Exception MSG:" & ex.Message.ToString().Trim() & "]; " & DebugInfo(Item) & "]; [STACK_TRACE: " & ex.StackTrace.ToString().Trim & "]"
                    AlertQueue.CreateAlertTrayErrorLog(errorLog.ErrorMessageDescription)
                    Me.PrepareErrorDetails(Item)
                    result = objAlertDL.UpdateAlertStatus(Item)

                End Try

            Next
        End If
        ' Runs after the loop whatever happened to individual items. A failure here is only
        ' written to the queue's error log and is not rethrown.
        Try
            ' Writes Ideal back through InsertUpdate on the same Scheduler whose Id was set by the
            ' first InsertUpdate call.
            Me.Scheduler.Status = SchedulerStatus.Ideal
            Me.SchedulerDL.InsertUpdate(Me.Scheduler)

            objAlertDL.UpdateAlertsBatch(AlertQueue)
            ' Empties the shared pool so that no agent from this run is left for a later call on
            ' this or any other instance.
            objPool.Clear()
        Catch ex As Exception
            Dim errorLog As New Infrastructure.ErrorLogger()
            errorLog.ErrorMessageDescription = "[Invoking Batch and Alert Tray Update Exception MSG:" & ex.Message.ToString().Trim() & "]; [STACK_TRACE: " & ex.StackTrace.ToString().Trim & "]"
            AlertQueue.CreateAlertTrayErrorLog(errorLog.ErrorMessageDescription)
        End Try

    End Sub

    ''' <summary>
    ''' Sends the batch in parallel: each item is prepared here and handed to
    ''' Dispatcher.DispatchAlert on a new thread registered with DispatchPool. Before the loop,
    ''' DispatchPool's expected total is set to the list size and its processed count to 0, and a
    ''' checker thread starts running PoolProcessing. After the loop the method waits for that
    ''' thread and calls SecondaryPoolProcessing, then closes the scheduler and the batch.
    ''' </summary>
    Public Sub SendAlertsAsync()
        Dim Id As Integer
        Dim Path As String
        Dim result As Integer
        Dim clearEmailPool As Integer = 0
        'Create Alert Temporary Tables on Database
        objAlertDL.CreateAlertsTempTables(AlertQueue)

        'Save New Scheduler
        Me.Scheduler.Id = SchedulerDL.InsertUpdate(Me.Scheduler)
        'Load Batch Items
        Dim alertList As List(Of Object) = objAlertDL.GetAlertsList(AlertQueue)
        Path = ""
        ' One Dispatcher instance serves every thread started below. It receives the alert and
        ' tray repositories and the queue, but not the scheduler.
        Dim Dispatch As New Dispatcher(objAlertDL, AlertQueue, AlertTrayDL)
        If alertList.Count > 0 Then
            DispatchPool.TotalDispatchesToBeProcessed = alertList.Count
            DispatchPool.TotalDispatchesProcessed = 0

            'Create Global DispatchTrackerThread
            Dim DispatchChecker As New System.Threading.Thread(AddressOf DispatchPool.PoolProcessing)
            DispatchChecker.Start()
            For Each Item As Alert In alertList
                Try
                    ' Called on this thread before each item is prepared, while the checker thread
                    ' runs PoolProcessing.
                    DispatchPool.CheckDispatchPool()

                    ' No pool is used here. Each e-mail item gets its own account lookup and
                    ' EmailAlert, and each SMS item its own SMSAlert, so no agent object is shared
                    ' between dispatch threads.
                    If Item.Alert_Type = AlertType.Email Or Item.Alert_Type = AlertType.HTMLEmail Or Item.Alert_Type = AlertType.EmbeddedEmail Then
                        'Create EmailAgent for each AlertTray
                        Id = EmailAccountDL.GetEmailAccountID(Item.TrayUsed)
                        objEmailAccount = EmailAccountDL.GetEmailAccountDetail(Id)
                        Item.EmailAccount = objEmailAccount
                        Item.EmailAccount.Subject = Item.emailsubject
                        'HTML file path fetch for this tray if type =3; 
                        If Item.Alert_Type = AlertType.HTMLEmail Then
                            Path = AlertTrayDL.GetHtmlFilePath1(Item.TrayUsed)
                            Item.HtmlRootFilePath = Path
                        End If

                        Item.EmailAlert = CreateNewEmailAlert(Item)
                        Item.EmailAlert.EmailAccount = Item.EmailAccount

                    Else
                        Item.smsAlert = New SMSAlert()

                    End If
                    CreateRecipant(Item)

                    If clearEmailPool = 4 Then
                        Item.EmailStatus = EmailStatus.Cancelled
                        Item.SmsStatus = CurrentSmsStatus.Cancelled
                    Else
                        Dim Dispatcher As New System.Threading.Thread(AddressOf Dispatch.DispatchAlert)
                        ' Start passes Item to DispatchAlert as the thread's argument, and
                        ' AddThread then registers the started thread with DispatchPool.
                        Dispatcher.Start(Item)
                        DispatchPool.AddThread(Dispatcher)
                    End If
                Catch wex As WebException
                    ' If the exception came before Start, no dispatch thread took this item. It is
                    ' therefore counted toward TotalDispatchesProcessed here and its status saved
                    ' directly, and each catch below does the same.
                    DispatchPool.TotalDispatchesProcessed += 1
                    Dim errorLog As New Infrastructure.ErrorLogger
                    errorLog.ErrorMessageDescription = "[Invoking Alert Web Exception MSG:" & wex.Message.ToString().Trim() & "]; " & DebugInfo(Item) & "]; [STACK_TRACE: " & wex.StackTrace.ToString().Trim & "]"
                    AlertQueue.CreateAlertTrayErrorLog(errorLog.ErrorMessageDescription)
                    AlertTrayDL.SaveTrayException(errorLog)
                    Item.EmailStatus = EmailStatus.Pending
                    Item.SmsStatus = CurrentSmsStatus.Pending
                    Item.Remark = "Web Exception"
                    Item.SmsRemark = "Web Exception"
                    result = objAlertDL.UpdateAlertStatus(Item)
                Catch rex As SmtpFailedRecipientException
                    DispatchPool.TotalDispatchesProcessed += 1
                    Item.EmailStatus = EmailStatus.InvalidRecipent
                    Item.Remark = "Invalid Reciepent"
                    result = objAlertDL.UpdateAlertStatus(Item)
                    Dim errorLog As New Infrastructure.ErrorLogger
                    errorLog.ErrorMessageDescription = "[Invoking Alert  Other Exception MSG:" & rex.Message.ToString().Trim() & "]; " & DebugInfo(Item) & "]; [STACK_TRACE: " & rex.StackTrace.ToString().Trim & "]"
                    AlertQueue.CreateAlertTrayErrorLog(errorLog.ErrorMessageDescription)
                Catch ef As SmtpException
                    DispatchPool.TotalDispatchesProcessed += 1
                    Dim errorLog As New Infrastructure.ErrorLogger
                    errorLog.ErrorMessageDescription = "[Invoking Alert  SmtpException MSG:" & ef.Message.ToString().Trim() & "]; " & DebugInfo(Item) & "]; [STACK_TRACE: " & ef.StackTrace.ToString().Trim & "]"
                    AlertQueue.CreateAlertTrayErrorLog(errorLog.ErrorMessageDescription)
                    If ef.Message.Contains("Syntax error in parameters or arguments") Then
                        Item.EmailStatus = EmailStatus.InvalidRecipent
                    Else
                        Item.EmailStatus = EmailStatus.Pending

                    End If
                    Item.Remark = "Smtp Exception"
                    result = objAlertDL.UpdateAlertStatus(Item)
                Catch ex As Exception
                    DispatchPool.TotalDispatchesProcessed += 1
                    Dim errorLog As New Infrastructure.ErrorLogger
                    errorLog.ErrorMessageDescription = "[Invoking Alert  Other Exception MSG:" & ex.Message.ToString().Trim() & "]; " & DebugInfo(Item) & "]; [STACK_TRACE: " & ex.StackTrace.ToString().Trim & "]"
                    AlertQueue.CreateAlertTrayErrorLog(errorLog.ErrorMessageDescription)
                    Me.PrepareErrorDetails(Item)
                    result = objAlertDL.UpdateAlertStatus(Item)

                End Try

            Next
            ' Join blocks until PoolProcessing returns, so SecondaryPoolProcessing and the batch
            ' updates below wait for it.
            DispatchChecker.Join()
            DispatchPool.SecondaryPoolProcessing()

        End If
        Try
            Me.Scheduler.Status = SchedulerStatus.Ideal
            Me.SchedulerDL.InsertUpdate(Me.Scheduler)

            objAlertDL.UpdateAlertsBatch(AlertQueue)
            ' Clears the shared pool, as SendAlerts does at its end.
            objPool.Clear()
        Catch ex As Exception
            Dim errorLog As New Infrastructure.ErrorLogger()
            errorLog.ErrorMessageDescription = "[Invoking Batch and Alert Tray Update Exception MSG:" & ex.Message.ToString().Trim() & "]; [STACK_TRACE: " & ex.StackTrace.ToString().Trim & "]"
            AlertQueue.CreateAlertTrayErrorLog(errorLog.ErrorMessageDescription)
        End Try

    End Sub
    ''' <summary>
    ''' Marks both the e-mail and SMS status as Failed, with the remark "Internet Exception" on
    ''' each.
    ''' </summary>
    Private Sub PrepareErrorDetails(ByRef Item As Alert)
        Item.EmailStatus = EmailStatus.Failed
        Item.SmsStatus = CurrentSmsStatus.Failed
        Item.Remark = "Internet Exception"
        Item.SmsRemark = "Internet Exception"
    End Sub
    ''' <summary>
    ''' Does nothing for TrayId 0. Otherwise it updates the tray twice with the same alert type,
    ''' passing 1 and then 2 as the second argument.
    ''' </summary>
    Public Sub UpdateAlertTray(ByVal TrayId As Integer, ByVal intAlertType As Integer)
        If TrayId <> 0 Then
            AlertTrayDL.UpdateAlertTray(TrayId, 1, intAlertType)
            AlertTrayDL.UpdateAlertTray(TrayId, 2, intAlertType)
        End If
    End Sub

    Public Sub PrepareErrorLogs(ByVal errorLog As Infrastructure.ErrorLogger)
    End Sub
    ''' <summary>
    ''' Used as the initial size of the shared pool below.
    ''' </summary>
    Private Shared _intMaxPoolSize As Integer = 1

    ''' <summary>
    ''' Shared by every instance. The argument to the non-generic Queue constructor is only an
    ''' initial capacity, so a size of 1 does not limit how many objects the queue can hold.
    ''' </summary>
    Private Shared ReadOnly objPool As New Queue(_intMaxPoolSize)
    ''' <summary>
    ''' Builds the contact part of the error descriptions. The text ends without a closing bracket,
    ''' which callers supply with the "]; " they append after it.
    ''' </summary>
    Public Function DebugInfo(ByVal Alert As Alert) As String
        Return "[DEBUG_INFO:Error  Contact:" & Alert.Name.Trim() & ";Mobile= " & Alert.To_Mobile.Trim() & ";Email=" & Alert.To_email.Trim()
    End Function
End Class
