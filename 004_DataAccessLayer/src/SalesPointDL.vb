''' <summary>
''' Sales point master, through the sales point procedures that MasterInformationDL also calls.
''' </summary>
Public Class SalesPointDL
    ''' <summary>
    ''' One SqlHelper per instance serves every call below; each call builds a fresh parameter
    ''' dictionary whose keys must match the names the stored procedure declares.
    ''' </summary>
    Dim objSqlHelper As New SqlHelper

    ''' <summary>
    ''' Sends id, name and GUID to Sp_SalesPoints_InsertUpdate and hands back whatever
    ''' ExecuteStoredProcedure returns, with no conversion.
    ''' </summary>
    Public Function InsertUpdateSalesPoints(ByVal intId As Integer, ByVal strSalesPoints As String, ByVal intGUID As Integer)
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@SalesPoints_Id", intId)
        objParams.Add("@SalesPoints", strSalesPoints)
        objParams.Add("@GUID", intGUID)
        Return objSqlHelper.ExecuteStoredProcedure("Sp_SalesPoints_InsertUpdate", objParams, Nothing)
    End Function

    ''' <summary>
    ''' Deletes by id alone; this is the only call here that passes no GUID.
    ''' </summary>
    Public Function DeleteSalesPoint(ByVal intId As Integer) As Integer
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@SalesPoints_Id", intId)
        Return objSqlHelper.ExecuteStoredProcedure("SP_SalesPoints_Delete", objParams, Nothing)
    End Function

    ''' <summary>
    ''' Pages the sales points of one GUID by PageIndex and PageSize; every result set the procedure
    ''' returns stays in the DataSet for the caller to read.
    ''' </summary>
    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@PageIndex", intPageIndex)
        objParams.Add("@PageSize", intPageSize)
        objParams.Add("@GUID", intGUID)
        Return objSqlHelper.GetMultipleResultSets("SP_GetSalesPoints", objParams)
    End Function

    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        Dim objParams As New Dictionary(Of String, Object)
        ' This procedure names the id @salespointsId, not @SalesPoints_Id as the other procedures
        ' do, so the key must stay as written.
        objParams.Add("@salespointsId", Id)
        objParams.Add("@GUID", intGUID)
        ' Only the first result set is kept; what its rows mean is left to the caller.
        Return objSqlHelper.GetMultipleResultSets("Sp_SalesPointIsUsed", objParams).Tables(0)
    End Function

    Public Function Get_SalePoint_Count(ByVal SalePointName As String, ByVal SalePointID As Integer, ByVal intGUID As Integer) As Integer
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@SalesPoints", SalePointName)
        objParams.Add("@SalesPoints_Id", SalePointID)
        objParams.Add("@GUID", intGUID)
        ' The result is the first column of the first row of the first table. An empty table
        ' throws at Rows(0) instead of giving 0, and a DBNull value fails the implicit conversion
        ' to Integer.
        Return objSqlHelper.GetMultipleResultSets("SP_Web_SalesPoints_Count", objParams).Tables(0).Rows(0)(0)
    End Function
End Class
