' Forwards publication inserts, updates, deletes, full and paged reads, and delete checks to a
' PublicationDL created with each instance. Unlike the other masters, none of these calls takes a
' GUID.
Imports System.Data
Imports System.Data.SqlClient
Public Class PublicationBL
    Dim objPublicationDL As New DataAccessLayer.PublicationDL()
    ''' <summary>
    ''' InsertPublication, UpdatePublication and DeletePublication declare no return type, so each
    ''' passes the data layer's result back as Object.
    ''' </summary>
    Public Function InsertPublication(ByVal strPublication As String)
        Return objPublicationDL.InsertPublication(strPublication)
    End Function
    Public Function UpdatePublication(ByVal intId As Integer, ByVal strPublication As String)
        Return objPublicationDL.UpdatePublication(intId, strPublication)
    End Function
    Public Function DeletePublication(ByVal intId As Integer)
        Return objPublicationDL.DeletePublication(intId)
    End Function
    Public Function GetAllPublication() As DataTable
        Return objPublicationDL.GetAllPublication()
    End Function
    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer) As DataSet
        Return objPublicationDL.GetAllRecord(intPageIndex, intPageSize)
    End Function
    Public Function CheckBeforeDelete(ByVal Id As Integer) As DataTable
        Return objPublicationDL.CheckBeforeDelete(Id)
    End Function
End Class
