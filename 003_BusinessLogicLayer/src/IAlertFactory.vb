''' <summary>
''' Empty class with no members; it declares nothing beyond its name.
''' </summary>
Public Class IAlertFactory

End Class
