''' <summary>
''' Outcome of one call in a tray; AlertTray counts 2 as a failure.
''' </summary>
Public Enum CallStatus
    Fail = 2
End Enum
