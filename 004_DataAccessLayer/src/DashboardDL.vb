' Fetches the marketing summary for a date range and @GUID, and returns every result set of
' SP_MarketingSummary as one DataSet through the SqlHelper field.
Imports Infrastructure
Imports System.Data.SqlClient

Public Class DashboardDL
    Dim objSqlHelper As New SqlHelper
    Function Getsummary(FromDate As DateTime, ToDate As DateTime, GUID As Integer) As DataSet
        Dim strProcedureName As String = "SP_MarketingSummary"
        Dim arr As New Dictionary(Of String, Object)
        arr.Add("@From_Date", FromDate)
        arr.Add("@To_Date", ToDate)
        arr.Add("@GUID", GUID)
        Return objSqlHelper.GetMultipleResultSets(strProcedureName, arr)
    End Function
End Class
