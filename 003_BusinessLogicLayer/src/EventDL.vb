' Builds the event lookup list. It runs one stored procedure through SQLHelper, reads the first
' result set, and turns each row into a new Events object holding the id and event name. The list
' keeps row order and is empty when no rows come back.
Imports Infrastructure
Imports BusinessLogicLayer

Public Class EventDL

    Implements IEvents

    Public Function GetEventsList() As System.Collections.Generic.List(Of BusinessLogicLayer.Events) Implements IEvents.GetEventsList

        Dim dt As New DataTable
        Dim ltrObjEvent As New List(Of Events)
        Dim strProcName As String = "SP_Web_GetEventList"
        Dim objSQLHelper As New Infrastructure.SQLHelper
        Dim objEvent As New Events
        dt = objSQLHelper.GetMultipleResultSets(strProcName).Tables(0)
        For Each row As DataRow In dt.Rows
            objEvent = New Events
            objEvent.Id = row("Event_Id")                                               ' bind table to BusinessLayer by object creation
            ' A DBNull event name becomes an empty string, so a missing name comes back as ""
            ' rather than failing; the id column gets no such check.
            If Not IsDBNull(row("Event")) Then
                objEvent.Name = row("Event")                                            ' here in row we pass column name
            Else
                objEvent.Name = ""
            End If
            ltrObjEvent.Add(objEvent)

        Next
        Return ltrObjEvent

    End Function
End Class
