' Wraps SalesPointDL for sales point maintenance: insert or update, delete, paged listing, a
' pre-delete check and a count by name and id. It keeps one SalesPointDL per instance, and every
' method returns the data layer's result without change.
Imports DataAccessLayer
Public Class SalesPointBL

#Region "Global Variable "
    Private objSalesPointDL As New DataAccessLayer.SalesPointDL
#End Region

#Region "Insert/UpdateSalesPoint "
    ''' <summary>
    ''' Has no return type, so the result is typed as Object; note that it calls the data layer's
    ''' plural InsertUpdateSalesPoints.
    ''' </summary>
    Public Function InsertUpdateSalesPoint(ByVal intId As Integer, ByVal strSalesPoint As String, ByVal intGUID As Integer)
        Return objSalesPointDL.InsertUpdateSalesPoints(intId, strSalesPoint, intGUID)
    End Function
#End Region

#Region "Delete SalesPoint "
    Public Function DeleteSalesPoint(ByVal intId As Integer) As Integer
        Return objSalesPointDL.DeleteSalesPoint(intId)
    End Function
#End Region

#Region "GetAll SalesPoint "
    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet
        GetAllRecord = objSalesPointDL.GetAllRecord(intPageIndex, intPageSize, intGUID)
    End Function
#End Region

#Region "Check SalesPoint "
    ''' <summary>
    ''' Forwards the id and intGUID unchanged and returns the data layer's DataTable as is.
    ''' </summary>
    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        CheckBeforeDelete = objSalesPointDL.CheckBeforeDelete(Id, intGUID)
    End Function

    Public Function Get_SalePoint_Count(ByVal SalePointName As String, ByVal SalePointID As Integer, ByVal intGUID As Integer) As Integer
        Get_SalePoint_Count = objSalesPointDL.Get_SalePoint_Count(SalePointName, SalePointID, intGUID)
    End Function
#End Region

End Class
