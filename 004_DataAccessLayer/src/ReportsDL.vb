''' <summary>
''' Report lists and the data the report screens prepare and filter on.
''' </summary>
Public Class ReportsDL
    ''' <summary>
    ''' One SqlHelper per instance, shared by every method of the class.
    ''' </summary>
    Dim objSqlHelper As New SqlHelper

    ''' <summary>
    ''' Returns the first table listing reports for the group id.
    ''' </summary>
    Public Function Report_Master_Get(ByVal Group_Id As Integer) As DataTable
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Group_Id", Group_Id)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_Report_Master_Get", objParams).Tables(0)
    End Function

    ''' <summary>
    ''' OrganizationById is sent as a String, unlike the integer ids used elsewhere in this class.
    ''' </summary>
    Public Function ReportGroup_Get(ByVal Module_Id As Integer, ByVal OrganizationById As String) As DataTable
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Module_Id", Module_Id)
        objParams.Add("@OrganizationById", OrganizationById)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_ReportGroup_Get", objParams).Tables(0)
    End Function

    ''' <summary>
    ''' Nothing is returned, so the call matters only for what the procedure does in the database.
    ''' Any report read that depends on it must run after it, with the same date range, project,
    ''' company and user.
    ''' </summary>
    Public Sub PrepareDataForMediaSchedule(ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal intProjectID As Integer, ByVal strCompName As String, ByVal strUserName As String)
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@FromDate", dtFromDate)
        objParams.Add("@ToDate", dtToDate)
        objParams.Add("@Project_Id", intProjectID)
        objParams.Add("@CompName", strCompName)
        objParams.Add("@UserName", strUserName)
        objSqlHelper.ExecuteStoredProcedure("SP_Web_PrepareDataForMediaSchedule", objParams, Nothing)
    End Sub

    Public Function GetProspectGradeAndDescription(ByVal intGUID As Integer) As DataTable
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@GUID", intGUID)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetProspectGradeAndDescription", objParams).Tables(0)
    End Function

    Public Sub FillFollowupTemp(ByVal strUserName As String, ByVal strCompName As String, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal GUID As Integer)
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@UserName", strUserName)
        objParams.Add("@CompName", strCompName)
        objParams.Add("@FromDate", dtFromDate)
        objParams.Add("@ToDate", dtToDate)
        objParams.Add("@GUID", GUID)
        objSqlHelper.ExecuteStoredProcedure("SP_Web_FillFollowupTemp", objParams, Nothing)
    End Sub

    ''' <summary>
    ''' Returns every result set, so each filter list is read by table index.
    ''' </summary>
    Public Function GetReportsFilterData(ByVal intGUID As Integer) As DataSet
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@GUID", intGUID)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetReportsFilterData", objParams)
    End Function

    Public Function GetBuildingsForProject(ByVal intProjectNo As Integer, ByVal intGUID As Integer) As DataTable
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@ProjNo", intProjectNo)
        objParams.Add("@GUID", intGUID)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetBuildingsForProject", objParams).Tables(0)
    End Function
End Class
