' Loads the projects available to one user through SP_Web_GetProjectListUserwise and returns them
' as Project id/name pairs inside a one-item List(Of Object), the same wrapped shape as the
' OutboxDL lookups.
Imports System.Data.SqlClient
Imports BusinessLogicLayer
Imports Infrastructure

Public Class Project1DL
    Public Function GetProjectList(ByVal userName As String, ByVal GUID As Integer) As List(Of Object)
        Dim dt As New DataTable
        Dim lst As New List(Of Project)
        Dim lstProject As New List(Of Object)
        Dim obj = New Project

        Dim strSPName As String = "SP_Web_GetProjectListUserwise"
        Dim dicParam As New Dictionary(Of String, Object)

        Dim Sql As New SQLHelper
        dicParam.Add("@UserNM", userName)
        dicParam.Add("@GUID", GUID)
        dt = Sql.GetMultipleResultSets(strSPName, dicParam).Tables(0)

        ' Projno and ProjNm are copied without a DBNull check; an empty first table gives an empty
        ' inner list.
        For Each row As DataRow In dt.Rows
            obj = New Project
            obj.Id = row("Projno")
            obj.Name = row("ProjNm")
            lst.Add(obj)
        Next
        lstProject.Add(lst)

        Return lstProject
    End Function
End Class
