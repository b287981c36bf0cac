Imports DataAccessLayer

''' <summary>
''' Passes every call through to ContactDL. No argument is checked here, and results and errors come
''' straight from the data layer.
''' </summary>
Public Class ContactService
    ''' <summary>
    ''' Declared with Dim, so it is private to the class; it is assigned only in the constructor and
    ''' every method below reads it.
    ''' </summary>
    Dim ContactDL As ContactDL

    ''' <summary>
    ''' The constructor stores the reference without using it, so a Nothing argument is accepted
    ''' here and fails only when a later method dereferences the field.
    ''' </summary>
    Public Sub New(ByVal _ContactDL As ContactDL)

        ContactDL = _ContactDL
    End Sub

    ''' <summary>
    ''' PageNumber, Pagesize and GUID go to the data layer by position, in the order they arrive, so
    ''' their order must match the ContactDL signature.
    ''' </summary>
    Public Function GetContactTypeMaster(ByVal PageNumber As Integer, ByVal Pagesize As Integer, ByVal GUID As Integer) As List(Of Object)
        Return ContactDL.GetContactTypeMaster(PageNumber, Pagesize, GUID)
    End Function

    Public Function InsertContactType(ByVal ContType As Object) As Object
        Return ContactDL.InsertContactType(ContType)
    End Function

    Public Function GetCategoryMaster(ByVal GUID As Integer) As List(Of Object)
        Return ContactDL.GetCategoryMaster(GUID)
    End Function

    Public Function CheckBeforeDelete(ByVal contactTypeId As Integer) As Boolean
        Return ContactDL.CheckBeforeDelete(contactTypeId)
    End Function

    ''' <summary>
    ''' Does not call CheckBeforeDelete. Callers that need that check run it first.
    ''' </summary>
    Public Function DeleteContactType(ByVal contactTypeId As Integer) As Integer
        Return ContactDL.DeleteContactType(contactTypeId)
    End Function

    Public Function UpdateContactType(ByVal ContType As Object) As Integer
        Return ContactDL.UpdateContactType(ContType)
    End Function

    Public Function GetContactTypeCategoryWise(ByVal GUID As Integer) As List(Of Object)
        Return ContactDL.GetContactTypeCategoryWise(GUID)
    End Function

    Public Function GetContactsTableMap() As DataTable
        Return ContactDL.GetContactsTableMap()
    End Function

    Public Function ImportExcelRowWise(ByVal cont As Object, ByVal GUID As Integer) As Integer
        Return ContactDL.ImportExcelRowWise(cont, GUID)
    End Function

    ''' <summary>
    ''' Only GUID is passed, so which rows count as duplicates is decided entirely inside ContactDL.
    ''' </summary>
    Public Function DeleteDuplicateMobileNo(ByVal GUID As Integer) As Integer
        Return ContactDL.DeleteDuplicateMobileNo(GUID)
    End Function

    Public Function GetcontactTypeFromCategory(ByVal CatId As Integer) As List(Of Object)
        Return ContactDL.GetcontactTypeFromCategory(CatId)
    End Function
End Class
