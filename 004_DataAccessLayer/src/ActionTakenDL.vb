' Wraps the action-taken stored procedures behind the shared SqlHelper. Each method packs its
' arguments into a dictionary keyed by SQL parameter name and passes it with the procedure name.
' Writes go through ExecuteStoredProcedure with no output parameters, and reads go through
' GetMultipleResultSets. CheckBeforeDelete lets a caller see whether a record is still referenced
' before calling DeleteActionTaken.
Imports System.Data
Imports System.Data.SqlClient

Public Class ActionTakenDL
    Dim objSqlHelper As New SqlHelper

    ''' <summary>
    ''' Nothing is passed as the output-parameter list, so no value is read back from the
    ''' dictionary; the caller gets only the helper's return value, typed as Object.
    ''' </summary>
    Public Function InsertUpdateActionTaken(ByVal intId As Integer, ByVal strActionTaken As String, ByVal intGUID As Integer) As Object

        Dim strSProc As String = "Sp_ActionTaken_InsertUpdate"

        Dim parameters As New Dictionary(Of String, Object)()
        parameters.Add("@Actiontaken_id", intId)
        parameters.Add("@Action_taken", strActionTaken)
        parameters.Add("@GUID", intGUID)

        Return objSqlHelper.ExecuteStoredProcedure(strSProc, parameters, Nothing)

    End Function

    Public Function DeleteActionTaken(ByVal intId As Integer) As Integer

        Dim strSProc As String = "[Sp_Actiontaken_Delete]"

        Dim parameters As New Dictionary(Of String, Object)()
        parameters.Add("@Actiontaken_id", intId)

        Return objSqlHelper.ExecuteStoredProcedure(strSProc, parameters, Nothing)
    End Function

    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet

        Dim strSProc As String = "SP_Web_GetActionTaken"
        Dim objParam As New Dictionary(Of String, Object)

        objParam.Add("@PageIndex", intPageIndex)
        objParam.Add("@PageSize", intPageSize)
        objParam.Add("@GUID", intGUID)

        Return objSqlHelper.GetMultipleResultSets(strSProc, objParam)
    End Function

    ''' <summary>
    ''' Only the first result table is returned; if the procedure yields no result set, Tables(0)
    ''' throws.
    ''' </summary>
    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        Dim params As New Dictionary(Of String, Object)
        params.Add("@actiontakenId", Id)
        params.Add("@GUID", intGUID)
        Dim ds As DataSet = objSqlHelper.GetMultipleResultSets("Sp_Web_ActionTakenIsUsed", params)
        Return ds.Tables(0)
    End Function

    ''' <summary>
    ''' Uses its own SqlHelper instead of the shared field. Returns column 0 of row 0 as an Integer,
    ''' so an empty result or a non-numeric value raises an exception.
    ''' </summary>
    Public Function Get_Action_Taken_Update(ByVal Action_Taken As String, ByVal Actiontaken_id As Integer, ByVal intGUID As Integer) As Integer
        Dim objclsSqlHelper As SqlHelper = New SqlHelper()
        Dim strSProc As String = "SP_Web_Action_Taken_Update"

        Dim params As New Dictionary(Of String, Object)()
        params.Add("@Action_Taken", Action_Taken)
        params.Add("@Actiontaken_id", Actiontaken_id)
        params.Add("@GUID", intGUID)

        Dim ds As DataSet = objclsSqlHelper.GetMultipleResultSets(strSProc, params)
        Return CInt(ds.Tables(0).Rows(0)(0))
    End Function

End Class
