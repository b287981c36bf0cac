' A write-only shared setter stores the connection string in SqlHelper's shared field, and the
' private constructor stops instances from being made.
Imports DataAccessLayer
Public Class DBConnectionBL

    Public Shared WriteOnly Property SetConnectionString() As String
        Set(ByVal Value As String)
            SqlHelper.strConnectionString = Value
        End Set
    End Property
    Private Sub New()
    End Sub

End Class
