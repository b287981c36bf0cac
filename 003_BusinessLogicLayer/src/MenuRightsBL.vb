' Serves menu-rights and login lookups by delegating to one MenuRightsDL held for the life of each
' instance. Reads pass straight through, while LoginInsert first packs its values into a
' dictionary.
Imports System.Data
Imports System.Data.SqlClient
Imports DataAccessLayer
Imports Infrastructure
Public Class MenuRightsBL
    Dim objMenuRights As New MenuRightsDL()
    Public Function GetMenuRights(ByVal CatId As Integer) As DataTable
        Return objMenuRights.LoadMenuRights(CatId)
    End Function

    Public Function GetCategorywiseLogin() As DataSet
        Return objMenuRights.GetCategorywiseLogin()
    End Function
    Public Function ValidateLogin(ByVal LoginName As String) As DataTable
        Return objMenuRights.ValidateLogin(LoginName)
    End Function


    Public Function LoginInsert(ByVal Login_Id As Integer, ByVal Cat_Id As Integer, ByVal LoginName As String) As Integer
        ' The keys carry the @ prefix used for SQL parameter names, and the dictionary is handed
        ' to the data layer exactly as built.
        Dim pList_Login As New Dictionary(Of String, Object)
        pList_Login.Add("@Login_Id", Login_Id)
        pList_Login.Add("@Cat_Id", Cat_Id)
        pList_Login.Add("@LoginName", LoginName)
        Return objMenuRights.LoginInsert(pList_Login)
    End Function
End Class
