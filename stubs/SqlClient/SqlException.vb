' Stand-in for System.Data.SqlClient.SqlException: carries the message of the error that the local
' MariaDB server (through MySqlConnector) reported.
Imports System.Data.Common
Imports MySqlConnector

Namespace Global.System.Data.SqlClient

    Public NotInheritable Class SqlException
        Inherits DbException

        Private Sub New(ByVal inner As MySqlException)
            MyBase.New(inner.Message, inner)
        End Sub

        Friend Shared Function Translate(Of T)(ByVal action As Func(Of T)) As T
            Try
                Return action()
            Catch ex As MySqlException
                Throw New SqlException(ex)
            End Try
        End Function
    End Class

End Namespace
