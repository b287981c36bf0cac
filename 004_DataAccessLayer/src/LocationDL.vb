Public Class LocationDL
    Private objsqlhelper As New SqlHelper

    Public Function UpdateLocation(ByVal intId As Integer, ByVal strLocation As String, ByVal intCityId As Integer, ByVal intGUID As Integer) As Object 'UPDATE
        Const SP_NAME As String = "SP_location_Update"
        Dim arParams As New Dictionary(Of String, Object)
        arParams.Add("@id", intId)
        arParams.Add("@Location", strLocation)
        arParams.Add("@City_ID", intCityId)
        arParams.Add("@GUID", intGUID)
        Return objsqlhelper.ExecuteStoredProcedure(SP_NAME, arParams)

    End Function
    ''' <summary>
    ''' Insert sends no id; the name, city and GUID are the whole record.
    ''' </summary>
    Public Function InsertLocation(ByVal strLocation As String, ByVal intCityId As Integer, ByVal intGUID As Integer) As Object 'INSERT
        Const SP_NAME As String = "SP_Location_Insert"
        Dim arParams As New Dictionary(Of String, Object)
        arParams.Add("@Location", strLocation)
        arParams.Add("@City_ID", intCityId)
        arParams.Add("@GUID", intGUID)
        Return objsqlhelper.ExecuteStoredProcedure(SP_NAME, arParams)

    End Function

    Public Function DeleteLocation(ByVal intId As Integer) As Object 'DELETE
        Const SP_NAME As String = "SP_location_Delete"
        Dim arParams As New Dictionary(Of String, Object)
        arParams.Add("@id", intId)
        Return objsqlhelper.ExecuteStoredProcedure(SP_NAME, arParams)

    End Function

    ''' <summary>
    ''' The initial New DataSet is replaced by the helper's result; every result set is returned.
    ''' </summary>
    Public Function GetAllMaster(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet 'GETALL RECORD

        Dim objds As New DataSet
        Dim arParams As New Dictionary(Of String, Object)
        arParams.Add("@PageIndex", intPageIndex)
        arParams.Add("@PageSize", intPageSize)
        arParams.Add("@GUID", intGUID)
        objds = objsqlhelper.GetMultipleResultSets("SP_Web_GetLocation", arParams)
        Return objds


    End Function
    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        Dim dt As DataTable
        Dim params As New Dictionary(Of String, Object)
        ' The location id is passed as @Preffered_Location to the procedure that checks usage.
        params.Add("@Preffered_Location", Id)
        params.Add("@GUID", intGUID)
        dt = objsqlhelper.GetMultipleResultSets("SP_Web_PrefferedLocationIsUsed", params).Tables(0)
        Return dt
    End Function
    ''' <summary>
    ''' Unlike the other count methods, this one also sends the city, so the same name under
    ''' different city ids is counted separately by the procedure.
    ''' </summary>
    Public Function Get_Location_Count(locationName As String, location_Id As Integer, City_Id As Integer, ByVal intGUID As Integer) As Integer
        Dim Params As New Dictionary(Of String, Object)
        Params.Add("@Location", locationName)
        Params.Add("@Location_id", location_Id)
        Params.Add("@City_Id", City_Id)
        Params.Add("@GUID", intGUID)
        Dim locationCount As Integer
        ' The first cell of the first table is converted to Integer; no rows means Rows(0) throws.
        locationCount = objsqlhelper.GetMultipleResultSets("SP_Web_Location_Count", Params).Tables(0).Rows(0).Item(0)
        Return locationCount
    End Function
End Class
