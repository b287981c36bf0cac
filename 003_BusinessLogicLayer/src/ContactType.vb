''' <summary>
''' Holds a contact type; unlike ContactCategory, its CategoryId is a String.
''' </summary>
Public Class ContactType
    Public Property ContactTypeId As Integer
    Public Property TypeName As String
    Public Property CategoryId As String
    Public Property Status As String
End Class
