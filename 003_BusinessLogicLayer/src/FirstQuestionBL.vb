' Forwards first question operations to one FirstQuestionDL held by the instance: save by id,
' delete, paged list, pre-delete check and count. No step changes arguments or results.
' CheckBeforeDelete and the count are scoped by intGUID, while DeleteFirstQuestion takes only the
' id.
Imports DataAccessLayer
Public Class FirstQuestionBL
    Dim objFirstQuestionDL As FirstQuestionDL = New FirstQuestionDL
    ''' <summary>
    ''' Returns Object, since no return type is declared.
    ''' </summary>
    Public Function InsertUpdateFirstQuestion(ByVal intId As Integer, ByVal strFirstQuestion As String, ByVal intGUID As Integer)
        Return objFirstQuestionDL.InsertUpdateFirstQuestion(intId, strFirstQuestion, intGUID)
    End Function
    Public Function DeleteFirstQuestion(ByVal intId As Integer) As Integer
        Return objFirstQuestionDL.DeleteFirstQuestion(intId)
    End Function
    Public Function GetAllRecord(ByVal intPageIndex As Integer, _
                          ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet
        Return objFirstQuestionDL.GetAllRecord(intPageIndex, intPageSize, intGUID)
    End Function
    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        Return objFirstQuestionDL.CheckBeforeDelete(Id, intGUID)

    End Function
    Public Function Get_First_Question_Count(ByVal FirstQuestion As String, ByVal FirstQuestion_Id As Integer, ByVal intGUID As Integer) As Integer

        Return objFirstQuestionDL.Get_First_Question_Count(FirstQuestion, FirstQuestion_Id, intGUID)
    End Function

End Class
