' Customer-type maintenance is forwarded to a single CustomerTypeDL held by the instance: save,
' delete, paged listing, a pre-delete check and a name count. Each result is returned unchanged.
Imports DataAccessLayer
Public Class CustomerTypeBL
    Private objCustomerTypeDL As New CustomerTypeDL
    ''' <summary>
    ''' No return type is declared, so the data layer's result comes back typed as Object and
    ''' callers must convert it.
    ''' </summary>
    Public Function InsertUpdateCustomerType(ByVal intId As Integer, ByVal strCustomerType As String, ByVal intGUID As Integer)
        Return objCustomerTypeDL.InsertUpdateCustomerType(intId, strCustomerType, intGUID)
    End Function
    Public Function DeleteCustomerType(ByVal intId As Integer) As Integer
        Return objCustomerTypeDL.DeleteCustomerType(intId)
    End Function
    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet
        Return objCustomerTypeDL.GetAllRecord(intPageIndex, intPageSize, intGUID)
    End Function
    ''' <summary>
    ''' This check is not linked to DeleteCustomerType, so a caller has to read this table itself
    ''' before choosing to delete.
    ''' </summary>
    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        Return objCustomerTypeDL.CheckBeforeDelete(Id, intGUID)
    End Function
    Public Function Get_Customer_Count(ByVal Customer As String, ByVal Customer_Id As Integer, ByVal intGUID As Integer) As Integer
        Return objCustomerTypeDL.Get_Customer_Count(Customer, Customer_Id, intGUID)
    End Function
End Class
