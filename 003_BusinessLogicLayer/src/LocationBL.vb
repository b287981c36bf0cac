' Forwards location operations to one LocationDL held by the instance. Insert and update carry a
' city id along with the name. The count lookup also receives that city with the name and id, so
' every call passes its values through unchanged.
Imports DataAccessLayer
Public Class LocationBL
    Dim objLocationDl As LocationDL = New LocationDL
    ''' <summary>
    ''' Declared without a return type, so the caller gets the data layer's result as Object.
    ''' </summary>
    Public Function InsertLocation(ByVal strLocation As String, ByVal intCityId As Integer, ByVal intGUID As Integer)
        Return objLocationDl.InsertLocation(strLocation, intCityId, intGUID)
    End Function
    Public Function UpdateLocation(ByVal intId As Integer, ByVal strLocation As String, ByVal intCityId As Integer, ByVal intGUID As Integer)
        Return objLocationDl.UpdateLocation(intId, strLocation, intCityId, intGUID)
    End Function
    Public Function DeleteLocation(ByVal intId As Integer) As Integer
        Return objLocationDl.DeleteLocation(intId)
    End Function
    Public Function GetAllMaster(ByVal intPageIndex As Integer, _
                            ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet
        Return objLocationDl.GetAllMaster(intPageIndex, intPageSize, intGUID)
    End Function
    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        Return objLocationDl.CheckBeforeDelete(Id, intGUID)
    End Function
    ''' <summary>
    ''' All four values pass through unchanged; nothing here trims or validates locationName.
    ''' </summary>
    Public Function Get_Location_Count(ByVal locationName As String, ByVal location_Id As Integer, ByVal City_Id As Integer, ByVal intGUID As Integer) As Integer

        Return objLocationDl.Get_Location_Count(locationName, location_Id, City_Id, intGUID)
    End Function
End Class
