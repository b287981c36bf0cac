''' <summary>
''' Declares one paged report query, filtered by report type, DND number and email id, that returns
''' a DataSet.
''' </summary>
Public Interface IReport
    Function GetReportList(ByVal ReportType As Integer, ByVal DNDNumber As String, ByVal EmailId As String, ByVal pageIndex As Integer, ByVal pageSize As Integer) As DataSet
End Interface
