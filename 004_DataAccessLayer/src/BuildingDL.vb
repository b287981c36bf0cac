' Loads and saves building records, turning rows from the project-wise building procedure into
' Building entities with wings and units attached. GetBuildingEntity fetches every building of a
' project and scans for one id, then asks WingDL and SaleUnitDefinationDL for that building's
' children. GetBuildingList repeats this lookup for each building in the project. The remaining
' methods pass ids, names and paging values straight to stored procedures through the shared
' helper field; insert/update returns the building id from an output parameter.
Imports System.Data.SqlClient
Imports Entities = EntityFramework

Public Class BuildingDL

    ''' <summary>
    ''' The helper and both child data objects are created once per BuildingDL and reused by every
    ''' method that does not declare a local of the same name.
    ''' </summary>
    Private objSqlHelper As New SqlHelper
    Private objWingDL As New WingDL
    Private objUnitDL As New SaleUnitDefinationDL

    Public Function GetBuildingEntity(ByVal intProjectNumber As Integer, ByVal intBuildingID As Integer, ByVal intGUID As Integer) As Entities.Building

        Dim dtBuilding As New DataTable
        Dim objBuildingEntity As New Entities.Building
        Dim dictParam As New Dictionary(Of String, Object)

        dictParam.Add("@Projno", intProjectNumber)
        dictParam.Add("@GUID", intGUID)

        Dim strSPNAme As String = "SP_Web_GetBuildingListProjectwise"
        dtBuilding = objSqlHelper.GetMultipleResultSets(strSPNAme, dictParam).Tables(0)

        ' Linear scan over all buildings of the project: the first row whose Bldg_Id equals the
        ' requested id is used. If none match, the loop ends and Nothing is returned.
        For Each drBuild As DataRow In dtBuilding.Rows
            If CType(drBuild("Bldg_Id"), Integer) = intBuildingID Then

                objBuildingEntity.BldgId = CType(drBuild("Bldg_Id"), Integer)
                objBuildingEntity.Bldg = CType(drBuild("Bldg"), String)
                objBuildingEntity.Projno = CType(drBuild("ProjNo"), Integer)
                ' Nullable numeric columns fall back to 0, so a NULL Land_Area becomes 0D. Bldg
                ' and ProjNo are cast directly, so a NULL in either throws InvalidCastException.
                objBuildingEntity.LandArea = CDec(IIf(IsDBNull(drBuild("Land_Area")), 0, drBuild("Land_Area")))

                objBuildingEntity.BuiltUpArea = CDec(IIf(IsDBNull(drBuild("Builtup_Area")), 0, drBuild("Builtup_Area")))
                objBuildingEntity.GovtRate = CDbl(IIf(IsDBNull(drBuild("Govt_Rate")), 0, drBuild("Govt_Rate")))
                objBuildingEntity.BuildingType = CInt(IIf(IsDBNull(drBuild("Building_Type")), 0, drBuild("Building_Type")))

                ' Children are loaded by building id alone, with no project number or GUID.
                objBuildingEntity.Wings = objWingDL.GetWingList(objBuildingEntity.BldgId)
                objBuildingEntity.Units = objUnitDL.GetBuildingUnitList(objBuildingEntity.BldgId)
                Return objBuildingEntity
            End If
        Next

        Return Nothing

    End Function

    Public Function GetBuildingList(ByVal intProjectNumber As Integer, ByVal intGUID As Integer) As List(Of Entities.Building)

        Dim ListOfBuilding As New List(Of Entities.Building)

        ' This local hides the helper field of the same name within the method.
        Dim objSqlHelper As New SqlHelper
        Dim dictParam As New Dictionary(Of String, Object)

        dictParam.Add("@Projno", intProjectNumber)
        dictParam.Add("@GUID", intGUID)

        Dim strSPNAme As String = "SP_Web_GetBuildingListProjectwise"
        Dim dsBuilding As DataSet = objSqlHelper.GetMultipleResultSets(strSPNAme, dictParam)

        For Each Row As DataRow In dsBuilding.Tables(0).Rows

            Dim objBuildingEntity As Entities.Building
            ' Each iteration runs the project listing procedure again inside GetBuildingEntity.
            ' For a project with 3 buildings, the procedure runs 4 times in total.
            objBuildingEntity = GetBuildingEntity(intProjectNumber, CType(Row("Bldg_Id"), Integer), intGUID)

            ' GetBuildingEntity has already filled Wings and Units; these lines replace them with
            ' the results of a second call to each child loader.
            objBuildingEntity.Wings = objWingDL.GetWingList(objBuildingEntity.BldgId)
            objBuildingEntity.Units = objUnitDL.GetBuildingUnitList(objBuildingEntity.BldgId)

            ListOfBuilding.Add(objBuildingEntity)
        Next
        Return ListOfBuilding

    End Function

    Public Function InsertUpdateBuilding(ByVal Building As Entities.Building) As Integer

        Dim dictmaster As New Dictionary(Of String, Object)

        dictmaster.Add("@Id", Building.BldgId)
        dictmaster.Add("@Name", Building.Bldg)
        dictmaster.Add("@Projno", Building.Projno)
        dictmaster.Add("@Land_Area", Building.LandArea)
        dictmaster.Add("@BuiltUp_Area", Building.BuiltUpArea)
        dictmaster.Add("@Govt_Rate", Building.GovtRate)
        dictmaster.Add("@Building_Type", Building.BuildingType)
        ' @BuildingId is seeded with 0 and registered as the output parameter, separate from the
        ' input @Id.
        dictmaster.Add("@BuildingId", 0)
        Dim lstOutParams As New List(Of String)
        lstOutParams.Add("@BuildingId")
        objSqlHelper.ExecuteStoredProcedure("Sp_Building_InsertUpdateWeb", dictmaster, lstOutParams)
        ' Read back from the dictionary after execution; if the helper writes nothing, the seeded
        ' 0 is returned.
        Return CType(dictmaster("@BuildingId"), Integer)

    End Function

    Public Function DeleteBuilding(ByVal intBldgID As Integer) As Integer

        Dim dic As New Dictionary(Of String, Object)
        dic.Add("@build_no", intBldgID)
        Dim strSP As String = "Sp_Building_Delete"

        ' Returns the helper's integer result; no GUID is sent.
        Return objSqlHelper.ExecuteStoredProcedure(strSP, dic, Nothing)

    End Function

    Public Function IsBuildingUsed(ByVal intBuildingId As Integer) As DataTable
        Dim dic As New Dictionary(Of String, Object)
        dic.Add("@BuildNo", intBuildingId)
        Dim strSP As String = "Sp_IsBuildingUsed"
        ' Only the first result table is returned.
        Return objSqlHelper.GetMultipleResultSets(strSP, dic).Tables(0)
    End Function

    Public Function IsBuildingPresent(ByVal strBuildingName As String, ByVal intProjNo As Integer, ByVal intBuildingNo As Integer) As DataTable
        Dim dic As New Dictionary(Of String, Object)
        dic.Add("@BuildName", strBuildingName)
        dic.Add("@ProjectNo", intProjNo)
        dic.Add("@Buildno", intBuildingNo)

        Dim strSP As String = "Sp_IsBuildingPresent"
        Return objSqlHelper.GetMultipleResultSets(strSP, dic).Tables(0)
    End Function

    Public Function LoadBuildingType() As DataTable

        Dim strSP As String = "SP_GetBuildingType"
        Dim ds As DataSet
        ' Nothing is passed in place of a parameter dictionary.
        ds = objSqlHelper.GetMultipleResultSets(strSP, Nothing)
        Return ds.Tables(0)
    End Function
    ' Load Building Typel fom DB to dropdown list in Graph.aspx
    Public Function GetBuildingType() As DataTable

        Dim strSP As String = "SP_GetBuildingType"
        Dim ds As DataSet
        ' Same procedure and same first-table result as LoadBuildingType.
        ds = objSqlHelper.GetMultipleResultSets(strSP, Nothing)
        Return ds.Tables(0)
    End Function

    Public Function GetBuilding(ByVal intBuildingId As Integer, ByVal intProjectId As Integer, ByVal intPageIndex As Integer, ByVal intPagesize As Integer) As DataSet

        Dim Dicparam As New Dictionary(Of String, Object)
        ' Building id, project number and paging values are forwarded unchanged, and the whole
        ' DataSet is returned.
        Dicparam.Add("@BldgID", intBuildingId)
        Dicparam.Add("@ProjectNumber", intProjectId)
        Dicparam.Add("@PageIndex", intPageIndex)
        Dicparam.Add("@PageSize", intPagesize)
        Dim strSP As String = "SP_GetBuildingList"
        Return objSqlHelper.GetMultipleResultSets(strSP, Dicparam)

    End Function

End Class
