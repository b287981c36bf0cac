' Turns enquiry stage rows from the data layer into EnquiryStage objects. GetEnquiryStageList
' fetches every stage for an intGUID and maps each row through the DataRow overload of
' CreateEnquiryStage. The Integer overload fetches by id and copies the first row whose
' EnquiryStage_Id matches. Nothing is cached, and each call builds a new EnquiryStageDL.
Imports DataAccessLayer
Public Class EnquiryStageBL
    Public Function GetEnquiryStageList(ByVal intGUID As Integer) As List(Of EnquiryStage)
        Dim objEnquiryStageDl As EnquiryStageDL = New EnquiryStageDL
        Dim datatable As DataTable = objEnquiryStageDl.GetAllEnquiryStages(intGUID)

        Dim enquirystagereturn As New List(Of EnquiryStage)
        ' A Nothing table gives an empty list rather than an error. An empty table gives the same
        ' result because the loop never runs.
        If Not (datatable Is Nothing) Then
            Dim dr As DataRow
            For Each dr In datatable.Rows
                enquirystagereturn.Add(CreateEnquiryStage(dr))
            Next
        End If
        Return enquirystagereturn
    End Function
    Private Function CreateEnquiryStage(ByVal objEachRow As DataRow) As EnquiryStage
        Dim objEnquiryStage As New EnquiryStage
        With objEnquiryStage
            .EnquiryStageID = objEachRow("EnquiryStage_Id")
            .EnquiryStage = objEachRow("EnquiryStage")
            ' IIf evaluates both branches, so the Remark cell is read either way, and only a
            ' DBNull is turned into an empty string. The other columns get no such check, and
            ' converting DBNull to String, Date or Integer throws InvalidCastException.
            .Remark = IIf(IsDBNull(objEachRow("Remark")), "", objEachRow("Remark"))
            .CreatedBy = objEachRow("Created_By")
            .CreatedDate = objEachRow("Created_Date")
            .Status = objEachRow("Status")
            .Remark = IIf(IsDBNull(objEachRow("Remark")), "", objEachRow("Remark"))

        End With

        Return objEnquiryStage
    End Function
#Region "Get All EnquiryStage"
    Private Function CreateEnquiryStage(ByVal intEnquiryStageID As Integer)
        Dim objEnquiryStageDL As New EnquiryStageDL
        Dim objEnquiryStage As New EnquiryStage
        Dim objdatatable As DataTable = objEnquiryStageDL.GetEnquiryStage(intEnquiryStageID)
        If Not (objdatatable Is Nothing) Then
            Dim objEachRow As DataRow
            For Each objEachRow In objdatatable.Rows
                ' The rows are scanned rather than taking row 0. If no row matches, the
                ' EnquiryStage comes back with default values: id 0 and Nothing strings.
                If intEnquiryStageID = objEachRow("EnquiryStage_Id") Then
                    objEnquiryStage.EnquiryStageID = objEachRow("EnquiryStage_Id")
                    objEnquiryStage.EnquiryStage = objEachRow("EnquiryStage")
                    objEnquiryStage.Remark = objEachRow("Remark")
                    objEnquiryStage.CreatedBy = objEachRow("Created_By")
                    objEnquiryStage.CreatedDate = objEachRow("Created_Date")
                    objEnquiryStage.Status = objEachRow("Status")
                    objEnquiryStage.Remark = objEachRow("Remark")
                    Exit For
                End If

            Next
        End If

        Return objEnquiryStage
    End Function
#End Region
End Class
