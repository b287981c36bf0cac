''' <summary>
''' Handles first question records through stored procedures called via the shared SqlHelper field.
''' One procedure both inserts and updates, keyed by the id that is always sent. Delete sends only
''' the id. The paged listing returns the whole DataSet; the usage check returns the first table,
''' and the count returns the first cell.
''' </summary>
Public Class FirstQuestionDL
    Private objSqlHelper As New SqlHelper
    ''' <summary>
    ''' The id, the text and the GUID are always sent; the procedure chooses between insert and
    ''' update.
    ''' </summary>
    Public Function InsertUpdateFirstQuestion(ByVal intId As Integer, ByVal strFirstQuestion As String, ByVal intGUID As Integer) As Object 'INSERT AND UPDATE
        Const SP_NAME As String = "Sp_FirstQuestion_InsertUpdate"
        Dim arParams As New Dictionary(Of String, Object)
        arParams.Add("@FirstQuestion_Id", intId)
        arParams.Add("@FirstQuestion", strFirstQuestion)
        arParams.Add("@GUID", intGUID)
        Return objSqlHelper.ExecuteStoredProcedure(SP_NAME, arParams)

    End Function
    Public Function DeleteFirstQuestion(ByVal intId As Integer) As Integer
        Const SP_NAME As String = "SP_Web_FirstQuestion_Delete"
        Dim arParams As New Dictionary(Of String, Object)
        arParams.Add("@firstquestion_id", intId)
        Return objSqlHelper.ExecuteStoredProcedure(SP_NAME, arParams)
    End Function
    ''' <summary>
    ''' Page index and size go through unchanged; every result set is handed back.
    ''' </summary>
    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet 'get all

        Dim objDataSet As DataSet
        Dim arParams As New Dictionary(Of String, Object)
        arParams.Add("@PageIndex", intPageIndex)
        arParams.Add("@PageSize", intPageSize)
        arParams.Add("@GUID", intGUID)
        objDataSet = objSqlHelper.GetMultipleResultSets("SP_Web_GetFirstQuestion", arParams)
        Return objDataSet

    End Function
    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        Dim dt As DataTable
        Dim params As New Dictionary(Of String, Object)
        params.Add("@firstquestionId", Id)
        params.Add("@GUID", intGUID)
        dt = objSqlHelper.GetMultipleResultSets("Sp_Web_FirstQuestionIsUsed", params).Tables(0)
        Return dt
    End Function
    Public Function Get_First_Question_Count(FirstQuestion As String, FirstQuestion_Id As Integer, ByVal intGUID As Integer) As Integer
        Dim Params As New Dictionary(Of String, Object)
        Params.Add("@FirstQuestion", FirstQuestion)
        Params.Add("@FirstQuestion_Id", FirstQuestion_Id)
        Params.Add("@GUID", intGUID)
        ' The first cell of the first result set is converted to Integer on return; an empty table
        ' throws at Rows(0).
        Return objSqlHelper.GetMultipleResultSets("SP_Web_First_Question_Count", Params).Tables(0).Rows(0).Item(0)
    End Function
End Class
