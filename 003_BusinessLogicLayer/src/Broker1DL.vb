Imports System.Data
Imports Infrastructure
Imports BusinessLogicLayer

Public Class Broker1DL

    ''' <summary>
    ''' Returns a list whose single element is the full broker list, so callers must unwrap the
    ''' element at index 0. With no brokers that element is an empty list.
    ''' </summary>
    Public Function GetBrokerList() As List(Of Object)
        Dim Dt As New DataTable
        Dim SobjacList As New List(Of BusinessLogicLayer.Broker)
        Dim Sobjac As BusinessLogicLayer.Broker
        Dim conList As New List(Of Object)
        Dim strSQL_Select_SP As String = "SP_Web_GetBrokerList"
        Dim objsql_del As New Infrastructure.SQLHelper
        Sobjac = New BusinessLogicLayer.Broker()
        'no parameters required.
        Dt = objsql_del.GetMultipleResultSets(strSQL_Select_SP, Nothing, Nothing).Tables(0)
        For Each dr As DataRow In Dt.Rows
            Sobjac = New BusinessLogicLayer.Broker()
            ' Columns Broker_id and Broker_Name must exist in the first result set, or the lookup
            ' throws.
            Sobjac.Id = dr("Broker_id")
            Sobjac.Name = dr("Broker_Name")
            SobjacList.Add(Sobjac)
        Next

        conList.Add(SobjacList)

        Return conList
    End Function

End Class
