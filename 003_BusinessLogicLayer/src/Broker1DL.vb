' Loads every broker from a parameterless stored procedure into Broker objects and returns them
' wrapped as the single element of an object list.
Imports System.Data
Imports Infrastructure
Imports BusinessLogicLayer

Public Class Broker1DL

    Public Function GetBrokerList() As List(Of Object)
        Dim Dt As New DataTable
        Dim objBrokerList As New List(Of BusinessLogicLayer.Broker)
        Dim objBroker As BusinessLogicLayer.Broker
        Dim listObject As New List(Of Object)
        Dim strSQL_Select_SP As String = "SP_Web_GetBrokerList"
        Dim objsql As New Infrastructure.SQLHelper
        objBroker = New BusinessLogicLayer.Broker()
        'no parameters required.
        Dt = objsql.GetMultipleResultSets(strSQL_Select_SP, Nothing, Nothing).Tables(0)
        ' Each row becomes a new Broker, with Broker_id mapped to Id and Broker_Name mapped to
        ' Name.
        For Each dr As DataRow In Dt.Rows
            objBroker = New BusinessLogicLayer.Broker()
            objBroker.Id = dr("Broker_id")
            objBroker.Name = dr("Broker_Name")
            objBrokerList.Add(objBroker)
        Next

        ' Callers receive a one-item list whose element is the broker list, even when no rows were
        ' returned.
        listObject.Add(objBrokerList)

        Return listObject
    End Function

End Class
