Imports System.Data.SqlClient

''' <summary>
''' Runs stored procedures over one connection per instance. Every call opens the connection if it
''' is closed and closes it in Finally, so one instance can serve many calls one after another.
''' </summary>
Public Class SqlHelper

#Region "Private Data Members"
    ''' <summary>
    ''' DO NOT INITIALIZE FROM THIS MEMBER - need to be initialized from main function or specific Application level Class.
    ''' </summary>
    Public Shared strConnectionString As String
    ''' <summary>
    ''' Holds the Object of the SQLConnection
    ''' </summary>
    ''' <remarks>This Object is a private member so that it can be used to maintain only single connection and can be in a committed state or uncommitted state.
    ''' </remarks>
    Private mobjSqlConn As SqlConnection

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Default constructor, which initializes the Sql Connection Object date member.
    ''' </summary>
    Public Sub New()
        ' strConnectionString must be set before any SqlHelper is created. Otherwise the
        ' connection stays Nothing and the first call throws when it reads its State.
        If Not SqlHelper.strConnectionString Is Nothing Then
            mobjSqlConn = New SqlConnection(SqlHelper.strConnectionString)
        End If
    End Sub
#End Region

#Region "Public Implementations"

    ''' <summary>
    ''' Creates and executes a command object on the established connection using the specified stored procedure and params
    ''' </summary>
    ''' <param name="strSPName"> Name of the Stored Procedure</param>
    ''' <param name="params"> Dictionary of the Parameters for the Stored Procedure, as there is only single set of parameters
    '''  possible for Stored Procedure the strongly typed parameter is used.</param>
    ''' <returns> Integer value signifying number of rows effected, -1 can be returned as a value in cases
    ''' where the Stored Procedure contains Select Statements containing single item. Incase the return value is
    ''' -1 then the results should be handled by ExecuteScalar of Command Object used in the Stored Procedure</returns>
    Public Function ExecuteStoredProcedure(ByVal strSPName As String, ByRef params As Dictionary(Of String, Object), Optional ByVal outParams As List(Of String) = Nothing) As Integer

        Try
            If mobjSqlConn.State = ConnectionState.Closed Then
                mobjSqlConn.Open()
            End If

            Dim command As SqlCommand = mobjSqlConn.CreateCommand
            ''-- set the command object so that it knows to execute a stored procedure
            command.CommandType = CommandType.StoredProcedure

            ''-- set the stored procedure name
            command.CommandText = strSPName

            ''-- Add input parameters if there area any.
            If Not params Is Nothing Then
                For Each sParams As String In params.Keys
                    ''-- add the input parameter and set its properties
                    command.Parameters.AddWithValue(sParams, params(sParams))
                Next

                ' Output names take effect only when params is given, and each must equal a key in
                ' params, because only parameters built from params can be marked. Marked
                ' parameters are InputOutput, so the dictionary value is also sent as input.
                If Not outParams Is Nothing Then
                    For Each objParam As SqlParameter In command.Parameters
                        If outParams.Contains(objParam.ParameterName) Then
                            objParam.Direction = ParameterDirection.InputOutput
                        End If
                    Next

                End If
            End If
            ''-- execute the command
            Dim nRowsAffected As Integer = command.ExecuteNonQuery()

            ' Output values are written back into the caller's dictionary under the same keys.
            ' They are read only after ExecuteNonQuery has finished.
            If Not outParams Is Nothing Then
                For Each sParam As String In outParams
                    params(sParam) = command.Parameters(sParam).Value
                Next
            End If

            Return nRowsAffected

        Finally
            ''-- No matter what, close the connection
            mobjSqlConn.Close()
        End Try
    End Function
    Public Function ExecuteStoredProcedureForEvent(ByVal strSPName As String, ByRef params As Dictionary(Of String, Object), ByVal outParams As List(Of String)) As Integer

        Try
            If mobjSqlConn.State = ConnectionState.Closed Then
                mobjSqlConn.Open()
            End If

            Dim command As SqlCommand = mobjSqlConn.CreateCommand
            ''-- set the command object so that it knows to execute a stored procedure
            command.CommandType = CommandType.StoredProcedure

            ''-- set the stored procedure name
            command.CommandText = strSPName

            ''-- Add input parameters if there area any.
            If Not params Is Nothing Then
                For Each sParams As String In params.Keys
                    ''-- add the input parameter and set its properties
                    command.Parameters.AddWithValue(sParams, params(sParams))
                Next

                If Not outParams Is Nothing Then
                    For Each objParam As SqlParameter In command.Parameters
                        If outParams.Contains(objParam.ParameterName) Then
                            objParam.Direction = ParameterDirection.InputOutput
                            ' Here every output parameter is typed as Int, whatever value was put
                            ' in the dictionary.
                            objParam.SqlDbType = SqlDbType.Int
                        End If
                    Next

                End If
            End If
            ''-- execute the command
            Dim nRowsAffected As Integer = command.ExecuteNonQuery()

            If Not outParams Is Nothing Then
                For Each sParam As String In outParams
                    params(sParam) = command.Parameters(sParam).Value
                Next
            End If

            Return nRowsAffected

        Finally
            ''-- No matter what, close the connection
            mobjSqlConn.Close()
        End Try
    End Function

    Public Function ExecuteStoredProcedure(ByVal strSPName As String, ByRef params As Dictionary(Of String, Object), ByVal outParams As List(Of String), ByVal outParamsSize As List(Of Integer)) As Integer

        Try
            If mobjSqlConn.State = ConnectionState.Closed Then
                mobjSqlConn.Open()
            End If

            Dim command As SqlCommand = mobjSqlConn.CreateCommand
            ''-- set the command object so that it knows to execute a stored procedure
            command.CommandType = CommandType.StoredProcedure

            ''-- set the stored procedure name
            command.CommandText = strSPName

            ''-- Add input parameters if there area any.
            If Not params Is Nothing Then
                For Each sParams As String In params.Keys
                    ''-- add the input parameter and set its properties
                    command.Parameters.AddWithValue(sParams, params(sParams))
                Next

                ' outParamsSize is matched to outParams by position. For example, outParams
                ' {"@Id", "@Msg"} with sizes {0, 500} gives @Msg a size of 500. Non-string outputs
                ' ignore their size entry.
                If Not outParams Is Nothing Then
                    Dim iLoop As Integer
                    For Each objParam As SqlParameter In command.Parameters
                        If outParams.Contains(objParam.ParameterName) Then
                            objParam.Direction = ParameterDirection.InputOutput
                            If objParam.DbType = DbType.String Then
                                iLoop = outParams.IndexOf(objParam.ParameterName)
                                ' AddWithValue infers the size from the input value. The explicit
                                ' size lets a string output be longer than the text sent in.
                                objParam.Size = outParamsSize.Item(iLoop)
                            End If
                        End If
                    Next

                End If
            End If
            ''-- execute the command
            Dim nRowsAffected As Integer = command.ExecuteNonQuery()

            If Not outParams Is Nothing Then
                For Each sParam As String In outParams
                    params(sParam) = command.Parameters(sParam).Value
                Next
            End If

            Return nRowsAffected

        Finally
            ''-- No matter what, close the connection
            mobjSqlConn.Close()
        End Try
    End Function

    Public Function GetMultipleResultSets(ByVal strSqlSPName As String, Optional ByRef params As Dictionary(Of String, Object) = Nothing) As DataSet

        Dim ds As DataSet
        Dim adap As SqlDataAdapter

        Try
            If mobjSqlConn.State = ConnectionState.Closed Then
                mobjSqlConn.Open()
            End If

            Dim command As SqlCommand = mobjSqlConn.CreateCommand

            ' Zero removes the command time limit, so a slow procedure blocks the caller until it
            ' ends.
            command.CommandTimeout = 0
            ''-- set the command object so that it knows to execute a stored procedure
            command.CommandType = CommandType.StoredProcedure

            ''-- set the stored procedure name
            command.CommandText = strSqlSPName

            If params IsNot Nothing Then
                For Each key As String In params.Keys
                    ''-- add the input parameter and set its properties
                    command.Parameters.AddWithValue(key, params(key))
                Next
            End If

            ds = New DataSet()

            adap = New SqlDataAdapter(command)
            ' Fill adds one table per result set, in order, and callers read Tables(0) for the
            ' first. A procedure with no result set leaves the DataSet without tables.
            adap.Fill(ds)


            Return ds

        Finally
            mobjSqlConn.Close()
        End Try

    End Function
#End Region

    ''' <summary>
    ''' intCurrentPageIndex is zero-based. Table 0 of the result is the page. Table 1 holds a single
    ''' RecordCount row with the total row count of dt, not of the page.
    ''' </summary>
    Public Function FilterDataPageWise(ByVal dt As DataTable, ByVal intCurrentPageIndex As Integer, ByVal intPageSize As Integer) As DataSet

        Dim dtCount As DataTable = New DataTable
        Dim dsPaginate As DataSet = New DataSet

        ' For example, index 2 with size 10 skips 20 rows and takes rows 21 to 30. The last page
        ' may be shorter.
        Dim query = From row In dt.AsEnumerable().Skip((intCurrentPageIndex) * (intPageSize)).Take((intPageSize)).ToArray()

        ' CopyToDataTable throws on an empty sequence, so it is called only when the page has
        ' rows. An empty page returns a copy of the whole dt instead; this happens when the index
        ' is past the end, the page size is zero or dt is empty.
        If query.Count > 0 Then

            dsPaginate.Tables.Add(query.CopyToDataTable)

            dtCount.Columns.Add("RecordCount", GetType(Integer))
            dtCount.Rows.Add(dt.Rows.Count)

            dsPaginate.Tables.Add(dtCount)

            ' Marks all rows Unchanged so later change tracking starts from this state.
            dsPaginate.AcceptChanges()

        Else

            Dim dtCopy As DataTable = New DataTable

            dtCopy = dt.Copy()

            dsPaginate.Tables.Add(dtCopy)

            dtCount.Columns.Add("RecordCount", GetType(Integer))
            dtCount.Rows.Add(dt.Rows.Count)

            dsPaginate.Tables.Add(dtCount)

            dsPaginate.AcceptChanges()

        End If


        Return dsPaginate

    End Function

End Class
