' Loads, saves and deletes organization records through an OrganizationDL created with each
' instance, without changing any argument.
Imports System.Data
Public Class OrganizationBL
    Dim objOrganizationdl As New DataAccessLayer.OrganizationDL()
    Public Function LoadData(ByVal intGUID As Integer) As DataTable
        Return objOrganizationdl.LoadData(intGUID)
    End Function
    ''' <summary>
    ''' All fifteen arguments are forwarded in the same order. Adding or moving a parameter
    ''' therefore means changing both signatures together, or values will land in the wrong slots.
    ''' </summary>
    Public Function InsertUpdate(ByVal intOrgId As Integer, ByVal strOrgName As String, ByVal strAddress As String, ByVal strContactPerson1 As String, ByVal strContactNo1 As String, ByVal strEmailId1 As String, ByVal strContactPerson2 As String, ByVal strContactNo2 As String, ByVal strEmailId2 As String, ByVal strContactPerson3 As String, _
    ByVal strContactNo3 As String, ByVal strEmailId3 As String, ByVal strRemark As String, ByVal strStatus As String, ByVal intGUID As Integer) As Integer
        Return objOrganizationdl.InsertUpdate(intOrgId, strOrgName, strAddress, strContactPerson1, strContactNo1, strEmailId1, strContactPerson2, strContactNo2, strEmailId2, strContactPerson3, strContactNo3, strEmailId3, strRemark, strStatus, intGUID)
    End Function
    ''' <summary>
    ''' A delete carries a remark alongside the organization ID. Both are passed on as given.
    ''' </summary>
    Public Function DeleteRecord(ByVal intOrgId As Integer, ByVal strRemark As String) As Integer
        Return objOrganizationdl.DeleteRecord(intOrgId, strRemark)
    End Function
End Class
