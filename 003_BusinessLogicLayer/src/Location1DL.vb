' Builds the location lookup list. It calls one stored procedure through SQLHelper and copies the
' id and name of each row in the first result set into a new Location, in row order.
Imports BusinessLogicLayer
Imports Infrastructure

Public Class Location1DL

    Implements ILocation
    Public Function GetLocationList() As System.Collections.Generic.List(Of BusinessLogicLayer.Location) Implements ILocation.GetLocationList

        Dim dt As New DataTable
        Dim ltrLocation As New List(Of Location)
        Dim strProcName As String = "sp_Web_GetLocationList"
        Dim objSQLHelper As New Infrastructure.SQLHelper
        Dim objLocation As New Location

        dt = objSQLHelper.GetMultipleResultSets(strProcName).Tables(0)
        For Each row As DataRow In dt.Rows
            ' Each row gets its own Location, so the list entries do not share one object.
            objLocation = New Location
            objLocation.Id = row("Location_id")
            objLocation.Name = row("Location")
            ltrLocation.Add(objLocation)

        Next
        Return ltrLocation

    End Function
End Class
