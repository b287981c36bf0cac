' Wraps the follow-up stored procedures behind typed methods. Each call builds a dictionary that
' maps procedure parameter names to values and passes it, with the procedure name, to the one
' SqlHelper held in the field. Reads go through GetMultipleResultSets and return the whole DataSet
' or only its first table. Writes go through ExecuteStoredProcedure and return its integer result,
' except Insert, which returns an output value. The methods share no state besides that helper, so
' they can be called in any order.
Imports System.Data.SqlClient
Imports Infrastructure
Imports EntityFramework

Public Class CustomerFollowupDL
    ''' <summary>
    ''' One helper instance is created per CustomerFollowupDL and reused by every method, and
    ''' nothing else is stored on the object.
    ''' </summary>
    Dim objDataAccessLayer As New SqlHelper

    Public Function LoadMasterData(ByVal intGUID As Integer) As DataSet
        Dim objArr As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        objArr.Add("@GUID", intGUID)
        Dim StrSP As String = "Sp_Web_FollowUp_MasterData"
        Return objDataAccessLayer.GetMultipleResultSets(StrSP, objArr)
    End Function

    ''' <summary>
    ''' Passes Nothing instead of a parameter dictionary, so the procedure is called with no
    ''' arguments.
    ''' </summary>
    Public Function GetMissedCalls() As DataSet
        Dim strProcedureName As String = "SP_Web_GetMissedCalls"
        Return objDataAccessLayer.GetMultipleResultSets(strProcedureName, Nothing)
    End Function


    Public Function Insert(ByVal objFollowup As EntityFramework.Followup, ByVal FollowupModeId As Integer) As Integer
        Dim spname As String = "SP_Enquiryfollowup_Insert"
        Dim arr As New Dictionary(Of String, Object)
        arr.Add("@eid", objFollowup.Eid)
        arr.Add("@Fdate", objFollowup.Fdate)
        arr.Add("@NextFdate", objFollowup.NextFdate)
        arr.Add("@Remark1", objFollowup.Remark1)
        arr.Add("@Remark2", objFollowup.Remark2)
        arr.Add("@Remark3", objFollowup.Remark3)
        arr.Add("@Followup_id", objFollowup.Followup_id)
        arr.Add("@ProspectGrade_Id", objFollowup.ProspectGrade_Id)
        arr.Add("@EnquiryStage_Id", objFollowup.EnquiryStage_Id)
        arr.Add("@StageChangeRemark", objFollowup.StageChangeRemark)
        arr.Add("@StageChangeDate", objFollowup.StageChangeDate)
        arr.Add("@Employee_Id", objFollowup.Employee_Id)
        arr.Add("@NextEmployee_Id", objFollowup.NextEmployee_Id)
        ' @NewID is seeded with 0 and named in the output list below, which marks it for the
        ' helper as an output parameter.
        arr.Add("@NewID", 0)
        arr.Add("@Status", objFollowup.Status)
        arr.Add("@Followup_Mode_Id", FollowupModeId)
        Dim out As New List(Of String)
        out.Add("@NewID")
        objDataAccessLayer.ExecuteStoredProcedure(spname, arr, out)
        ' The new ID is read back from the same dictionary after the call, so if no output value
        ' was written into it the seeded 0 is returned. The Object value is converted implicitly
        ' to Integer.
        Return arr("@NewID")
    End Function

    Public Function Update(ByVal objFollowup As EntityFramework.Followup) As Integer
        Dim spname As String = "Sp_FollowUpInfo_Update"
        Dim arr As New Dictionary(Of String, Object)
        arr.Add("@Enquiry_id", objFollowup.Eid)
        arr.Add("@Site_Visit1", objFollowup.Site_Visit1)
        arr.Add("@Site_Visit2", objFollowup.Site_Visit2)
        arr.Add("@Site_Visit3", objFollowup.Site_Visit3)
        arr.Add("@Final_Result", objFollowup.Final_Result)
        arr.Add("@Final_Remark", objFollowup.Final_Remark)
        arr.Add("@GTC", objFollowup.GTC)
        arr.Add("@Custtype", objFollowup.Custtype)
        arr.Add("@KindOfCust", objFollowup.KindOfCust)
        arr.Add("@Booked", objFollowup.Booked)
        arr.Add("@Booking_Date", objFollowup.Booking_Date)
        Return objDataAccessLayer.ExecuteStoredProcedure(spname, arr, Nothing)
    End Function

    Public Function GetFollowup_EnquiryWise(ByVal EnquiryId As Integer, ByVal intGUID As Integer) As DataSet
        Dim strProcedureName As String = "SP_Web_GetEnquiryDetails"
        Dim arr As New Dictionary(Of String, Object)
        arr.Add("@enquiry_id", EnquiryId)
        arr.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(strProcedureName, arr)
    End Function

    ''' <summary>
    ''' With only the required arguments this asks for page 0 of 10 rows of type Pending, and every
    ''' ID filter is sent as Nothing.
    ''' </summary>
    Function GetPendingFollowupDetails(ByVal fromDate As Date, ByVal toDate As Date, ByVal intFlag As Integer, ByVal intGUID As Integer, Optional ByVal PreferedProjectID As Integer = 0, Optional ByVal EnquiryStageIDs As String = "", Optional ByVal EnquirySourceIDs As String = "", Optional ByVal AssignedEmployeeIDs As String = "", Optional ByVal strFollowupType As String = "Pending", Optional ByVal intPageIndex As Integer = 0, Optional ByVal intPageSize As Integer = 10, Optional ByVal SourceofInfo As String = "") As DataSet
        Dim strProcedureName As String = "SP_Web_Get_Pending_FollowupsNew"
        Dim arr As New Dictionary(Of String, Object)
        arr.Add("@FollowupType", strFollowupType)
        ' CDate(Nothing) is Date.MinValue, so an unset date is sent unchanged. Any other date goes
        ' through Trim, which turns it into a string, and Convert.ToDateTime parses that string
        ' back.
        If (fromDate = CDate(Nothing)) Then
            arr.Add("@FromFollowUpDate", fromDate)
        Else
            arr.Add("@FromFollowUpDate", Convert.ToDateTime(Trim(fromDate)))
        End If

        If (toDate = CDate(Nothing)) Then
            arr.Add("@ToFollowUpDate", toDate)
        Else
            arr.Add("@ToFollowUpDate", Convert.ToDateTime(Trim(toDate)))
        End If

        ' A zero project ID leaves @PreferedProjectID out of the dictionary entirely rather than
        ' sending 0.
        If PreferedProjectID <> 0 Then
            arr.Add("@PreferedProjectID", PreferedProjectID)
        End If

        ' An empty ID list is sent as Nothing instead of an empty string, and any non-empty text
        ' is passed through unchanged. For example, EnquiryStageIDs "" adds @EnquiryStageID with
        ' the value Nothing.
        If EnquiryStageIDs = "" Then
            arr.Add("@EnquiryStageID", Nothing)
        Else
            arr.Add("@EnquiryStageID", EnquiryStageIDs)
        End If
        If EnquirySourceIDs = "" Then
            arr.Add("@EnquirySourceID", Nothing)
        Else
            arr.Add("@EnquirySourceID", EnquirySourceIDs)
        End If
        If AssignedEmployeeIDs = "" Then
            arr.Add("@AssignedEmployeeID", Nothing)
        Else
            arr.Add("@AssignedEmployeeID", AssignedEmployeeIDs)
        End If
        arr.Add("@PageIndex", intPageIndex)
        arr.Add("@PageSize", intPageSize)
        arr.Add("@Flag", intFlag)
        ' Unlike the three ID lists above, SourceofInfo is sent even when it is empty.
        arr.Add("@SourceofInfo", SourceofInfo)
        arr.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(strProcedureName, arr)
    End Function

    ''' <summary>
    ''' Records a change of employee on one follow-up, and the user name and company name are always
    ''' sent as empty strings.
    ''' </summary>
    Function AddFollowupSwitching(ByVal OldEmployeeId As Integer, ByVal NewEmployeeId As Integer, ByVal FollowupId As Integer) As Integer
        Dim intOutValue As Integer
        Dim arrParameters As New Dictionary(Of String, Object)
        Dim strProcedureName, strUserName, strCompanyName As String
        strUserName = ""
        strCompanyName = ""
        strProcedureName = "SP_FollowupSwitching_Insert"
        arrParameters.Add("@User_name", strUserName)
        arrParameters.Add("@OldEmployee_Id", OldEmployeeId)
        arrParameters.Add("@NewEmployee_Id", NewEmployeeId)
        arrParameters.Add("@Followup_Id", FollowupId)
        arrParameters.Add("@Comp_Name", strCompanyName)
        intOutValue = objDataAccessLayer.ExecuteStoredProcedure(strProcedureName, arrParameters, Nothing)
        Return intOutValue
    End Function

    ''' <summary>
    ''' Returns only the first result set, and indexing Tables(0) throws if the procedure returns
    ''' none.
    ''' </summary>
    Public Function GetLoginDetails(ByVal strUserName As String, ByVal intGUID As Integer) As DataTable
        Dim arrParameters As New Dictionary(Of String, Object) From {
            {"@loginname", strUserName},
            {"@GUID", intGUID}
        }
        Return objDataAccessLayer.GetMultipleResultSets("SP_Web_GetLoginDetailsForFollowup", arrParameters).Tables(0)
    End Function

    ''' <summary>
    ''' Like GetLoginDetails, this keeps only the first table of the result.
    ''' </summary>
    Function GetFollowupEmployeeName(ByVal intEmployeeId As Integer, ByVal intGUID As Integer) As DataTable
        Dim strProcedureName As String = "SP_Web_GetFollowupEmployeeName"
        Dim arrParameters As New Dictionary(Of String, Object)
        arrParameters.Add("@Employee_id", intEmployeeId)
        arrParameters.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(strProcedureName, arrParameters).Tables(0)
    End Function
    ''' <summary>
    ''' Looks up by name rather than by ID and returns the first table, so callers must check its
    ''' row count.
    ''' </summary>
    Function GetEmployeeId(ByVal strEmployeeName As String, ByVal intGUID As Integer) As DataTable
        Dim strProcedureName As String = "SP_Web_GetEmployeeId"
        Dim arrParameters As New Dictionary(Of String, Object)
        arrParameters.Add("@EmpName", strEmployeeName)
        arrParameters.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(strProcedureName, arrParameters).Tables(0)
    End Function
    Function EnquiryCancel(ByVal intEnquiryId As Integer, ByVal intFinalResult As Integer) As Integer
        Dim strStoredProcedure As String = "sp_Enquiry_Cancel"
        Dim arrParameters As New Dictionary(Of String, Object)
        arrParameters.Add("@Enquiry_Id", intEnquiryId)
        arrParameters.Add("@Final_Result", intFinalResult)
        Return objDataAccessLayer.ExecuteStoredProcedure(strStoredProcedure, arrParameters, Nothing)
    End Function
End Class
