''' <summary>
''' Rooms master, through the rooms procedures that MasterInformationDL also calls.
''' </summary>
Public Class RoomsDL
    ''' <summary>
    ''' One SqlHelper per instance, shared by every method of the class.
    ''' </summary>
    Dim objSqlHelper As New SqlHelper

    Public Function InsertUpdateRooms(ByVal intId As Integer, ByVal strRooms As String, ByVal strNoOfRooms As String, ByVal intGUID As Integer)
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Id", intId)
        objParams.Add("@Name", strRooms)
        objParams.Add("@noof_rooms", strNoOfRooms)
        objParams.Add("@GUID", intGUID)
        Return objSqlHelper.ExecuteStoredProcedure("Sp_Rooms_InsertUpdate", objParams, Nothing)
    End Function

    Public Function DeleteRooms(ByVal intId As Integer) As Integer
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Id", intId)
        Return objSqlHelper.ExecuteStoredProcedure("SP_Rooms_Delete", objParams, Nothing)
    End Function

    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@PageIndex", intPageIndex)
        objParams.Add("@PageSize", intPageSize)
        objParams.Add("@GUID", intGUID)
        Return objSqlHelper.GetMultipleResultSets("SP_GetRooms", objParams)
    End Function

    ''' <summary>
    ''' Returns the first table of the usage check; the caller decides from it whether deletion may
    ''' go ahead.
    ''' </summary>
    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@roomsId", Id)
        objParams.Add("@GUID", intGUID)
        Return objSqlHelper.GetMultipleResultSets("Sp_RoomsIsUsed", objParams).Tables(0)
    End Function

    ''' <summary>
    ''' Returns the first cell of the first row, implicitly converted to Integer. An empty result
    ''' throws IndexOutOfRangeException, and a DBNull cell throws InvalidCastException.
    ''' </summary>
    Public Function Get_Rooms_Count(ByVal Rooms As String, ByVal Rooms_Id As Integer, ByVal intGUID As Integer) As Integer
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@Rooms", Rooms)
        objParams.Add("@Rooms_Id", Rooms_Id)
        objParams.Add("@GUID", intGUID)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_Rooms_Count", objParams).Tables(0).Rows(0)(0)
    End Function
End Class
