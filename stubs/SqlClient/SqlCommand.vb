' Stand-in for System.Data.SqlClient.SqlCommand: runs the stored procedure or text through
' MySqlConnector on the local MariaDB server. A parameter that the procedure declares and the call
' leaves out is sent as NULL, as SQL Server does for a parameter with a default.
Imports MySqlConnector

Namespace Global.System.Data.SqlClient

    Public Class SqlCommand
        Friend ReadOnly Inner As MySqlCommand
        Public ReadOnly Property Parameters As SqlParameterCollection

        Friend Sub New(ByVal connection As SqlConnection)
            Inner = connection.Inner.CreateCommand()
            Parameters = New SqlParameterCollection(Inner.Parameters)
        End Sub

        Public Property CommandType As CommandType
            Get
                Return Inner.CommandType
            End Get
            Set(ByVal value As CommandType)
                Inner.CommandType = value
            End Set
        End Property

        Public Property CommandText As String
            Get
                Return Inner.CommandText
            End Get
            Set(ByVal value As String)
                Inner.CommandText = value
            End Set
        End Property

        Public Property CommandTimeout As Integer
            Get
                Return Inner.CommandTimeout
            End Get
            Set(ByVal value As Integer)
                Inner.CommandTimeout = value
            End Set
        End Property

        Public Function ExecuteNonQuery() As Integer
            Return SqlException.Translate(Function()
                                              AddLeftOutParameters()
                                              Return Inner.ExecuteNonQuery()
                                          End Function)
        End Function

        Public Function ExecuteReader() As IDataReader
            Return SqlException.Translate(Function()
                                              AddLeftOutParameters()
                                              Return Inner.ExecuteReader()
                                          End Function)
        End Function

        ''' <summary>
        ''' Adds as NULL every parameter the stored procedure declares and the call does not give.
        ''' A name written in brackets, as SQL Server allows ("[SP_Name]"), is called without them.
        ''' </summary>
        Friend Sub AddLeftOutParameters()
            If Inner.CommandType <> CommandType.StoredProcedure Then Return
            Inner.CommandText = Inner.CommandText.Trim("["c, "]"c)
            ' MySqlConnector reads the declared parameters once per procedure and keeps them.
            Dim probe As New MySqlCommand(Inner.CommandText, Inner.Connection) With {.CommandType = CommandType.StoredProcedure}
            MySqlCommandBuilder.DeriveParameters(probe)
            Dim declared As IEnumerable(Of String) = probe.Parameters.Cast(Of MySqlParameter)().Select(Function(p) p.ParameterName)
            For Each name As String In declared
                If Not Inner.Parameters.Contains(name) Then Inner.Parameters.AddWithValue(name, DBNull.Value)
            Next
        End Sub
    End Class

End Namespace
