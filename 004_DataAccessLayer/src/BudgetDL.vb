' Runs budget-master stored procedures for insert/update, delete, paged listing, an in-use check
' and a name count. Most methods share the SqlHelper held in a class field, while the count method
' builds its own. Write methods return the helper's result, and read methods return a DataSet, the
' first DataTable or a single scalar.
Imports Microsoft.VisualBasic

Imports System
Imports System.Data
Imports System.Security.Cryptography
Imports System.Collections.Generic
Imports System.Data.SqlClient

Public Class BudgetDL
    Dim objSqlHelper As New SqlHelper

    ''' <summary>
    ''' Declared without an As clause, so the helper's result comes back typed as Object.
    ''' </summary>
    Public Function InsertUpdateBudget(ByVal intId As Integer, ByVal strBudget As String, ByVal intGUID As Integer)
        Dim strSP As String = "Sp_Budget_InsertUpdate"
        Dim dicParams As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        dicParams.Add("@Id", intId)
        dicParams.Add("@Name", strBudget)
        dicParams.Add("@GUID", intGUID)

        'return Opearation is Sucess or error on DB side
        Return objSqlHelper.ExecuteStoredProcedure(strSP, dicParams, Nothing)

    End Function

    Public Function DeleteBudget(ByVal intId As Integer) As Integer
        ' The square brackets are part of the name string and are passed to the helper as written.
        Dim strSP As String = "[Sp_Web_Budget_Delete]"

        Dim dic As New Dictionary(Of String, Object)
        dic.Add("@Budget_id", intId)
        Return objSqlHelper.ExecuteStoredProcedure(strSP, dic, Nothing)
    End Function

    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet

        Dim dicSearch As New Dictionary(Of String, Object)
        dicSearch.Add("@PageIndex", intPageIndex)
        dicSearch.Add("@PageSize", intPageSize)
        dicSearch.Add("@GUID", intGUID)
        Dim ds As DataSet
        ds = objSqlHelper.GetMultipleResultSets("SP_Web_GetBudget", dicSearch)
        Return ds
    End Function

    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        Dim dtStage As DataTable
        Dim dicSearch As New Dictionary(Of String, Object)

        dicSearch.Add("@budgetId", Id)
        dicSearch.Add("@GUID", intGUID)
        ' Only the first table is kept; any further result sets from the procedure are dropped.
        dtStage = objSqlHelper.GetMultipleResultSets("Sp_Web_BudgetIsUsed", dicSearch).Tables(0)

        Return dtStage
    End Function

    Public Function Get_Budget_Count(ByVal budget As String, ByVal budget_id As Integer, ByVal intGUID As Integer) As Integer
        ' VB names are case-insensitive, so this local hides the objSqlHelper field for the rest
        ' of the method.
        Dim objSqlhelper As New SqlHelper
        Dim dicSearch As New Dictionary(Of String, Object)
        dicSearch.Add("@budget", budget)
        dicSearch.Add("@budget_id", budget_id)
        dicSearch.Add("@GUID", intGUID)
        Dim ds As DataSet
        ds = objSqlhelper.GetMultipleResultSets("SP_Web_Budget_Count", dicSearch)
        ' First column of the first row, implicitly converted to Integer; a result with no rows
        ' throws on Rows(0).
        Return ds.Tables(0).Rows(0).Item(0)
    End Function

End Class
