''' <summary>
''' Sale states numbered 0 to 5; Normal, at 0, is the default of an unset value.
''' </summary>
Public Enum enumSaleStatus
    Normal = 0
    Completed = 1
    Cancelled = 2
    Transfered = 3
    BuyBack = 4
    Booking = 5
End Enum
