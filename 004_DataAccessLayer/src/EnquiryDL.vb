Imports System.Data
Imports System.Data.SqlClient
Imports System.IO.File
''' <summary>
''' Wraps the enquiry module's database work in calls to named stored procedures through a
''' SqlHelper. A method typically fills a dictionary that maps @-prefixed parameter names to values.
''' It then passes that dictionary and the procedure name either to GetMultipleResultSets, returning
''' the whole DataSet or just its first table, or to ExecuteStoredProcedure for writes. Most methods
''' share the one SqlHelper field, while the status, audit and telephony methods create their own.
''' Insert and the Excel import read output values back out of the same dictionary after execution.
''' The call-record save downloads the recording through SaveAudioFile first, so the saved file name
''' can be stored with the row.
''' </summary>
Public Class EnquiryDL


#Region "************************ INITIALISE VARIABLES *******************************"

    ''' <summary>
    ''' Holds 0, the value GetEnquirySearchResults treats as "no filter" for integer properties such
    ''' as EnquiryID or RefferedProject1.
    ''' </summary>
    Dim DEFAULT_INT As Integer = Nothing
    Dim DEFAULT_CHAR As Char = Nothing
    ''' <summary>
    ''' Holds Nothing, so a string filter in GetEnquirySearchResults is added only when the property
    ''' differs from it.
    ''' </summary>
    Dim DEFAULT_STRING As String = Nothing
    ''' <summary>
    ''' Holds the Date default, DateTime.MinValue, which GetEnquirySearchResults reads as "no date
    ''' given" for the enquiry date range.
    ''' </summary>
    Dim DEFAULT_DATE As Date = Nothing
    ''' <summary>
    ''' Shared by most methods of one instance; several methods further down declare a local helper
    ''' of the same name that hides this field for that call.
    ''' </summary>
    Private objDataAccessLayer As New SqlHelper
#End Region
#Region "Customer Report"

    Public Function GetMissedCallList(ByVal Call_Type As String, ByVal Agent As String, ByVal FromDate As DateTime, ByVal ToDate As DateTime, ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal GUID As Integer) As DataSet
        Dim strStoredProcedure As String = "SP_Web_GetMissedCallEntries"
        Dim sqlParamList = New Dictionary(Of String, Object)()

        sqlParamList.Add("@Call_Type", Call_Type)
        sqlParamList.Add("@Agent", Agent)
        sqlParamList.Add("@FromDate", FromDate)
        sqlParamList.Add("@ToDate", ToDate)
        sqlParamList.Add("@Page", intPageIndex)
        sqlParamList.Add("@PageSize", intPageSize)
        sqlParamList.Add("@GUID", GUID)


        Return objDataAccessLayer.GetMultipleResultSets(strStoredProcedure, sqlParamList)
    End Function
#End Region
#Region "************************ FETCH DETAILS *******************************"

    ''' <summary>
    ''' Only the first result set is returned; if the procedure yields no table, Tables(0) throws
    ''' instead of returning an empty table.
    ''' </summary>
    Public Function GetAgentList(ByVal GUID As Integer) As DataTable
        Dim StrStoredProcedure As String = "SP_Web_GetAgentList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", GUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function
    ''' <summary>
    ''' LOAD MASTER DATA
    ''' </summary>
    Public Function LoadMasterData(ByVal strUserName As String, ByVal intGUID As Integer) As DataSet
        ' The user name is sent under the parameter name @RoleId, so the procedure receives it as
        ' a role key. The whole DataSet is returned because callers read several master tables
        ' from one call.
        Dim StrStoredProcedure As String = "SP_Web_Enquiry_Master_Show"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@RoleId", strUserName)
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList)
    End Function

    ''' <summary>
    ''' GET TEMP BOOKED CUSTOMER LIST
    ''' </summary>
    Public Function GetCustomerForTempBooking(ByVal intProjno As Integer, ByVal intUnitno As Integer, ByVal intGUID As Integer) As DataTable
        ' The brackets quote the procedure name for SQL Server and are passed through as part of
        ' the command text.
        Dim StrStoredProcedure As String = "[SP_Web_GetCustNameforTempBooking]"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@Projno", intProjno)
        sqlParamList.Add("@unit", intUnitno)
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function


#End Region

#Region "*********************** CRUD SECTION **************************"

    ''' <summary>
    ''' To Make New Enquiry (Insert)
    ''' </summary>
    Public Function Insert(ByVal objEnquiry As EntityFramework.Enquiry, ByVal strSpouseOrganization As String, ByVal intStayingStatus As Integer, ByVal intEducationID As Integer, ByVal intSpouseWorking As Integer, ByVal intGUID As Integer) As Integer
        ' Every enquiry field is copied to a parameter one to one, together with the five extra
        ' arguments that the entity does not carry. The procedure receives objEnquiry.EnquiryID as
        ' @Enquiry_id, so the caller decides what value goes there.
        Dim StrStoredProcedure As String = "SP_Enquiry_InsertUpdate"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@Enquiry_id", objEnquiry.EnquiryID)
        sqlParamList.Add("@Name", objEnquiry.EnquiryName)
        sqlParamList.Add("@Address", objEnquiry.Address)
        sqlParamList.Add("@Address_Temp", objEnquiry.AddressTemp)
        sqlParamList.Add("@EDate", objEnquiry.EnquiryDate)
        sqlParamList.Add("@NRI", objEnquiry.IsNRI)
        sqlParamList.Add("@Broker", objEnquiry.BrokerID)
        sqlParamList.Add("@Finance", objEnquiry.Finance)
        sqlParamList.Add("@Handled_By", objEnquiry.HandledBy)
        sqlParamList.Add("@Preffered_Location", objEnquiry.PrefferedLocation)
        sqlParamList.Add("@Occupation", objEnquiry.Occupation)
        sqlParamList.Add("@Reffered_project1", objEnquiry.RefferedProject1)
        sqlParamList.Add("@Reffered_project2", objEnquiry.RefferedProject2)
        sqlParamList.Add("@Reffered_unit1", objEnquiry.RefferedUnit1)
        sqlParamList.Add("@Reffered_unit2", objEnquiry.RefferedUnit2)
        sqlParamList.Add("@Information_Source", objEnquiry.InformationSource)
        sqlParamList.Add("@Age", objEnquiry.Age)
        sqlParamList.Add("@Expected_Possation", objEnquiry.ExpectedPossession)
        sqlParamList.Add("@Family_Members", objEnquiry.FamilyMembers)
        sqlParamList.Add("@Phone_Office", objEnquiry.PhoneOffice)
        sqlParamList.Add("@Phone_Resi", objEnquiry.PhoneResidence)
        sqlParamList.Add("@Purchase_Before", objEnquiry.PurchaseBefore)
        sqlParamList.Add("@Toilets_Required", objEnquiry.ToiletsRequired)
        sqlParamList.Add("@City_id", objEnquiry.CityID)
        sqlParamList.Add("@Pin", objEnquiry.Pin)
        sqlParamList.Add("@Mobile", objEnquiry.Mobile)
        sqlParamList.Add("@Email", objEnquiry.Email)
        sqlParamList.Add("@Organization", objEnquiry.Organization)
        sqlParamList.Add("@Income", objEnquiry.Income)
        sqlParamList.Add("@Title", objEnquiry.Title)
        sqlParamList.Add("@Loan_required", objEnquiry.LoanRequired)
        sqlParamList.Add("@Loan_amount", objEnquiry.Loanamount)
        sqlParamList.Add("@Floor_id", objEnquiry.FloorID)
        sqlParamList.Add("@Budget_id", objEnquiry.BudgetID)
        sqlParamList.Add("@Booked_upto", objEnquiry.BookedUpto)
        sqlParamList.Add("@Rooms_id", objEnquiry.RoomsID)
        sqlParamList.Add("@Fax", objEnquiry.Fax)
        sqlParamList.Add("@Designation", objEnquiry.Designation)
        sqlParamList.Add("@Preffered_Location2", objEnquiry.PrefferedLocation2)
        sqlParamList.Add("@Preffered_Location3", objEnquiry.PrefferedLocation3)
        sqlParamList.Add("@Enquirytype_id", objEnquiry.EnquiryTypeID)
        sqlParamList.Add("@Ready_Possession", objEnquiry.ReadyPossession)
        sqlParamList.Add("@Under_Construction", objEnquiry.UnderConstruction)
        sqlParamList.Add("@Remark", objEnquiry.Remark)
        sqlParamList.Add("@Actiontaken_id", objEnquiry.ActionTakenID)
        sqlParamList.Add("@FirstQuestion_Id", objEnquiry.FirstQuestionID)
        sqlParamList.Add("@SalesPoints_Id", objEnquiry.SalesPointsID)
        sqlParamList.Add("@Nationality", objEnquiry.Nationality)
        sqlParamList.Add("@Office_Address", objEnquiry.OfficeAddress)
        sqlParamList.Add("@UnitType_No", objEnquiry.UnitTypeNo)
        sqlParamList.Add("@Contact_Person", objEnquiry.ContactPerson)
        sqlParamList.Add("@Bldg_Id", objEnquiry.BuildingID)
        sqlParamList.Add("@Organization_id", objEnquiry.OrganizationID)
        sqlParamList.Add("@Phone_Resi2", objEnquiry.PhoneResi2)
        sqlParamList.Add("@Phone_Offi2", objEnquiry.PhoneOffi2)
        sqlParamList.Add("@Mobile2", objEnquiry.Mobile2)
        sqlParamList.Add("@Email2", objEnquiry.Email2)
        sqlParamList.Add("@ProspectLocation_Id", objEnquiry.ProspectLocationID)
        sqlParamList.Add("@AreaRequirement_Id", objEnquiry.AreaRequirementID)
        sqlParamList.Add("@Parking_Id", objEnquiry.ParkingID)
        sqlParamList.Add("@SOFunding_Id", objEnquiry.SOFundingID)
        sqlParamList.Add("@SOEnquiry_Id", objEnquiry.SOEnquiryID)
        sqlParamList.Add("@Community_Id", objEnquiry.CommunityID)
        sqlParamList.Add("@Website", objEnquiry.Website)
        sqlParamList.Add("@Luxurious", objEnquiry.Luxurious)
        sqlParamList.Add("@Spouse_Organization", strSpouseOrganization)
        sqlParamList.Add("@Staying_Status", intStayingStatus)
        sqlParamList.Add("@Education_ID", intEducationID)
        sqlParamList.Add("@Spouse_Working", intSpouseWorking)
        sqlParamList.Add("@GUID", intGUID)
        ' Seeds the output slot with 0 so the key exists in the dictionary before the call; the
        ' helper is told by name which entries are outputs.
        sqlParamList.Add("@NewEnqID", 0)
        Dim strParamNames = New List(Of String)()
        strParamNames.Add("@NewEnqID")
        ' The return value of the helper is ignored here, because the new id comes from the output
        ' parameter rather than from the row count.
        objDataAccessLayer.ExecuteStoredProcedure(StrStoredProcedure, sqlParamList, strParamNames)
        ' Reads the id back from the same dictionary, so this works only if the helper writes
        ' output values into it; CInt turns the stored Object into an Integer and throws if that
        ' value is DBNull or non-numeric.
        Return CInt(sqlParamList("@NewEnqID"))
    End Function


#End Region

#Region "Enquiry Search"

    ''' <summary>
    ''' Returns all result sets for one enquiry by id, without a GUID, so callers index the tables
    ''' themselves.
    ''' </summary>
    Public Function GetEnquiryDetails(ByVal Enquiry_Id As Integer) As DataSet
        Dim StrStoredProcedure As String = "SP_Web_GetEnquiry"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@Enquiry_id", Enquiry_Id)

        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList)
    End Function

    Public Function GetEnquiryAnalysis_Details(ByVal objEnquiry As EntityFramework.Enquiry, ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intEnquiryStage_Id As Integer, ByVal intProspectGrade_Id As Integer, ByVal dtStageFrom As String, ByVal dtStageTo As String, ByVal intCreatedBy As Integer, ByVal intGUID As Integer, ByVal Employee_Id As Integer) As DataSet
        ' This empty DataSet is replaced by the helper's result further down and is never read in
        ' between.
        Dim dtSet As DataSet = New DataSet
        Dim StrStoredProcedure As String = "SP_Web_EnquiryAnalysis_Details"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@SOEnquiry_Id", objEnquiry.SOEnquiryID)
        sqlParamList.Add("@Handled_By", objEnquiry.HandledBy)
        sqlParamList.Add("@Broker", objEnquiry.BrokerID)
        sqlParamList.Add("@Preffered_Location", objEnquiry.PrefferedLocation)
        sqlParamList.Add("@UnitType_No", objEnquiry.UnitTypeNo)
        sqlParamList.Add("@Budget_id", objEnquiry.BudgetID)
        sqlParamList.Add("@Actiontaken_id", objEnquiry.ActionTakenID)
        sqlParamList.Add("@Organization_id", objEnquiry.OrganizationID)
        sqlParamList.Add("@Community_Id", objEnquiry.CommunityID)
        sqlParamList.Add("@Occupation_id", objEnquiry.Occupation)
        sqlParamList.Add("@Enquirytype_id", objEnquiry.EnquiryTypeID)
        sqlParamList.Add("@Rooms_id", objEnquiry.RoomsID)
        sqlParamList.Add("@Ready_Possession", objEnquiry.ReadyPossession)
        sqlParamList.Add("@Under_Construction", objEnquiry.UnderConstruction)
        sqlParamList.Add("@Luxurious", objEnquiry.Luxurious)
        sqlParamList.Add("@Final_Result", objEnquiry.FinalResult)
        sqlParamList.Add("@Email", objEnquiry.Email)
        sqlParamList.Add("@CustType_Id", objEnquiry.CustomerTypeId)
        sqlParamList.Add("@SOFunding_Id", objEnquiry.SOFundingID)
        sqlParamList.Add("@Reffered_project1", objEnquiry.RefferedProject1)
        sqlParamList.Add("@Reffered_project2", objEnquiry.RefferedProject2)
        sqlParamList.Add("@AreaRequirement_Id", objEnquiry.AreaRequirementID)
        sqlParamList.Add("@DecisionWithin", objEnquiry.DecisionWithin)
        sqlParamList.Add("@SalesPoints_Id", objEnquiry.SalesPointsID)
        sqlParamList.Add("@Mobile", objEnquiry.Mobile)
        sqlParamList.Add("@Age", objEnquiry.Age)
        sqlParamList.Add("@Site_Visit1", objEnquiry.SiteVisit1)
        sqlParamList.Add("@Site_Visit2", objEnquiry.SiteVisit2)
        sqlParamList.Add("@Site_Visit3", objEnquiry.SiteVisit3)
        sqlParamList.Add("@Information_Source", objEnquiry.InformationSource)
        sqlParamList.Add("@Bldg_Id", objEnquiry.BuildingID)
        sqlParamList.Add("@Parking_Id", objEnquiry.ParkingID)
        sqlParamList.Add("@Loan_required", objEnquiry.LoanRequired)
        sqlParamList.Add("@Finance_id", objEnquiry.Finance)
        sqlParamList.Add("@Name", objEnquiry.EnquiryName)
        sqlParamList.Add("@Phone_Resi", objEnquiry.PhoneResidence)
        sqlParamList.Add("@NRI", objEnquiry.IsNRI)
        sqlParamList.Add("@ProspectLocation_Id", objEnquiry.ProspectLocationID)
        sqlParamList.Add("@Floor_id", objEnquiry.FloorID)
        sqlParamList.Add("@FirstQuestion_Id", objEnquiry.FirstQuestionID)
        sqlParamList.Add("@City_id", objEnquiry.CityID)
        sqlParamList.Add("@Nationality", objEnquiry.Nationality)
        ' An unset FromEdate is sent as a typed Nothing string instead of a converted date, so no
        ' Convert.ToDateTime call is made on an empty value.
        If objEnquiry.FromEdate = Nothing Then
            Dim strFromEdate As String = Nothing
            sqlParamList.Add("@FromEdate", strFromEdate)
        Else
            ' Convert.ToDateTime parses a string with the current culture; a value it cannot read
            ' throws FormatException out of this method before any query runs.
            sqlParamList.Add("@FromEdate", Convert.ToDateTime(objEnquiry.FromEdate))
        End If
        ' Same handling as the start date: Nothing goes through unconverted and anything else is
        ' converted to DateTime.
        If objEnquiry.ToEdate = Nothing Then
            Dim strToEdate As String = Nothing
            sqlParamList.Add("@ToEdate", strToEdate)
        Else
            sqlParamList.Add("@ToEdate", Convert.ToDateTime(objEnquiry.ToEdate))
        End If
        sqlParamList.Add("@FlagEnqBooking", objEnquiry.FlagEnqBooking)
        sqlParamList.Add("@PageIndex", intPageIndex)
        sqlParamList.Add("@PageSize", intPageSize)
        sqlParamList.Add("@EnquiryStage_Id", intEnquiryStage_Id)
        sqlParamList.Add("@ProspectGrade_Id", intProspectGrade_Id)
        ' dtStageFrom arrives as text. When it is Nothing, that Nothing is passed on as is;
        ' otherwise it is parsed into a DateTime.
        If dtStageFrom = Nothing Then
            sqlParamList.Add("@StageFromDate", dtStageFrom)
        Else
            sqlParamList.Add("@StageFromDate", Convert.ToDateTime(dtStageFrom))
        End If
        ' Mirrors the stage-from rule for the end of the stage date range.
        If dtStageTo = Nothing Then
            sqlParamList.Add("@StageToDate", dtStageTo)
        Else
            sqlParamList.Add("@StageToDate", Convert.ToDateTime(dtStageTo))
        End If
        sqlParamList.Add("@CreatedBy", intCreatedBy)
        sqlParamList.Add("@GUID", intGUID)
        sqlParamList.Add("@Employee_Id", Employee_Id)
        ' The helper's DataSet replaces the placeholder built on entry, and it is returned
        ' unchanged.
        dtSet = objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList)
        Return dtSet
    End Function

    ''' <summary>
    ''' Returns True only when the first result set has a row whose EnquirySearchBy_TreeId equals 1.
    ''' It returns False for a Nothing DataSet, for no tables, for an empty table, or when no row
    ''' matches.
    ''' </summary>
    Public Function GetEnquirySearchByTreeID(ByVal intGUID As Integer) As Boolean
        Dim StrStoredProcedure As String = "SP_Web_GetEnquirySearchByTreeID"

        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)

        Dim dtDetails As DataSet = New DataSet

        dtDetails = objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList)

        ' The nested checks guard each level in turn (DataSet, Tables collection, first table,
        ' rows), so an empty result falls through to the final False rather than throwing.
        If Not dtDetails Is Nothing Then
            If dtDetails.Tables.Count > 0 Then
                Dim dt As DataTable
                dt = dtDetails.Tables(0)

                If Not dt Is Nothing Then
                    If dt.Rows.Count > 0 Then
                        For Each row As DataRow In dt.Rows
                            ' The column value is an Object compared late-bound with 1. The loop
                            ' stops at the first match, so later rows are not examined.
                            If row("EnquirySearchBy_TreeId") = 1 Then
                                Return True

                            End If
                        Next
                    End If
                End If

            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Builds a sparse parameter list: a filter is sent only when its value differs from the type
    ''' default. The procedure therefore sees an absent parameter, not a blank one, for each filter
    ''' the user left empty.
    ''' </summary>
    Public Function GetEnquirySearchResults(ByVal objEnquiry As EntityFramework.Enquiry, ByVal boolEnquirySearchByTreeID As Boolean, ByVal boolFetchBookedEnquiries As Boolean, ByVal boolFetchOpenEnquiries As Boolean, ByVal intLoginID As Integer, ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal strBooked As String, ByVal intGUID As Integer) As DataSet
        Dim dtSet As DataSet
        Dim StrStoredProcedure As String = "SP_Web_Enquiry_Search"
        Dim sqlParamList = New Dictionary(Of String, Object)()

        ' The name, mobile and phone filters are trimmed before sending, so leading or trailing
        ' spaces in the input do not affect the match.
        If DEFAULT_STRING <> objEnquiry.EnquiryName Then
            sqlParamList.Add("@Name", Trim(objEnquiry.EnquiryName))
        End If

        ' For example, an EnquiryID of 0 equals DEFAULT_INT, so no @Enquiry_id is sent, while 42
        ' sends @Enquiry_id = 42.
        If DEFAULT_INT <> objEnquiry.EnquiryID Then
            sqlParamList.Add("@Enquiry_id", objEnquiry.EnquiryID)
        End If

        If DEFAULT_STRING <> objEnquiry.Mobile Then
            sqlParamList.Add("@Mobile", Trim(objEnquiry.Mobile))
        End If

        If DEFAULT_STRING <> objEnquiry.PhoneResidence Then
            sqlParamList.Add("@Phone_Resi", Trim(objEnquiry.PhoneResidence))
        End If

        If DEFAULT_STRING <> objEnquiry.PhoneOffice Then
            sqlParamList.Add("@Phone_Office", Trim(objEnquiry.PhoneOffice))
        End If

        ' A FromEdate left at DateTime.MinValue adds no @EStartDate, so the start of the range
        ' stays open.
        If DEFAULT_DATE <> objEnquiry.FromEdate Then
            sqlParamList.Add("@EStartDate", objEnquiry.FromEdate)
        End If

        If DEFAULT_DATE <> objEnquiry.ToEdate Then
            sqlParamList.Add("@EEndDate", objEnquiry.ToEdate)
        End If

        ' Only RefferedProject1 is used as the project filter, under the single parameter name
        ' @Reffered_project.
        If DEFAULT_INT <> objEnquiry.RefferedProject1 Then
            sqlParamList.Add("@Reffered_project", objEnquiry.RefferedProject1)
        End If

        ' Both arguments are Boolean value types, so IsNothing is False for each and this outer
        ' test always passes; the real decision is in the inner checks.
        If Not IsNothing(boolFetchBookedEnquiries) And Not IsNothing(boolFetchOpenEnquiries) Then
            ' When both flags are True, neither parameter is added, which leaves the procedure to
            ' use its own handling for "both". For example, booked = True with open = False sends
            ' @FetchBookedEnquiries = 1 and @FetchOpenEnquiries = 0.
            If boolFetchBookedEnquiries = True And boolFetchOpenEnquiries = True Then
            Else
                If boolFetchBookedEnquiries = True Then
                    sqlParamList.Add("@FetchBookedEnquiries", 1)
                Else
                    sqlParamList.Add("@FetchBookedEnquiries", 0)
                End If
                If boolFetchOpenEnquiries = True Then
                    sqlParamList.Add("@FetchOpenEnquiries", 1)
                Else
                    sqlParamList.Add("@FetchOpenEnquiries", 0)
                End If
            End If

        End If

        ' As above, IsNothing on a Boolean is always False, so @LoginID is always sent. Only the
        ' value of @EnquirySearchByTreeID changes, between 1 and 0.
        If Not IsNothing(boolEnquirySearchByTreeID) Then
            If boolEnquirySearchByTreeID = True Then
                sqlParamList.Add("@EnquirySearchByTreeID", 1)
                sqlParamList.Add("@LoginID", intLoginID)
            Else
                sqlParamList.Add("@EnquirySearchByTreeID", 0)
                sqlParamList.Add("@LoginID", intLoginID)
            End If
        End If

        ' Paging, the booked filter and the GUID are always sent, whichever optional filters were
        ' skipped above.
        sqlParamList.Add("@PageIndex", intPageIndex)
        sqlParamList.Add("@PageSize", intPageSize)
        sqlParamList.Add("@Booked", strBooked)
        sqlParamList.Add("@GUID", intGUID)
        dtSet = New DataSet
        ' The New DataSet on the line before is replaced at once by the helper's result.
        dtSet = objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList)
        Return dtSet
    End Function

    ''' <summary>
    ''' Unlike GetEnquirySearchResults, this sends every filter unconditionally. The caller's
    ''' default values (0, Nothing, DateTime.MinValue) reach the procedure as actual values, and the
    ''' tree filter comes in as a string rather than a flag.
    ''' </summary>
    Public Function GetEnquirySearchDetails(ByVal strName As String, _
                                        ByVal intEnquiryid As Integer, _
                                        ByVal strMobile As String, _
                                        ByVal strPhoneOffice As String, _
                                        ByVal strPhoneResi As String, _
                                        ByVal dtEStartDate As DateTime, _
                                        ByVal dtEEndDate As DateTime, _
                                        ByVal intRefferedProject As Integer, _
                                        ByVal strBooked As String, _
                                        ByVal strTreeId As String, _
                                        ByVal intPageIndex As Integer, _
                                        ByVal intPageSize As Integer, ByVal intGUID As Integer, ByVal Employee_Id As Integer) As DataSet

        Dim dtSet As DataSet
        Dim StrStoredProcedure As String = "SP_Web_Enquiry_Search_New"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@Name", strName)
        sqlParamList.Add("@Enquiry_id", intEnquiryid)
        sqlParamList.Add("@Mobile", strMobile)
        sqlParamList.Add("@Phone_Office", strPhoneOffice)
        sqlParamList.Add("@Phone_Resi", strPhoneResi)
        sqlParamList.Add("@EStartDate", dtEStartDate)
        sqlParamList.Add("@EEndDate", dtEEndDate)
        sqlParamList.Add("@Reffered_project", intRefferedProject)
        sqlParamList.Add("@Booked", strBooked)
        sqlParamList.Add("@TreeId", strTreeId)
        sqlParamList.Add("@PageIndex", intPageIndex)
        sqlParamList.Add("@PageSize", intPageSize)
        sqlParamList.Add("@GUID", intGUID)
        sqlParamList.Add("@Employee_Id", Employee_Id)
        dtSet = New DataSet
        dtSet = objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList)
        Return dtSet
    End Function

#End Region

#Region "Unit Tree"

    Public Function GetUnitTreeDetails(ByVal intProjectId As Integer, ByVal intGUID As Integer) As DataSet
        Dim dtDetails As DataSet
        Dim StrStoredProcedure As String = "SP_Web_TreeviewProjects"

        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@projno", intProjectId)
        sqlParamList.Add("@GUID", intGUID)
        dtDetails = New DataSet
        dtDetails = objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList)

        Return dtDetails
    End Function

#End Region

#Region "Shifted Data"
    ''' <summary>
    ''' Only the first result set is returned; a result with no tables makes Tables(0) throw.
    ''' </summary>
    Public Function LoadEnquiryName(ByVal intGUID As Integer) As DataTable
        Dim dtDetails As DataSet
        Dim StrStoredProcedure As String = "SP_Web_EnquiryName_Show"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        dtDetails = objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList)
        Return dtDetails.Tables(0)
    End Function
    ''' <summary>
    ''' CHECK USER RIGHTS
    ''' </summary>
    Public Function CheckUserRights(ByVal strUserName As String, ByVal intRightId As Integer, ByVal intGUID As Integer) As DataTable
        ' Sends the user name and right id and returns the first table as is; the caller decides
        ' from its rows whether the right is granted.
        Dim dtDetails As DataSet
        Dim StrStoredProcedure As String = "SP_Web_CheckUserRight"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@PCUSer_Name", strUserName)
        sqlParamList.Add("@rightid", intRightId)
        sqlParamList.Add("@GUID", intGUID)
        dtDetails = objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList)
        Return dtDetails.Tables(0)
    End Function

    ''' <summary>
    ''' Unlike the other lookup lists, this one is also filtered by CityId, so a caller can narrow
    ''' locations to the chosen city.
    ''' </summary>
    Public Function GetProspectLocationList(ByVal intGUID As Integer, ByVal CityId As Integer) As DataTable
        Dim StrStoredProcedure As String = "SP_Web_GetProspectLocationList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        sqlParamList.Add("@CityId", CityId)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function

    ''' <summary>
    ''' The lookup methods from here on share one shape: a GUID parameter, one procedure, and the
    ''' first result table returned.
    ''' </summary>
    Public Function GetCityList(ByVal intGUID As Integer) As DataTable
        Dim StrStoredProcedure As String = "SP_Web_GetCityList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function

    Public Function GetCommunityList(ByVal intGUID As Integer) As DataTable
        Dim StrStoredProcedure As String = "SP_Web_GetCommunityList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function
    Public Function GetNationalityList(ByVal intGUID As Integer) As DataTable
        Dim StrStoredProcedure As String = "SP_Web_GetNationalityList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function


    ''' <summary>
    ''' Returns the first table of occupations for the GUID; any missing result set surfaces as an
    ''' exception from Tables(0).
    ''' </summary>
    Public Function GetOccupationList(ByVal intGUID As Integer) As DataTable
        Dim StrStoredProcedure As String = "SP_Web_GetOccupationList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function
    Public Function GetOrganizationList(ByVal intGUID As Integer) As DataTable
        Dim StrStoredProcedure As String = "SP_Web_GetOrganizationList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function
    ''' <summary>
    ''' Returns the first table only, like the other single-list lookups.
    ''' </summary>
    Public Function GetUNITTYPEList(ByVal intGUID As Integer) As DataTable
        Dim StrStoredProcedure As String = "SP_Web_GetUNITTYPEList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function
    ''' <summary>
    ''' GET ROOMS LIST
    ''' </summary>
    Public Function GetRoomsList(ByVal intGUID As Integer) As DataTable
        ' Same pattern: one @GUID parameter and the first table of the result.
        Dim StrStoredProcedure As String = "SP_Web_GetRoomsList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function
    ''' <summary>
    ''' GET AREA REQUIREMENT LIST
    ''' </summary>
    Public Function GetAreaRequirementList(ByVal intGUID As Integer) As DataTable
        ' The procedure name contains an underscore that the method name does not, so the two
        ' names cannot be matched by simple text search.
        Dim StrStoredProcedure As String = "SP_Web_GetArea_RequirementList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function
    ''' <summary>
    ''' GET PARKING LIST
    ''' </summary>
    Public Function GetParkingList(ByVal intGUID As Integer) As DataTable
        ' Same pattern: @GUID in, first table out.
        Dim StrStoredProcedure As String = "SP_Web_GetParkingList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function


    ''' <summary>
    ''' This is the unfiltered location list, distinct from the city-filtered prospect locations
    ''' above.
    ''' </summary>
    Public Function GetLocationList(ByVal intGUID As Integer) As DataTable
        Dim StrStoredProcedure As String = "SP_Web_GetLocationList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function

    ''' <summary>
    ''' Filters floors by building number as well as GUID, so the list depends on the building
    ''' chosen first.
    ''' </summary>
    Public Function GetFloorList(ByVal BuildNo As Integer, ByVal intGUID As Integer) As DataTable
        Dim StrStoredProcedure As String = "SP_Web_GetFloorList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@BuildNo", BuildNo)
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function

    Public Function GetBudgetList(ByVal intGUID As Integer) As DataTable
        Dim StrStoredProcedure As String = "SP_Web_GetBudgetList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function

    Public Function GetSourceFundingList(ByVal intGUID As Integer) As DataTable
        Dim StrStoredProcedure As String = "SP_Web_GetSourceFundingList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function

    Public Function GetFinanceList(ByVal intGUID As Integer) As DataTable
        Dim StrStoredProcedure As String = "SP_Web_GetFinanceList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function

    Public Function GetEnquirytypeList(ByVal intGUID As Integer) As DataTable
        Dim StrStoredProcedure As String = "SP_Web_GetEnquirytypeList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function

    Public Function GetBrokerList(ByVal intGUID As Integer) As DataTable
        Dim StrStoredProcedure As String = "SP_Web_GetBrokerList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function

    Public Function GetSourceList(ByVal intGUID As Integer) As DataTable
        Dim StrStoredProcedure As String = "SP_Web_GetSourceList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function

    Public Function GetFirstQuestionList(ByVal intGUID As Integer) As DataTable
        Dim StrStoredProcedure As String = "SP_Web_GetFirstQuestionList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function

    ''' <summary>
    ''' The procedure name has an underscore (Action_Taken) that the method name lacks.
    ''' </summary>
    Public Function GetActionTakenList(ByVal intGUID As Integer) As DataTable
        Dim StrStoredProcedure As String = "SP_Web_GetAction_TakenList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function

    Public Function GetProjectsList(ByVal strUserName As String, ByVal intGUID As Integer) As DataTable
        Dim StrStoredProcedure As String = "SP_Web_GetProjectsList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@RoleId", strUserName)
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function

    Public Function GetSalesPointsList(ByVal intGUID As Integer) As DataTable
        Dim StrStoredProcedure As String = "SP_Web_GetSalesPointsList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function

    Public Function GetTitleList(ByVal intGUID As Integer) As DataTable
        Dim StrStoredProcedure As String = "SP_Web_GetTitleList"
        ' The parameter list passed to the helper is Nothing, so the procedure runs with no
        ' arguments; intGUID is not sent.
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, Nothing).Tables(0)
    End Function

    Public Function GetsourceEnquiryList(ByVal intGUID As Integer) As DataTable
        ' Same single-table lookup keyed by @GUID.
        Dim StrStoredProcedure As String = "SP_Web_GetsourceEnquiryList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function

    Public Function GetBuildingsList(ByVal intGUID As Integer) As DataTable
        Dim StrStoredProcedure As String = "SP_Web_GetBuildingsList"
        ' Like GetTitleList, this calls the procedure with Nothing as the parameter list.
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, Nothing).Tables(0)
    End Function
    Public Function GetEducationList(ByVal intGUID As Integer) As DataTable
        ' Same single-table lookup keyed by @GUID.
        Dim StrStoredProcedure As String = "SP_Web_GetEducationList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function

#End Region

#Region "Document Section"
    ''' <summary>
    ''' Insert Document Document link
    ''' </summary>
    Public Function DocumentLinkInsertUpdate(ByVal type As Integer, ByVal refId As Integer, ByVal documentId As Integer, ByVal status As Integer, ByVal remark As String) As Integer
        ' Passes the five link fields to the procedure with no output names, and returns whatever
        ' integer the helper's execute call reports.
        Dim StrStoredProcedure As String = "SP_Document_Link_InsertUpdate"
        Dim sqlParamList As New Dictionary(Of String, Object)()
        sqlParamList.Add("@Type", type)
        sqlParamList.Add("@Ref_ID", refId)
        sqlParamList.Add("@Document_ID", documentId)
        sqlParamList.Add("@Status", status)
        sqlParamList.Add("@Remark", remark)
        Return objDataAccessLayer.ExecuteStoredProcedure(StrStoredProcedure, sqlParamList, Nothing)
    End Function
    ''' <summary>
    ''' DOCUMENT LIST GROUPWISE
    ''' </summary>
    Public Function GetDocumentListGroupWise(ByVal groupId As Integer, ByVal refId As Integer, ByVal intGUID As Integer) As DataTable
        ' Sends only the group and reference ids; intGUID is accepted but not placed in the
        ' parameter list.
        Dim storedProcedureName As String = "Sp_web_GetDocumentListGroupWise"
        Dim sqlParamList As New Dictionary(Of String, Object)()
        sqlParamList.Add("@group_id", groupId)
        sqlParamList.Add("@Ref_ID", refId)
        Return objDataAccessLayer.GetMultipleResultSets(storedProcedureName, sqlParamList).Tables(0)
    End Function
    ''' <summary>
    ''' Document Group List
    ''' </summary>
    Public Function GetDocumentGroupList(ByVal intGUID As Integer) As DataTable
        ' Returns the first result table of document groups for the GUID.
        Dim storedProcedureName As String = "Sp_web_GetDocumentGroupList"
        Dim sqlParamList As New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(storedProcedureName, sqlParamList).Tables(0)
    End Function
#End Region

    Public Function GetSourceofInfoList(ByVal intGUID As Integer) As DataTable
        ' Same single-table lookup keyed by @GUID.
        Dim StrStoredProcedure As String = "SP_Web_GetSourceofInfoList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function

    ' INSERT ENQUIRY ALERT

    Public Function EnquiryAlertInsert(ByVal enquiryId As Integer, ByVal eventId As Integer, ByVal smsMsg As String, ByVal uname As String, ByVal isSms As Integer, ByVal isEmail As Integer) As Integer
        ' Stores one alert row for an enquiry. isSms and isEmail are passed as integers exactly as
        ' given, and the helper's integer result is returned to the caller.
        Dim StrStoredProcedure As String = "SP_ENQUIRY_ALERT_INSERT"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@enquiry_id", enquiryId)
        sqlParamList.Add("@event_id", eventId)
        sqlParamList.Add("@Sms_Msg", smsMsg)
        sqlParamList.Add("@uname", uname)
        sqlParamList.Add("@Is_Sms", isSms)
        sqlParamList.Add("@Is_Email", isEmail)

        Return objDataAccessLayer.ExecuteStoredProcedure(StrStoredProcedure, sqlParamList, Nothing)
    End Function
    ''' <summary>
    ''' Enquiry Import from Excel
    ''' </summary>
    Public Function EnquiryImportFromExcel(ByVal arrList As ArrayList) As String
        ' Maps a positional ArrayList onto named parameters by fixed index, so column order in the
        ' list is the contract. The list needs at least 39 items (indices 0 to 38); a shorter list
        ' throws ArgumentOutOfRangeException when the first missing index is read.
        Dim StrStoredProcedure As String = "Sp_ImportFromExcel"
        Dim sqlParamList As New Dictionary(Of String, Object)()
        sqlParamList.Add("@SourceofEnquiry", arrList(0))
        sqlParamList.Add("@EnquiryStageId", arrList(1))
        sqlParamList.Add("@SRNO", arrList(2))
        sqlParamList.Add("@InquiryType", arrList(3))
        sqlParamList.Add("@Project", arrList(4))
        sqlParamList.Add("@InqDt", arrList(5))
        sqlParamList.Add("@Name", arrList(6))
        sqlParamList.Add("@Place", arrList(7))
        sqlParamList.Add("@OffPhone", arrList(8))
        sqlParamList.Add("@ResPhone", arrList(9))
        sqlParamList.Add("@MoblNo", arrList(10))
        sqlParamList.Add("@Email", arrList(11))
        sqlParamList.Add("@UnitType", arrList(12))
        sqlParamList.Add("@Rooms", arrList(13))
        sqlParamList.Add("@Budget", arrList(14))
        sqlParamList.Add("@Occupation", arrList(15))
        sqlParamList.Add("@SourceOfFund", arrList(16))
        sqlParamList.Add("@Community", arrList(17))
        sqlParamList.Add("@BrokerAssisted", arrList(18))
        sqlParamList.Add("@BrokerPhNo", arrList(19))
        sqlParamList.Add("@BrokerMobNo", arrList(20))
        sqlParamList.Add("@Comment", arrList(21))
        sqlParamList.Add("@Grade", arrList(22))
        sqlParamList.Add("@SourceOfInfo", arrList(23))
        sqlParamList.Add("@SalesExecutiveID", arrList(24))
        sqlParamList.Add("@FollowUpActionDt", arrList(25))
        sqlParamList.Add("@FollowUpComments", arrList(26))
        sqlParamList.Add("@ReminderDays", arrList(27))
        sqlParamList.Add("@FolloupAssignedTo", arrList(28))
        sqlParamList.Add("@Organization", arrList(29))
        sqlParamList.Add("@Designation", arrList(30))
        sqlParamList.Add("@ResAddress", arrList(31))
        sqlParamList.Add("@OfficeMobile", arrList(32))
        sqlParamList.Add("@OfficeEmail", arrList(33))
        sqlParamList.Add("@SpouseWorking", arrList(34))
        sqlParamList.Add("@SpouseCompany", arrList(35))
        sqlParamList.Add("@CurrentlyStaying", arrList(36))
        sqlParamList.Add("@BrokerAddress", arrList(37))
        sqlParamList.Add("@BrokerUniqueCode", arrList(38))
        ' Seeds the output parameter with an empty string so the key exists before the call.
        sqlParamList.Add("@new", "")
        Dim strParamNames = New List(Of String)()
        Dim strParamSize = New List(Of Int32)()
        strParamNames.Add("@new")
        ' The size list runs parallel to the name list: 255 is the capacity given to @new, so its
        ' text output can hold up to that many characters.
        strParamSize.Add(255)
        objDataAccessLayer.ExecuteStoredProcedure(StrStoredProcedure, sqlParamList, strParamNames, strParamSize)
        ' Returns the output text that the helper wrote back into the dictionary, converted
        ' implicitly from Object to String.
        Return sqlParamList("@new")
    End Function

    Public Function GetEnquiryStageList(ByVal intGUID As Integer) As DataTable
        ' Same single-table lookup keyed by @GUID.
        Dim StrStoredProcedure As String = "Sp_Web_GetEnquiryStageList"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", intGUID)
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function


#Region "Enquiry Status and Audit"

    Public Function Get_Enquiry_Count(ByVal Name As String, ByVal Enquiry_id As Integer, ByVal intGUID As Integer) As Integer
        ' A new helper local to this call hides the shared field, so this method does not use the
        ' instance's helper.
        Dim objDataAccessLayer As New SqlHelper
        Dim strStoredProcedure As String = "SP_Web_Enquiry_Count"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@Name", Name)
        sqlParamList.Add("@Enquiry_id", Enquiry_id)
        sqlParamList.Add("@GUID", intGUID)
        ' Reads the first cell of the first row as the count and converts it late-bound to
        ' Integer. If no row comes back, Rows(0) throws rather than returning 0.
        Return objDataAccessLayer.GetMultipleResultSets(strStoredProcedure, sqlParamList).Tables(0).Rows(0).Item(0)
    End Function

    Public Function Enquiry_Cancel(ByVal Enquiry_id As Integer, ByVal Final_Result As Integer) As Integer
        ' Uses its own local helper, like the other status and audit methods in this region.
        Dim objDataAccessLayer As New SqlHelper
        Dim strStoredProcedure As String = "SP_Enquiry_Cancel"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@Enquiry_id", Enquiry_id)
        sqlParamList.Add("@Final_Result", Final_Result)
        ' Sends the enquiry id and the result code, and returns the helper's integer result
        ' unchanged.
        Return objDataAccessLayer.ExecuteStoredProcedure(strStoredProcedure, sqlParamList, Nothing)
    End Function

    Public Function AuditTrail_Insert(ByVal Trail_Id As Integer, ByVal Trail_Type As Integer, ByVal User_Name As String, ByVal Host_Name As String, ByVal Trail_Date As DateTime, ByVal Remark As String, ByVal Ref_ID As Integer, ByVal intGUID As Integer) As Integer
        ' Each audit field is passed through as given, including Trail_Date, so the timestamp is
        ' set by the caller, not by this code.
        Dim objDataAccessLayer As New SqlHelper
        Dim strStoredProcedure As String = "SP_AuditTrail_Insert"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@Trail_Id", Trail_Id)
        sqlParamList.Add("@Trail_Type", Trail_Type)
        sqlParamList.Add("@User_Name", User_Name)
        sqlParamList.Add("@Host_Name", Host_Name)
        sqlParamList.Add("@Trail_Date", Trail_Date)
        sqlParamList.Add("@Remark", Remark)
        sqlParamList.Add("@Ref_ID", Ref_ID)
        sqlParamList.Add("@GUID", intGUID)

        Return objDataAccessLayer.ExecuteStoredProcedure(strStoredProcedure, sqlParamList, Nothing)
    End Function


    ''' <summary>
    ''' Takes only the enquiry id, in contrast to Enquiry_Cancel, which also sends a result code.
    ''' </summary>
    Public Function Enquiry_Open(ByVal Enquiry_id As Integer) As Integer
        Dim objDataAccessLayer As New SqlHelper
        Dim strStoredProcedure As String = "SP_Enquiry_Open"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@Enquiry_id", Enquiry_id)
        Return objDataAccessLayer.ExecuteStoredProcedure(strStoredProcedure, sqlParamList, Nothing)
    End Function
#End Region

#Region "Save Call Data in Temp Tables"
    Public Function SaveKnowlarity_Temp(ByVal KnowlarityData As DataTable, ByVal intEnquiryId As Integer, ByVal intFollowupId As Integer, ByVal GUID As Integer) As Integer
        Dim Id As Integer
        Try
            ' Copies only row 0 of the incoming table into parameters, so any later rows are
            ' ignored. Any failure leaves Id at 0, including an empty table, a missing column or a
            ' database error, because the Catch below does nothing.
            Dim StrStoredProcedure As String = "SP_Knowlarity_Temp_Insert"
            Dim sqlParamList = New Dictionary(Of String, Object)()

            sqlParamList.Add("@Id", 0)
            ' Several parameters are filled from columns with other names: @k_api_key from
            ' Version, @call_type from call_direction, and @called from caller.
            sqlParamList.Add("@k_api_key", KnowlarityData.Rows(0).Item("Version"))
            sqlParamList.Add("@business_call_type", KnowlarityData.Rows(0).Item("business_call_type"))
            sqlParamList.Add("@agent_number", KnowlarityData.Rows(0).Item("agent_number"))
            sqlParamList.Add("@call_recording", KnowlarityData.Rows(0).Item("call_recording"))
            sqlParamList.Add("@call_type", KnowlarityData.Rows(0).Item("call_direction"))
            sqlParamList.Add("@uuid", KnowlarityData.Rows(0).Item("uuid"))
            sqlParamList.Add("@customer_number", KnowlarityData.Rows(0).Item("customer_number"))
            sqlParamList.Add("@application", "konnect")
            sqlParamList.Add("@k_number", KnowlarityData.Rows(0).Item("k_number"))
            sqlParamList.Add("@knowlarity_number", KnowlarityData.Rows(0).Item("knowlarity_number"))
            sqlParamList.Add("@event_type", KnowlarityData.Rows(0).Item("event_type"))
            sqlParamList.Add("@called", KnowlarityData.Rows(0).Item("caller"))
            sqlParamList.Add("@Enquiry_id", intEnquiryId)
            sqlParamList.Add("@Followup_id", intFollowupId)
            sqlParamList.Add("@GUID", GUID)


            ' Id receives whatever integer the helper returns; the @Id value of 0 sent above is an
            ' input, not an output name.
            Id = objDataAccessLayer.ExecuteStoredProcedure(StrStoredProcedure, sqlParamList, Nothing)

        Catch ex As Exception

        End Try

        Return Id
    End Function
    Public Function SaveKnowlarity_Temp_CDR(ByVal KnowlarityData As DataTable, ByVal intEnquiryId As Integer, ByVal intFollowupId As Integer, ByVal GUID As Integer) As Integer
        Dim Id As Integer
        Dim Count As Integer
        Dim dtStartTime As DateTime
        Dim dtEndTime As DateTime
        Dim dtStartTimeLocal As DateTime
        Dim dtEndTimeLocal As DateTime
        Try

            ' Saves one call-detail row built from row 0. If the row has a resource_url, the
            ' recording is downloaded first, so its saved file name can go into @Recording_url.
            ' Every exception in this body, including one thrown by the download setup, ends in
            ' the empty Catch and makes the method return 0.
            Dim StrStoredProcedure As String = "SP_Knowlarity_Temp_CDR_Insert"
            Dim sqlParamList = New Dictionary(Of String, Object)()

            Count = KnowlarityData.Rows.Count
            Dim RecordingUrl As String = ""
            ' The recording is fetched only when resource_url is non-empty. SaveAudioFile returns
            ' an empty name when the download fails, so RecordingUrl stays empty in both the
            ' skipped and the failed cases.
            If Not KnowlarityData.Rows(0).Item("resource_url").ToString = "" Then
                RecordingUrl = SaveAudioFile(KnowlarityData.Rows(0).Item("resource_url"), KnowlarityData.Rows(0).Item("caller_id"), KnowlarityData.Rows(0).Item("call_type"), intEnquiryId.ToString)
            End If

            sqlParamList.Add("@CDRId", 0)
            sqlParamList.Add("@dispnumber", KnowlarityData.Rows(0).Item("dispnumber"))
            sqlParamList.Add("@k_api_key", "YOUR_KNOWLARITY_API_KEY")

            sqlParamList.Add("@business_call_type", KnowlarityData.Rows(0).Item("business_call_type"))
            sqlParamList.Add("@caller_id", KnowlarityData.Rows(0).Item("caller_id"))
            sqlParamList.Add("@call_type", KnowlarityData.Rows(0).Item("call_type"))
            ' A DBNull or empty start_time falls back to the current local time. Any other value
            ' is converted late-bound to DateTime and shifted to local time.
            If Not IsDBNull(KnowlarityData.Rows(0).Item("start_time")) Then
                If KnowlarityData.Rows(0).Item("start_time") <> "" Then
                    dtStartTime = KnowlarityData.Rows(0).Item("start_time")
                    ' ToLocalTime treats a value whose Kind is not Local as UTC. In a UTC+05:30
                    ' zone, for example, a parsed 10:00 becomes 15:30.
                    dtStartTimeLocal = dtStartTime.ToLocalTime
                Else
                    dtStartTimeLocal = DateTime.Now

                End If
            Else
                dtStartTimeLocal = DateTime.Now
            End If
            ' Stores the local time, so the saved start time follows the server's time zone rather
            ' than the raw source value.
            sqlParamList.Add("@start_time", dtStartTimeLocal)
            sqlParamList.Add("@uuid", KnowlarityData.Rows(0).Item("uuid"))
            sqlParamList.Add("@call_duration", KnowlarityData.Rows(0).Item("call_duration"))
            sqlParamList.Add("@destination", KnowlarityData.Rows(0).Item("destination"))
            sqlParamList.Add("@konnect_id", "YOUR_KONNECT_ID")
            sqlParamList.Add("@application", "konnect")
            ' Uses the same fallback and conversion as start_time, so a missing end time is stored
            ' as the moment of saving.
            If Not IsDBNull(KnowlarityData.Rows(0).Item("end_time")) Then

                If KnowlarityData.Rows(0).Item("end_time") <> "" Then
                    dtEndTime = KnowlarityData.Rows(0).Item("end_time")
                    dtEndTimeLocal = dtEndTime.ToLocalTime
                Else
                    dtEndTimeLocal = DateTime.Now

                End If
            Else
                dtEndTimeLocal = DateTime.Now
            End If

            sqlParamList.Add("@end_time", dtEndTimeLocal)
            sqlParamList.Add("@resource_url", KnowlarityData.Rows(0).Item("resource_url"))
            sqlParamList.Add("@type", KnowlarityData.Rows(0).Item("type"))
            ' timezone_offset is stored as received and is not applied to the times computed
            ' above.
            sqlParamList.Add("@timezone_offset", KnowlarityData.Rows(0).Item("timezone_offset"))
            sqlParamList.Add("@Enquiry_id", intEnquiryId)
            sqlParamList.Add("@Followup_id", intFollowupId)
            sqlParamList.Add("@Recording_url", RecordingUrl)
            sqlParamList.Add("@APISourceId", 1)
            sqlParamList.Add("@GUID", GUID)


            ' Id is whatever integer the helper returns for this execution, or 0 if anything above
            ' threw.
            Id = objDataAccessLayer.ExecuteStoredProcedure(StrStoredProcedure, sqlParamList, Nothing)

        Catch ex As Exception

        End Try

        Return Id
    End Function
#End Region
    Public Function SaveAudioFile(ByVal Url As String, ByVal callerId As String, ByVal CallType As String, ByVal EnquiryID As String) As String

        ' The folder comes from the AudiofilePath app setting and is joined to the file name by
        ' plain string concatenation. The setting therefore has to end with a path separator, or
        ' the name is glued onto the last folder name.
        Dim _filesavepath As String = System.Configuration.ConfigurationManager.AppSettings("AudiofilePath")

        ' Prefixes the name with the current tick count so repeated calls for the same caller
        ' differ. For example, CallType "In", callerId "a/b" and EnquiryID "42" give ticks +
        ' "In_a_b_42.mp3", with the invalid '/' replaced.
        Dim FileName As String = DateTime.Now.Ticks.ToString + ToFileNamePart(CallType) + "_" + ToFileNamePart(callerId) + "_" + ToFileNamePart(EnquiryID) + ".mp3"

        Dim httpReq As System.Net.HttpWebRequest
        ' HttpWebRequest.Create runs before the Try, so a Nothing or malformed URL throws out of
        ' this method instead of returning an empty name.
        httpReq = DirectCast(System.Net.HttpWebRequest.Create(Url), System.Net.HttpWebRequest)
        Try

            Using httpResp As System.Net.HttpWebResponse = DirectCast(httpReq.GetResponse(), System.Net.HttpWebResponse)
                Using bReader As System.IO.BinaryReader = New System.IO.BinaryReader(httpResp.GetResponseStream())
                    ' ReadBytes stops at 10 MiB (10,485,760 bytes), so a longer response is cut
                    ' off at that size, and the whole recording is held in memory before writing.
                    Dim byteImage() As Byte = bReader.ReadBytes(1024 * 1024 * 10)
                    ' FileMode.Create overwrites any file that already has this name in the
                    ' folder.
                    Using fs As New IO.FileStream(_filesavepath + FileName, IO.FileMode.Create)
                        fs.Write(byteImage, 0, byteImage.Length)

                    End Using
                End Using
            End Using


        Catch Ex As Exception
            ' Nothing was saved, so no recording is named.
            FileName = ""
        Finally

        End Try
        ' Returns only the file name, not the folder. Readers of the stored value must join it
        ' with the same AudiofilePath setting.
        Return FileName
    End Function
    ''' <summary>
    ''' Replaces each character that Path.GetInvalidFileNameChars lists with an underscore, so the
    ''' value can be used inside a file name. A Nothing input is returned as Nothing, which the
    ''' string concatenation in SaveAudioFile treats as empty.
    ''' </summary>
    Private Function ToFileNamePart(ByVal value As String) As String
        If value Is Nothing Then Return value
        For Each c As Char In System.IO.Path.GetInvalidFileNameChars()
            value = value.Replace(c, "_"c)
        Next
        Return value
    End Function
    Public Function GetKnowlarityTemp(ByVal intEnquiryId As Integer, ByVal intFollowupId As Integer, ByVal GUID As Integer) As DataTable
        ' Looks up the stored call-event rows by enquiry and follow-up id, the same pair the save
        ' method stores, and returns the first table.
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@Enquiry_id", intEnquiryId)
        sqlParamList.Add("@Followup_id", intFollowupId)
        sqlParamList.Add("@GUID", GUID)
        Dim StrStoredProcedure As String = "SP_Web_get_Knowlarity_Temp"
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function
    Public Function GetKnowlarityTempCDR(ByVal intEnquiryId As Integer, ByVal intFollowupId As Integer, ByVal GUID As Integer) As DataTable
        ' Counterpart read for the call-detail rows, keyed by the same enquiry and follow-up pair.
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@Enquiry_id", intEnquiryId)
        sqlParamList.Add("@Followup_id", intFollowupId)
        sqlParamList.Add("@GUID", GUID)
        Dim StrStoredProcedure As String = "SP_Web_get_Knowlarity_Temp_CDR"
        Return objDataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList).Tables(0)
    End Function
    Public Function GetEnquiryContactNoWise(ByVal ContactNo As String) As DataTable
        ' Uses a local helper and sends only the contact number, with no GUID, so the lookup is
        ' not narrowed by that value.
        Dim DataAccessLayer As New SqlHelper
        Dim StrStoredProcedure As String = "SP_Web_GetEnquiryContactNoWise"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@No", ContactNo)
        Dim DtsetEnquiry As DataSet = DataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList)
        Return DtsetEnquiry.Tables(0)
    End Function
    ''' <summary>SP_Web_GetPhysicalNumberByEmpID</summary>
    ''' <param name="GUID">GUID</param>
    Public Function GetPhysicalNumberByEmployeeId(ByVal EmpId As Integer, ByVal GUID As Integer) As DataTable
        ' Uses a local helper and returns the first table for this employee and GUID.
        Dim DataAccessLayer As New SqlHelper
        Dim StrStoredProcedure As String = "SP_Web_GetPhysicalNumberByEmpID"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@EmpId", EmpId)
        sqlParamList.Add("@GUID", GUID)
        Dim Dtset As DataSet = DataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList)
        Return Dtset.Tables(0)
    End Function
    Public Function CheckClickToCall(ByVal GUID As Integer) As DataTable
        ' Returns the first table from the procedure unchanged; the caller reads the click-to-call
        ' status from its rows.
        Dim StrStoredProcedure As String = "SP_Web_GetClickToCallStatus"
        Dim DataAccessLayer As New SqlHelper
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@GUID", GUID)
        Dim dtDetails As DataSet = DataAccessLayer.GetMultipleResultSets(StrStoredProcedure, sqlParamList)
        Return dtDetails.Tables(0)
    End Function
    Public Function GetVirtualNumberByPhysical(ByVal PhysicalNo As String, ByVal GUID As Integer) As DataTable
        ' Uses a local helper to find entries for the given physical number and GUID, and returns
        ' the first table.
        Dim DataAccessLayer As New SqlHelper
        Dim strStoredProcedure As String = "SP_Web_GetVirtualNumberByPhysical"
        Dim sqlParamList = New Dictionary(Of String, Object)()
        sqlParamList.Add("@PhysicalNo", PhysicalNo)
        sqlParamList.Add("@GUID", GUID)
        Dim DtsetProject As DataSet = DataAccessLayer.GetMultipleResultSets(strStoredProcedure, sqlParamList)
        Return DtsetProject.Tables(0)
    End Function
End Class
