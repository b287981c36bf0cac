' Forwards a paged report-list request to a ReportDL the caller supplies and returns its DataSet
' unchanged; the class keeps no state.
Imports DataAccessLayer
Public Class ReportService
    Function GetReportList(ByVal ReportDL As ReportDL, ByVal ReportType As Integer, ByVal DNDNumber As String, ByVal EmailId As String, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByVal GUID As Integer) As System.Data.DataSet
        GetReportList = ReportDL.GetReportList(ReportType, DNDNumber, EmailId, pageIndex, pageSize, GUID)
    End Function
End Class
