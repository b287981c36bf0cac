''' <summary>
''' Handles enquiry type records. Each method builds a parameter dictionary and passes it to one
''' stored procedure through the shared SqlHelper field. Writes use ExecuteStoredProcedure and
''' return its result. Reads use GetMultipleResultSets and return the whole DataSet, its first
''' table, or a single cell. CheckBeforeDelete and Get_Enquiry_Type_Count only query; nothing here
''' calls them before a write, so any ordering is up to the caller.
''' </summary>
Public Class EnquiryTypeDL
    Private objSqlHelper As New SqlHelper
    ''' <summary>
    ''' Insert sends only the name and GUID, with no id, and returns the procedure's result as an
    ''' untyped Object.
    ''' </summary>
    Public Function InsertEnquiryType(ByVal strEnquiryType As String, ByVal intGUID As Integer) As Object ' INSERT 
        Const SP_NAME As String = "Sp_EnquiryType_Insert"
        Dim arParams As New Dictionary(Of String, Object)
        arParams.Add("@Enquirytype", strEnquiryType)
        arParams.Add("@GUID", intGUID)
        Return objSqlHelper.ExecuteStoredProcedure(SP_NAME, arParams)


    End Function
    Public Function UpdateEnquiryType(ByVal intId As Integer, ByVal strEnquiryType As String, ByVal intGUID As Integer) As Object 'UPDATE
        Const SP_NAME As String = "Sp_Enquirytype_Update"
        Dim arParams As New Dictionary(Of String, Object)
        arParams.Add("@Enquirytype_id", intId)
        arParams.Add("@Enquirytype", strEnquiryType)
        arParams.Add("@GUID", intGUID)
        Return objSqlHelper.ExecuteStoredProcedure(SP_NAME, arParams)


    End Function

    Public Function DeleteRecord(ByVal intId As Integer) As Integer 'DELETE
        Const strSPName As String = "Sp_Enquirytype_delete"
        Dim intStatus As Integer
        Dim arParams As New Dictionary(Of String, Object)
        arParams.Add("@Enquirytype_id", intId)
        intStatus = objSqlHelper.ExecuteStoredProcedure(strSPName, arParams)
        Return intStatus


    End Function

    ''' <summary>
    ''' The caller builds the whole dictionary, so its keys must match the parameters
    ''' Sp_GetAllEnquiryType expects. The full DataSet is returned.
    ''' </summary>
    Public Function GetAllEnquiryType(ByVal params As Dictionary(Of String, Object)) As DataSet
        Dim objds As DataSet
        objds = objSqlHelper.GetMultipleResultSets("Sp_GetAllEnquiryType", params)
        Return objds
    End Function

    ''' <summary>
    ''' The paging values are passed through unchanged. The whole DataSet is returned so the caller
    ''' can read every result set the procedure produces.
    ''' </summary>
    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet 'GET ALL RECORD

        Dim objDataSet As DataSet
        Dim arParams As New Dictionary(Of String, Object)
        arParams.Add("@PageIndex", intPageIndex)
        arParams.Add("@PageSize", intPageSize)
        arParams.Add("@GUID", intGUID)
        objDataSet = objSqlHelper.GetMultipleResultSets("SP_Web_GetEnquirytype", arParams)

        Return objDataSet

    End Function
    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable

        Dim dt As DataTable

        Dim params As New Dictionary(Of String, Object)
        params.Add("@Enquirytype_id", Id)
        params.Add("@GUID", intGUID)
        ' Only the first result set is returned; whether the type counts as used is decided by the
        ' procedure's rows.
        dt = objSqlHelper.GetMultipleResultSets("Sp_Web_EnquiryTypeIsUsed", params).Tables(0)

        Return dt
    End Function
    Public Function Get_Enquiry_Type_Count(EnquiryType As String, EnquiryType_Id As Integer, ByVal intGUID As Integer) As Integer
        Dim Params As New Dictionary(Of String, Object)
        Params.Add("@EnquiryType", EnquiryType)
        Params.Add("@EnquiryType_Id", EnquiryType_Id)
        Params.Add("@GUID", intGUID)
        Dim EnquiryTypeCount As Integer
        ' Reads the first column of the first row and converts it to Integer. An empty result set
        ' throws here, because Rows(0) does not exist.
        EnquiryTypeCount = objSqlHelper.GetMultipleResultSets("SP_Web_Enquiry_Type_Count", Params).Tables(0).Rows(0).Item(0)
        Return EnquiryTypeCount
    End Function
End Class
