Public Class FinanceDL
    Private objSqlhelper As New SqlHelper
    Public Function InsertUpdateRecord(ByVal intFinanceId As Integer, ByVal strFinance As String, ByVal strAddress As String, ByVal intCityId As Integer, ByVal strContactPerson As String, ByVal strPhone As String, ByVal strFax As String, ByVal strEmail As String) As Integer
        Const SP_NAME As String = "SP_Web_Finance_InsertUpadate"
        Dim arParams As New Dictionary(Of String, Object)
        Dim intRowsAffected As Integer

        arParams.Add("@Finance_id", intFinanceId)
        arParams.Add("@Finance", strFinance)
        arParams.Add("@Address", strAddress)
        arParams.Add("@city_id", intCityId)
        arParams.Add("@contact_per", strContactPerson)
        arParams.Add("@phone", strPhone)
        arParams.Add("@fax", strFax)
        arParams.Add("@email", strEmail)
        ' The name says rows affected, but the value is whatever ExecuteStoredProcedure returns,
        ' converted to Integer.
        intRowsAffected = objSqlhelper.ExecuteStoredProcedure(SP_NAME, arParams)

        Return intRowsAffected

    End Function

    Public Function DeleteRecord(ByVal intFinanceId As Integer) As Integer
        Const SP_NAME As String = "SP_finance_Delete"
        Dim intSpstatus As Integer
        Dim arParams As New Dictionary(Of String, Object)

        arParams.Add("@id", intFinanceId)
        intSpstatus = objSqlhelper.ExecuteStoredProcedure(SP_NAME, arParams)

        Return intSpstatus ' returns whether delete or update operation is completed

    End Function
    ''' <summary>
    ''' Both the id and the name are sent together; only the first result set comes back.
    ''' </summary>
    Public Function GetAllFinance(ByVal intFinanceId As Integer, ByVal strFinance As String) As DataTable
        Dim arParams As Dictionary(Of String, Object)
        Dim objds As DataSet
        objds = New DataSet
        arParams = New Dictionary(Of String, Object)
        Const SP_NAME As String = "Sp_Web_GetAllFinance"
        arParams.Add("@Finance_id", intFinanceId)
        arParams.Add("@Finance", strFinance)
        objds = objSqlhelper.GetMultipleResultSets(SP_NAME, arParams)
        Return objds.Tables(0)

    End Function
    Public Function FillDropdown(ByVal intGUID As Integer) As DataSet 'CITY GETS FLOWED INTO FINACNE DROPDOWN
        Dim arParams As Dictionary(Of String, Object)
        Dim objds As DataSet
        objds = New DataSet
        arParams = New Dictionary(Of String, Object)
        arParams.Add("@GUID", intGUID)
        objds = objSqlhelper.GetMultipleResultSets("SP_Web_GetCity", arParams)

        Return objds
    End Function

    ''' <summary>
    ''' The caller's dictionary is passed straight through, so its keys must match
    ''' Sp_Web_GetFinance's parameters.
    ''' </summary>
    Public Function GetAllFinanceForEdit(ByVal params As Dictionary(Of String, Object)) As DataTable
        Dim objds As DataSet
        objds = objSqlhelper.GetMultipleResultSets("Sp_Web_GetFinance", params)
        Return objds.Tables(0)
    End Function
    Public Function CheckBeforeDelete(ByVal intFinanceId As Integer) As DataTable
        Dim arParams As Dictionary(Of String, Object)
        Dim dtIsPresent As DataTable
        arParams = New Dictionary(Of String, Object)
        arParams.Add("@FinanceId", intFinanceId)
        dtIsPresent = objSqlhelper.GetMultipleResultSets("Sp_Web_FinanceIsUsed", arParams).Tables(0)
        Return dtIsPresent
    End Function

End Class
