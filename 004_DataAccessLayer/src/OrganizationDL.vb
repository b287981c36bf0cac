' Reads and maintains working-organization records through three stored procedures. One loads
' details for a GUID, one inserts or updates a record with up to three contacts, and one deletes a
' record along with a remark. Each method builds a named-parameter dictionary and passes it to the
' class's single SqlHelper.
Imports System.Data

Public Class OrganizationDL

    Private objDataAccessLayer As New SqlHelper

    '*************************************************
    'Report Name :  OrganizationDL
    'Purpose     :  To get details of Working Organization.
    '*************************************************

    ''' <summary>
    ''' Load Dashboard
    ''' </summary>
    Public Function LoadData(ByVal intGUID As Integer) As DataTable

        Dim strStoredProc As String
        Dim param As Dictionary(Of String, Object)
        Dim dsApplicantDashboard As New DataSet
        strStoredProc = "SP_Web_GetOrganization_Details"
        param = New Dictionary(Of String, Object)
        param.Add("@GUID", intGUID)
        dsApplicantDashboard = objDataAccessLayer.GetMultipleResultSets(strStoredProc, param)
        ' Only the first result table is returned, so any further result sets are dropped. The New
        ' DataSet declared above is replaced by the helper's result.
        Return dsApplicantDashboard.Tables(0)

    End Function


    ''' <summary>
    '''     Add/Update record to Orhanization table
    ''' </summary>
    Public Function InsertUpdate(ByVal intOrgId As Integer, ByVal strOrgName As String, ByVal strAddress As String, ByVal strContactPerson1 As String, ByVal strContactNo1 As String, ByVal strEmailId1 As String, ByVal strContactPerson2 As String, ByVal strContactNo2 As String, ByVal strEmailId2 As String, ByVal strContactPerson3 As String, ByVal strContactNo3 As String, ByVal strEmailId3 As String, ByVal strRemark As String, ByVal strStatus As String, ByVal intGUID As Integer) As Integer

        Dim strStoredProc As String
        Dim param As Dictionary(Of String, Object)
        Dim intOrgSaved As Integer
        strStoredProc = "SP_RegOrgMaster_InsertUpdate"
        param = New Dictionary(Of String, Object)
        ' All fifteen arguments are positional and thirteen of them are adjacent strings. A caller
        ' that swaps two of them still compiles but sends values under the wrong parameter names,
        ' so keep this order in step with the procedure.
        param.Add("@OrgId", intOrgId)
        param.Add("@OrgName", strOrgName)
        param.Add("@Address", strAddress)
        param.Add("@ContactPersonName1", strContactPerson1)
        param.Add("@ContactNo1", strContactNo1)
        param.Add("@EmailId1", strEmailId1)
        param.Add("@ContactPersonName2", strContactPerson2)
        param.Add("@ContactNo2", strContactNo2)
        param.Add("@EmailId2", strEmailId2)
        param.Add("@ContactPersonName3", strContactPerson3)
        param.Add("@ContactNo3", strContactNo3)
        param.Add("@EmailId3", strEmailId3)
        param.Add("@Remark", strRemark)
        param.Add("@Status", strStatus)
        param.Add("@GUID", intGUID)
        intOrgSaved = objDataAccessLayer.ExecuteStoredProcedure(strStoredProc, param, Nothing)
        Return intOrgSaved

    End Function

    ''' <summary>
    '''     Delete record to Orhanization table
    ''' </summary>
    Public Function DeleteRecord(ByVal intOrgId As Integer, ByVal strRemark As String) As Integer

        Dim param As Dictionary(Of String, Object)
        Dim intStatus As Integer
        param = New Dictionary(Of String, Object)
        param.Add("@OrgId", intOrgId)
        ' Unlike InsertUpdate, no GUID is sent, only the id and the remark.
        param.Add("@Remark", strRemark)
        intStatus = objDataAccessLayer.ExecuteStoredProcedure("SP_RegOrgMaster_Delete", param, Nothing)
        Return intStatus

    End Function

End Class
