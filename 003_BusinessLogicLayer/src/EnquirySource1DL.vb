' Builds the enquiry source lookup list. It runs one stored procedure through SQLHelper, reads the
' first result set, and copies each row's id and name into an EnquirySource. An empty result set
' gives an empty list.
Imports BusinessLogicLayer
Imports Infrastructure

Public Class EnquirySource1DL

    Implements IEnquirySource
    Public Function GetEnquierySourceList() As System.Collections.Generic.List(Of BusinessLogicLayer.EnquirySource) Implements IEnquirySource.GetEnquierySourceList

        Dim dt As New DataTable
        Dim ltrEnquirySource As New List(Of EnquirySource)
        Dim strProcName As String = "SP_Web_GetEnquierySourceList"
        Dim objSQLHelper As New Infrastructure.SQLHelper

        Dim objEnquirSource As New EnquirySource
        dt = objSQLHelper.GetMultipleResultSets(strProcName).Tables(0)
        For Each row As DataRow In dt.Rows
            ' A new instance per row keeps each list entry separate; if one object were reused,
            ' every entry would end up holding the last row's values.
            objEnquirSource = New EnquirySource
            objEnquirSource.Id = row("SOEnquiry_Id")
            objEnquirSource.Name = row("SourceEnquiry")
            ltrEnquirySource.Add(objEnquirSource)

        Next
        Return ltrEnquirySource

    End Function
End Class
