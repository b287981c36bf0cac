' Declares four parameterless lookups that return Outbox lists, and a paged alert browse query
' returned either as objects or as a DataTable for export.
Imports EntityFramework

Public Interface IOutbox
    Function GetModuleNameList() As List(Of Outbox)
    Function GetSubmittedByList() As List(Of Outbox)
    Function GetSMSStatusList() As List(Of Outbox)
    Function GetEmailStatusList() As List(Of Outbox)
    ''' <summary>
    ''' Both browse methods take the same filter strings and paging values, so one filter list and
    ''' page can be passed to either method.
    ''' </summary>
    Function GetAlertBrowseDetails(ByVal filterList As List(Of String), ByVal pageIndex As Integer, ByVal pageSize As Integer) As List(Of Object)
    Function GetAlertBrowseDetailsforExport(ByVal filterList As List(Of String), ByVal pageIndex As Integer, ByVal pageSize As Integer) As DataTable
End Interface
