''' <summary>
''' Plain holder that pairs an integer Id with a Name.
''' </summary>
Public Class Events
    Public Property Id As Integer
    Public Property Name As String
End Class
