' Gathers save, delete and lookup calls for many small master lists into one class over a single
' MasterInformationDL. These lists include action taken, budget, city, customer type, enquiry
' type, first question, floor, nationality, position, rooms and sales points. Most methods forward
' their arguments unchanged, and some take intGUID while others do not. GetAllRecord and
' CheckBeforeDelete take a type string, and UpdateData turns the data layer's number into a
' Boolean.
Imports DataAccessLayer
Public Class MasterInformationBL

    Dim objMasterInformationDL As MasterInformationDL = New MasterInformationDL
    ''' <summary>
    ''' Like the other insert and update methods here, it declares no return type, so the data
    ''' layer's result comes back as Object.
    ''' </summary>
    Public Function InsertUpdateActionTaken(ByVal intId As Integer, ByVal strActionTaken As String, ByVal intGUID As Integer)

        Return objMasterInformationDL.InsertUpdateActionTaken(intId, strActionTaken, intGUID)
    End Function
    Public Function InsertUpdateBudget(ByVal intId As Integer, ByVal strBudget As String, ByVal intGUID As Integer)

        Return objMasterInformationDL.InsertUpdateBudget(intId, strBudget, intGUID)
    End Function
    Public Function InsertUpdateCity(ByVal intId As Integer, ByVal strCity As String, ByVal intGUID As Integer)
        Return objMasterInformationDL.InsertUpdateCity(intId, strCity, intGUID)
    End Function
    Public Function InsertUpdateCustomerType(ByVal intId As Integer, ByVal strCustomerType As String, ByVal intGUID As Integer)
        Return objMasterInformationDL.InsertUpdateCustomerType(intId, strCustomerType, intGUID)
    End Function

    'Enquiry Type
    Public Function InsertEnquiryType(ByVal strEnquiryType As String, ByVal intGUID As Integer)
        Return objMasterInformationDL.InsertEnquiryType(strEnquiryType, intGUID)
    End Function
    Public Function UpdateEnquiryType(ByVal intId As Integer, ByVal strEnquiryType As String, ByVal intGUID As Integer)
        Return objMasterInformationDL.UpdateEnquiryType(intId, strEnquiryType, intGUID)
    End Function

    ''' <summary>
    ''' No intGUID is passed for first question, floor, position or sales points, unlike the city,
    ''' budget and other saves above.
    ''' </summary>
    Public Function InsertUpdateFirstQuestion(ByVal intId As Integer, ByVal strFirstQuestion As String)
        Return objMasterInformationDL.InsertUpdateFirstQuestion(intId, strFirstQuestion)
    End Function
    Public Function InsertUpdateFloor(ByVal intId As Integer, ByVal strFloor As String)
        Return objMasterInformationDL.InsertUpdateFloor(intId, strFloor)
    End Function
    Public Function DeleteFloor(ByVal intId As Integer)
        Return objMasterInformationDL.DeleteFloor(intId)
    End Function

    Public Function InsertUpdateNationality(ByVal intId As Integer, ByVal strNation As String, ByVal intGUID As Integer)
        Return objMasterInformationDL.InsertUpdateNationality(intId, strNation, intGUID)
    End Function
    Public Function InsertPosition(ByVal strPosition As String)
        Return objMasterInformationDL.InsertPosition(strPosition)
    End Function
    Public Function UpdatePosition(ByVal intId As Integer, ByVal strPosition As String)
        Return objMasterInformationDL.UpdatePosition(intId, strPosition)
    End Function
    Public Function DeletePosition(ByVal intId As Integer)
        Return objMasterInformationDL.DeletePosition(intId)
    End Function
    ''' <summary>
    ''' strRooms and strNoOfRooms both go through as strings; no numeric parsing happens here.
    ''' </summary>
    Public Function InsertUpdateRooms(ByVal intId As Integer, ByVal strRooms As String, ByVal strNoOfRooms As String, ByVal intGUID As Integer)
        Return objMasterInformationDL.InsertUpdateRooms(intId, strRooms, strNoOfRooms, intGUID)
    End Function
    Public Function InsertUpdateSalesPoints(ByVal intId As Integer, ByVal strSalesPoints As String)
        Return objMasterInformationDL.InsertUpdateSalesPoints(intId, strSalesPoints)
    End Function

  
    ''' <summary>
    ''' strType is handed to the data layer with the page index and size, with no check here.
    ''' </summary>
    Public Function GetAllRecord(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal strType As String) As DataSet
        Return objMasterInformationDL.GetAllRecord(intPageIndex, intPageSize, strType)
    End Function
    Public Function UpdateData(ByRef ds As DataSet) As Boolean
        ' Any nonzero result counts as success: 3 gives True and 0 gives False.
        Return objMasterInformationDL.UpdateData(ds) <> 0
    End Function

    ''' <summary>
    ''' Id and Type are forwarded together unchanged, and the resulting table is returned as is.
    ''' </summary>
    Public Function CheckBeforeDelete(ByVal Id As Integer, ByVal Type As String) As DataTable
        Return objMasterInformationDL.CheckBeforeDelete(Id, Type)
    End Function

End Class
