''' <summary>
''' Runs the stored procedure SP_Web_Get_EnquiryStages through one SqlHelper, passing a single named
''' integer parameter and returning the first table of the resulting DataSet.
''' </summary>
Public Class EnquiryStageDL
    ''' <summary>
    ''' Shared by both lookups of this instance.
    ''' </summary>
    Private mobjDataAccessLayer As New SqlHelper

    ''' <summary>
    ''' Gets All EnquiryStages
    ''' </summary>
    Public Function GetAllEnquiryStages(intGUID As Integer) As DataTable

        Dim objDataSet As DataSet
        Dim arParams As New Dictionary(Of String, Object)
        ' The key must match the procedure's parameter name; GetEnquiryStage sends @EnquiryStageID
        ' to the same procedure instead.
        arParams.Add("@GUID", intGUID)
        objDataSet = mobjDataAccessLayer.GetMultipleResultSets("SP_Web_Get_EnquiryStages", arParams)

        ' Further result sets, if any, are dropped.
        Return objDataSet.Tables(0)

    End Function

    ''' <summary>
    ''' Get EnquiryStage
    ''' </summary>
    Public Function GetEnquiryStage(intEnquiryStageID As Integer) As DataTable

        Dim objDataSet As DataSet
        Dim arParams As New Dictionary(Of String, Object)
        arParams.Add("@EnquiryStageID", intEnquiryStageID)
        objDataSet = mobjDataAccessLayer.GetMultipleResultSets("SP_Web_Get_EnquiryStages", arParams)

        ' Only the first result set is returned.
        Return objDataSet.Tables(0)
    End Function
End Class
