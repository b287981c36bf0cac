' Maintains the city master through stored procedures: insert/update, delete, paged listing, an
' in-use check and a name count. Most methods use the shared objSqlHelper field. Each call builds
' its own parameter dictionary, so nothing carries over from one call to the next.
Imports Microsoft.VisualBasic

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Generic


Public Class CityDL
    Dim objSqlHelper As New SqlHelper
    Public Function InsertUpdateCity(ByVal intId As Integer, ByVal strCity As String, ByVal intGUID As Integer)

        Dim strSPName As String = "Sp_Web_City_InsertUpdate"
        Dim dicParams As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        dicParams.Add("@city_id", intId)
        dicParams.Add("@city", strCity)
        dicParams.Add("@GUID", intGUID)
        Return objSqlHelper.ExecuteStoredProcedure(strSPName, dicParams, Nothing)

    End Function

    Public Function DeleteCity(ByVal intId As Integer) As Integer

        Dim strSPName As String = "SP_City_Delete"
        Dim dicParams As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        ' Delete sends only the id, under @id, with no GUID.
        dicParams.Add("@id", intId)
        Return objSqlHelper.ExecuteStoredProcedure(strSPName, dicParams, Nothing)
    End Function

    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet

        Dim dicSearch As New Dictionary(Of String, Object)
        ' Paging values go to the procedure unchanged, and the full DataSet is returned.
        dicSearch.Add("@PageIndex", intPageIndex)
        dicSearch.Add("@PageSize", intPageSize)
        dicSearch.Add("@GUID", intGUID)
        Dim ds As DataSet
        ds = objSqlHelper.GetMultipleResultSets("SP_Web_GetCityMaster", dicSearch)
        Return ds
    End Function

    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        Dim dtStage As DataTable
        Dim dicSearch As New Dictionary(Of String, Object)

        dicSearch.Add("@CityId", Id)
        dicSearch.Add("@GUID", intGUID)
        ' Only the first result table is kept.
        dtStage = objSqlHelper.GetMultipleResultSets("Sp_Web_CityIsUsed", dicSearch).Tables(0)

        Return dtStage
    End Function

    Public Function Get_City_Count(ByVal city As String, ByVal city_id As Integer, ByVal intGUID As Integer) As Integer
        ' VB names are case-insensitive, so this local hides the objSqlHelper field inside this
        ' method.
        Dim objSqlhelper As New SqlHelper
        Dim dicSearch As New Dictionary(Of String, Object)
        dicSearch.Add("@city", city)
        dicSearch.Add("@city_id", city_id)
        dicSearch.Add("@GUID", intGUID)
        Dim ds As DataSet
        ds = objSqlhelper.GetMultipleResultSets("SP_Web_City_Count", dicSearch)
        ' First column of the first row, implicitly converted to Integer; an empty table throws on
        ' Rows(0).
        Return ds.Tables(0).Rows(0).Item(0)
    End Function

End Class
