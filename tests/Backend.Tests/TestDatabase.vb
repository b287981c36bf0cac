Imports System.Configuration
Imports System.Threading
Imports BusinessLogicLayer
Imports MySqlConnector

''' <summary>
''' Points the back end at the local test database, as a front end does at its start, and puts
''' rows straight into it for what a test needs beside the business call it checks.
''' </summary>
Public Module TestDatabase
    Public ReadOnly ConnectionString As String = ConfigurationManager.ConnectionStrings("HighriseAlertWebConnectionString").ConnectionString
    Private lastGUID As Integer = (Environment.ProcessId Mod 100000) * 1000

    Sub New()
        DBConnectionBL.SetConnectionString = ConnectionString
    End Sub

    ''' <summary>A GUID (tenant) of its own for each test, so tests never see each other's rows.</summary>
    Public Function NewGUID() As Integer
        Return Interlocked.Increment(lastGUID)
    End Function

    ''' <summary>Runs sql with values bound to @p0, @p1, ...</summary>
    Public Sub Execute(ByVal sql As String, ByVal ParamArray values() As Object)
        Query(sql, values)
    End Sub

    ''' <summary>Runs the INSERT of sql (values bound as in Execute) and gives the new row's id.</summary>
    Public Function NewId(ByVal sql As String, ByVal ParamArray values() As Object) As Integer
        Return CInt(Query(sql & "; SELECT LAST_INSERT_ID()", values).Rows(0)(0))
    End Function

    ''' <summary>The values of one column of table, as text.</summary>
    Public Function Column(ByVal table As DataTable, ByVal name As String) As String()
        Return table.AsEnumerable().Select(Function(r) CStr(r(name))).ToArray()
    End Function

    ''' <summary>Reads back the rows of sql, with values bound to @p0, @p1, ...</summary>
    Public Function Query(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
        Using connection As New MySqlConnection(ConnectionString)
            connection.Open()
            Using command As New MySqlCommand(sql, connection)
                For i As Integer = 0 To values.Length - 1
                    command.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Dim table As New DataTable
                Using reader As MySqlDataReader = command.ExecuteReader()
                    table.Load(reader)
                End Using
                Return table
            End Using
        End Using
    End Function
End Module
