''' <summary>
''' Holds one scheduler run: what it was scheduled for, start and completion times, a status code
''' and total, successful and unsuccessful alert counts.
''' </summary>
Public Class Scheduler
    Public Property Id As Integer
    Public Property ScheduleFor As Integer
    Public Property StartedOn As Date
    Public Property CompletedOn As Date
    Public Property Status As Integer
    Public Property TotalAlerts As Integer
    Public Property SuccessfullAlerts As Integer
    Public Property UnSuccessfullAlerts As Integer
    Public Property SchedulerDate As Date

End Class
