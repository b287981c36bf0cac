''' <summary>
''' Numeric states for an alert tray: busy, success, failed, flushed or canceled.
''' </summary>
Public Enum AlertTrayStatus
    Busy = 1
    Success = 2
    Failed = 3
    Flushed = 4
    Canceled = 4
End Enum
