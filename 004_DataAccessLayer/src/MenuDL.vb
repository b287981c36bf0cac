' Fetches the menu for one validity type by calling a stored procedure through the class's
' SqlHelper and returning only its first result table. Any exception is rethrown to the caller.
Imports System.Data
Public Class MenuDL

    Dim objSqlHelper As New SqlHelper
    ''' <summary>
    ''' Get Menu 
    ''' </summary>
    Public Function GetMenu(ByVal strvalidFor As String) As System.Data.DataTable
        Try
            Dim paramss As New Dictionary(Of String, Object)
            paramss.Add("@ValidForType", strvalidFor)
            Return objSqlHelper.GetMultipleResultSets("Sp_Web_GetMenu", paramss).Tables(0)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
