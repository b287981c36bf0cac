' Forwards position inserts, updates, deletes, paged reads and checks to a PositionDL created with
' each instance.
Imports System.Data
Imports System.Data.SqlClient
Imports Infrastructure
Public Class PositionBL
    Dim objPositionDL As New DataAccessLayer.PositionDL()

    ''' <summary>
    ''' InsertPosition and UpdatePosition have no As clause, so their results come back to callers
    ''' as Object.
    ''' </summary>
    Public Function InsertPosition(ByVal strPosition As String, ByVal intGUID As Integer)
        Return objPositionDL.InsertPosition(strPosition, intGUID)
    End Function
    Public Function UpdatePosition(ByVal intId As Integer, ByVal strPosition As String, ByVal intGUID As Integer)
        Return objPositionDL.UpdatePosition(intId, strPosition, intGUID)
    End Function
    'Function to delete the record by ID
    Public Function DeletePosition(ByVal intId As Integer) As Integer
        ' CInt turns the data layer's delete result into an Integer. A value that cannot be
        ' converted throws here.
        Return CInt(objPositionDL.DeletePosition(intId))
    End Function
    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet
        Return objPositionDL.GetAllRecord(intPageIndex, intPageSize, intGUID)
    End Function
    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable

        Return objPositionDL.CheckBeforeDelete(Id, intGUID)
    End Function
    ''' <summary>
    ''' Returns the data layer's Integer count for the name, ID and GUID. Nothing here compares it,
    ''' so the caller interprets a nonzero result.
    ''' </summary>
    Public Function Get_Position_Count(ByVal positionName As String, ByVal positionID As Integer, ByVal intGUID As Integer) As Integer
        Return objPositionDL.Get_Position_Count(positionName, positionID, intGUID)
    End Function

End Class
