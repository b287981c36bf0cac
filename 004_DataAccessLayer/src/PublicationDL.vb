''' <summary>
''' Publication master, through the publication procedures that MasterInformationDL also calls.
''' </summary>
Public Class PublicationDL
    ''' <summary>
    ''' One SqlHelper per instance, shared by every method of the class.
    ''' </summary>
    Dim objSqlHelper As New SqlHelper

    ''' <summary>
    ''' Without an As clause the return type is Object, carrying whatever ExecuteStoredProcedure
    ''' returns; Nothing is passed because no output parameters are requested.
    ''' </summary>
    Public Function InsertPublication(ByVal strPublication As String)
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Publication", strPublication)
        Return objSqlHelper.ExecuteStoredProcedure("SP_Publication_Insert", objParams, Nothing)
    End Function

    Public Function UpdatePublication(ByVal intId As Integer, ByVal strPublication As String)
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Publication_Id", intId)
        objParams.Add("@Publication", strPublication)
        Return objSqlHelper.ExecuteStoredProcedure("SP_Publication_Update", objParams, Nothing)
    End Function

    Public Function DeletePublication(ByVal intId As Integer)
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Publication_Id", intId)
        Return objSqlHelper.ExecuteStoredProcedure("SP_Publication_Delete", objParams, Nothing)
    End Function

    Public Function GetAllPublication() As DataTable
        ' Only the first result table is returned; any further tables from the procedure are
        ' dropped.
        Return objSqlHelper.GetMultipleResultSets("SP_GetAllPublication").Tables(0)
    End Function

    ''' <summary>
    ''' The whole DataSet is returned so the caller can read every result set of the paging
    ''' procedure.
    ''' </summary>
    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@PageIndex", intPageIndex)
        objParams.Add("@PageSize", intPageSize)
        Return objSqlHelper.GetMultipleResultSets("SP_GetPublication", objParams)
    End Function

    ''' <summary>
    ''' Returns the first table of the usage check; deciding whether the publication is in use from
    ''' it is left to the caller.
    ''' </summary>
    Public Function CheckBeforeDelete(ByVal Id As Integer) As DataTable
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@PublicationId", Id)
        Return objSqlHelper.GetMultipleResultSets("Sp_PublicationIsUsed", objParams).Tables(0)
    End Function
End Class
