' Handles customer-type master data. Each method sends named parameters to a stored procedure
' through the single SqlHelper in the field. Depending on the method, it returns the helper's
' integer result, a paged DataSet, a usage table or a scalar count.
Imports Infrastructure
Imports System.Data.SqlClient
Public Class CustomerTypeDL
    Dim objSqlHelper As New SqlHelper()
    Public Function InsertUpdateCustomerType(ByVal intId As Integer, ByVal strCustomerType As String, ByVal intGUID As Integer)
        Dim strProcName As String = "Sp_CustomerType_InsertUpdate"
        Dim arrParameters As New Dictionary(Of String, Object)
        arrParameters.Add("@CustType_Id", intId)
        arrParameters.Add("@CustomerType", strCustomerType)
        arrParameters.Add("@GUID", intGUID)
        Return objSqlHelper.ExecuteStoredProcedure(strProcName, arrParameters, Nothing)
    End Function
    Public Function DeleteCustomerType(ByVal intId As Integer) As Integer
        ' Unlike the other procedure names here, this one is bracket-quoted.
        Dim strProcName As String = "[Sp_Web_CustomerType_Delete]"
        Dim arrParameters As New Dictionary(Of String, Object)
        arrParameters.Add("@CustType_Id", intId)
        Return objSqlHelper.ExecuteStoredProcedure(strProcName, arrParameters, Nothing)
    End Function
    Public Function GetAllRecord(intPageIndex As Integer, intPageSize As Integer, ByVal intGUID As Integer) As DataSet
        Dim ds As DataSet
        Dim arrParameters As New Dictionary(Of String, Object)
        arrParameters.Add("@PageIndex", intPageIndex)
        arrParameters.Add("@PageSize", intPageSize)
        arrParameters.Add("@GUID", intGUID)
        ds = objSqlHelper.GetMultipleResultSets("SP_Web_GetCustomerType", arrParameters)
        Return ds
    End Function

    ''' <summary>
    ''' Returns the first table from the usage check. Nothing in this class runs it before
    ''' DeleteCustomerType, so callers must call it themselves.
    ''' </summary>
    Function CheckBeforeDelete(Id As Integer, ByVal intGUID As Integer) As DataTable
        Dim dt As DataTable
        Dim arrParameters As New Dictionary(Of String, Object)
        arrParameters.Add("@CustType_Id", Id)
        arrParameters.Add("@GUID", intGUID)
        dt = objSqlHelper.GetMultipleResultSets("Sp_Web_CustomerTypeIsUsed", arrParameters).Tables(0)
        Return dt
    End Function
    ''' <summary>
    ''' Reads the first column of the first row and converts it implicitly to Integer, which throws
    ''' when the result has no rows.
    ''' </summary>
    Public Function Get_Customer_Count(Customer As String, Customer_Id As Integer, ByVal intGUID As Integer) As Integer
        Dim arrParameters As New Dictionary(Of String, Object)
        arrParameters.Add("@CustomerType", Customer)
        arrParameters.Add("@CustType_Id", Customer_Id)
        arrParameters.Add("@GUID", intGUID)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_Customer_Count", arrParameters).Tables(0).Rows(0)(0)
    End Function
End Class
