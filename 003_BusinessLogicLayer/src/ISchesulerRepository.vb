' Declares scheduler storage: saving, updating status, and a paged report limited to a date range
' and a GUID.
Imports EntityFramework
Public Interface ISchesulerRepository
    Function InsertUpdate(ByVal Scheduler) As Integer
    Function GetSchedulerReport(ByVal Scheduler As Scheduler, ByVal FromDate As Date, ByVal ToDate As Date, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByVal GUID As Integer) As List(Of Object)
    Function UpdateSchedulerStatus(ByVal Scheduler As Scheduler)
End Interface
