' Supplies project data two ways: as raw DataTables forwarded from ProjectDL, and as
' EntityFramework.Project objects mapped from the rows. The mapping reads the Projno, Projnm and
' Company_No columns, trims the name and gives each project an empty Buildings list. Buildings are
' fetched separately through GetBuildingList, which uses its own BuildingDL. One ProjectDL is held
' per instance, although the Shared GetProjectList creates its own.
Imports System.Data
Imports System.Data.SqlClient
Imports DataAccessLayer
Imports Infrastructure
Public Class Project
    Public Property Id() As Integer

    Public Property Name() As String

End Class

Public Class ProjectBL
    Dim objProjectDl As New DataAccessLayer.ProjectDL()
    Public Property ProjectEntity As EntityFramework.Project

    ''' <summary>
    ''' Each read calls GetProjectListNew again, so every access queries the data layer and yields a
    ''' new list.
    ''' </summary>
    Public ReadOnly Property ProjectListEntity As List(Of EntityFramework.Project)
        Get
            Return GetProjectListNew()
        End Get
    End Property

    ''' <summary>
    ''' Only the first table of the returned DataSet is read. A null in Projno or Company_No makes
    ''' CInt throw, while a Projnm of "Tower A  " is stored as "Tower A".
    ''' </summary>
    Public Function GetProjectListNew() As List(Of EntityFramework.Project)
        Dim projectEntityList As New List(Of EntityFramework.Project)
        Dim dt As New DataTable
        dt = objProjectDl.GetProjectListNew().Tables(0)
        For Each dr As DataRow In dt.Rows
            Dim objProject As New EntityFramework.Project
            objProject.ProjectNumber = CInt(dr("Projno"))
            objProject.ProjectName = dr("Projnm").ToString().Trim()
            objProject.CompanyNo = CInt(dr("Company_No"))
            ' The list is left empty here and is not filled by this class. Callers needing
            ' buildings use GetBuildingList with the project number.
            objProject.Buildings = New List(Of EntityFramework.Building)
            projectEntityList.Add(objProject)
        Next
        Return projectEntityList
    End Function
    Public Function getProjectForTreeview(ByVal intProjectNo As Integer) As System.Data.DataSet
        Return objProjectDl.getProjectForTreeview(intProjectNo)

    End Function
    ''' <summary>
    ''' Being Shared, this method cannot use the instance field, so it builds its own ProjectDL on
    ''' each call.
    ''' </summary>
    Public Shared Function GetProjectList(ByVal intGUID As Integer) As DataTable
        Dim objProjectDl As New DataAccessLayer.ProjectDL
        Return objProjectDl.GetProjectList(intGUID)
    End Function
    Public Function GetBuildingList(ByVal intProjectNumber As Integer, ByVal intGUID As Integer) As List(Of EntityFramework.Building)
        Dim objBuildingDL As New BuildingDL
        Return objBuildingDL.GetBuildingList(intProjectNumber, intGUID)
    End Function
    Public Function GetUnitInformation(ByVal ProjNo As Integer, ByVal Bldg_Id As Integer) As DataTable
        Return objProjectDl.GetUnitInformation(ProjNo, Bldg_Id)
    End Function
    ''' <summary>
    ''' Uses the same row-to-entity mapping as GetProjectListNew, but the rows arrive directly as a
    ''' DataTable filtered by username and GUID.
    ''' </summary>
    Public Function GetProjectListRolewise(ByVal username As String, ByVal GUID As Integer) As List(Of EntityFramework.Project)
        Dim projectEntityList As New List(Of EntityFramework.Project)
        Dim dt As New DataTable
        dt = objProjectDl.GetProjectListRolewise(username, GUID)
        For Each dr As DataRow In dt.Rows
            Dim objProject As New EntityFramework.Project
            objProject.ProjectNumber = CInt(dr("Projno"))
            objProject.ProjectName = dr("Projnm").ToString().Trim()
            objProject.CompanyNo = CInt(dr("Company_No"))
            objProject.Buildings = New List(Of EntityFramework.Building)
            projectEntityList.Add(objProject)
        Next
        Return projectEntityList
    End Function
    Public Function GetTypeListByProject(ByVal ProjNo As Integer) As DataTable
        Return objProjectDl.GetTypeListByProject(ProjNo)
    End Function
    Public Function GetTowerList(ByVal ProjNo As Integer) As DataTable
        Return objProjectDl.GetTowerList(ProjNo)
    End Function
    Public Function GetSMSTemplate() As DataTable
        Return objProjectDl.GetSMSTemplate()
    End Function
    Public Function GetFloorListByProject(ByVal ProjNo As Integer) As DataTable
        Return objProjectDl.GetFloorListByProject(ProjNo)
    End Function

End Class
