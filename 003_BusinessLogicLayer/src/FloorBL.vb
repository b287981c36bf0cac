' Passes floor operations through to one FloorDL kept on the instance: save, delete, paged list,
' pre-delete check and count. Arguments and results travel unchanged.
Imports DataAccessLayer
Public Class FloorBL
    Dim objFloorDL As FloorDL = New FloorDL
    Public Function InsertUpdateFloor(ByVal intId As Integer, ByVal strFloor As String, ByVal intGUID As Integer)
        Return objFloorDL.InsertUpdateFloor(intId, strFloor, intGUID)
    End Function
    ''' <summary>
    ''' Unlike the other calls here, delete gets no intGUID; only the id reaches the data layer.
    ''' </summary>
    Public Function DeleteFloor(ByVal intId As Integer) As Integer
        Return objFloorDL.DeleteFloor(intId)
    End Function
    Public Function GetAllRecord(ByVal intPageIndex As Integer, _
                          ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet
        Return objFloorDL.GetAllRecord(intPageIndex, intPageSize, intGUID)
    End Function
    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        Return objFloorDL.CheckBeforeDelete(Id, intGUID)

    End Function
    Public Function Get_Floor_Count(ByVal Floor As String, ByVal Floor_Id As Integer, ByVal intGUID As Integer) As Integer

        Return objFloorDL.Get_Floor_Count(Floor, Floor_Id, intGUID)
    End Function

End Class
