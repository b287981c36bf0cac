' Reads project-related lookups by running stored procedures through SqlHelper. Methods typed as
' DataTable hand back only the first result set, while getProjectForTreeview and GetProjectListNew
' return the full DataSet so the caller can reach every table. Some methods use the instance's
' objSqlHelper and others create a local SqlHelper per call; no other state is kept.
Imports Infrastructure
Public Class ProjectDL
    Dim objSqlHelper As New SqlHelper
    Public Function GetProjectList(ByVal intGUID As Integer) As DataTable
        Dim dtProjectList As DataTable
        Dim dicGuid As New Dictionary(Of String, Object)
        dicGuid.Add("@GUID", intGUID)
        ' Calls the project-list procedure with @GUID and keeps only the first table, whereas
        ' GetProjectListNew calls it with no parameters and keeps every table.
        dtProjectList = objSqlHelper.GetMultipleResultSets("Sp_Web_GetProjectList", dicGuid).Tables(0)
        Return dtProjectList
    End Function
    Public Function getProjectForTreeview(ByVal intProjectNo As Integer) As DataSet
        Dim dicParam As New Dictionary(Of String, Object)
        dicParam.Add("@projno", intProjectNo)
        Return objSqlHelper.GetMultipleResultSets("SP_TreeviewProjects", dicParam)
    End Function
    Public Function GetProjectListNew() As DataSet
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetProjectList")
    End Function
    Public Function GetSMSTemplate() As DataTable
        Dim objHelper As New SqlHelper
        Dim strQuery As String = "Sp_Web_GetSMSTemplate"
        Return objHelper.GetMultipleResultSets(strQuery).Tables(0)
    End Function
    Public Function GetFloorListByProject(ByVal ProjNo As Integer) As DataTable
        Dim objHelper As New SqlHelper
        Dim strQuery = "SP_Web_Get_FloorList"
        Dim dic As New Dictionary(Of String, Object)
        dic.Add("@Projno", ProjNo)

        Return objHelper.GetMultipleResultSets(strQuery, dic).Tables(0)
    End Function
    Public Function GetTowerList(ByVal ProjNo As Integer) As DataTable
        Dim objHelper As New SqlHelper
        Dim strQuery = "SP_Web_GetTowerList"
        Dim dic As New Dictionary(Of String, Object)
        dic.Add("@ProjNo", ProjNo)

        Return objHelper.GetMultipleResultSets(strQuery, dic).Tables(0)
    End Function
    Public Function GetProjectListRolewise(ByVal strUserName As String, ByVal GUID As Integer) As DataTable
        Dim objHelper As New SqlHelper
        Dim strFindProjectrolewise As String = "SP_Web_GetProjectListforSales"
        Dim dic As New Dictionary(Of String, Object)
        dic.Add("@RoleId", strUserName)
        dic.Add("@GUID", GUID)
        Return objHelper.GetMultipleResultSets(strFindProjectrolewise, dic).Tables(0)
    End Function
    Public Function GetTypeListByProject(ByVal ProjNo As Integer) As DataTable
        Dim objHelper As New SqlHelper
        Dim strQuery = "SP_Web_Get_UnitTypeList"
        Dim dic As New Dictionary(Of String, Object)
        dic.Add("@Projno", ProjNo)

        Return objHelper.GetMultipleResultSets(strQuery, dic).Tables(0)
    End Function
    ''' <summary>
    ''' Filters by both project number and Bldg_Id, and returns only the first table of the result.
    ''' </summary>
    Public Function GetUnitInformation(ByVal ProjNo As Integer, ByVal Bldg_Id As Integer) As DataTable
        Dim dic As New Dictionary(Of String, Object)
        dic.Add("@ProjNo", ProjNo)
        dic.Add("@Bldg_Id", Bldg_Id)
        Dim dsUnitInfo As DataSet = objSqlHelper.GetMultipleResultSets("SP_Web_GetUnitInformation", dic)
        Return dsUnitInfo.Tables(0)
    End Function
End Class
