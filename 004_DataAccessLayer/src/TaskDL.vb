' Reads task rows through stored procedures and either maps them to EntityFramework.Task objects
' or returns the raw DataTable. Each query builds a parameter dictionary and passes it to the one
' SqlHelper held by the instance. It then reads the first table of the returned DataSet. SqlHelper
' opens its connection when closed and closes it in its Finally block, so the methods can be
' called in any order.
Imports System.Data.SqlClient

Public Class TaskDL

    ''' <summary>
    ''' Created once in the constructor and reused by every method. It only has a connection if
    ''' SqlHelper.strConnectionString was assigned before this class is constructed; otherwise each
    ''' query fails on a null connection.
    ''' </summary>
    Private mobjSqlHelper As SqlHelper

    Public Sub New()
        mobjSqlHelper = New SqlHelper()
    End Sub

    ''' <summary>
    ''' Maps only the first row of the first result set, and returns Nothing when that table has no
    ''' rows, so callers must check for Nothing.
    ''' </summary>
    Public Function GetTaskDetails(ByVal intTaskNumber As Integer) As EntityFramework.Task
        Dim params As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        Dim dsTasks As DataSet
        Dim dtTasks As DataTable

        params.Add("@TaskNo", intTaskNumber)
        dsTasks = mobjSqlHelper.GetMultipleResultSets("SP_Web_HighriseSales_GetTaskDetails", params)
        If dsTasks IsNot Nothing Then
            dtTasks = dsTasks.Tables(0)
            If dtTasks.Rows.Count > 0 Then
                Dim objTask As EntityFramework.Task
                objTask = CreateTask(dtTasks.Rows(0))
                Return objTask
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Builds one Task per row in row order. The list is created before any check, so an empty
    ''' result gives an empty list rather than Nothing.
    ''' </summary>
    Public Function GetTasksForProject(ByVal intProjectNumber As Integer) As List(Of EntityFramework.Task)
        Dim params As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        Dim dsTasks As DataSet
        Dim dtTasks As DataTable
        Dim objDrTask As DataRow
        Dim lstTask As List(Of EntityFramework.Task)


        params.Add("@ProjectNO", intProjectNumber)
        dsTasks = mobjSqlHelper.GetMultipleResultSets("SP_Web_HighriseSales_GetTasksForProject", params)
        lstTask = New List(Of EntityFramework.Task)
        If dsTasks IsNot Nothing Then
            dtTasks = dsTasks.Tables(0)

            For Each objDrTask In dtTasks.Rows
                lstTask.Add(CreateTask(objDrTask))
            Next
        End If
        Return lstTask
    End Function

    ''' <summary>
    ''' Each column goes through CLng, CStr, CInt or CDate. A DBNull in any of these eight columns,
    ''' such as an unset ActualStartDate, therefore throws InvalidCastException instead of leaving
    ''' the property unset.
    ''' </summary>
    Private Function CreateTask(ByVal objDrTaskDetails As DataRow) As EntityFramework.Task
        Dim objTask As EntityFramework.Task


        objTask = New EntityFramework.Task()
        objTask.TaskNo = CLng(objDrTaskDetails("TaskNO"))
        objTask.tasknm = CStr(objDrTaskDetails("TaskNM"))
        objTask.is_started = CStr(objDrTaskDetails("is_Started"))
        objTask.is_Completed = CInt(objDrTaskDetails("is_Completed"))
        objTask.Start_Date = CDate(objDrTaskDetails("StartDate"))
        objTask.finish_date = CDate(objDrTaskDetails("FinishDate"))
        objTask.actualstart_date = CDate(objDrTaskDetails("ActualStartDate"))
        objTask.Completion_date = CDate(objDrTaskDetails("CompletionDate"))
        Return objTask
    End Function

    ''' <summary>
    ''' Returns the first result set unmapped; if the procedure yields no result set at all,
    ''' Tables(0) throws.
    ''' </summary>
    Public Function GetFirstLevelTasks(ByVal intProjectNo As Integer) As DataTable

        Dim params As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        Dim dsTasks As DataSet
        Dim dtTasks As DataTable

        params.Add("@projectNo", intProjectNo)
        dsTasks = mobjSqlHelper.GetMultipleResultSets("SP_GetFirstLevelTasks", params)
        dtTasks = dsTasks.Tables(0)
        Return dtTasks

    End Function

    Public Function GetChildTasks(ByVal intProjectNo As Integer, ByVal intParentTaskNo As Integer) As DataTable

        Dim params As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        Dim dsTasks As DataSet
        Dim dtTasks As DataTable

        params.Add("@projectNo", intProjectNo)
        params.Add("@parentTaskNo", intParentTaskNo)

        dsTasks = mobjSqlHelper.GetMultipleResultSets("SP_GetChildTasks", params)
        dtTasks = dsTasks.Tables(0)
        Return dtTasks

    End Function

End Class
