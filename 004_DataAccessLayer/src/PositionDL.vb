' Wraps the position stored procedures: insert, update and delete run through
' ExecuteStoredProcedure and pass back what it returns, while the paged list, in-use check and
' count read result sets through GetMultipleResultSets. One SqlHelper instance, created with the
' PositionDL object, serves every call on it. All methods except the delete scope the call with
' @GUID.
Imports Infrastructure
Public Class PositionDL
    Dim objSqlhelper As New SqlHelper
    ''' <summary>
    ''' With no As clause the function returns Object, so the caller receives the helper's result
    ''' untyped.
    ''' </summary>
    Public Function InsertPosition(ByVal strPosition As String, ByVal intGUID As Integer)
        Dim strSPName = "[SP_Position_Insert]"
        Dim dicParam As New Dictionary(Of String, Object)
        dicParam.Add("@Position", strPosition)
        dicParam.Add("@GUID", intGUID)
        Return objSqlhelper.ExecuteStoredProcedure(strSPName, dicParam)
    End Function
    Public Function UpdatePosition(ByVal intId As Integer, ByVal strPosition As String, ByVal intGUID As Integer)
        Dim strSPName = "[SP_Position_Update]"
        Dim dicParam As New Dictionary(Of String, Object)
        dicParam.Add("@Position_Id", intId)
        dicParam.Add("@Position", strPosition)
        dicParam.Add("@GUID", intGUID)
        Return objSqlhelper.ExecuteStoredProcedure(strSPName, dicParam)
    End Function
    Public Function DeletePosition(ByVal intId As Integer)
        Dim strSPName As String = "SP_Position_Delete"
        Dim dicParam As New Dictionary(Of String, Object)
        dicParam.Add("@Position_Id", intId)
        Return objSqlhelper.ExecuteStoredProcedure(strSPName, dicParam)
    End Function
    ''' <summary>
    ''' Returns the whole DataSet, so the caller picks the page rows and any other result set by
    ''' table index.
    ''' </summary>
    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet
        Dim ds As DataSet
        Dim dicParam As New Dictionary(Of String, Object)
        dicParam.Add("@PageIndex", intPageIndex)
        dicParam.Add("@PageSize", intPageSize)
        dicParam.Add("@GUID", intGUID)
        ds = objSqlhelper.GetMultipleResultSets("SP_Web_GetPosition", dicParam)
        Return ds
    End Function
    ''' <summary>
    ''' Returns the procedure's first table as is; the caller decides from its rows whether the
    ''' position is referenced.
    ''' </summary>
    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        Dim dtIsUsed As DataTable
        Dim diccheck As New Dictionary(Of String, Object)
        diccheck.Add("@PositionId", Id)
        diccheck.Add("@GUID", intGUID)

        dtIsUsed = objSqlhelper.GetMultipleResultSets("Sp_Web_PositionIsUsed", diccheck).Tables(0)
        Return dtIsUsed
    End Function
    ''' <summary>
    ''' Reads the first cell of the first table and converts it to Integer on return; an empty first
    ''' table makes the Rows(0) lookup throw.
    ''' </summary>
    Public Function Get_Position_Count(ByVal positionName As String, ByVal positionID As Integer, ByVal intGUID As Integer) As Integer
        Dim dicName As New Dictionary(Of String, Object)
        dicName.Add("@Position", positionName)
        dicName.Add("@Position_Id", positionID)
        dicName.Add("@GUID", intGUID)
        Dim ds As DataSet = objSqlhelper.GetMultipleResultSets("SP_Web_Position_Count", dicName)
        Return ds.Tables(0).Rows(0)(0)
    End Function
End Class
