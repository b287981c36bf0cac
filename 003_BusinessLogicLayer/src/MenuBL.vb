' Forwards a menu request for strvalidFor to the MenuDL created with each instance, and rethrows
' any exception from it.
Imports System.Data
Imports System.Data.SqlClient
Imports Infrastructure
Public Class MenuBL
    Dim objMenuDL As New DataAccessLayer.MenuDL()
    Public Function GetMenu(ByVal strvalidFor As String) As DataTable
        Try
            Return objMenuDL.GetMenu(strvalidFor)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
