' Wraps TaskDL for task lookups. The single-task and per-project queries pass its results straight
' through. The first-level and child queries turn each DataTable row into a Task and extend the
' name of type-4 tasks with volume and unit. One TaskDL is created per instance and shared by
' every method.
Imports EntityFramework
Imports DataAccessLayer
Imports System.Collections.Generic
Imports System.Data
Imports System
Public Class TaskBL
    Dim mobjTaskDL As TaskDL

    Public Sub New()
        mobjTaskDL = New TaskDL
    End Sub

    ''' <summary>
    ''' This function will return the task details as per the Task Number.
    ''' </summary>
    ''' <remarks>Created on 10-08-2009</remarks>
    Public Function GetTaskDetails(ByVal intTaskNumber As Integer) As EntityFramework.Task

        Return mobjTaskDL.GetTaskDetails(intTaskNumber)

    End Function

    ''' <summary>
    ''' This function will give the list of tasks that are attached to the project irrespective of the level.
    ''' </summary>
    ''' <remarks>Created on 10-08-2009.</remarks>
    Public Function GetTasksForProject(ByVal intProjectNumber As Integer) As System.Collections.Generic.List(Of EntityFramework.Task)

        Return mobjTaskDL.GetTasksForProject(intProjectNumber)

    End Function

    Public Function GetFirstLevelTasks(ByVal intProjectNo As Integer) As List(Of EntityFramework.Task)
        Dim lstTasks As New List(Of EntityFramework.Task)
        Dim dtblTasks As DataTable = mobjTaskDL.GetFirstLevelTasks(intProjectNo)

        ' A Nothing or empty table yields an empty list, never Nothing.
        If Not dtblTasks Is Nothing Then
            If dtblTasks.Rows.Count > 0 Then
                For Each dr As DataRow In dtblTasks.Rows
                    Dim mobjTask As New EntityFramework.Task
                    ' Convert.ToInt32 throws on DBNull, so taskno, Task_Type and parent must be
                    ' non-null in each row.
                    mobjTask.TaskNo = Convert.ToInt32(dr("taskno"))
                    mobjTask.Tasknm = dr("tasknm").ToString.Trim()
                    mobjTask.Task_Type = Convert.ToInt32(dr("Task_Type"))
                    If mobjTask.Task_Type = 4 Then
                        ' The '0.####' format keeps up to four decimals and drops trailing zeros.
                        ' For example, 'Plaster', 12.50 and 'sqm' give 'Plaster - 12.5 sqm', and
                        ' 3.14159 shows as 3.1416.
                        mobjTask.Tasknm = mobjTask.Tasknm & " - " & String.Format("{0:0.####}", dr("TASK_VolOfWork")) & " " & dr("UnitOfWork").ToString.Trim()
                    End If
                    ' Parent comes from the row here, unlike GetChildTasks, which uses its
                    ' argument.
                    mobjTask.Parent = Convert.ToInt32(dr("parent"))
                    lstTasks.Add(mobjTask)
                Next
            End If
        End If

        Return lstTasks
    End Function

    Public Function GetChildTasks(ByVal intProjectNo As Integer, ByVal intParentTaskNo As Integer) As List(Of EntityFramework.Task)
        Dim lstTasks As New List(Of EntityFramework.Task)
        Dim dtblTasks As DataTable = mobjTaskDL.GetChildTasks(intProjectNo, intParentTaskNo)

        If Not dtblTasks Is Nothing Then
            If dtblTasks.Rows.Count > 0 Then
                For Each dr As DataRow In dtblTasks.Rows
                    Dim mobjTask As New EntityFramework.Task
                    mobjTask.TaskNo = Convert.ToInt32(dr("taskno"))
                    mobjTask.Tasknm = dr("tasknm").ToString.Trim()
                    ' This uses the same mapping as GetFirstLevelTasks, and Task_Type 4 names are
                    ' built the same way.
                    mobjTask.Task_Type = Convert.ToInt32(dr("Task_Type"))
                    If mobjTask.Task_Type = 4 Then
                        mobjTask.Tasknm = mobjTask.Tasknm & " - " & String.Format("{0:0.####}", dr("TASK_VolOfWork")) & " " & dr("UnitOfWork").ToString.Trim()
                    End If
                    ' Every child gets the requested parent number, so the row needs no parent
                    ' column.
                    mobjTask.Parent = intParentTaskNo
                    lstTasks.Add(mobjTask)
                Next
            End If
        End If

        Return lstTasks
    End Function
End Class
