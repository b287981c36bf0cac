' Holds a simple Id and Name pair, plus a stateless service that forwards outbox lookups and
' browse queries to an OutboxDL the caller passes in. Each service call returns the data layer's
' list or table unchanged.
Imports System.Data
Imports System.Data.OleDb
Public Class Outbox
    Public Property Id() As Integer

    Public Property Name() As String

End Class
''' <summary>
''' No data-layer instance is stored here, so the caller creates the OutboxDL, owns it and may reuse
''' it across calls.
''' </summary>
Public Class OutboxService
    Public Function GetModuleNameList(ByVal OutboxDL As OutboxDL) As List(Of Object)
        Return OutboxDL.GetModuleNameList()
    End Function
    Public Function GetSubmittedByList(ByVal OutboxDL As OutboxDL) As List(Of Object)
        Return OutboxDL.GetSubmittedByList()
    End Function
    Public Function GetSMSStatusList(ByVal OutboxDL As OutboxDL) As List(Of Object)
        Return OutboxDL.GetSMSStatusList()
    End Function
    Public Function GetEmailStatusList(ByVal OutboxDL As OutboxDL) As List(Of Object)
        Return OutboxDL.GetEmailStatusList()
    End Function
    Public Function GetAlertBrowseDetails(ByVal OutboxDL As OutboxDL, ByVal filterList As List(Of String), ByVal pageIndex As Integer, ByVal pageSize As Integer, ByVal GUID As Integer) As List(Of Object)
        Return OutboxDL.GetAlertBrowseDetails(filterList, pageIndex, pageSize, GUID)
    End Function
    ''' <summary>
    ''' The export variant takes the same filters and paging but no GUID, and it returns a DataTable
    ''' instead of a list.
    ''' </summary>
    Public Function GetAlertBrowseDetailsforExport(ByVal OutboxDL As OutboxDL, ByVal filterList As List(Of String), ByVal pageIndex As Integer, ByVal pageSize As Integer) As DataTable
        Return OutboxDL.GetAlertBrowseDetailsforExport(filterList, pageIndex, pageSize)
    End Function
End Class
