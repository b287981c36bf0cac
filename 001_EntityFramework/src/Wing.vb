''' <summary>
''' Data holder for one wing: its number, name, project and building numbers, a Boolean status, and
''' its units.
''' </summary>
Public Class Wing
    Public Property Wingno As Integer
    Public Property Wing As String
    Public Property Projno As Integer
    Public Property BldgNo As Integer
    Public Property Status As Boolean
    Public Property Units As List(Of EntityFramework.Unit)
End Class
