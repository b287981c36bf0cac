''' <summary>
''' Email delivery states, where Pending at 0 is the enum's default value.
''' </summary>
Public Enum EmailStatus
    Pending = 0
    Success = 1
    Failed = 2
    Cancelled = 3
    InvalidRecipent = 4
End Enum
