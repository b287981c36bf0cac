''' <summary>
''' Pages of the alert reports: the DND numbers and the e-mail unsubscribers that AlertDL records.
''' </summary>
Public Class ReportDL
    Dim objSqlHelper As New SqlHelper

    Public Function GetReportList(ByVal ReportType As Integer, ByVal DNDNumber As String, ByVal EmailId As String, ByVal pageIndex As Integer, ByVal pageSize As Integer, ByVal GUID As Integer) As DataSet
        Dim objParams As New Dictionary(Of String, Object)
        objParams.Add("@ReportType", ReportType)
        objParams.Add("@DNDNumber", DNDNumber)
        objParams.Add("@EmailId", EmailId)
        objParams.Add("@PageIndex", pageIndex)
        objParams.Add("@PageSize", pageSize)
        objParams.Add("@GUID", GUID)
        Return objSqlHelper.GetMultipleResultSets("SP_Web_GetReportList", objParams)
    End Function
End Class
