' Passes occupation inserts, updates, deletes, paged reads and checks to an OccupationDL held per
' instance, adding only an Integer conversion on delete.
Imports System.Data
Imports DataAccessLayer
Public Class OccupationBL
    Dim objOccupationDl As New DataAccessLayer.OccupationDL()
    ''' <summary>
    ''' Neither this method nor UpdateOccupation declares a return type, so each hands back the data
    ''' layer's result as Object.
    ''' </summary>
    Public Function InsertOccupation(ByVal strOccupation As String, ByVal intGUID As Integer)
        Return objOccupationDl.InsertOccupation(strOccupation, intGUID)
    End Function
    Public Function UpdateOccupation(ByVal intId As Integer, ByVal strOccupation As String, ByVal intGUID As Integer)
        Return objOccupationDl.UpdateOccupation(intId, strOccupation, intGUID)
    End Function
    Public Function DeleteOccupation(ByVal intId As Integer) As Integer
        ' CInt converts whatever the data layer returns into an Integer. A result that cannot be
        ' converted raises an exception here, not in the caller.
        Return CInt(objOccupationDl.DeleteOccupation(intId))
    End Function
    Public Function GetAllMaster(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet
        Return objOccupationDl.GetAllMaster(intPageIndex, intPageSize, intGUID)
    End Function
    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        Return objOccupationDl.CheckBeforeDelete(Id, intGUID)
    End Function
    Public Function Get_Occupation_Update(ByVal OccupationName As String, ByVal Occupation_id As Integer, ByVal intGUID As Integer) As Integer
        Return objOccupationDl.Get_Occupation_Update(OccupationName, Occupation_id, intGUID)
    End Function
End Class
