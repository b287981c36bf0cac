''' <summary>
''' Pairs a category's integer ID with its name; no logic.
''' </summary>
Public Class ContactCategory
    Public Property CategoryId As Integer
    Public Property CategoryName As String
End Class
