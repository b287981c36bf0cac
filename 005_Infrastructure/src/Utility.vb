''' <summary>
''' Values the email and SMS status columns of an alert take.
''' </summary>
Public Class Utility
    Public Enum BitYesNo
        No = 0
        Yes = 1
        InternetException = 2
        RecipientNotFound = 4
        SmsInternetException = 6
    End Enum
End Class
