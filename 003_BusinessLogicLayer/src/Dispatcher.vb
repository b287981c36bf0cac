' Sends alerts and watches the threads that send them. Dispatcher.DispatchAlert sends one alert,
' runs its post-send action and saves its status. It turns each kind of failure into status and
' remark values and writes a tray log line. DispatchPool keeps shared thread queues: a caller
' waits in CheckDispatchPool while 20 threads are queued, then adds one with AddThread.
' PoolProcessing drains the queue until the processed count reaches the expected total. Threads
' still running after about ten seconds move to the secondary queue, where SecondaryPoolProcessing
' gives each about twenty more seconds before aborting it.
Imports Infrastructure
Imports DataAccessLayer
Imports System.Collections
Imports System.Collections.Generic
Imports System.Threading
Imports System.Net
Imports System.Net.Mail
''' <summary>
''' Bundles a DispatchAlertDelegate, the IAsyncResult from starting it, and a count of times asked,
''' all as plain settable properties.
''' </summary>
Public Class DispatchAgent
    ''' <summary>
    ''' Matches the signature of Dispatcher.DispatchAlert, so that method can be bound to it.
    ''' </summary>
    Public Delegate Sub DispatchAlertDelegate(ByVal Alert As BusinessLogicLayer.Alert)

    Public Property ad As DispatchAlertDelegate

    Public Property ar As IAsyncResult

    Public Property NoOfTimeAsked() As Int32

End Class

Public Class Dispatcher


    Private alertDL As IAlertRepository

    Private AlertQueue As AlertQueue
    Private AlertTrayDL As IAlertTrayRepository
    ''' <summary>
    ''' DispatchAlert saves alert status through _alertDL and writes tray log lines through
    ''' _AlertQueue; _AlertTrayDL is used only in the WebException case.
    ''' </summary>
    Public Sub New(ByVal _alertDL As IAlertRepository, ByVal _AlertQueue As AlertQueue, ByVal _AlertTrayDL As IAlertTrayRepository)
        alertDL = _alertDL
        Me.AlertQueue = _AlertQueue
        AlertTrayDL = _AlertTrayDL

    End Sub
    ''' <summary>
    ''' Order is send, post-send action, status save. If InvokeAlert throws, PostAlertAction is
    ''' skipped and only the catch's save runs. PoolProcessing counts the thread once it has ended,
    ''' whether it failed or not.
    ''' </summary>
    Public Sub DispatchAlert(ByVal Alert As BusinessLogicLayer.Alert)
        Dim updateStatus As Integer
        Try

            Alert.InvokeAlert()
            Alert.PostAlertAction(alertDL)
            updateStatus = alertDL.UpdateAlertStatus(Alert)
        Catch ex1 As WebException
            Dim objErrorLogger = New Infrastructure.ErrorLogger()
            objErrorLogger.ErrorMessageDescription = "[Invoking Alert Web Exception MSG:" + ex1.Message.ToString().Trim() & "]; " & DebugInfo(Alert) & "]; [STACK_TRACE: " + ex1.StackTrace.ToString().Trim() + "]"
            Me.AlertQueue.CreateAlertTrayErrorLog(objErrorLogger.ErrorMessageDescription)
            AlertTrayDL.SaveTrayException(objErrorLogger)
            Alert.EmailStatus = Utility.BitYesNo.No
            Alert.SmsStatus = Utility.BitYesNo.No
            Alert.Remark = "Web Exception"
            Alert.SmsRemark = "Web Exception"
            updateStatus = alertDL.UpdateAlertStatus(Alert)
        Catch ex2 As SmtpFailedRecipientException
            Alert.EmailStatus = Utility.BitYesNo.RecipientNotFound
            Alert.Remark = "Invalid Reciepent"
            ' Here the status is saved before the log line is written, and SmsStatus is left as it
            ' was.
            updateStatus = alertDL.UpdateAlertStatus(Alert)
            Dim objErrorLogger = New Infrastructure.ErrorLogger()
            objErrorLogger.ErrorMessageDescription = "[Invoking Alert  Other Exception MSG:" + ex2.Message.ToString().Trim() & "]; " & DebugInfo(Alert) & "]; [STACK_TRACE: " + ex2.StackTrace.ToString().Trim() + "]"
            Me.AlertQueue.CreateAlertTrayErrorLog(objErrorLogger.ErrorMessageDescription)
        Catch ex5 As SmtpException
            Dim objErrorLogger = New Infrastructure.ErrorLogger()
            objErrorLogger.ErrorMessageDescription = "[Invoking Alert  SmtpException MSG:" + ex5.Message.ToString().Trim() & "]; " & DebugInfo(Alert) & "]; [STACK_TRACE: " + ex5.StackTrace.ToString().Trim() + "]"
            Me.AlertQueue.CreateAlertTrayErrorLog(objErrorLogger.ErrorMessageDescription)
            ' The server's message text decides the outcome: this phrase counts as a bad
            ' recipient, and any other SMTP failure is recorded as No.
            If ex5.Message.Contains("Syntax error in parameters or arguments") Then
                Alert.EmailStatus = Utility.BitYesNo.RecipientNotFound
            Else
                Alert.EmailStatus = Utility.BitYesNo.No
            End If
            Alert.Remark = "Smtp Exception"
            updateStatus = alertDL.UpdateAlertStatus(Alert)
        Catch ex As Exception
            Dim objErrorLogger = New Infrastructure.ErrorLogger()
            objErrorLogger.ErrorMessageDescription = "[Invoking Alert  Other Exception MSG:" + ex.Message.ToString().Trim() & "]; " & DebugInfo(Alert) & "]; [STACK_TRACE: " + ex.StackTrace.ToString().Trim() + "]"
            Me.AlertQueue.CreateAlertTrayErrorLog(objErrorLogger.ErrorMessageDescription)

            ' Any other failure is recorded as a connectivity problem for both email and SMS.
            PrepareErrorDetails(Alert)
            updateStatus = alertDL.UpdateAlertStatus(Alert)
        End Try
    End Sub
    Private Sub PrepareErrorDetails(ByRef Item As BusinessLogicLayer.Alert)
        Item.EmailStatus = Utility.BitYesNo.InternetException
        Item.SmsStatus = Utility.BitYesNo.SmsInternetException
        Item.Remark = "Internet Exception"
        Item.SmsRemark = "Internet Exception"
    End Sub

    ''' <summary>
    ''' Name, To_Mobile and To_email must not be Nothing because each is trimmed. Since this runs
    ''' inside the catch blocks, a throw here escapes before the status is saved.
    ''' </summary>
    Public Function DebugInfo(ByVal Alert As BusinessLogicLayer.Alert) As String
        Return "[DEBUG_INFO:Error  Contact:" & Alert.Name.Trim() & ";Mobile= " & Alert.To_Mobile.Trim() & ";Email=" & Alert.To_email.Trim()
    End Function

End Class

Public Class DispatchPool
    Public Shared ReadOnly DispatchPoolQueue As Queue(Of Thread) = New Queue(Of Thread)()
    Public Shared ReadOnly SecondaryDispatchPoolQueue As Queue(Of Thread) = New Queue(Of Thread)()
    Private Shared DispatchAgents As List(Of DispatchAgent) = New List(Of DispatchAgent)()
    ''' <summary>
    ''' Read only by CheckDispatchPool as the queue cap.
    ''' </summary>
    Public Shared ReadOnly Property PoolSize() As Integer
        Get
            Return 20
        End Get
    End Property
    ''' <summary>
    ''' Declared As Object, so the comparison and +1 in PoolProcessing are late-bound. Both values
    ''' must hold numbers, and the expected total must be set before PoolProcessing starts.
    ''' </summary>
    Public Shared Property TotalDispatchesToBeProcessed As Object
    Public Shared Property TotalDispatchesProcessed As Object

    Public Shared Sub AddThread(ByVal DispatchAgentThread As Thread)
        DispatchPool.DispatchPoolQueue.Enqueue(DispatchAgentThread)
    End Sub
    Public Shared Sub SecondaryPoolProcessing()
        ' Works on the head thread only: it checks it every 2 seconds, up to 10 checks (about 20
        ' s), and dequeues it once it has ended.
        While (DispatchPool.SecondaryDispatchPoolQueue.Count > 0)
            Dim ThreadItem As Thread = DispatchPool.SecondaryDispatchPoolQueue.Peek()
            Dim i As Integer = 0
            While i <> 10
                If ThreadItem.IsAlive = False Then
                    DispatchPool.SecondaryDispatchPoolQueue.Dequeue()
                    Exit While
                End If
                System.Threading.Thread.Sleep(2000)
                i = i + 1
            End While
            ' i reaches 10 only when no check found the thread ended. The aborted thread is not
            ' dequeued here, so the outer loop peeks it again and removes it once IsAlive turns
            ' false.
            If i = 10 Then
                ThreadItem.Abort()
            End If
        End While
    End Sub


    Public Shared Sub PoolProcessing()
        ' Ends only when the processed count equals the expected total. For example, with the
        ' total set to 3, three dequeues raise the count from 0 to 3 and the loop exits. While the
        ' queue is empty, it keeps polling with no pause.
        While DispatchPool.TotalDispatchesProcessed <> DispatchPool.TotalDispatchesToBeProcessed
            If DispatchPool.DispatchPoolQueue.Count <> 0 Then
                ' Blocks for up to about 10 seconds while the head thread runs. The True it
                ' returns is ignored, and the same head is peeked again below.
                CheckAgentStatus(DispatchPool.DispatchPoolQueue.Peek())
                Dim ThreadItem As Thread = DispatchPool.DispatchPoolQueue.Peek()
                If ThreadItem.IsAlive = False Then
                    DispatchPool.TotalDispatchesProcessed = DispatchPool.TotalDispatchesProcessed + 1
                    DispatchPool.DispatchPoolQueue.Dequeue()
                Else
                    ' A thread still running is also counted as processed and is handed to the
                    ' secondary queue instead of being waited on further.
                    DispatchPool.TotalDispatchesProcessed = DispatchPool.TotalDispatchesProcessed + 1
                    DispatchPool.SecondaryDispatchPoolQueue.Enqueue(DispatchPool.DispatchPoolQueue.Dequeue())
                End If

            End If
        End While

    End Sub

    Public Shared Sub ClearSecondaryDispatchPool()
        While SecondaryDispatchPoolQueue.Count > 0
            SecondaryDispatchPoolQueue.Dequeue()
        End While
        ' Threads removed here are not stopped; only their queue entries are dropped.
        SecondaryDispatchPoolQueue.Clear()
    End Sub
    Public Shared Sub ClearDispatchPool()
        While DispatchPoolQueue.Count > 0
            DispatchPoolQueue.Dequeue()
        End While
        DispatchPoolQueue.Clear()
    End Sub

    ''' <summary>
    ''' Called before AddThread; it polls every 500 ms while the queue holds exactly PoolSize
    ''' threads.
    ''' </summary>
    Public Shared Sub CheckDispatchPool()

        While DispatchPool.DispatchPoolQueue.Count = DispatchPool.PoolSize
            Thread.Sleep(500)
        End While
    End Sub
    ''' <summary>
    ''' Polls once a second: i counts from 0 to 10 across ten sleeps, so the wait ends after about
    ''' 10 seconds even if the thread is still alive. The result is always True.
    ''' </summary>
    Private Shared Function CheckAgentStatus(ByVal DispatchAgentThread As Thread) As Boolean
        Dim i As Integer = 0
        While DispatchAgentThread.IsAlive
            If i < 10 Then

                i = i + 1
            Else
                Exit While
            End If

            Thread.Sleep(1000)
        End While
        Return True
    End Function
End Class
