Imports System.Data
Imports EntityFramework
Imports DataAccessLayer
''' <summary>
''' Business-layer facade for enquiries. Every method builds its own EnquiryDL, forwards its
''' arguments and returns the data layer's result, so no state is kept between calls. Only
''' GetEnquiryDetails and GetEnquirySearchResults add logic of their own. Most methods pass intGUID
''' straight through to the data layer.
''' </summary>
Public Class EnquiryBL

#Region "Class Variables"

    Private DEFAULT_INT As Integer = 0
    Private DEFAULT_CHAR As Char = ""
    Private DEFAULT_STRING As String = Nothing
    Private DEFAULT_DATE As Date = New Date()

#End Region

#Region "Functions"

#Region "LoadMasterData"

    ''' <summary>
    ''' Returns the data layer's DataSet as is, with the user name and GUID forwarded unchanged.
    ''' </summary>
    Public Function LoadMasterData(ByVal strUserName As String, ByVal intGUID As Integer) As DataSet
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()
        Return objEnquiryDL.LoadMasterData(strUserName, intGUID)

    End Function

#End Region

#End Region


#Region "Enquiry Methods"

#Region "Methods"

#Region "GetCustomerForTempBooking(int intProjno, int intUnitno)"

    ''' <summary>
    ''' function that gets the customer for temporary booking of a unit
    ''' </summary>
    ''' <returns>Datatable</returns>
    ''' <remarks></remarks>
    Public Function GetCustomerForTempBooking(ByVal intProjno As Integer, ByVal intUnitno As Integer, ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL

        objEnquiryDL = New EnquiryDL
        ' Project number, unit number and GUID go through in that order, and the table comes back
        ' unchanged.
        Return objEnquiryDL.GetCustomerForTempBooking(intProjno, intUnitno, intGUID)
    End Function

#End Region


#Region "INSERT - INSERT(Enquiry objEnquiry,SpouseOrganization,StayingStatus,Education,SpouseWorking)"

    ''' <summary>
    ''' Inserts the records to pf Enquiry table and returns the Enquiry ID of newly inserted Enquiry
    ''' </summary>
    Public Function Insert(ByVal objEnquiry As [Enquiry], ByVal strSpouseOrganization As String, ByVal intStayingStatus As Integer, ByVal intEducationID As Integer, ByVal intSpouseWorking As Integer, ByVal intGUID As Integer) As Integer
        Dim objEnquiryDL As DataAccessLayer.EnquiryDL

        objEnquiryDL = New DataAccessLayer.EnquiryDL

        ' All six values are forwarded positionally, so the argument order here must stay in step
        ' with EnquiryDL.Insert.
        Return objEnquiryDL.Insert(objEnquiry, strSpouseOrganization, intStayingStatus, intEducationID, intSpouseWorking, intGUID)

    End Function

#End Region


#Region "GetEnquiryDetails(int EnquiryId)"

    Public Function GetEnquiryDetails(ByVal Enquiry_Id As Integer) As DataTable
        Dim objEnquiry As DataAccessLayer.EnquiryDL
        Dim dsEnquiry As DataSet
        objEnquiry = New DataAccessLayer.EnquiryDL
        dsEnquiry = New DataSet
        dsEnquiry = objEnquiry.GetEnquiryDetails(Enquiry_Id)
        ' Only the first table of the returned set is handed back. A Nothing dataset, or one with
        ' no tables, throws here rather than returning an empty result.
        Return dsEnquiry.Tables(0)
    End Function

#End Region

#Region "Get Dataset for Enquiry Analysis Results "

    ''' <summary>
    ''' Stage dates travel as strings and are not parsed here, so their format is whatever the data
    ''' layer accepts. The page index and size are forwarded unchanged for paging.
    ''' </summary>
    Public Function GetEnquiryAnalysis_Details(ByVal objEnquiry As [Enquiry], ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intEnquiryStage_Id As Integer, ByVal intProspectGrade_Id As Integer, ByVal dtStageFrom As String, ByVal dtStageTo As String, ByVal intCreatedBy As Integer, ByVal intGUID As Integer, ByVal Employee_Id As Integer) As DataSet
        Dim objEnquiryDL As DataAccessLayer.EnquiryDL = New DataAccessLayer.EnquiryDL()

        ''Fetch Enquiry analysis results
        Return objEnquiryDL.GetEnquiryAnalysis_Details(objEnquiry, intPageIndex, intPageSize, intEnquiryStage_Id, intProspectGrade_Id, dtStageFrom, dtStageTo, intCreatedBy, intGUID, Employee_Id)

    End Function

#End Region

#Region "GetEnquirySearchResults(Enquiry objEnquiry, bool boolFetchBookedEnquiries, bool boolFetchOpenEnquiries, string strLoginName)"

    ''' <summary>
    ''' gets Enquiry search results
    ''' </summary>
    ''' <param name="objEnquiry"></param>
    ''' <param name="boolFetchBookedEnquiries">Boolean Values True means Fetch, Flase means Don't fetch</param>
    ''' <param name="boolFetchOpenEnquiries">Boolean Values True means Fetch, Flase means Don't fetch</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetEnquirySearchResults(ByVal objEnquiry As [Enquiry], ByVal boolFetchBookedEnquiries As Boolean, ByVal boolFetchOpenEnquiries As Boolean, ByVal strLoginName As String, ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal strBooked As String, ByVal intGUID As Integer) As DataSet
        ' objDataTable is used only for the login lookup in the permission branch below.
        Dim objDataTable As DataTable
        Dim bolUserHasPermission As Boolean

        Dim objEnquiryDL As DataAccessLayer.EnquiryDL = New DataAccessLayer.EnquiryDL()

        ''First check if user has permission to view all Enquiries
        ''Permission--> 1=Login has rights to Enquiry,0=Login don't have rights to Enquiry
        ''If 1 goes and fetches Enquiries irrespective of Sales TreeID
        ''If 0 filters Enquiry on the basis of Sales TreeID of logged in user
        bolUserHasPermission = False
        ' The permission flag is obtained from the GUID alone; the logged-in user's name plays no
        ' part in it.
        bolUserHasPermission = objEnquiryDL.GetEnquirySearchByTreeID(intGUID)

        ''Get Logged in User's LoginID
        Dim intLoginID As Integer = 0
        ' The login ID is looked up only when the permission flag is True. Otherwise intLoginID
        ' stays 0, and the data layer receives 0 together with False.
        If bolUserHasPermission = True Then
            Dim objLoginDL As DataAccessLayer.LoginDL = New DataAccessLayer.LoginDL()
            objDataTable = objLoginDL.GetLoginIDFromLoginName(strLoginName)
            If objDataTable IsNot Nothing Then
                If objDataTable.Rows.Count > 0 Then
                    ' Takes Login_Id from the first row only. If the lookup returns Nothing or no
                    ' rows, the ID stays 0 even though permission is True.
                    intLoginID = objDataTable.Rows(0)("Login_Id")
                End If
            End If
        End If


        ''Fetch Enquiry search results
        Return objEnquiryDL.GetEnquirySearchResults(objEnquiry, bolUserHasPermission, boolFetchBookedEnquiries, boolFetchOpenEnquiries, intLoginID, intPageIndex, intPageSize, strBooked, intGUID)
    End Function

#End Region

#Region "Get Dataset for Enquiry Search Results "

    ''' <summary>
    ''' Fourteen filter and paging values are forwarded positionally with no checks. An added filter
    ''' must therefore be inserted at the same position in both signatures.
    ''' </summary>
    Public Function GetEnquirySearchDetails(ByVal strName As String, ByVal intEnquiryid As Integer, ByVal strMobile As String, ByVal strPhoneOffice As String, ByVal strPhoneResi As String, ByVal dtEStartDate As DateTime, ByVal dtEEndDate As DateTime, ByVal intRefferedProject As Integer, ByVal strBooked As String, ByVal strTreeId As String, ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intGUID As Integer, ByVal Employee_Id As Integer) As DataSet


        Dim objEnquiryDL As DataAccessLayer.EnquiryDL = New DataAccessLayer.EnquiryDL()

        Return objEnquiryDL.GetEnquirySearchDetails(strName, intEnquiryid, strMobile, strPhoneOffice, strPhoneResi, dtEStartDate, dtEEndDate, intRefferedProject, strBooked, strTreeId, intPageIndex, intPageSize, intGUID, Employee_Id)

    End Function

#End Region

#Region "GetUnitTreeDetails(int intProjectId)"

    ''' <summary>
    ''' gets Project Tree details
    ''' </summary>
    ''' <param name="intProjectId">ProjectId</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUnitTreeDetails(ByVal intProjectId As Integer, ByVal intGUID As Integer) As DataSet
        Dim objEnquiryDL As EnquiryDL
        objEnquiryDL = New EnquiryDL()
        ' Returns the data layer's DataSet for the project and GUID without reshaping it.
        Return objEnquiryDL.GetUnitTreeDetails(intProjectId, intGUID)
    End Function

#End Region

#Region "LoadEnquiryName"

    Public Function LoadEnquiryName(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()
        ' Forwards the GUID and returns the name table unchanged.
        Return objEnquiryDL.LoadEnquiryName(intGUID)
    End Function

#End Region

#End Region
#End Region

#Region "Master Data Methods"

#Region "Check User Rights"

    Public Function CheckUserRights(ByVal strUserName As String, ByVal intRightId As Integer, ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()

        ' The rights table is returned uninterpreted; deciding whether the user holds intRightId
        ' is left to the caller.
        Return objEnquiryDL.CheckUserRights(strUserName, intRightId, intGUID)
    End Function

#End Region

#Region "GetProspectLocationList"

    ''' <summary>
    ''' Takes the GUID first and the city second, the reverse of GetFloorList, which puts the
    ''' building number before the GUID.
    ''' </summary>
    Public Function GetProspectLocationList(ByVal intGUID As Integer, ByVal CityId As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()

        Return objEnquiryDL.GetProspectLocationList(intGUID, CityId)
    End Function

#End Region

#Region "GetCityList"

    ''' <summary>
    ''' This method and the list getters that follow share one shape. Each builds a fresh EnquiryDL
    ''' per call, forwards the GUID and returns the table without filtering or caching, so every
    ''' call reaches the data layer.
    ''' </summary>
    Public Function GetCityList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()

        Return objEnquiryDL.GetCityList(intGUID)
    End Function

#End Region

#Region "GetCommunityList"

    Public Function GetCommunityList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()

        Return objEnquiryDL.GetCommunityList(intGUID)
    End Function

#End Region

#Region "GetNationalityList"

    Public Function GetNationalityList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()

        Return objEnquiryDL.GetNationalityList(intGUID)
    End Function

#End Region

#Region "GetOccupationList"

    Public Function GetOccupationList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()

        Return objEnquiryDL.GetOccupationList(intGUID)
    End Function

#End Region

#Region "GetOrganizationList"

    Public Function GetOrganizationList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()

        Return objEnquiryDL.GetOrganizationList(intGUID)
    End Function

#End Region

#Region "GetUnitTypeList"

    Public Function GetUNITTYPEList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()

        Return objEnquiryDL.GetUNITTYPEList(intGUID)
    End Function

#End Region

#Region "GetRominList"

    Public Function GetRoomsList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()

        Return objEnquiryDL.GetRoomsList(intGUID)
    End Function

#End Region

#Region "GetAreaRequirementList"

    Public Function GetAreaRequirementList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()

        Return objEnquiryDL.GetAreaRequirementList(intGUID)
    End Function

#End Region

#Region "GetParkingList"

    Public Function GetParkingList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()

        Return objEnquiryDL.GetParkingList(intGUID)
    End Function

#End Region

#Region "GetLocationList"

    Public Function GetLocationList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()

        Return objEnquiryDL.GetLocationList(intGUID)
    End Function

#End Region

#Region "GetFloorList"

    ''' <summary>
    ''' BuildNo comes before the GUID here. Swapping two Integer arguments would still compile, so
    ''' the order must be kept by hand.
    ''' </summary>
    Public Function GetFloorList(ByVal BuildNo As Integer, ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()
        Return objEnquiryDL.GetFloorList(BuildNo, intGUID)
    End Function

#End Region

#Region "GetBudgetList"

    Public Function GetBudgetList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()
        Return objEnquiryDL.GetBudgetList(intGUID)
    End Function

#End Region

#Region "GetSourceFundingList"

    Public Function GetSourceFundingList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()
        Return objEnquiryDL.GetSourceFundingList(intGUID)
    End Function

#End Region

#Region "GetFinanceList"

    Public Function GetFinanceList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()
        Return objEnquiryDL.GetFinanceList(intGUID)
    End Function

#End Region

#Region "GetEnquirytypeList"

    Public Function GetEnquirytypeList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()
        Return objEnquiryDL.GetEnquirytypeList(intGUID)
    End Function

#End Region

#Region "GetBrokerList"

    Public Function GetBrokerList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()
        Return objEnquiryDL.GetBrokerList(intGUID)
    End Function

#End Region

#Region "GetSourceList"

    ''' <summary>
    ''' Three separate source lists exist (GetSourceList, GetsourceEnquiryList and
    ''' GetSourceofInfoList), and each calls its own data-layer method.
    ''' </summary>
    Public Function GetSourceList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()
        Return objEnquiryDL.GetSourceList(intGUID)
    End Function

#End Region

#Region "GetFirstQuestionList"

    ''' <summary>
    ''' Forwards the GUID and returns the data layer's question table unchanged.
    ''' </summary>
    Public Function GetFirstQuestionList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()

        Return objEnquiryDL.GetFirstQuestionList(intGUID)

    End Function

#End Region

#Region "GetActionTaken"

    Public Function GetActionTakenList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()

        Return objEnquiryDL.GetActionTakenList(intGUID)
    End Function

#End Region

#Region "GetProjectsList"
    ''' <summary>
    ''' The user name is forwarded along with the GUID, unlike the other list getters, which take
    ''' the GUID alone.
    ''' </summary>
    Public Function GetProjectsList(ByVal strUserName As String, ByVal intGUID As Integer) As DataTable

        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()

        Return objEnquiryDL.GetProjectsList(strUserName, intGUID)

    End Function
#End Region

#Region "GetSalesPointList"
    Public Function GetSalesPointsList(ByVal intGUID As Integer) As DataTable

        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()

        Return objEnquiryDL.GetSalesPointsList(intGUID)

    End Function
#End Region

#Region "GetTitleList"

    Public Function GetTitleList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()

        Return objEnquiryDL.GetTitleList(intGUID)
    End Function

#End Region

#Region "GetsourceEnquiryList"

    Public Function GetsourceEnquiryList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()

        Return objEnquiryDL.GetsourceEnquiryList(intGUID)
    End Function

#End Region

#Region "GetBuildingsList"

    Public Function GetBuildingsList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()

        Return objEnquiryDL.GetBuildingsList(intGUID)
    End Function

#End Region

#Region "GetEducationList"

    Public Function GetEducationList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()

        Return objEnquiryDL.GetEducationList(intGUID)
    End Function

#End Region

#Region "DocumentLinkInsertUpdate"

    ''' <summary>
    ''' No GUID is forwarded. The five values go through positionally, and the data layer's integer
    ''' result is returned.
    ''' </summary>
    Public Function DocumentLinkInsertUpdate(ByVal type As Integer, ByVal refId As Integer, ByVal documentId As Integer, ByVal status As Integer, ByVal remark As String) As Integer
        Dim objEnquiryDL = New EnquiryDL()
        Return objEnquiryDL.DocumentLinkInsertUpdate(type, refId, documentId, status, remark)
    End Function

#End Region

#Region "GetDocumentListGroupWise"

    ''' <summary>
    ''' The group ID, reference ID and GUID are passed in that order, and the table comes back as
    ''' is.
    ''' </summary>
    Public Function GetDocumentListGroupWise(ByVal groupId As Integer, ByVal refId As Integer, ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL = New EnquiryDL()

        Return objEnquiryDL.GetDocumentListGroupWise(groupId, refId, intGUID)
    End Function


#End Region

#Region "GetDocumentGroupList"

    Public Function GetDocumentGroupList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL = New EnquiryDL()

        Return objEnquiryDL.GetDocumentGroupList(intGUID)

    End Function

#End Region

#Region "GetSourceofInfoList"

    Public Function GetSourceofInfoList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL = New EnquiryDL()
        Return objEnquiryDL.GetSourceofInfoList(intGUID)
    End Function

#End Region

#Region "EnquiryAlertInsert function"

    ''' <summary>
    ''' isSms and isEmail are passed as integers rather than Booleans, and no GUID is sent.
    ''' </summary>
    Public Function EnquiryAlertInsert(ByVal enquiryId As Integer, ByVal eventId As Integer, ByVal smsMsg As String, ByVal uname As String, ByVal isSms As Integer, ByVal isEmail As Integer) As Integer
        Dim objEnquiryDL = New EnquiryDL()
        Return objEnquiryDL.EnquiryAlertInsert(enquiryId, eventId, smsMsg, uname, isSms, isEmail)
    End Function

#End Region

#Region "To INSERT Excel Sheet data  "

    ''' <summary>
    ''' The ArrayList is untyped, so nothing here checks what it holds. The string result comes
    ''' straight from the data layer.
    ''' </summary>
    Public Function EnquiryImportFromExcel(ByVal arrList As ArrayList) As String
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()
        Return objEnquiryDL.EnquiryImportFromExcel(arrList)
    End Function


#End Region

#End Region

#Region "Enquiry Stage Methods"

#Region "GetEnquiryStageList"

    ''' <summary>
    ''' Returns the stage list for the GUID without change.
    ''' </summary>
    Public Function GetEnquiryStageList(ByVal intGUID As Integer) As DataTable
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()

        Return objEnquiryDL.GetEnquiryStageList(intGUID)
    End Function

#End Region

#Region " Get Enquiry Count using filter condition "
    ''' <summary>
    ''' The count is computed in the data layer from the name, enquiry ID and GUID; this method only
    ''' relays it.
    ''' </summary>
    Public Function Get_Enquiry_Count(ByVal Name As String, ByVal Enquiry_id As Integer, ByVal intGUID As Integer) As Integer
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()
        Return objEnquiryDL.Get_Enquiry_Count(Name, Enquiry_id, intGUID)
    End Function

#End Region

#Region "Enquiry cancel"
    ''' <summary>
    ''' Acts on the enquiry ID alone with no GUID, and Final_Result is passed on without any range
    ''' check.
    ''' </summary>
    Public Function Enquiry_Cancel(ByVal Enquiry_id As Integer, ByVal Final_Result As Integer) As Integer
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()
        Return objEnquiryDL.Enquiry_Cancel(Enquiry_id, Final_Result)

    End Function

#End Region

#Region "AuditTrail_Insert function"
    ''' <summary>
    ''' Eight audit values go through positionally. Trail_Date is supplied by the caller rather than
    ''' taken from the clock here.
    ''' </summary>
    Public Function AuditTrail_Insert(ByVal Trail_Id As Integer, ByVal Trail_Type As Integer, ByVal User_Name As String, ByVal Host_Name As String, ByVal Trail_Date As DateTime, ByVal Remark As String, ByVal Ref_ID As Integer, ByVal intGUID As Integer) As Integer
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()
        Return objEnquiryDL.AuditTrail_Insert(Trail_Id, Trail_Type, User_Name, Host_Name, Trail_Date, Remark, Ref_ID, intGUID)

    End Function

#End Region

#Region "Enquiry open "
    ''' <summary>
    ''' Takes only the enquiry ID and returns the data layer's integer result unchanged.
    ''' </summary>
    Public Function Enquiry_Open(ByVal Enquiry_id As Integer) As Integer
        Dim objEnquiryDL As EnquiryDL = New EnquiryDL()
        Return objEnquiryDL.Enquiry_Open(Enquiry_id)

    End Function

#End Region

#End Region

End Class
