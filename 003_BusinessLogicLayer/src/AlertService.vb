' Drives the sending of one alert across an alert tray. The tray is split into batches, and each
' batch either bulk-inserts alerts through the contact data layer for a checklist or saves one
' alert per contact from a supplied list. A failing batch is logged onto the tray and retried
' after a pause, with one exception counter shared by the whole run. Once that counter is spent,
' the tray is terminated, saved with the error, and the exception record is stored. A constructor
' overload must supply the alert, tray and data layers before SendAlert runs, while the Get
' functions pass straight through to data layers given per call.
Imports Infrastructure
Imports DataAccessLayer

Public Class AlertService

    Private ProjectDL As IProject
    Private Alert As Alert
    Private alertDL As AlertDL
    Private AlertTray As AlertTray
    Private AlertTrayDL As AlertTrayDL
    Private ContactDL As ContactDL
    Private objAlertTrayService As AlertTrayService
    Private ErrorHandler As IErrorHandler
    Private contactChecklist As Contactchecklist
    Private Contacts As List(Of Object)

    ''' <summary>
    ''' Counts retries already spent in the current send run. It is reset to 0 at the start of
    ''' SendAlert and SendAlertNew, and again by IsExceptionCounterFinished when it gives up.
    ''' </summary>
    Property Exceptioncount As Integer
    Private errorLog As ErrorLogger

    ''' <summary>
    ''' Leaves every field Nothing. The Get functions take their data layers as arguments and do not
    ''' depend on these fields.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Serves the send-to-all path: the checklist is what ContactDL's bulk inserts select contacts
    ''' by, and Contacts stays Nothing. The tray's start time is stamped here at construction, not
    ''' when SendAlert runs.
    ''' </summary>
    Sub New(ByVal objAlert As Alert, ByVal objalertRepository As AlertDL, ByVal objAlertTray As AlertTray, ByVal AlertTrayRepository As AlertTrayDL, ByVal objcontactDL As ContactDL, ByVal objErrorHandler As IErrorHandler, ByVal objcontactChecklist As Contactchecklist)
        Me.Alert = objAlert
        Me.alertDL = objalertRepository
        Me.AlertTray = objAlertTray
        Me.AlertTrayDL = AlertTrayRepository
        Me.ContactDL = objcontactDL
        Me.ErrorHandler = objErrorHandler
        Me.contactChecklist = objcontactChecklist
        Me.AlertTray.StartedOn = DateTime.Now()
    End Sub
    ''' <summary>
    ''' Serves the per-contact path: SendAlert hands this list to the tray and enumerates its first
    ''' element as the contacts, while contactChecklist stays Nothing.
    ''' </summary>
    Sub New(ByVal objAlert As Alert, ByVal objalertRepository As AlertDL, ByVal objAlertTray As AlertTray, ByVal AlertTrayRepository As AlertTrayDL, ByVal objcontactDL As ContactDL, ByVal objErrorHandler As IErrorHandler, ByVal objContacts As List(Of Object))
        Me.Alert = objAlert
        Me.alertDL = objalertRepository
        Me.AlertTray = objAlertTray
        Me.AlertTrayDL = AlertTrayRepository
        Me.ContactDL = objcontactDL
        Me.ErrorHandler = objErrorHandler
        Me.Contacts = objContacts
        Me.AlertTray.StartedOn = DateTime.Now()
    End Sub
    ''' <summary>
    ''' Allows five retries per run. While the counter is 0 to 4 it sleeps five seconds, increments
    ''' and returns False; on the sixth failure it finds 5, resets to 0 and returns True so the
    ''' caller rethrows. The counter is not reset between batches, so failures on different batches
    ''' draw from the same five.
    ''' </summary>
    Function IsExceptionCounterFinished()
        If Me.Exceptioncount < 5 Then
            Threading.Thread.Sleep(5000)
            Me.Exceptioncount = Me.Exceptioncount + 1
            Return False
        Else
            Me.Exceptioncount = 0
            Return True
        End If
    End Function
    Sub SendAlert(ByVal IsAlertToAll As Boolean, IsDatabase As Integer)
        Me.Exceptioncount = 0

        ''---------Prepare the ALERTTRAY-------------
        Try
            ' Must run before the loop, since it sets TotalBatchesInTray and BatchSize, which the
            ' loop bound and the inserts read.
            Me.AlertTray.CalculateBatchSize()

            For BatchCount As Integer = 0 To Me.AlertTray.TotalBatchesInTray - 1
                Dim AlertCount As Integer = 0
                Try
                    If IsAlertToAll = True Then


                        ' A value of 1 picks the database-specific bulk insert; any other value
                        ' uses the generic one keyed by the alert's type. Both return the number
                        ' of alerts inserted for this batch.
                        If IsDatabase = 1 Then
                            '-------------For Database------------------
                            AlertCount = ContactDL.AlertsSelectInsertForDatabase(contactChecklist, BatchCount, Me.AlertTray.BatchSize, Me.Alert)
                        Else

                            AlertCount = ContactDL.AlertSelectInsert(contactChecklist, BatchCount, Me.AlertTray.BatchSize, Me.Alert.Alert_Type, Me.Alert)
                        End If
                    Else

                        '-------------For Contacts------------------

                        Me.AlertTray.Contacts = Contacts

                        AlertCount = 0
                        ' Each contact reuses the one Alert object: PrepareAlert overwrites it and
                        ' SaveAlert's returned id is stored back on it, so DebugInfo reports
                        ' whichever contact was prepared last.
                        For Each objContact As Contact In Me.AlertTray.Contacts(0)
                            Try
                                Me.Alert.PrepareAlert(objContact)
                                Me.Alert.TrayUsed = Me.AlertTray.TrayId
                                Me.Alert.SE_id = alertDL.SaveAlert(Me.Alert)
                                AlertCount = AlertCount + 1
                            Catch ex As Exception
                                ' A failure for one contact is logged, the tray and exception are
                                ' saved, and the loop moves on to the next contact. The failed
                                ' contact is not counted in AlertCount.
                                Dim DbErrorLog As New ErrorLogger()
                                DbErrorLog.ErrorMessageDescription = "[Adding Alerts Exception MSG:" & ex.Message.ToString.Trim() & "]; " & DebugInfo() & "]; [STACK_TRACE: " & ex.StackTrace.ToString.Trim() & "]"
                                PrepareErrorLogs(DbErrorLog)
                                AlertTrayDL.InsertUpdate(Me.AlertTray)
                                AlertTrayDL.SaveTrayException(DbErrorLog)
                            End Try
                        Next
                    End If
                Catch ex As Exception

                    Dim ContactErrorLog As New ErrorLogger()
                    ContactErrorLog.ErrorMessageDescription = "[Getting Contacts Batches Exception MSG:" & ex.Message.ToString.Trim() & "]; " & DebugInfo() & "]; [STACK_TRACE: " & ex.StackTrace.ToString.Trim() & "]"
                    PrepareErrorLogs(ContactErrorLog)
                    If IsExceptionCounterFinished() = True Then
                        ' Rethrown to the outer handlers below, which terminate the tray; a
                        ' SqlException lands in the database branch.
                        Throw ex

                    Else
                        ' Stepping back one before Continue For makes the For's own increment land
                        ' on the same batch. For example, batch 3 failing becomes 2 and is then
                        ' retried as 3.
                        BatchCount = BatchCount - 1
                        Continue For
                    End If
                End Try
                ' Update the Contact Count for Tray
                AlertTrayDL.UpdatePendingAlertTray(Me.Alert.TrayUsed, AlertCount)

            Next

            ' Reached only after the loop completes every batch. The tray is released in memory
            ' first, then persisted.
            Me.AlertTray.ReleaseAlertTray()
            AlertTrayDL.InsertUpdate(Me.AlertTray)



        Catch ex As SqlClient.SqlException
            ' Like the general branch below, a database failure terminates the tray and saves it
            ' with the error.
            Dim errorLog As New ErrorLogger
            Me.AlertTray.Remark = "Process Terminated for Database Error"
            errorLog.ErrorMessageDescription = "Process Terminated for Database Error | Error:" & ex.Message.ToString.Trim() & "]; " & DebugInfo() & "]; [STACK_TRACE: " & ex.StackTrace.ToString.Trim() & "]"
            Me.AlertTray.CreateAlertTrayErrorLog(errorLog.ErrorMessageDescription)
            Me.AlertTray.TerminateAlertTray()
            AlertTrayDL.InsertUpdate(Me.AlertTray)
            AlertTrayDL.SaveTrayException(errorLog)
            Exit Sub
        Catch ex As Exception
            Dim errorLog As New ErrorLogger
            Me.AlertTray.Remark = "Process Cancelled for Unknown error,check Error Handler or Error Handler file "
            errorLog.ErrorMessageDescription = "[Alert Tray MSG:" & ex.Message.ToString.Trim() & "]; " & DebugInfo() & "]; [STACK_TRACE: " & ex.StackTrace.ToString.Trim() & "]"

            Me.AlertTray.CreateAlertTrayErrorLog(errorLog.ErrorMessageDescription)
            Me.AlertTray.TerminateAlertTray()
            AlertTrayDL.InsertUpdate(Me.AlertTray)
            AlertTrayDL.SaveTrayException(errorLog)

            Exit Sub

        Finally

        End Try


    End Sub

    ''' <summary>
    ''' Uses the same batch loop, shared retry counter and failure handling as SendAlert, working on
    ''' the tray supplied at construction. Its Try body performs no insert, so each batch reports an
    ''' AlertCount of 0 to UpdatePendingAlertTray.
    ''' </summary>
    Sub SendAlertNew(ByVal DraftId As Integer)

        Dim alertTrayBatch As AlertTray = Me.AlertTray

        Me.Exceptioncount = 0

        ''---------Prepare the ALERTTRAY-------------
        Try
            alertTrayBatch.CalculateBatchSize()

            For BatchCount As Integer = 0 To alertTrayBatch.TotalBatchesInTray - 1
                Dim AlertCount As Integer = 0
                Try

                Catch ex As Exception

                    Dim ContactErrorLog As New ErrorLogger()
                    ContactErrorLog.ErrorMessageDescription = "[Getting Contacts Batches Exception MSG:" & ex.Message.ToString.Trim() & "]; " & DebugInfo() & "]; [STACK_TRACE: " & ex.StackTrace.ToString.Trim() & "]"
                    PrepareErrorLogs(ContactErrorLog)
                    If IsExceptionCounterFinished() = True Then
                        Throw ex

                    Else
                        BatchCount = BatchCount - 1
                        Continue For
                    End If
                End Try
                ' Update the Contact Count for Tray
                AlertTrayDL.UpdatePendingAlertTray(Me.Alert.TrayUsed, AlertCount)

            Next

            alertTrayBatch.ReleaseAlertTray()
            AlertTrayDL.InsertUpdate(alertTrayBatch)



        Catch ex As SqlClient.SqlException
            Dim errorLog As New ErrorLogger
            alertTrayBatch.Remark = "Process Terminated for Database Error"
            errorLog.ErrorMessageDescription = "Process Terminated for Database Error | Error:" & ex.Message.ToString.Trim() & "]; " & DebugInfo() & "]; [STACK_TRACE: " & ex.StackTrace.ToString.Trim() & "]"
            alertTrayBatch.CreateAlertTrayErrorLog(errorLog.ErrorMessageDescription)
            alertTrayBatch.TerminateAlertTray()
            AlertTrayDL.InsertUpdate(alertTrayBatch)
            AlertTrayDL.SaveTrayException(errorLog)
            Exit Sub
        Catch ex As Exception
            Dim errorLog As New ErrorLogger
            alertTrayBatch.Remark = "Process Cancelled for Unknown error,check Error Handler or Error Handler file "
            errorLog.ErrorMessageDescription = "[Alert Tray MSG:" & ex.Message.ToString.Trim() & "]; " & DebugInfo() & "]; [STACK_TRACE: " & ex.StackTrace.ToString.Trim() & "]"

            alertTrayBatch.CreateAlertTrayErrorLog(errorLog.ErrorMessageDescription)
            alertTrayBatch.TerminateAlertTray()
            AlertTrayDL.InsertUpdate(alertTrayBatch)
            AlertTrayDL.SaveTrayException(errorLog)

            Exit Sub

        Finally

        End Try


    End Sub
    ''' <summary>
    ''' Records the failure on the tray in memory only: it appends the message, marks the current
    ''' call failed and rebuilds the tray's status. Callers persist the tray themselves with
    ''' InsertUpdate.
    ''' </summary>
    Sub PrepareErrorLogs(ByVal errorLog As ErrorLogger)
        Me.AlertTray.CreateAlertTrayErrorLog(errorLog.ErrorMessageDescription)
        Me.AlertTray.CurrentCallStatus = CallStatus.Fail
        Me.AlertTray.PrepareAlertTrayCurrentStatus()
    End Sub
    ''' <summary>
    ''' Builds the context text placed inside every error message from the tray id and the alert's
    ''' current name, mobile and email. Callers append the closing "]; " after it.
    ''' </summary>
    Function DebugInfo() As String
        Return "[DEBUG_INFO:Erro at TrayID: " & Me.AlertTray.TrayId & " Contact:" & Me.Alert.Name.Trim() & ";Mobile= " & Me.Alert.To_Mobile.Trim() & ";Email=" & Me.Alert.To_email.Trim()
    End Function
    ''' <summary>
    ''' Saves the current alert directly, without a tray or batching, and discards the id SaveAlert
    ''' returns.
    ''' </summary>
    Sub ScheduleAlert()
        alertDL.SaveAlert(Me.Alert)
    End Sub
    ''' <summary>
    ''' This and the Get functions below ignore the instance's fields and return what the passed
    ''' data layer returns.
    ''' </summary>
    Public Function GetProjects(ByVal ProjectDL As Project1DL, ByVal userName As String, GUID As Integer) As List(Of Object)
        Return ProjectDL.GetProjectList(userName, GUID)
    End Function
    Public Function GetEvents(ByVal EventDL As IEvents) As List(Of Events)
        Return EventDL.GetEventsList()
    End Function

    Public Function GetBrokers(ByVal BrokerDL As Broker1DL) As List(Of Object)
        Return BrokerDL.GetBrokerList()
    End Function

    Public Function GetSourceOfEnquieries(ByVal EnquirySourceDL As IEnquirySource) As List(Of EnquirySource)
        Return EnquirySourceDL.GetEnquierySourceList()
    End Function

    ''' <summary>
    ''' pageIndex and pageSize are passed through unchanged, so paging is decided inside ContactDL.
    ''' </summary>
    Public Function GetContactList(ByVal contactDL As ContactDL, Contactchecklist As Contactchecklist,
                           ByVal pageIndex As Integer, ByVal pageSize As Integer, ByVal contactType As Integer) As List(Of Object)

        Return contactDL.GetContactList(Contactchecklist, pageIndex, pageSize, contactType)
    End Function
    Public Function GetContactListForDatabase(ByVal contactDL As ContactDL, Contactchecklist As Contactchecklist,
                          ByVal pageIndex As Integer, ByVal pageSize As Integer, ByVal contactType As Integer, GUID As Integer) As List(Of Object)

        Return contactDL.GetContactListForDatabase(Contactchecklist, pageIndex, pageSize, contactType, GUID)
    End Function
    Public Function GetLocationList(ByVal LocationDL As ILocation) As List(Of Location)
        Return LocationDL.GetLocationList()
    End Function

End Class
