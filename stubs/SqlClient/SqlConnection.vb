' Stand-in for System.Data.SqlClient.SqlConnection: no SQL Server can be had here, so the
' connection is a MySqlConnector connection to the local MariaDB server that Database/ sets up.
Imports MySqlConnector

Namespace Global.System.Data.SqlClient

    Public Class SqlConnection
        Friend ReadOnly Inner As MySqlConnection

        Public Sub New(ByVal connectionString As String)
            Inner = New MySqlConnection(connectionString)
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return Inner.State
            End Get
        End Property

        Public Sub Open()
            SqlException.Translate(Function() As Object
                                       Inner.Open()
                                       Return Nothing
                                   End Function)
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub

        Public Function CreateCommand() As SqlCommand
            Return New SqlCommand(Me)
        End Function
    End Class

End Namespace
