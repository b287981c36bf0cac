' Wraps a NationalityDL created with each instance. Nationality insert-or-update, delete, paged
' reads, pre-delete checks and the name lookup all pass straight through with their arguments
' unchanged.
Imports System.Data
Imports System.Data.SqlClient
Public Class NationalityBL
    Dim objNationalityDL As New DataAccessLayer.NationalityDL()
    ''' <summary>
    ''' intId, the name and intGUID all go to a single data-layer method. With no As clause, the
    ''' result reaches callers typed as Object.
    ''' </summary>
    Public Function InsertUpdateNationality(ByVal intId As Integer, ByVal strNationality As String, ByVal intGUID As Integer)
        Return objNationalityDL.InsertUpdateNationality(intId, strNationality, intGUID)
    End Function
    Public Function DeleteNationality(ByVal intId As Integer) As Integer
        Return objNationalityDL.DeleteNationality(intId)
    End Function
    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet
        Return objNationalityDL.GetAllRecord(intPageIndex, intPageSize, intGUID)
    End Function
    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        Return objNationalityDL.CheckBeforeDelete(Id, intGUID)
    End Function
    Public Function Get_Nationality_Update(ByVal Nationality_Name As String, ByVal Nationality_id As Integer, ByVal intGUID As Integer) As Integer
        Return objNationalityDL.Get_Nationality_Update(Nationality_Name, Nationality_id, intGUID)
    End Function
End Class
