' Holds one user-rights row as four auto-implemented properties without logic.
Imports Microsoft.VisualBasic

Public Class Login
    Public Property RightId As Integer
    Public Property PCUSerId As String
    Public Property RightType As Integer
    Public Property Right As Integer
End Class
