' Wraps the occupation stored procedures through a SqlHelper: separate insert, update and delete
' calls, a paged listing, a usage check and a name count. Each method builds a named-parameter
' dictionary and then either executes a procedure or reads result sets from it. UpdateOccupation,
' InsertOccupation and DeleteOccupation declare no return type, so each hands back the helper's
' result as Object.
Imports System.Data
Imports System.Data.SqlClient
Public Class OccupationDL
    Dim objsqlhelper As New SqlHelper

    ''' <summary>
    ''' Update Occupation
    ''' </summary>
    Function UpdateOccupation(ByVal intId As Integer, ByVal strOccupation As String,
                              ByVal intGUID As Integer)

        Dim StoredProcName As String
        StoredProcName = "SP_Occupation_Update"
        Dim paramss As New Dictionary(Of String, Object)
        paramss.Add("@id", intId)
        paramss.Add("@Occupation", strOccupation)
        paramss.Add("@GUID", intGUID)
        Return objsqlhelper.ExecuteStoredProcedure(StoredProcName, paramss, Nothing)
    End Function

    ''' <summary>
    ''' Insert Occupation
    ''' </summary>
    Function InsertOccupation(ByVal strOccupation As String, ByVal intGUID As Integer)
        Dim StoredProcName As String
        StoredProcName = "SP_Occupation_Insert"
        Dim paramss As New Dictionary(Of String, Object)
        ' Unlike UpdateOccupation, no id is sent, so the procedure alone decides the new row's
        ' key.
        paramss.Add("@Occupation", strOccupation)
        paramss.Add("@GUID", intGUID)
        Return objsqlhelper.ExecuteStoredProcedure(StoredProcName, paramss, Nothing)
    End Function

    ''' <summary>
    ''' Delete Occupation
    ''' </summary>
    Function DeleteOccupation(ByVal intId As Integer)
        Dim StoredProcName As String
        StoredProcName = "SP_Occupation_Delete"
        Dim paramss As New Dictionary(Of String, Object)
        paramss.Add("@id", intId)
        Return objsqlhelper.ExecuteStoredProcedure(StoredProcName, paramss, Nothing)
    End Function

    ''' <summary>
    ''' Get All Occupation
    ''' </summary>
    Public Function GetAllMaster(ByVal intPageIndex As Integer, ByVal intPageSize As Integer,
                                 ByVal intGUID As Integer) As DataSet
        Dim dsOcc As New DataSet
        Dim strProcName As String
        Dim dictParam As Dictionary(Of String, Object)
        ' The brackets only quote the procedure name. The whole DataSet is returned so callers see
        ' every result set of the paged query, and the New DataSet created above is replaced by
        ' the helper's result.
        strProcName = "[SP_Web_GetOccupation]"
        dictParam = New Dictionary(Of String, Object)
        dictParam.Add("@PageIndex", intPageIndex)
        dictParam.Add("@PageSize", intPageSize)
        dictParam.Add("@GUID", intGUID)
        dsOcc = objsqlhelper.GetMultipleResultSets(strProcName, dictParam)
        Return dsOcc
    End Function

    ''' <summary>
    ''' Check Occupation Is Used In Seaman Then Not Allow For Delete
    ''' </summary>
    Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        Dim dt As DataTable
        Dim strProcName As String
        Dim dictParam As Dictionary(Of String, Object)
        strProcName = "SP_Web_OccupationIsUsed"
        dictParam = New Dictionary(Of String, Object)
        ' The occupation id is sent under the name @Occupation, not @id as in DeleteOccupation.
        ' Each key must match the parameter name of the procedure being called.
        dictParam.Add("@Occupation", Id)
        dictParam.Add("@GUID", intGUID)
        dt = objsqlhelper.GetMultipleResultSets(strProcName, dictParam).Tables(0)
        Return dt
    End Function

    Public Function Get_Occupation_Update(ByVal OccupationName As String, ByVal Occupation_id As Integer,
                                          ByVal intGUID As Integer) As Integer
        Dim objCountHelper As New SqlHelper
        Dim dt As DataTable
        Dim StoredProcName As String
        StoredProcName = "SP_Web_Occupation_Count"
        Dim paramss As New Dictionary(Of String, Object)
        paramss.Add("@Occupation", OccupationName)
        paramss.Add("@Occupation_id", Occupation_id)
        paramss.Add("@GUID", intGUID)
        dt = objCountHelper.GetMultipleResultSets(StoredProcName, paramss).Tables(0)
        ' The first cell of the first row is returned, converted implicitly to Integer. If the
        ' procedure returns no rows, Rows(0) throws.
        Return dt.Rows(0)(0)
    End Function
End Class
