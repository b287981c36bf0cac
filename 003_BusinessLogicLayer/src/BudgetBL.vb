''' <summary>
''' Passes budget operations straight to a BudgetDL instance, one created with each BudgetBL and
''' shared by insert/update, delete, paging and the pre-delete check. Get_Budget_Count builds its
''' own local BudgetDL instead. InsertUpdateBudget declares no return type, so its result comes back
''' as Object.
''' </summary>
Public Class BudgetBL

    Dim objBudgetDL As New DataAccessLayer.BudgetDL()

    Public Function InsertUpdateBudget(ByVal intId As Integer, ByVal strBudget As String, ByVal intGUID As Integer)
        Return objBudgetDL.InsertUpdateBudget(intId, strBudget, intGUID)
    End Function

    Public Function DeleteBudget(ByVal intId As Integer) As Integer
        Return objBudgetDL.DeleteBudget(intId)
    End Function

    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet
        Return objBudgetDL.GetAllRecord(intPageIndex, intPageSize, intGUID)
    End Function

    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        Return objBudgetDL.CheckBeforeDelete(Id, intGUID)
    End Function

    Public Function Get_Budget_Count(ByVal budget As String, ByVal budget_id As Integer, ByVal intGUID As Integer) As Integer
        Dim objBudgetDL As New DataAccessLayer.BudgetDL
        Return objBudgetDL.Get_Budget_Count(budget, budget_id, intGUID)
    End Function
End Class
