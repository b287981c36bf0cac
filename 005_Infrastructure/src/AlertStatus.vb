''' <summary>
''' Two alert outcome codes, Successfull at 1 and Unsuccessfull at 2, with no zero member.
''' </summary>
Public Enum AlertStatus
    Successfull = 1
    Unsuccessfull = 2

End Enum
