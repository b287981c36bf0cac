' Forwards scheduler report queries and insert or update calls to a SchedulerDL that the
' constructor takes in. The constructor must run first, because both methods use that stored
' instance.
Imports DataAccessLayer
Public Class SchedulerService
    Dim SchedulerDL As SchedulerDL
    Sub New(ByVal objSchedulerDL As SchedulerDL)
        SchedulerDL = objSchedulerDL
    End Sub

    ''' <summary>
    ''' Takes the scheduler filter as Object and forwards the date range and paging unchanged.
    ''' </summary>
    Function GetSchedulerReport(ByVal Scheduler As Object, ByVal FromDate As Date, ByVal ToDate As Date, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByVal GUID As Integer) As List(Of Object)
        GetSchedulerReport = SchedulerDL.GetSchedulerReport(Scheduler, FromDate, ToDate, pageIndex, pageSize, GUID)
    End Function
    Function InsertUpdate(ByVal Scheduler As Object) As Integer
        InsertUpdate = SchedulerDL.InsertUpdate(Scheduler)
    End Function
End Class
