''' <summary>
''' Unit sale states with gapped values 2, 3, 6, 7 and 8; an unset value (0) matches no member.
''' </summary>
Public Enum enumUnitSaleStatus
    TempBooked = 2
    AgrrNotDoneSaleNotLock = 3
    AgrrDoneSaleNotLock = 6
    AgrrDoneSaleLock = 7
    AgrrNotDoneSaleLock = 8
End Enum
