''' <summary>
''' The codes are not contiguous, so casting 2, 4, 5, 7 or 8 gives an unnamed value.
''' </summary>
Public Enum CurrentSmsStatus
    Pending = 0 'Result from Sms Gateway
    Success = 1 ' Result from Sms Gateway
    Failed = 6 'Invalid Network
    DNCReject = 3 'Reject by DNC
    UnknowNetworkError = 9 'Not know network error
    Cancelled = 99 'Alert is flushed by user

End Enum
