Public Enum ScheduleType
    ''' <summary>
    ''' No member is 0, so an unset ScheduleType matches neither.
    ''' </summary>
    SMS = 1 ' for all texting messengers
    Email = 2 ' for all kind of emails 
End Enum
