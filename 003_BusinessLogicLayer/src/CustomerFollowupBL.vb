' Every call is passed straight to a single CustomerFollowupDL created with this object, with no
' checks or reshaping. Each DataSet, DataTable or Integer the caller gets is exactly what the data
' layer returned. The read methods also pass the caller's intGUID through unchanged, while Insert,
' Update and EnquiryCancel do not take one.
Imports DataAccessLayer
Imports EntityFramework
Public Class CustomerFollowupBL
    ''' <summary>
    ''' This one data-layer instance is created along with the business object and is reused by
    ''' every method on it.
    ''' </summary>
    Private objCustomerFollowupDL As New CustomerFollowupDL
    Public Function LoadMasterData(ByVal intGUID As Integer) As DataSet
        Return objCustomerFollowupDL.LoadMasterData(intGUID)
    End Function
    ''' <summary>
    ''' FollowupModeId is sent separately from the Followup entity and reaches the data layer as
    ''' given.
    ''' </summary>
    Public Function Insert(ByVal objFollowup As EntityFramework.Followup, ByVal FollowupModeId As Integer) As Integer
        Return objCustomerFollowupDL.Insert(objFollowup, FollowupModeId)
    End Function
    Public Function GetFollowup_EnquiryWise(ByVal EnquiryId As Integer, ByVal intGUID As Integer) As DataSet
        Return objCustomerFollowupDL.GetFollowup_EnquiryWise(EnquiryId, intGUID)
    End Function

    Public Function Update(ByVal objFollowup As EntityFramework.Followup) As Integer
        Return objCustomerFollowupDL.Update(objFollowup)
    End Function

    Public Function GetFollowupEmployeeName(ByVal intEmployeeId As Integer, ByVal intGUID As Integer) As DataTable
        Return objCustomerFollowupDL.GetFollowupEmployeeName(intEmployeeId, intGUID)
    End Function

    Public Function GetEmployeeId(ByVal strEmployeeName As String, ByVal intGUID As Integer) As DataTable
        Return objCustomerFollowupDL.GetEmployeeId(strEmployeeName, intGUID)
    End Function
    ''' <summary>
    ''' intFinalResult is forwarded untouched, so its meaning and valid values are decided by the
    ''' data layer.
    ''' </summary>
    Public Function EnquiryCancel(ByVal intEnquiryId As Integer, ByVal intFinalResult As Integer) As Integer
        Return objCustomerFollowupDL.EnquiryCancel(intEnquiryId, intFinalResult)
    End Function
End Class
