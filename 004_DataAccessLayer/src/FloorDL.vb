''' <summary>
''' Handles floor records through stored procedures called via the shared SqlHelper field: combined
''' insert and update, delete, paged listing, usage check and count. Each procedure uses its own
''' parameter names for the floor id. Writes return ExecuteStoredProcedure's result as Object. Reads
''' return the DataSet, the first table, or the first cell.
''' </summary>
Public Class FloorDL
    Private objSqlHelper As New SqlHelper
    Public Function InsertUpdateFloor(ByVal intId As Integer, ByVal strFloor As String, ByVal intGUID As Integer) As Object 'INSERT AND UPDATE
        Const SP_NAME As String = "Sp_Floor_InsertUpdate"
        Dim arParams As New Dictionary(Of String, Object)
        arParams.Add("@Id", intId)
        arParams.Add("@Name", strFloor)
        arParams.Add("@GUID", intGUID)
        Return objSqlHelper.ExecuteStoredProcedure(SP_NAME, arParams)

    End Function
    Public Function DeleteFloor(ByVal intId As Integer) As Object 'DELETE
        Const SP_NAME As String = "SP_Floor_Delete"
        Dim arParams As New Dictionary(Of String, Object)
        arParams.Add("@FID", intId)
        Return objSqlHelper.ExecuteStoredProcedure(SP_NAME, arParams)

    End Function
    ''' <summary>
    ''' The whole DataSet is returned so the caller can read the page and any other result sets.
    ''' </summary>
    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet 'GET ALL RECORD
        Dim objDataSet As DataSet
        Dim arParams As New Dictionary(Of String, Object)
        arParams.Add("@PageIndex", intPageIndex)
        arParams.Add("@PageSize", intPageSize)
        arParams.Add("@GUID", intGUID)
        objDataSet = objSqlHelper.GetMultipleResultSets("SP_Web_GetFloor", arParams)
        Return objDataSet

    End Function
    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        Dim dt As DataTable
        Dim params As New Dictionary(Of String, Object)
        params.Add("@floorId", Id)
        params.Add("@GUID", intGUID)
        dt = objSqlHelper.GetMultipleResultSets("Sp_Web_FloorIsUsed", params).Tables(0)
        Return dt
    End Function
    Public Function Get_Floor_Count(Floor As String, Floor_Id As Integer, ByVal intGUID As Integer) As Integer
        Dim Params As New Dictionary(Of String, Object)
        Params.Add("@Floor", Floor)
        Params.Add("@Floor_Id", Floor_Id)
        Params.Add("@GUID", intGUID)
        ' Converts the first column of the first row to Integer; with no rows returned, Rows(0)
        ' throws.
        Return objSqlHelper.GetMultipleResultSets("SP_Web_Floor_Count", Params).Tables(0).Rows(0).Item(0)
    End Function
End Class
