''' <summary>
''' The alerts of one type waiting to be sent; its error log is the one AlertTray writes.
''' </summary>
Public Class AlertQueue
    Inherits AlertTray

    Public Property AlertType As Integer
End Class
