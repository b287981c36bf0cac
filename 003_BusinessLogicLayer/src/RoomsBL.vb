' Wraps RoomsDL for room maintenance: insert or update, delete, paged listing, a pre-delete check
' and a count by name and id. One RoomsDL, made with the object, serves every call, and each
' result passes back unchanged.
Imports DataAccessLayer
Public Class RoomsBL

#Region "Global Variable "
    Private objRoomsDL As New DataAccessLayer.RoomsDL
#End Region

#Region "Insert/UpdateRooms "
    ''' <summary>
    ''' Declared with no return type, so whatever the data layer returns comes back typed as Object.
    ''' </summary>
    Public Function InsertUpdateRooms(ByVal intId As Integer, ByVal strRooms As String, ByVal strNoOfRooms As String, ByVal intGUID As Integer)
        Return objRoomsDL.InsertUpdateRooms(intId, strRooms, strNoOfRooms, intGUID)       
    End Function
#End Region

#Region "Delete Rooms "
    Public Function DeleteRooms(ByVal intId As Integer) As Integer
        Return objRoomsDL.DeleteRooms(intId)
    End Function
#End Region

#Region "GetAll Rooms "
    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet
        GetAllRecord = objRoomsDL.GetAllRecord(intPageIndex, intPageSize, intGUID)
    End Function
#End Region

#Region "Check Rooms "
    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        CheckBeforeDelete = objRoomsDL.CheckBeforeDelete(Id, intGUID)
    End Function

    ''' <summary>
    ''' Passes the room name together with its id; the count is whatever RoomsDL computes from both.
    ''' </summary>
    Public Function Get_Rooms_Count(ByVal Rooms As String, ByVal Rooms_Id As Integer, ByVal intGUID As Integer) As Integer
        Get_Rooms_Count = objRoomsDL.Get_Rooms_Count(Rooms, Rooms_Id, intGUID)
    End Function
#End Region

End Class
