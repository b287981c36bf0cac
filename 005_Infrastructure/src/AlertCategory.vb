Public Enum AlertCategory
    ''' <summary>
    ''' SendAtInstance is 0, so an unset AlertCategory means instant sending.
    ''' </summary>
    SendAtInstance = 0 ' For instant sending this UDF will be used
    Schedule = 1 ' for doing scheduled sending this UDF will be used  

End Enum
