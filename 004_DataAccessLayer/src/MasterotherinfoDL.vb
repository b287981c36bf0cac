' Runs named stored procedures through one SqlHelper instance and hands back their results, either
' as a whole DataSet, its first table, a single integer read from the first cell, or the helper's
' integer status. Every method follows the same path: build a fresh dictionary of named
' parameters, pass it with a procedure name to the helper, then return or unwrap what comes back.
' GetAllMaster and CheckDeleteRecord choose the procedure and parameter names from a type key
' string, while the Get_..._Count methods each have a fixed procedure. The helper is the only
' state shared between calls, and nothing in the class requires the methods to be called in any
' order.
Imports System.Data.SqlClient
Imports System.Data

Public Class MasterotherinfoDL
    ''' <summary>
    ''' Created once per MasterotherinfoDL object and reused by every method, so all calls on one
    ''' instance go through the same helper; the class keeps no other data between calls.
    ''' </summary>
    Dim objsqlhelper As New SqlHelper

    ''' <summary>
    ''' Returns only Tables(0) of the result, so any further result sets the procedure produces are
    ''' dropped; if it returns no table at all, indexing Tables(0) throws instead of returning
    ''' Nothing.
    ''' </summary>
    Public Function GetAllCity(ByVal intGUID As Integer) As DataTable
        Dim dt As DataTable
        Dim strParam As New Dictionary(Of String, Object)

        strParam.Add("@GUID", intGUID)
        dt = objsqlhelper.GetMultipleResultSets("SP_Web_GetCity", strParam).Tables(0)
        Return dt
    End Function

    Public Function InsertUpdateRecord(ByVal intId As Integer, ByVal intId2 As Integer, ByVal strDec1 As String, ByVal strDec2 As String, ByVal strDec3 As String, ByVal strDec4 As String, ByVal strDec5 As String, ByVal strDec6 As String, ByVal strCreatedBy As String, ByVal dtCreatedDate As Date, ByVal inttag As Integer, ByVal intCityId As Integer, ByVal intGUID As Integer) As Integer
        Dim intResult As Integer
        Dim strProcName As String = "Sp_Master_InsertUpdate"
        Dim strParam As New Dictionary(Of String, Object)()

        strParam.Add("@Id1", intId)
        strParam.Add("@Id2", intId2)
        strParam.Add("@Desc1", strDec1)
        strParam.Add("@Desc2", strDec2)
        strParam.Add("@Desc3", strDec3)
        strParam.Add("@Desc4", strDec4)
        strParam.Add("@Desc5", strDec5)
        strParam.Add("@Desc6", strDec6)
        strParam.Add("@Created_By", strCreatedBy)
        strParam.Add("@Created_Date", dtCreatedDate)
        strParam.Add("@tag", inttag)
        strParam.Add("@City_ID", intCityId)
        strParam.Add("@GUID", intGUID)
        ' The Integer returned by ExecuteStoredProcedure is handed back unchanged.
        intResult = objsqlhelper.ExecuteStoredProcedure(strProcName, strParam, Nothing)

        Return intResult
    End Function
    Public Function DeleteRecord(ByVal intId As Integer, ByVal inttag As Integer) As Integer
        Dim strProcName As String = "Sp_Master_Delete"
        Dim strParam As New Dictionary(Of String, Object)()
        Dim intResult As Integer

        strParam.Add("@Id1", intId)
        strParam.Add("@tag", inttag)
        intResult = objsqlhelper.ExecuteStoredProcedure(strProcName, strParam, Nothing)

        Return intResult
    End Function
    ''' <summary>
    ''' Unlike GetAllCity, this hands back the whole DataSet, so the caller sees every result set
    ''' the procedure returns and must pick the tables itself.
    ''' </summary>
    Public Function ShowAllRecord(ByVal intGUID As Integer) As DataSet
        Dim strParam As New Dictionary(Of String, Object)
        Dim ds As DataSet
        strParam.Add("@GUID", intGUID)
        ds = objsqlhelper.GetMultipleResultSets("SP_Web_Master_Show", strParam)
        Return ds
    End Function
    Public Function GetAllMaster(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal strType As String, ByVal intGUID As Integer) As DataSet
        Dim ds As New DataSet
        Dim strParam As Dictionary(Of String, Object)
        ' These ten type keys are the same ones CheckDeleteRecord switches on, so a new master
        ' type needs a case in both methods before it can be both listed and checked.
        Select Case strType
            Case "Area_Requirement"
                strParam = New Dictionary(Of String, Object)
                strParam.Add("@PageIndex", intPageIndex)
                strParam.Add("@PageSize", intPageSize)
                strParam.Add("@GUID", intGUID)
                ds = objsqlhelper.GetMultipleResultSets("SP_Web_GetAreaRequirement", strParam)
            Case "Funding_Source"
                strParam = New Dictionary(Of String, Object)
                strParam.Add("@PageIndex", intPageIndex)
                strParam.Add("@PageSize", intPageSize)
                strParam.Add("@GUID", intGUID)
                ds = objsqlhelper.GetMultipleResultSets("SP_Web_GetSOFunding", strParam)
            Case "Enquiry_Source"
                strParam = New Dictionary(Of String, Object)
                strParam.Add("@PageIndex", intPageIndex)
                strParam.Add("@PageSize", intPageSize)
                strParam.Add("@GUID", intGUID)
                ds = objsqlhelper.GetMultipleResultSets("SP_Web_GetSOEnquiry", strParam)
            Case "Enquiry_Stage"
                strParam = New Dictionary(Of String, Object)
                strParam.Add("@PageIndex", intPageIndex)
                strParam.Add("@PageSize", intPageSize)
                strParam.Add("@GUID", intGUID)
                ds = objsqlhelper.GetMultipleResultSets("SP_Web_GetEnquiryStage", strParam)
            Case "Community"
                strParam = New Dictionary(Of String, Object)
                strParam.Add("@PageIndex", intPageIndex)
                strParam.Add("@PageSize", intPageSize)
                strParam.Add("@GUID", intGUID)
                ds = objsqlhelper.GetMultipleResultSets("SP_Web_GetCommunity", strParam)
            Case "Parking_Type"
                strParam = New Dictionary(Of String, Object)
                strParam.Add("@PageIndex", intPageIndex)
                strParam.Add("@PageSize", intPageSize)
                strParam.Add("@GUID", intGUID)
                ds = objsqlhelper.GetMultipleResultSets("SP_Web_GetParkingTypeData", strParam)
            Case "Prospect_Location"
                strParam = New Dictionary(Of String, Object)
                strParam.Add("@PageIndex", intPageIndex)
                strParam.Add("@PageSize", intPageSize)
                strParam.Add("@GUID", intGUID)
                ds = objsqlhelper.GetMultipleResultSets("SP_Web_GetProspectLocation", strParam)
            Case "Prospect_Grade"
                strParam = New Dictionary(Of String, Object)
                strParam.Add("@PageIndex", intPageIndex)
                strParam.Add("@PageSize", intPageSize)
                strParam.Add("@GUID", intGUID)
                ds = objsqlhelper.GetMultipleResultSets("SP_Web_GetProspectGrade", strParam)
            Case "Parking"
                strParam = New Dictionary(Of String, Object)
                strParam.Add("@PageIndex", intPageIndex)
                strParam.Add("@PageSize", intPageSize)
                strParam.Add("@GUID", intGUID)
                ds = objsqlhelper.GetMultipleResultSets("SP_Web_GetParking", strParam)
            Case "Followup_Mode"
                strParam = New Dictionary(Of String, Object)
                strParam.Add("@PageIndex", intPageIndex)
                strParam.Add("@PageSize", intPageSize)
                strParam.Add("@GUID", intGUID)
                ds = objsqlhelper.GetMultipleResultSets("SP_Web_GetFollowupMode", strParam)
            ' Any other key falls here, including Nothing, which VB compares as an empty string.
            ' The method then returns Nothing rather than an empty DataSet, so callers must test
            ' for Nothing before reading Tables.
            Case Else
                Return Nothing
        End Select


        Return ds
    End Function


    Public Function CheckDeleteRecord(ByVal id As String, ByVal Type As String, ByVal intGUID As Integer) As DataTable
        Dim dt As New DataTable
        Dim strParam As Dictionary(Of String, Object)

        Select Case Type
            Case "Area_Requirement"
                strParam = New Dictionary(Of String, Object)
                strParam.Add("@AreaRequirement_Id", id)
                strParam.Add("@GUID", intGUID)
                dt = objsqlhelper.GetMultipleResultSets("SP_Web_AreaRequirementIsUsed", strParam).Tables(0)
            Case "Funding_Source"
                strParam = New Dictionary(Of String, Object)
                strParam.Add("@SOFunding_Id", id)
                strParam.Add("@GUID", intGUID)
                dt = objsqlhelper.GetMultipleResultSets("SP_Web_SOFundingIsUsed", strParam).Tables(0)
            Case "Enquiry_Source"
                strParam = New Dictionary(Of String, Object)
                strParam.Add("@SOEnquiry_Id", id)
                strParam.Add("@GUID", intGUID)
                dt = objsqlhelper.GetMultipleResultSets("SP_Web_SOEnquiryIsUsed", strParam).Tables(0)
            ' Only the id is sent here, and intGUID is not passed. The Prospect_Grade and
            ' Followup_Mode cases below do the same, while every other case adds @GUID.
            Case "Enquiry_Stage"
                strParam = New Dictionary(Of String, Object)
                strParam.Add("@EnquiryStage_Id", id)
                dt = objsqlhelper.GetMultipleResultSets("SP_Web_EnquiryStageIsUsed", strParam).Tables(0)
            Case "Community"
                strParam = New Dictionary(Of String, Object)
                strParam.Add("@Community_Id", id)
                strParam.Add("@GUID", intGUID)
                dt = objsqlhelper.GetMultipleResultSets("SP_Web_CommunityIsUsed", strParam).Tables(0)
            ' The parking-type id goes under @Parking_Type, the same parameter name
            ' Get_Parking_Count and Get_ParkingType_Count use for a parking-type id.
            Case "Parking_Type"
                strParam = New Dictionary(Of String, Object)
                strParam.Add("@Parking_Type", id)
                strParam.Add("@GUID", intGUID)
                dt = objsqlhelper.GetMultipleResultSets("SP_Web_ParkingTypeIsUsed", strParam).Tables(0)
            Case "Prospect_Location"
                strParam = New Dictionary(Of String, Object)
                strParam.Add("@ProspectLocation_Id", id)
                strParam.Add("@GUID", intGUID)
                dt = objsqlhelper.GetMultipleResultSets("SP_Web_ProspectLocationIsUsed", strParam).Tables(0)
            Case "Prospect_Grade"
                strParam = New Dictionary(Of String, Object)
                strParam.Add("@ProspectGrade_Id", id)
                dt = objsqlhelper.GetMultipleResultSets("SP_Web_ProspectGradeIsUsed", strParam).Tables(0)
            Case "Parking"
                strParam = New Dictionary(Of String, Object)
                strParam.Add("@Parking_Id", id)
                strParam.Add("@GUID", intGUID)
                dt = objsqlhelper.GetMultipleResultSets("SP_Web_ParkingIsUsed", strParam).Tables(0)
            Case "Followup_Mode"
                strParam = New Dictionary(Of String, Object)
                strParam.Add("@FollowupMode_Id", id)
                dt = objsqlhelper.GetMultipleResultSets("SP_Web_FollowupModeIsUsed", strParam).Tables(0)
            Case Else
                Return Nothing
        End Select

        Return dt
    End Function

    ''' <summary>
    ''' All the Get_..._Count methods share this pattern. They send the text value, its id and the
    ''' GUID to one procedure, then read the first column of the first row. If the procedure returns
    ''' one row holding 3, the method returns 3. An empty first table makes Rows(0) throw, so the
    ''' procedure must always return a row.
    ''' </summary>
    Public Function Get_Area_Requirement_Count(ByVal Area_Requirement As String, ByVal AreaRequirement_Id As Integer, ByVal intGUID As Integer) As Integer
        Dim dt As DataTable
        Dim strParam As New Dictionary(Of String, Object)

        strParam.Add("@Area_Requirement", Area_Requirement)
        strParam.Add("@AreaRequirement_Id", AreaRequirement_Id)
        strParam.Add("@GUID", intGUID)
        dt = objsqlhelper.GetMultipleResultSets("SP_Web_Area_Requirement_Count", strParam).Tables(0)
        ' The cell is an Object converted implicitly to Integer on return. A DBNull cell throws
        ' InvalidCastException. A fractional numeric value is rounded to even, so 2.5 becomes 2
        ' and 3.5 becomes 4.
        Return dt.Rows(0).Item(0)
    End Function
    Public Function Get_Community_Count(ByVal Community As String, ByVal Community_Id As Integer, ByVal intGUID As Integer) As Integer
        Dim dt As DataTable
        Dim strParam As New Dictionary(Of String, Object)

        strParam.Add("@Community", Community)
        strParam.Add("@Community_Id", Community_Id)
        strParam.Add("@GUID", intGUID)
        dt = objsqlhelper.GetMultipleResultSets("SP_Web_Community_Count", strParam).Tables(0)
        Return dt.Rows(0).Item(0)
    End Function
    Public Function Get_Enquiry_Source_Count(ByVal SourceEnquiry As String, ByVal SOEnquiry_Id As Integer, ByVal intGUID As Integer) As Integer
        Dim dt As DataTable
        Dim strParam As New Dictionary(Of String, Object)

        strParam.Add("@SourceEnquiry", SourceEnquiry)
        strParam.Add("@SOEnquiry_Id", SOEnquiry_Id)
        strParam.Add("@GUID", intGUID)
        dt = objsqlhelper.GetMultipleResultSets("SP_Web_Enquiry_Source_Count", strParam).Tables(0)
        Return dt.Rows(0).Item(0)
    End Function
    Public Function Get_Enquiry_Stage_Count(ByVal EnquiryStage As String, ByVal EnquiryStage_Id As Integer, ByVal intGUID As Integer) As Integer
        Dim dt As DataTable
        Dim strParam As New Dictionary(Of String, Object)

        strParam.Add("@EnquiryStage", EnquiryStage)
        strParam.Add("@EnquiryStage_Id", EnquiryStage_Id)
        strParam.Add("@GUID", intGUID)
        dt = objsqlhelper.GetMultipleResultSets("SP_Web_Enquiry_Stage_Count", strParam).Tables(0)
        Return dt.Rows(0).Item(0)
    End Function
    Public Function Get_Funding_Count(ByVal FundingName As String, ByVal Funding_Id As Integer, ByVal intGUID As Integer) As Integer
        Dim dt As DataTable
        Dim strParam As New Dictionary(Of String, Object)

        strParam.Add("@SourceFunding", FundingName)
        strParam.Add("@SOFunding_Id", Funding_Id)
        strParam.Add("@GUID", intGUID)
        dt = objsqlhelper.GetMultipleResultSets("SP_Web_Funding_Count", strParam).Tables(0)
        Return dt.Rows(0).Item(0)
    End Function
    Public Function Get_Parking_Count(ByVal ParkingName As String, ByVal Parking_Id As Integer, ByVal Parking_Type As Integer, ByVal intGUID As Integer) As Integer
        Dim dt As DataTable
        Dim strParam As New Dictionary(Of String, Object)

        strParam.Add("@Parking", ParkingName)
        strParam.Add("@Parking_Id", Parking_Id)
        strParam.Add("@Parking_Type", Parking_Type)
        strParam.Add("@GUID", intGUID)
        dt = objsqlhelper.GetMultipleResultSets("SP_Web_Parking_Count", strParam).Tables(0)
        Return dt.Rows(0).Item(0)
    End Function
    Public Function Get_ParkingType_Count(ByVal ParkingTypeName As String, ByVal ParkingTypeId As Integer, ByVal intGUID As Integer) As Integer
        Dim dt As DataTable
        Dim strParam As New Dictionary(Of String, Object)

        strParam.Add("@Description", ParkingTypeName)
        strParam.Add("@Parking_Type", ParkingTypeId)
        strParam.Add("@GUID", intGUID)
        dt = objsqlhelper.GetMultipleResultSets("SP_Web_ParkingType_Count", strParam).Tables(0)
        Return dt.Rows(0).Item(0)
    End Function
    Public Function Get_ProspectGrade_Count(ByVal CustomerGrade As String, ByVal CustomerGrade_Id As Integer, ByVal intGUID As Integer) As Integer
        Dim dt As DataTable
        Dim strParam As New Dictionary(Of String, Object)

        strParam.Add("@CustomerGrade", CustomerGrade)
        strParam.Add("@CustomerGrade_Id", CustomerGrade_Id)
        strParam.Add("@GUID", intGUID)
        dt = objsqlhelper.GetMultipleResultSets("SP_Web_ProspectGrade_Count", strParam).Tables(0)
        Return dt.Rows(0).Item(0)
    End Function
    Public Function Get_ProspectLocation_Count(ByVal ProspectLocation As String, ByVal ProspectLocationID As Integer, ByVal intGUID As Integer) As Integer
        Dim dt As DataTable
        Dim strParam As New Dictionary(Of String, Object)

        strParam.Add("@Prospect_Location", ProspectLocation)
        strParam.Add("@ProspectLocation_Id", ProspectLocationID)
        strParam.Add("@GUID", intGUID)
        dt = objsqlhelper.GetMultipleResultSets("SP_Web_ProspectLocation_Count", strParam).Tables(0)
        Return dt.Rows(0).Item(0)
    End Function
    Public Function Get_FollowupMode_Count(ByVal FollowupMode As String, ByVal FollowupModeId As Integer, ByVal intGUID As Integer) As Integer
        Dim dt As DataTable
        Dim strParam As New Dictionary(Of String, Object)

        strParam.Add("@FollowupMode", FollowupMode)
        strParam.Add("@FollowupModeId", FollowupModeId)
        strParam.Add("@GUID", intGUID)
        dt = objsqlhelper.GetMultipleResultSets("SP_Web_FollowupMode_Count", strParam).Tables(0)
        Return dt.Rows(0).Item(0)
    End Function
End Class
