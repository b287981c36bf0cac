' Passes enquiry type operations straight through to one EnquiryTypeDL created with the instance:
' insert, update, delete, paged listing, a pre-delete check and a count. No method adds logic, so
' results and exceptions are those of the data layer.
Imports DataAccessLayer
Public Class EnquiryTypeBL

    Dim objEnquiryTypeDl As EnquiryTypeDL = New EnquiryTypeDL
    ''' <summary>
    ''' Declared without As, so the result is an Object holding whatever the data layer's
    ''' InsertEnquiryType returns.
    ''' </summary>
    Public Function InsertEnquiryType(ByVal strEnquiryType As String, ByVal intGUID As Integer)
        Return objEnquiryTypeDl.InsertEnquiryType(strEnquiryType, intGUID)
    End Function
    Public Function UpdateEnquiryType(ByVal intId As Integer, ByVal strEnquiryType As String, ByVal intGUID As Integer)
        Return objEnquiryTypeDl.UpdateEnquiryType(intId, strEnquiryType, intGUID)
    End Function
    Public Function DeleteEnquiryType(ByVal intId As Integer) As Integer
        Return objEnquiryTypeDl.DeleteRecord(intId)
    End Function
    Public Function GetAllRecord(ByVal intPageIndex As Integer, _
                         ByVal intPageSize As Integer, ByVal intGUID As Integer) As DataSet
        Return objEnquiryTypeDl.GetAllRecord(intPageIndex, intPageSize, intGUID)
    End Function
    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal intGUID As Integer) As DataTable
        Return objEnquiryTypeDl.CheckBeforeDelete(Id, intGUID)

    End Function
    Public Function Get_Enquiry_Type_Count(ByVal EnquiryType As String, ByVal EnquiryType_Id As Integer, ByVal intGUID As Integer) As Integer

        Return objEnquiryTypeDl.Get_Enquiry_Type_Count(EnquiryType, EnquiryType_Id, intGUID)
    End Function

End Class
