' Stand-in for System.Data.SqlClient.SqlDataAdapter: fills through MySqlConnector's adapter from
' the local MariaDB server, one table for each result set, in order.
Imports MySqlConnector

Namespace Global.System.Data.SqlClient

    Public Class SqlDataAdapter
        Private ReadOnly command As SqlCommand

        Public Sub New(ByVal selectCommand As SqlCommand)
            command = selectCommand
        End Sub

        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Return SqlException.Translate(Function()
                                              ' SqlClient fails a left-out parameter that has no
                                              ' default; here every left-out parameter goes as
                                              ' NULL.
                                              command.AddLeftOutParameters()
                                              Return New MySqlDataAdapter(command.Inner).Fill(dataSet)
                                          End Function)
        End Function

        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Return SqlException.Translate(Function()
                                              command.AddLeftOutParameters()
                                              Return New MySqlDataAdapter(command.Inner).Fill(dataTable)
                                          End Function)
        End Function
    End Class

End Namespace
