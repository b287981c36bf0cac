' Runs SQL Server stored procedures, and one raw text query, over the single connection that each
' SQLHelper instance holds. Every method follows the same path: open the connection if it is
' closed, build a command, add each dictionary entry as a parameter by its key, mark the names
' listed in outParams as input-output, execute, copy those parameters' values back into the same
' dictionary, and close the connection in Finally. Results come back as an affected-row count, a
' DataSet, a DataTable or the first cell. Calls on one instance must not overlap, because each one
' opens and closes the same SqlConnection.
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Configuration.ConfigurationManager


Public Class SQLHelper

    ''' <summary>
    ''' The one connection that every method opens and closes; it stays Nothing when the constructor
    ''' gets Nothing, and any method then throws on reading its State.
    ''' </summary>
    Private mobjSQLConn As SqlConnection

    ''' <summary>
    ''' Read once, when the class is first used; a missing entry makes the lookup return Nothing, so
    ''' reading ConnectionString throws and type initialisation fails. Because the field is public
    ''' and shared, changing it affects every instance created afterwards with New().
    ''' </summary>
    Public Shared strConnectionString As String = ConnectionStrings("HighriseAlertWebConnectionString").ConnectionString

    ''' <summary>
    ''' Every instance built this way points at the database named by the shared string.
    ''' </summary>
    Public Sub New()
        If strConnectionString IsNot Nothing Then
            mobjSQLConn = New SqlConnection(strConnectionString)
        End If
    End Sub

    ''' <summary>
    ''' The parameter shadows the shared field, so only the string passed here is used.
    ''' </summary>
    Public Sub New(ByVal strConnectionString As String)

        If strConnectionString IsNot Nothing Then
            mobjSQLConn = New SqlConnection(strConnectionString)
        End If

    End Sub

    ''' <summary>
    ''' Returns ExecuteNonQuery's count of affected rows, which is -1 when the procedure sets
    ''' NOCOUNT ON; output values are written into params in place.
    ''' </summary>
    Public Function ExecuteStoredProcedure(ByVal strSPName As String, ByRef params As Dictionary(Of String, Object), Optional ByVal outParams As List(Of String) = Nothing) As Integer
        Try
            If mobjSQLConn.State = ConnectionState.Closed Then mobjSQLConn.Open()
            Dim command As SqlCommand = mobjSQLConn.CreateCommand
            command.CommandType = CommandType.StoredProcedure
            command.CommandText = strSPName
            ' Zero means no time limit, so the caller blocks until the procedure finishes.
            command.CommandTimeout = 0

            'populate command params 
            If params IsNot Nothing Then
                ' Keys become parameter names unchanged, and AddWithValue infers each SQL type
                ' from the value's .NET type; a Nothing value counts as not supplied, so SQL NULL
                ' needs DBNull.Value.
                For Each str As String In params.Keys
                    command.Parameters.AddWithValue(str, params(str))
                Next

                'set direction of ouput params
                If outParams IsNot Nothing Then
                    Dim param As SqlParameter
                    For Each param In command.Parameters
                        ' Matching is by exact string; a name in outParams with no dictionary key
                        ' is never added here, and reading it back after execution then throws.
                        If outParams.Contains(param.ParameterName) Then
                            ' InputOutput rather than Output, so the dictionary value also goes in
                            ' as the starting value.
                            param.Direction = ParameterDirection.InputOutput
                        End If

                    Next
                End If
            End If
            ' Output values can only be read once execution has completed, so the read-back comes
            ' after this call.
            Dim value As Integer = command.ExecuteNonQuery

            'put output paramters back into object
            If outParams IsNot Nothing Then
                Dim param As String
                For Each param In outParams
                    ' The loop runs over outParams, not over the dictionary's keys, so the
                    ' dictionary can be written to while it runs.
                    params(param) = command.Parameters(param).Value
                Next
            End If

            Return value
        Finally
            ' Runs after success and after an exception alike, so the connection is closed after
            ' every call, even when the procedure fails.
            mobjSQLConn.Close()
        End Try

    End Function

    ''' <summary>
    ''' Same steps as the first ExecuteStoredProcedure; only the command timeout differs.
    ''' </summary>
    Public Function ExecuteXMLStoredProcedure(ByVal strSPName As String, ByRef params As Dictionary(Of String, Object), Optional ByVal outParams As List(Of String) = Nothing) As Integer
        Try
            If mobjSQLConn.State = ConnectionState.Closed Then mobjSQLConn.Open()
            Dim command As SqlCommand = mobjSQLConn.CreateCommand
            command.CommandType = CommandType.StoredProcedure
            command.CommandText = strSPName
            ' A call that runs past 60 seconds throws a SqlException, and Finally still closes the
            ' connection.
            command.CommandTimeout = 60


            'populate command params 
            If params IsNot Nothing Then
                For Each str As String In params.Keys
                    command.Parameters.AddWithValue(str, params(str))
                Next

                'set direction of ouput params
                If outParams IsNot Nothing Then
                    Dim param As SqlParameter
                    For Each param In command.Parameters
                        If outParams.Contains(param.ParameterName) Then
                            param.Direction = ParameterDirection.InputOutput
                        End If

                    Next
                End If
            End If
            Dim value As Integer = command.ExecuteNonQuery

            'put output paramters back into object
            If outParams IsNot Nothing Then
                Dim param As String
                For Each param In outParams
                    params(param) = command.Parameters(param).Value
                Next
            End If

            Return value
        Finally
            mobjSQLConn.Close()
        End Try

    End Function
    ''' <summary>
    ''' outParamsSize is indexed in parallel with outParams, so entry i sizes output name i; no
    ''' timeout is set, so the SqlCommand default of 30 seconds applies.
    ''' </summary>
    Public Function ExecuteStoredProcedure(ByVal strSPName As String, ByRef params As Dictionary(Of String, Object), ByVal outParams As List(Of String), ByVal outParamsSize As List(Of Integer)) As Integer
        Try
            If mobjSQLConn.State = ConnectionState.Closed Then mobjSQLConn.Open()
            Dim command As SqlCommand = mobjSQLConn.CreateCommand
            command.CommandType = CommandType.StoredProcedure
            command.CommandText = strSPName

            'populate command params 
            If params IsNot Nothing Then
                For Each str As String In params.Keys
                    command.Parameters.AddWithValue(str, params(str))
                Next

                'set direction of ouput params
                If outParams IsNot Nothing Then
                    Dim param As SqlParameter
                    For Each param In command.Parameters
                        If outParams.Contains(param.ParameterName) Then
                            param.Direction = ParameterDirection.InputOutput

                            'to avoid explicite casting to string from .net typed parameters
                            If (param.DbType = DbType.String) Then
                                Dim paramindex As Integer = outParams.IndexOf(param.ParameterName)
                                ' Needs an entry at this index: if outParamsSize is shorter than
                                ' outParams, or is Nothing, this line throws once a string output
                                ' is reached.
                                param.Size = outParamsSize.Item(paramindex)

                            End If
                        End If

                    Next
                End If
            End If
            Dim value As Integer = command.ExecuteNonQuery

            'put output paramters back into object
            If outParams IsNot Nothing Then
                Dim param As String
                For Each param In outParams
                    params(param) = command.Parameters(param).Value
                Next
            End If

            Return value
        Finally
            mobjSQLConn.Close()
        End Try

    End Function


    ''' <summary>
    ''' Same as the overload above, except that a missing size entry is skipped instead of throwing.
    ''' </summary>
    Public Function ExecuteXMLStoredProcedure(ByVal strSPName As String, ByRef params As Dictionary(Of String, Object), ByVal outParams As List(Of String), ByVal outParamsSize As List(Of Integer)) As Integer
        Dim value As Integer
        Try
            If mobjSQLConn.State = ConnectionState.Closed Then mobjSQLConn.Open()
            Dim command As SqlCommand = mobjSQLConn.CreateCommand
            command.CommandType = CommandType.StoredProcedure
            command.CommandText = strSPName

            'populate command params 
            If params IsNot Nothing Then
                For Each str As String In params.Keys
                    command.Parameters.AddWithValue(str, params(str))
                Next

                'set direction of ouput params
                If outParams IsNot Nothing Then
                    Dim param As SqlParameter
                    For Each param In command.Parameters
                        If outParams.Contains(param.ParameterName) Then
                            param.Direction = ParameterDirection.InputOutput

                            'to avoid explicite casting to string from .net typed parameters
                            If (param.DbType = DbType.String) Then
                                Dim paramindex As Integer = outParams.IndexOf(param.ParameterName)
                                ' For example, with three output names and two sizes, the third
                                ' string output keeps the size taken from its input value; a
                                ' Nothing outParamsSize still throws here.
                                If paramindex >= 0 AndAlso paramindex < outParamsSize.Count Then
                                    param.Size = outParamsSize.Item(paramindex)
                                End If

                            End If
                        End If

                    Next
                End If
            End If
            ' Like the overload above: the rows affected, and the output values once the call has ended.
            value = command.ExecuteNonQuery

            'put output paramters back into object
            If outParams IsNot Nothing Then
                Dim param As String
                For Each param In outParams
                    params(param) = command.Parameters(param).Value
                Next
            End If

            Return value
        Finally
            mobjSQLConn.Close()
        End Try

    End Function
    ''' <summary>
    ''' Used to return all result sets from SP
    ''' </summary>
    Public Function GetMultipleResultSets(ByVal strSQlSPName As String, Optional ByRef params As Dictionary(Of String, Object) = Nothing, Optional ByVal outParams As List(Of String) = Nothing) As DataSet
        ' params is optional, but passing outParams without it throws at the read-back, because no
        ' parameters were ever added.
        Try
            If mobjSQLConn.State = ConnectionState.Closed Then mobjSQLConn.Open()
            Dim command As SqlCommand = mobjSQLConn.CreateCommand
            command.CommandType = CommandType.StoredProcedure
            command.CommandText = strSQlSPName
            command.CommandTimeout = 300
            'populate command params 
            If params IsNot Nothing Then
                For Each str As String In params.Keys
                    command.Parameters.AddWithValue(str, params(str))
                Next

                'set direction of ouput params
                If outParams IsNot Nothing Then
                    Dim param As SqlParameter
                    For Each param In command.Parameters
                        If outParams.Contains(param.ParameterName) Then
                            param.Direction = ParameterDirection.InputOutput
                        End If

                    Next
                End If
            End If

            Dim resultDS As New DataSet
            Dim sqlDA As New SqlDataAdapter(command)
            ' Fill adds one DataTable per result set, named Table, Table1 and so on, in the order
            ' the procedure returns them; a procedure with no result set leaves the DataSet with
            ' no tables.
            sqlDA.Fill(resultDS)

            'put output paramters back into object
            If outParams IsNot Nothing Then
                Dim param As String
                For Each param In outParams
                    ' Output values are read only after Fill has consumed and closed the reader,
                    ' which is when SQL Server makes them available.
                    params(param) = command.Parameters(param).Value
                Next
            End If

            Return resultDS
        Finally
            mobjSQLConn.Close()
        End Try

    End Function


    ''' <summary>
    ''' Used to return a single table from SP
    ''' </summary>
    Public Function GetSingleTableResultSet(ByVal strSPName As String, ByRef params As Dictionary(Of String, Object), Optional ByVal outParams As List(Of String) = Nothing) As DataTable
        Try
            If mobjSQLConn.State = ConnectionState.Closed Then mobjSQLConn.Open()
            Dim command As SqlCommand = mobjSQLConn.CreateCommand
            command.CommandType = CommandType.StoredProcedure
            command.CommandText = strSPName
            command.CommandTimeout = 300
            'populate command params 
            If params IsNot Nothing Then
                For Each str As String In params.Keys
                    command.Parameters.AddWithValue(str, params(str))
                Next

                'set direction of ouput params
                If outParams IsNot Nothing Then
                    Dim param As SqlParameter
                    For Each param In command.Parameters
                        If outParams.Contains(param.ParameterName) Then
                            param.Direction = ParameterDirection.InputOutput
                        End If

                    Next
                End If
            End If

            Dim resultDT As New DataTable
            Dim sqlDA As New SqlDataAdapter(command)
            ' Fill loads only the first result set into the table; any later sets are discarded.
            sqlDA.Fill(resultDT)

            'put output paramters back into object
            If outParams IsNot Nothing Then
                Dim param As String
                For Each param In outParams
                    params(param) = command.Parameters(param).Value
                Next
            End If

            Return resultDT
        Finally
            mobjSQLConn.Close()
        End Try

    End Function

    ''' <summary>
    ''' Used to return a single value from SP
    ''' </summary>
    Public Function GetSingleResult(ByVal strSPName As String, ByRef params As Dictionary(Of String, Object), Optional ByVal outParams As List(Of String) = Nothing) As Object
        ' No timeout is set, so the 30-second default applies.
        Try
            If mobjSQLConn.State = ConnectionState.Closed Then mobjSQLConn.Open()
            Dim command As SqlCommand = mobjSQLConn.CreateCommand
            command.CommandType = CommandType.StoredProcedure
            command.CommandText = strSPName

            'populate command params 
            If params IsNot Nothing Then
                For Each str As String In params.Keys
                    command.Parameters.AddWithValue(str, params(str))
                Next

                'set direction of ouput params
                If outParams IsNot Nothing Then
                    Dim param As SqlParameter
                    For Each param In command.Parameters
                        If outParams.Contains(param.ParameterName) Then
                            param.Direction = ParameterDirection.InputOutput
                        End If

                    Next
                End If
            End If

            Dim data As New DataTable
            Dim dataAdapter As New SqlDataAdapter(command)
            ' The whole first result set is loaded into a table, even though only one cell is
            ' returned.
            dataAdapter.Fill(data)

            Dim value As Object
            ' Yields the first column of the first row; an empty result gives Nothing, while a SQL
            ' NULL in that cell gives DBNull.Value, so callers must check for both.
            If data IsNot Nothing And data.Rows.Count > 0 Then
                value = data.Rows(0)(0)
            Else
                value = Nothing
            End If

            'put output paramters back into object
            If outParams IsNot Nothing Then
                Dim param As String
                For Each param In outParams
                    params(param) = command.Parameters(param).Value
                Next
            End If

            Return value
        Finally
            mobjSQLConn.Close()
        End Try

    End Function

    ''' <summary>
    ''' Sends strSqlQuery as raw text with no parameters, so it must be a complete statement; the
    ''' default 30-second timeout applies.
    ''' </summary>
    Public Function GetQueryResults(ByVal strSqlQuery As String) As DataTable
        Try
            If mobjSQLConn.State = ConnectionState.Closed Then mobjSQLConn.Open()
            Dim command As SqlCommand = mobjSQLConn.CreateCommand
            command.CommandType = CommandType.Text
            command.CommandText = strSqlQuery
            Dim resultTable As New DataTable
            ' Load reads every row and closes the reader; OverwriteChanges leaves the loaded rows
            ' in the Unchanged state.
            resultTable.Load(command.ExecuteReader, LoadOption.OverwriteChanges)
            Return resultTable
        Catch ex As Exception
            ' Throw ex rethrows the same exception, but its stack trace restarts at this line.
            Throw ex
        Finally
            mobjSQLConn.Close()
        End Try
    End Function
End Class
