' Logs scheduler runs and reads them back a page at a time through stored procedures, using a new
' SQLHelper for each call. InsertUpdate sends a schedule's id, type and status and returns the id
' reported in the @NewId output parameter. GetSchedulerReport expects two result sets: a total
' count first, then the rows for the requested page. It returns both in a two-item list.
Imports BusinessLogicLayer
Imports Infrastructure
Public Class SchedulerDL
    Implements ISchesulerRepository

    Dim connectionString As String
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Scheduler has no declared type here, so its Id, ScheduleFor and Status members are resolved
    ''' late-bound at run time.
    ''' </summary>
    Public Function InsertUpdate(Scheduler) As Integer Implements ISchesulerRepository.InsertUpdate
        Dim objSqlHelper As New SQLHelper()
        Dim strSPName As String = "SP_Web_InsertUpdateSchedulerLog"
        Dim dictParam As New Dictionary(Of String, Object)()
        dictParam.Add("@ScheduleId", Scheduler.Id())
        dictParam.Add("@ScheduleTypeId", Scheduler.ScheduleFor)
        dictParam.Add("@StatusId", Scheduler.Status)
        ' @NewId is seeded with 0 and also named in listOutput, so the helper treats it as an
        ' output parameter.
        dictParam.Add("@NewId", 0)
        Dim listOutput As New List(Of String)()
        listOutput.Add("@NewId")
        objSqlHelper.GetSingleResult(strSPName, dictParam, listOutput)
        ' The id is read back from dictParam after the call, so it depends on GetSingleResult
        ' storing output values in that dictionary; otherwise the seeded 0 comes back.
        Return Convert.ToInt32(dictParam("@NewId").ToString())

    End Function

    Public Function UpdateSchedulerStatus(ByVal Scheduler As Scheduler) Implements ISchesulerRepository.UpdateSchedulerStatus
    End Function

    ''' <summary>
    ''' Returns a list where item 0 is the List(Of Scheduler) for the page and item 1 is the Integer
    ''' total, so callers must index and cast in that order.
    ''' </summary>
    Public Function GetSchedulerReport(ByVal Scheduler As Scheduler, ByVal FromDate As Date, ByVal ToDate As Date, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByVal GUID As Integer) As List(Of Object) Implements ISchesulerRepository.GetSchedulerReport
        Dim ds As New DataSet()
        Dim scheduleList As New List(Of Scheduler)
        Dim lstSchedulerReport As New List(Of Object)()
        Dim strSPName As String = "SP_Web_GetSchedulerListWithPaging"
        Dim objSql As New SQLHelper()
        Dim objScheduler As New Scheduler()
        Dim Para As New Dictionary(Of String, Object)
        Dim total As Integer = 0
        Para.Add("@ScheduleTypeId", Scheduler.ScheduleFor)
        Para.Add("@FromDate", FromDate)
        Para.Add("@ToDate", ToDate)
        Para.Add("@StatusId", Scheduler.Status)
        Para.Add("@PageIndex", pageIndex)
        Para.Add("@PageSize", pageSize)
        Para.Add("@GUID", GUID)


        ds = objSql.GetMultipleResultSets(strSPName, Para, Nothing)
        ' Rows are mapped only when a second table exists; with a single table the page list stays
        ' empty.
        If ds.Tables.Count > 1 Then
            For Each dr As DataRow In ds.Tables(1).Rows
                objScheduler = New Scheduler()
                objScheduler.Id = CInt(dr("ScheduleId"))
                objScheduler.ScheduleFor = CInt(dr("ScheduleTypeId"))
                objScheduler.StartedOn = CDate(dr("StartedOn"))
                objScheduler.CompletedOn = CDate(dr("CompletedOn"))
                objScheduler.Status = CInt(dr("StatusId"))
                objScheduler.TotalAlerts = CInt(dr("TotalAlerts"))
                objScheduler.SuccessfullAlerts = CInt(dr("SuccessfullAlerts"))
                scheduleList.Add(objScheduler)
            Next
        End If
        ' Table 0 is read even when the check above fails, so the procedure must return at least
        ' one table with at least one row holding the total.
        total = Convert.ToInt32(ds.Tables(0).Rows(0)(0).ToString())
        lstSchedulerReport.Add(scheduleList)
        lstSchedulerReport.Add(total)

        Return lstSchedulerReport

    End Function
End Class
