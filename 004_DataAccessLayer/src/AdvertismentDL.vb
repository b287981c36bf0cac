' Data access for advertisement sources and their project links. Callers build the parameter
' dictionaries themselves and own the key names, which go straight to stored procedures through
' one SqlHelper. InsertUpdateRecord and GetEnquiryCount also take a list of output names and
' return a value read back from the dictionary after the call. The other methods return the
' helper's count or DataSet unchanged.
Imports System.Data
Imports System.Data.SqlClient

Public Class AdvertismentDL
    Private mobjSQLHelper As New SqlHelper

    Public Function InsertUpdateRecord(ByVal params As Dictionary(Of String, Object), ByVal outparams As List(Of String)) As Int32
        Dim intRowsAffected As Int32 = 0

        intRowsAffected = mobjSQLHelper.ExecuteStoredProcedure("SP_Source_InsertUpdate", params, outparams)

        Return CInt(params("@sourceId"))

    End Function

    Public Function DeleteRecord(ByVal params As Dictionary(Of String, Object)) As Int32

        Return mobjSQLHelper.ExecuteStoredProcedure("SP_Source_Delete", params, Nothing)

    End Function

    Public Function GetAllSource(ByVal params As Dictionary(Of String, Object)) As DataSet
        Return mobjSQLHelper.GetMultipleResultSets("Sp_GetAllSource", params)
    End Function

    Public Function FillDropdown() As DataSet
        Return mobjSQLHelper.GetMultipleResultSets("SP_GetMasterForAdvertisment", Nothing)
    End Function

    Public Function InsertUpdateSourceProject(ByVal params As Dictionary(Of String, Object)) As Int32
        Return mobjSQLHelper.ExecuteStoredProcedure("SP_Sourceproject_Insert", params, Nothing)
    End Function

    Public Function DeleteSourceProject(ByVal params As Dictionary(Of String, Object)) As Int32
        Return mobjSQLHelper.ExecuteStoredProcedure("SP_Sourceproject_Delete", params, Nothing)
    End Function

    Public Function GetAllSourceForEdit(ByVal params As Dictionary(Of String, Object)) As DataSet
        Return mobjSQLHelper.GetMultipleResultSets("Sp_GetSource", params)
    End Function

    Public Function GetEnquiryCount(ByVal params As Dictionary(Of String, Object), ByVal outparams As List(Of String)) As Int32
        Dim intRowsAffected As Int32 = 0

        intRowsAffected = mobjSQLHelper.ExecuteStoredProcedure("SP_GetEnquiryCount_Source", params, outparams)

        Return CInt(params("@count"))

    End Function
    ''' <summary>
    ''' Returns only the first table of the result, so a procedure that yields no result set makes
    ''' Tables(0) throw.
    ''' </summary>
    Public Function CheckBeforeDelete(ByVal params As Dictionary(Of String, Object)) As DataTable
        Dim ds As DataSet = mobjSQLHelper.GetMultipleResultSets("Sp_AdvertismentIsUsed", params)
        Return ds.Tables(0)
    End Function

End Class
