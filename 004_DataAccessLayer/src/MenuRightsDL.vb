' Reads and writes menu permissions and login records. Each method builds a dictionary of named
' parameters and passes it, with a stored procedure name, to the instance's SqlHelper. Reads go
' through GetMultipleResultSets, and all of them except GetCategorywiseLogin return only the first
' table. Writes go through ExecuteStoredProcedure. The methods share nothing but the helper, so no
' call order is required.
Imports System.Data
Imports System.Data.SqlClient
Public Class MenuRightsDL
    Dim objSqlHelper As New SqlHelper
    Dim dt As System.Data.DataTable
    Private Shared IDt As New DataTable

    Public Function populateMenuName() As DataTable
        '*************************************************
        'Purpose: To Fetch MenuName
        '*************************************************
        Dim MenuDS As DataSet
        Dim StoredProcName As String
        StoredProcName = "SP_GetMenuName"
        MenuDS = objSqlHelper.GetMultipleResultSets(StoredProcName, Nothing)
        Return MenuDS.Tables(0)
    End Function
    Public Sub SaveMenuRecord(ByVal catId As Integer, ByVal UpdatedDT As DataTable)
        '*************************************************
        'Purpose: To Save Record
        '*************************************************
        Dim StoredProcName As String
        Dim MenuSaveParms As Dictionary(Of String, Object)
        ' Each row of UpdatedDT becomes its own procedure call with a fresh dictionary. If one
        ' call throws, the rows before it have already been sent and the rows after it are not.
        For Each dRow As DataRow In UpdatedDT.Rows
            MenuSaveParms = New Dictionary(Of String, Object)
            MenuSaveParms.Add("@Cat_Id", catId)
            ' catId is also used as a column ordinal. For catId 3 the permission is read from
            ' column index 3 of the row, while column 0 holds the menu, so the table's columns
            ' must line up with category ids.
            MenuSaveParms.Add("@Permission", dRow(catId))
            MenuSaveParms.Add("@Menu", dRow(0))
            StoredProcName = "SP_ManagePermission_InsertUpdate"
            objSqlHelper.ExecuteStoredProcedure(StoredProcName, MenuSaveParms, Nothing)
        Next

    End Sub

    Public Function LoadMenuRights(ByVal CatId As Integer) As DataTable
        '*************************************************
        'Purpose: To Fetch Data
        '*************************************************
        Dim MenuRightsDS As DataSet
        Dim MenuRightsStoredProc As String
        Dim Params As Dictionary(Of String, Object)
        MenuRightsStoredProc = "SP_GetMenuRights"
        Params = New Dictionary(Of String, Object)
        Params.Add("@CatId", CatId)
        MenuRightsDS = objSqlHelper.GetMultipleResultSets(MenuRightsStoredProc, Params)
        Return MenuRightsDS.Tables(0)

    End Function

    ''' <summary>
    ''' Show Menu wise user admin
    ''' </summary>
    Public Function GetCategorywiseLogin() As System.Data.DataSet
        Dim MenuRightsDS As DataSet
        Dim MenuRightsStoredProc As String
        MenuRightsStoredProc = "SP_CategorywiseLogin"
        ' The whole DataSet is returned so callers can read every result set the procedure
        ' produces.
        MenuRightsDS = objSqlHelper.GetMultipleResultSets(MenuRightsStoredProc, Nothing)
        Return MenuRightsDS

    End Function


    ''' <summary>
    ''' Validate Login 
    ''' </summary>
    Public Function ValidateLogin(ByVal LoginName As String) As DataTable
        Dim MenuRightsDS As DataSet
        Dim MenuRightsStoredProc As String
        Dim Params As Dictionary(Of String, Object)
        MenuRightsStoredProc = "SP_ValidateLogin"
        Params = New Dictionary(Of String, Object)
        Params.Add("@LoginName", LoginName)
        MenuRightsDS = objSqlHelper.GetMultipleResultSets(MenuRightsStoredProc, Params)
        Return MenuRightsDS.Tables(0)

    End Function
    ''' <summary>
    ''' Insert LoginName 
    ''' </summary>
    Public Function LoginInsert(ByVal params As Dictionary(Of String, Object)) As Integer
        Dim StoredProcName As String
        StoredProcName = "Sp_Login_InsertUpdate"
        ' The caller builds the parameter dictionary, so its keys must match the procedure's
        ' parameter names. The helper's integer result is passed straight back.
        Return objSqlHelper.ExecuteStoredProcedure(StoredProcName, params, Nothing)
    End Function
End Class
