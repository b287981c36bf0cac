Imports Infrastructure

Public Class SourceofEnquiryDL

    Public Function SP_Web_GetSourceofEnquiryList() As DataTable
        Dim objSqlHelper As New SqlHelper
        ' Only the first result set is returned; the procedure is called with no parameters, and
        ' any later sets are ignored.
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetSourceofEnquiryList").Tables(0)
    End Function


End Class
