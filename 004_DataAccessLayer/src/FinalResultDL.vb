Public Class FinalResultDL
    Private objsqlhelper As New SqlHelper
    Public Function UpdateFinalResult(ByVal intId As Integer, ByVal strResult As String, ByVal intGUID As Integer) As Object 'UPDATE
        Const SP_NAME As String = "SP_FinalResult_Update"
        Dim arParams As New Dictionary(Of String, Object)
        ' The record key goes in as @id, the same name the delete procedure uses.
        arParams.Add("@id", intId)
        arParams.Add("@result", strResult)
        arParams.Add("@GUID", intGUID)
        Return objsqlhelper.ExecuteStoredProcedure(SP_NAME, arParams)

    End Function
    Public Function InsertFinalResult(ByVal strResult As String, ByVal intGUID As Integer) As Object 'INSERT
        Const SP_NAME As String = "SP_FINALRESULT_Insert"
        Dim arParams As New Dictionary(Of String, Object)
        arParams.Add("@result", strResult)
        arParams.Add("@GUID", intGUID)
        Return objsqlhelper.ExecuteStoredProcedure(SP_NAME, arParams)

    End Function

    Public Function DeleteFinalResult(ByVal intId As Integer) As Object 'DELETE
        Const SP_NAME As String = "SP_FinalResult_Delete"
        Dim arParams As New Dictionary(Of String, Object)
        arParams.Add("@id", intId)
        Return objsqlhelper.ExecuteStoredProcedure(SP_NAME, arParams)

    End Function

    ''' <summary>
    ''' The starting New DataSet is replaced by the helper's result. The full DataSet is returned,
    ''' so the caller picks which result set holds the page and which holds any totals.
    ''' </summary>
    Public Function GetAllMaster(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet 'GETALL RECORD

        Dim objds As New DataSet
        Dim arParams As New Dictionary(Of String, Object)
        arParams.Add("@PageIndex", intPageIndex)
        arParams.Add("@PageSize", intPageSize)
        arParams.Add("@GUID", intGUID)
        objds = objsqlhelper.GetMultipleResultSets("SP_Web_GetFinalResult", arParams)
        Return objds

    End Function
    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        Dim dt As DataTable
        Dim params As New Dictionary(Of String, Object)
        ' The id is passed under the parameter name @Final_Result, not @id.
        params.Add("@Final_Result", Id)
        params.Add("@GUID", intGUID)
        dt = objsqlhelper.GetMultipleResultSets("SP_Web_FinalResultIsUsed", params).Tables(0)

        Return dt
    End Function
    Public Function Get_Final_Result_Count(Result As String, Result_id As Integer, ByVal intGUID As Integer) As Integer
        Dim Params As New Dictionary(Of String, Object)
        Params.Add("@Result", Result)
        Params.Add("@Result_id", Result_id)
        Params.Add("@GUID", intGUID)
        ' Returns the first column of the first row, converted to Integer because of the return
        ' type. With no rows, Rows(0) throws.
        Return objsqlhelper.GetMultipleResultSets("SP_Web_Final_Result_Count", Params).Tables(0).Rows(0).Item(0)
    End Function
End Class
