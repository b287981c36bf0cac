''' <summary>
''' Scheduler states: Ideal at 0, the enum default, and Busy at 1.
''' </summary>
Public Enum SchedulerStatus
    Ideal = 0
    Busy = 1
End Enum
