' Declares the contact operations a business-layer implementation must provide. Four paged list
' queries share one parameter shape: a Contactchecklist, a page index, a page size and a contact
' type. Two inserts take the same paging inputs plus an Alert and return an Integer. The rest
' maintain contact types by Integer id and import contacts either as one XmlDocument or one
' Contact at a time.
Imports EntityFramework
Imports System.Xml
Imports Infrastructure
Public Interface IContacts

    Function GetContactList(ByVal Contactchecklist As Contactchecklist, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByVal contactType As Integer) As List(Of Object)
    Function GetContactListForTray(ByVal Contactchecklist As Contactchecklist, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByVal contactType As Integer) As List(Of Object)
    Function GetContactListForDatabase(ByVal Contactchecklist As Contactchecklist, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByVal contactType As Integer) As List(Of Object)
    Function GetContactListForDatabaseForTray(ByVal Contactchecklist As Contactchecklist, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByVal contactType As Integer) As List(Of Object)
    ''' <summary>
    ''' Unlike AlertSelectInsert, this variant takes no contactType argument.
    ''' </summary>
    Function AlertsSelectInsertForDatabase(ByVal Contactchecklist As Contactchecklist, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByVal alert As Alert) As Integer
    Function AlertSelectInsert(ByVal Contactchecklist As Contactchecklist, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByVal contactType As Integer, ByVal alert As Alert) As Integer
    Function GetContactTypeMaster(ByVal PageNumber As Integer, ByVal Pagesize As Integer) As List(Of Object)
    Function InsertContactType(ByVal ContactType As ContactType) As Integer
    Function GetCategoryMaster() As List(Of ContactCategory)
    ''' <summary>
    ''' CheckBeforeDelete takes the same contactTypeId as DeleteContactType, so a caller can test an
    ''' id before deleting it.
    ''' </summary>
    Function CheckBeforeDelete(ByVal contactTypeId As Integer) As Boolean
    Function DeleteContactType(ByVal contactTypeId As Integer) As Integer
    Function UpdateContactType(ByVal ContactType As ContactType) As Integer
    Function GetContactTypeCategoryWise() As List(Of Object)
    Function GetContactsTableMap() As DataTable
    ''' <summary>
    ''' Imports come either as one XmlDocument or as one Contact per call through
    ''' ImportExcelRowWise, and both return an Integer.
    ''' </summary>
    Function ImportExcel(ByVal xmlImportExcel As XmlDocument) As Integer
    Function ImportExcelRowWise(ByVal contact As Contact) As Integer
    Function DeleteDuplicateMobileNo() As Integer
    Function GetcontactTypeFromCategory(ByVal CatId As Integer) As List(Of ContactType)
End Interface
