Imports Infrastructure

Public Class SourceofEnquiryDL

    Public Function SP_Web_GetSourceofEnquiryList() As DataTable
    End Function


End Class
