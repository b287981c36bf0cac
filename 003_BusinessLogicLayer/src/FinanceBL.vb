' Wraps FinanceDL for finance records: InsertUpdateRecord saves one entry, and the other methods
' delete, list, check or look one up. Only two methods do more than forward. FillDropdown unwraps
' a DataSet to its first table, and GetAllFinanceForEdit packs the id into a parameter dictionary.
Imports DataAccessLayer
Public Class FinanceBL
    Dim objFinanceDl As FinanceDL = New FinanceDL

    Public Function InsertUpdateRecord(ByVal intFinanceId As Integer, ByVal strFinance As String, ByVal strAddress As String, ByVal intCityId As Integer, ByVal strContactPerson As String, ByVal strPhone As String, ByVal strFax As String, ByVal strEmail As String) As Integer
        Return objFinanceDl.InsertUpdateRecord(intFinanceId, strFinance, strAddress, intCityId, strContactPerson, strPhone, strFax, strEmail)
    End Function
    Public Function DeleteFinance(ByVal intFinanceId As Integer) As Integer
        Return objFinanceDl.DeleteRecord(intFinanceId)
    End Function
    Public Function GetAllFinance(ByVal intFinanceId As Integer, ByVal strFinance As String) As DataTable
        Return objFinanceDl.GetAllFinance(intFinanceId, strFinance)
    End Function

    Public Function FillDropdown(ByVal intGUID As Integer) As DataTable
        Dim objDataSet As New DataSet
        objDataSet = objFinanceDl.FillDropdown(intGUID)
        ' Only the first table is returned, so the returned DataSet must hold at least one table.
        ' The empty DataSet created above is simply replaced by the one the data layer returns.
        Return objDataSet.Tables(0)
    End Function

    Public Function GetAllFinanceForEdit(ByVal intFinanceId As Integer) As DataTable
        Dim finance As New Dictionary(Of String, Object)
        ' The key carries the @ prefix used for SQL parameter names, with the id as its value.
        finance.Add("@Finance_id", intFinanceId)
        Return objFinanceDl.GetAllFinanceForEdit(finance)
    End Function

    Public Function CheckBeforeDelete(ByVal intFinanceId As Integer) As DataTable
        Return objFinanceDl.CheckBeforeDelete(intFinanceId)
    End Function
End Class
