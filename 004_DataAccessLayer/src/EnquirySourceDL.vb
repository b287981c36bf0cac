''' <summary>
''' Reads enquiry sources for a given GUID through the shared SqlHelper field. Both methods return
''' only the first table of the DataSet that comes back.
''' </summary>
Public Class EnquirySourceDL
    Private mobjDataAccessLayer As New SqlHelper

    ''' <summary>
    ''' Gets All EnquirySources
    ''' </summary>
    Public Function GetAllEnquirySources(intGUID As Integer) As DataTable

        Dim objDataSet As DataSet
        Dim arParams As New Dictionary(Of String, Object)
        arParams.Add("@GUID", intGUID)
        ' Any result sets after the first are dropped; callers see only Tables(0).
        objDataSet = mobjDataAccessLayer.GetMultipleResultSets("SP_Web_Get_EnquirySources", arParams)

        Return objDataSet.Tables(0)

    End Function

    ''' <summary>
    ''' Get EnquirySource
    ''' </summary>
    Public Function GetEnquirySource(intEnquirySourceID As Integer, intGUID As Integer) As DataTable

        Dim objDataSet As DataSet
        Dim arParams As New Dictionary(Of String, Object)

        ' This calls the same procedure as GetAllEnquirySources; the only difference in what is
        ' sent is the added @EnquirySourceID.
        arParams.Add("@EnquirySourceID", intEnquirySourceID)
        arParams.Add("@GUID", intGUID)

        objDataSet = mobjDataAccessLayer.GetMultipleResultSets("SP_Web_Get_EnquirySources", arParams)
        Return objDataSet.Tables(0)
    End Function

End Class
