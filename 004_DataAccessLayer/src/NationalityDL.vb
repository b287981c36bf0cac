' Wraps the nationality stored procedures: insert or update, delete, a paged listing, a usage
' check and a name count used when updating. Each method fills a dictionary of named parameters
' and hands it to a SqlHelper, reading with GetMultipleResultSets or writing with
' ExecuteStoredProcedure. CheckBeforeDelete and DeleteNationality are separate calls, so any rule
' that a used record must not be deleted has to be applied by the caller between them.
Imports System.Data
Imports System.Data.SqlClient
Public Class NationalityDL
    Dim objSqlHelper As New SqlHelper

    ''' <summary>
    ''' Insert and Update Nationality
    ''' </summary>
    Public Function InsertUpdateNationality(ByVal intId As Integer, ByVal strNation As String, ByVal intGUID As Integer)


        Dim StoredProcName As String
        ' The function declares no return type, so it returns the helper's result as Object. The
        ' square brackets only quote the procedure name for SQL Server.
        StoredProcName = "[Sp_Nationality_InsertUpdate]"
        Dim paramss As New Dictionary(Of String, Object)
        paramss.Add("@Nation_Id", intId)
        paramss.Add("@Nation", strNation)
        paramss.Add("@GUID", intGUID)
        Return objSqlHelper.ExecuteStoredProcedure(StoredProcName, paramss, Nothing)
    End Function


    ''' <summary>
    ''' Delete Nationality
    ''' </summary>
    Public Function DeleteNationality(ByVal intId As Integer) As Integer


        Dim StoredProcName As String
        StoredProcName = "SP_Web_Nationality_Delete"
        Dim paramss As New Dictionary(Of String, Object)
        paramss.Add("@Nation_Id", intId)
        Dim intStatus As Integer
        intStatus = objSqlHelper.ExecuteStoredProcedure(StoredProcName, paramss, Nothing)
        Return intStatus
    End Function

    ''' <summary>
    ''' Get All Nationality
    ''' </summary>
    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer,
                                 ByVal intGUID As Integer) As DataSet
        Dim dsData As DataSet
        Dim paramss As New Dictionary(Of String, Object)
        paramss.Add("@PageIndex", intPageIndex)
        paramss.Add("@PageSize", intPageSize)
        paramss.Add("@GUID", intGUID)
        ' The full DataSet is returned so every result set of the paged query reaches the caller,
        ' not only the first table.
        dsData = objSqlHelper.GetMultipleResultSets("SP_Web_GetNationality", paramss)
        Return dsData
    End Function

    ''' <summary>
    ''' Check Record Is Used In Seaman Book then Not allowed for delete
    ''' </summary>
    Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        Dim dt As DataTable
        Dim paramss As New Dictionary(Of String, Object)
        paramss.Add("@nationalityId", Id)
        paramss.Add("@GUID", intGUID)
        dt = objSqlHelper.GetMultipleResultSets("Sp_Web_NationalityIsUsed", paramss).Tables(0)
        Return dt
    End Function

    ''' <summary>
    ''' Get Nationality for Update
    ''' </summary>
    Function Get_Nationality_Update(ByVal Nationality_Name As String, ByVal Nationality_id As Integer, ByVal intGUID As Integer) As Integer
        Dim objCountHelper As New SqlHelper
        Dim dt As DataTable
        Dim StoredProcName As String
        StoredProcName = "SP_Web_Nationality_Count"
        Dim paramss As New Dictionary(Of String, Object)
        paramss.Add("@Nation", Nationality_Name)
        paramss.Add("@Nation_Id", Nationality_id)
        paramss.Add("@GUID", intGUID)
        dt = objCountHelper.GetMultipleResultSets(StoredProcName, paramss).Tables(0)
        ' Returns the first column of the first row, converted implicitly to Integer. An empty
        ' result table makes Rows(0) throw.
        Return dt.Rows(0)(0)
    End Function
End Class
