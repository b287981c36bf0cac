' Passes city insert/update, delete, paged listing, pre-delete check and count calls straight to a
' CityDL object and returns its results unchanged.
Imports System.Data
Imports DataAccessLayer
Imports System.Data.SqlClient


Public Class CityBL

    Private objCityDL As CityDL
    Public Sub New()
        objCityDL = New CityDL()

    End Sub
    ''' <summary>
    ''' No return type is declared, so the data layer's result comes back as Object.
    ''' </summary>
    Public Function InsertUpdateCity(ByVal intId As Integer, ByVal strCity As String, ByVal intGUID As Integer)
        Return objCityDL.InsertUpdateCity(intId, strCity, intGUID)
    End Function
    Public Function DeleteCity(ByVal intId As Integer) As Integer
        Return objCityDL.DeleteCity(intId)
    End Function
    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet
        Return objCityDL.GetAllRecord(intPageIndex, intPageSize, intGUID)
    End Function

    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        Return objCityDL.CheckBeforeDelete(Id, intGUID)
    End Function
    Public Function Get_City_Count(ByVal city As String, ByVal city_id As Integer, ByVal intGUID As Integer) As Integer
        ' Uses a fresh CityDL made for this call, not the one held in objCityDL.
        Dim objCityDL As New CityDL()
        Return objCityDL.Get_City_Count(city, city_id, intGUID)
    End Function
End Class
