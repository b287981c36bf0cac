' Forwards final result operations to a single FinalResultDL field that every call on the instance
' shares. Each method passes its arguments through unchanged and returns the data layer's value,
' so paging, checking and counting all happen there.
Imports DataAccessLayer
Public Class FinalResultBL
    Dim objFinalResultDl As FinalResultDL = New FinalResultDL
    ''' <summary>
    ''' Insert and update declare no return type, so callers receive the data layer's result as
    ''' Object.
    ''' </summary>
    Public Function InsertFinalResult(ByVal strFinalResult As String, ByVal intGUID As Integer)
        Return objFinalResultDl.InsertFinalResult(strFinalResult, intGUID)
    End Function
    Public Function UpdateFinalResult(ByVal intId As Integer, ByVal strFinalResult As String, ByVal intGUID As Integer)
        Return objFinalResultDl.UpdateFinalResult(intId, strFinalResult, intGUID)
    End Function
    Public Function DeleteFinalResult(ByVal intId As Integer) As Integer
        Return objFinalResultDl.DeleteFinalResult(intId)
    End Function
    ''' <summary>
    ''' intPageIndex and intPageSize go to the data layer as given, with no range check here.
    ''' </summary>
    Public Function GetAllMaster(ByVal intPageIndex As Integer, _
                           ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet
        Return objFinalResultDl.GetAllMaster(intPageIndex, intPageSize, intGUID)
    End Function
    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        Return objFinalResultDl.CheckBeforeDelete(Id, intGUID)
    End Function
    Public Function Get_Final_Result_Count(ByVal Result As String, ByVal Result_id As Integer, ByVal intGUID As Integer) As Integer

        Return objFinalResultDl.Get_Final_Result_Count(Result, Result_id, intGUID)
    End Function
End Class
