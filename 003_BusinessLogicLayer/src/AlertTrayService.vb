''' <summary>
''' Holds no fields, so instances carry no state between calls.
''' </summary>
Public Class AlertTrayService

    Public Sub New()
    End Sub

    Function CheckTrayAvailability() As Boolean

    End Function

End Class
