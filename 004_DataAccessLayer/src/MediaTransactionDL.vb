
''' <summary>
''' Wraps stored procedures for advertisement events, media groups and channels, agencies, source
''' entries, source bills and their work-order and purchase-order links. Each call's arguments go to
''' a SqlHelper as a name-to-value dictionary. Every method creates its own SqlHelper, so the class
''' holds no state and calls need no particular order. Reads go through GetMultipleResultSets, and
''' most return only the first table; the count and update lookups read just the first cell of that
''' table. Writes go through ExecuteStoredProcedure (SaveEvent through
''' ExecuteStoredProcedureForEvent). Saves that name an output parameter read the id back out of the
''' same dictionary after the call.
''' </summary>
Public Class MediaTransactionDL

    ''' <summary>
    ''' Calls the procedure with no parameters and keeps only its first result set; any further
    ''' result sets it returns are dropped.
    ''' </summary>
    Public Function GetAdvertisementTreeview() As DataTable
        Dim objdatabase As New SqlHelper
        Dim procedurename As String = "SP_Web_GetAdvertisementTreeview"
        Return objdatabase.GetMultipleResultSets(procedurename).Tables(0)
    End Function
    ''' <summary>
    ''' ParamList is positional: entries 0 to 7 go, in order, to event id, description, from date,
    ''' to date, budget, remark, employee id and GUID, so reordering the caller's list sends values
    ''' to the wrong parameters without any error. A list shorter than eight entries throws
    ''' ArgumentOutOfRangeException at the first missing index, before the database is touched;
    ''' extra entries are ignored.
    ''' </summary>
    Public Function SaveEvent(ByVal ParamList As ArrayList) As Integer
        Dim objDatabase As New SqlHelper()
        Dim lstVarOutParams As List(Of String)
        Dim dict As Dictionary(Of String, Object)
        Dim strProcName As String = "SP_Advertisement_Event_InsertUpdate"
        dict = New Dictionary(Of String, Object)

        dict.Add("@Event_Id", ParamList(0))
        dict.Add("@Description", ParamList(1))
        dict.Add("@From_Date", ParamList(2))
        dict.Add("@To_Date", ParamList(3))
        dict.Add("@Budget_Amount", ParamList(4))
        dict.Add("@Remark", ParamList(5))
        dict.Add("@Employee_Id", ParamList(6))
        dict.Add("@GUID", ParamList(7))

        ' @Event_Id is both the input id and the output key, so one dictionary entry carries the
        ' id in and is read back out afterwards.
        lstVarOutParams = New List(Of String)
        lstVarOutParams.Add("@Event_Id")

        ' Uses ExecuteStoredProcedureForEvent rather than the ExecuteStoredProcedure used by the
        ' other saves, and discards its return value; this method's result comes only from the
        ' output entry.
        objDatabase.ExecuteStoredProcedureForEvent(strProcName, dict, lstVarOutParams)

        ' If the helper leaves the entry untouched, the input id from ParamList(0) is returned; a
        ' DBNull there makes CInt throw InvalidCastException, while a Decimal 42 or the string
        ' "42" both give 42.
        Return CInt(dict("@Event_Id"))

    End Function
    Public Function GetEventDetails(ByVal intEVENT_ID As Integer, ByVal intGUID As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetEventDetails"
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@EVENT_ID", intEVENT_ID)
        dict.Add("@GUID", intGUID)
        ' Only Tables(0) is returned; if the procedure produces no result set at all, the DataSet
        ' has no tables and the indexer throws rather than returning Nothing.
        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function
    ''' <summary>
    ''' Same shape as GetAllEvents below; the two differ only in which procedure they call, so any
    ''' difference in the rows comes from the procedures.
    ''' </summary>
    Public Function GetEventList(ByVal intGUID As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetEventList"
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@GUID", intGUID)
        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function

    Public Function GetAllEvents(ByVal intGUID As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetAllEvents"
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@GUID", intGUID)
        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function

    ''' <summary>
    ''' Calls SP_Web_GetEmployeeList with only the GUID filter; no role filter is sent from here.
    ''' </summary>
    Public Function GetManagerList(ByVal intGUID As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetEmployeeList"
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@GUID", intGUID)
        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function

    Public Function Get_Advertisement_Event_Update(ByVal AdvertisementName As String, ByVal eventID As Integer, ByVal intGUID As Integer) As Integer
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_Advertisement_Event_Update"
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@description", AdvertisementName)
        dict.Add("@eventID", eventID)
        dict.Add("@GUID", intGUID)
        ' An empty result throws IndexOutOfRangeException at Rows(0), and a NULL cell arrives as
        ' DBNull, on which CInt throws InvalidCastException; a cell holding 3 returns 3.
        Return CInt(objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0).Rows(0).Item(0))
    End Function

    ''' <summary>
    ''' Four positional entries: 0 group id (also the output key), 1 description, 2 remark, 3 GUID;
    ''' a shorter list throws before any database call.
    ''' </summary>
    Public Function SaveMedia(ByVal ParamList As ArrayList) As Integer
        Dim objDatabase As New SqlHelper()
        Dim lstVarOutParams As List(Of String)
        Dim dict As Dictionary(Of String, Object)
        Dim strProcName As String = "SP_ADVERTISEMENT_MEDIA_GROUP_InsertUpdate"
        dict = New Dictionary(Of String, Object)

        dict.Add("@Media_Group_Id", ParamList(0))
        dict.Add("@Description", ParamList(1))
        dict.Add("@Remark", ParamList(2))
        dict.Add("@GUID", ParamList(3))

        lstVarOutParams = New List(Of String)
        lstVarOutParams.Add("@Media_Group_Id")

        ' The integer ExecuteStoredProcedure returns is ignored; the id comes from the output
        ' entry read next.
        objDatabase.ExecuteStoredProcedure(strProcName, dict, lstVarOutParams)

        Return CInt(dict("@Media_Group_Id"))

    End Function

    ''' <summary>
    ''' Thirty positional entries, indices 0 to 29. The ST, EC, SHE, SBC, VAT, TDS and KKC figures
    ''' and Net_Amount are all supplied by the caller; this method does no arithmetic, so index 21
    ''' is stored as given, not derived from the others. The KKC entries at 28 and 29 come after
    ''' Remark at 27, not beside the other tax figures, so the caller's list must follow this exact
    ''' index order.
    ''' </summary>
    Public Function SaveSourceBills(ByVal ParamList As ArrayList) As Integer
        Dim objDatabase As New SqlHelper()
        Dim strSPName As String = "SP_SourceBill_InsertUpdate"
        Dim dict As New Dictionary(Of String, Object)

        dict.Add("@Bill_Id", ParamList(0))
        dict.Add("@Source_ID", ParamList(1))
        dict.Add("@Date", ParamList(2))
        dict.Add("@Bill_No", ParamList(3))
        dict.Add("@Bill_Date", ParamList(4))
        dict.Add("@Project_Id", ParamList(5))
        dict.Add("@Agency_Id", ParamList(6))
        dict.Add("@Size", ParamList(7))
        dict.Add("@Unit_No", ParamList(8))
        dict.Add("@Rate", ParamList(9))
        dict.Add("@Amount", ParamList(10))
        dict.Add("@Discount", ParamList(11))
        dict.Add("@ST_On_Per", ParamList(12))
        dict.Add("@STNetRate", ParamList(13))
        dict.Add("@ST_Amt", ParamList(14))
        dict.Add("@EC_Amt", ParamList(15))
        dict.Add("@SHE_Amt", ParamList(16))
        dict.Add("@SBC_Amt", ParamList(17))
        dict.Add("@SBCNetRate", ParamList(18))
        dict.Add("@VAT_Amt", ParamList(19))
        dict.Add("@TDS_Amt", ParamList(20))
        dict.Add("@Net_Amount", ParamList(21))
        dict.Add("@Advance", ParamList(22))
        dict.Add("@Status", ParamList(23))
        dict.Add("@Voucher_ID", ParamList(24))
        dict.Add("@Other_Amt1", ParamList(25))
        dict.Add("@Other_Amt2", ParamList(26))
        dict.Add("@Remark", ParamList(27))
        dict.Add("@KKC_Amt", ParamList(28))
        dict.Add("@KKCNetRate", ParamList(29))

        ' No output parameter is named, so the bill id is not returned; the caller gets whatever
        ' integer ExecuteStoredProcedure reports.
        Return objDatabase.ExecuteStoredProcedure(strSPName, dict)
    End Function
    ''' <summary>
    ''' BillDate is passed as a full DateTime with its time part intact, alongside the GUID; any
    ''' trimming to a date is left to the procedure.
    ''' </summary>
    Public Function GetSTPercent(ByVal BillDate As DateTime, ByVal GUID As Integer) As DataTable
        Dim strSPName As String = "SP_WEB_GET_STPERCENT"
        Dim objSqlDB As New SqlHelper
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@Date", BillDate)
        dict.Add("@GUID", GUID)
        Return objSqlDB.GetMultipleResultSets(strSPName, dict).Tables(0)
    End Function
    ''' <summary>
    ''' Unlike most lists here, this one filters only by SourceId and sends no GUID.
    ''' </summary>
    Public Function GetBillList(ByVal SourceId As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetSourceBillList"
        Dim dict As New Dictionary(Of String, Object)

        dict.Add("@SourceId", SourceId)

        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function
    ''' <summary>
    ''' Deletes by bill id alone; the helper's integer is passed straight through and not inspected
    ''' here.
    ''' </summary>
    Public Function DeleteBillDetails(ByVal BillId As Integer) As Integer
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Source_Bill_Delete"
        Dim dict As New Dictionary(Of String, Object)

        dict.Add("@Bill_Id", BillId)

        Return objdatabase.ExecuteStoredProcedure(procedurename, dict)
    End Function
    ''' <summary>
    ''' Removes one source-to-work-order link identified by the same pair of values that
    ''' SaveWODetails sends; how an unlinked pair is handled is left to the procedure.
    ''' </summary>
    Public Function DeleteWODetails(ByVal SourceId As Integer, ByVal WONO As Integer) As Integer
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Source_WO_Linking_Delete"
        Dim dict As New Dictionary(Of String, Object)

        dict.Add("@Source_Id", SourceId)
        dict.Add("@WO_No", WONO)

        Return objdatabase.ExecuteStoredProcedure(procedurename, dict)
    End Function
    Public Function GetBillDetails(ByVal BillId As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetSourceBillDetails"
        Dim dict As New Dictionary(Of String, Object)

        dict.Add("@BillId", BillId)

        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function
    ''' <summary>
    ''' The total comes back as a table, not a number, so callers must read the cell themselves and
    ''' handle an empty table or DBNull.
    ''' </summary>
    Public Function GetTotalBillAmt(ByVal SourceId As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetTotalBillAmt"
        Dim dict As New Dictionary(Of String, Object)

        dict.Add("@SourceId", SourceId)

        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function
    Public Function GetWorkOrderNoList(ByVal ProjectId As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetWorkOrderNoList"
        Dim dict As New Dictionary(Of String, Object)

        dict.Add("@projectId", ProjectId)

        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function
    Public Function GetWorkOrderList(ByVal sourceid As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_Get_WOList"
        Dim dict As New Dictionary(Of String, Object)

        dict.Add("@Source_Id", sourceid)

        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function
    Public Function GetWorkOrderDetails(ByVal WONo As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_Get_WODetails"
        Dim dict As New Dictionary(Of String, Object)

        dict.Add("@Wo_No", WONo)

        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function
    ''' <summary>
    ''' Sends only the source id and work-order number with no output list, so nothing but the
    ''' helper's integer comes back; DeleteWODetails takes the same two values.
    ''' </summary>
    Public Function SaveWODetails(ByVal SourceId As Integer, ByVal WorkOrderNO As Integer) As Integer
        Dim objDatabase As New SqlHelper()
        Dim strSPName As String = "SP_Source_WO_Linking_InsertUpdate"
        Dim dict As New Dictionary(Of String, Object)

        dict.Add("@Source_Id", SourceId)
        dict.Add("@WO_No", WorkOrderNO)

        Return objDatabase.ExecuteStoredProcedure(strSPName, dict)
    End Function

    ''' <summary>
    ''' Purchase-order counterpart of GetWorkOrderNoList, but it also sends a GUID.
    ''' </summary>
    Public Function GetPurOrderNoList(ByVal ProjectId As Integer, ByVal GUID As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetPONoList"
        Dim dict As New Dictionary(Of String, Object)

        dict.Add("@ProjectId", ProjectId)
        dict.Add("@GUID", GUID)

        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function

    Public Function GetPurOrderDetails(ByVal WONo As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetPODetails"
        Dim dict As New Dictionary(Of String, Object)

        dict.Add("@PO_No", WONo)

        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function

    Public Function GetPurOrderList(ByVal sourceid As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_Get_POList"
        Dim dict As New Dictionary(Of String, Object)

        dict.Add("@Source_Id", sourceid)

        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function

    Public Function DeletePODetails(ByVal SourceId As Integer, ByVal PONO As Integer) As Integer
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Source_PO_Linking_Delete"
        Dim dict As New Dictionary(Of String, Object)

        dict.Add("@Source_Id", SourceId)
        dict.Add("@PO_No", PONO)

        Return objdatabase.ExecuteStoredProcedure(procedurename, dict)
    End Function
    ''' <summary>
    ''' Sends the description together with the group id and returns the raw table; deciding whether
    ''' the media counts as in use is left to whoever reads that table.
    ''' </summary>
    Public Function MediaIsUsed(ByVal Description As String, ByVal MediaGroupId As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_MediaIsUsed"
        Dim dict As New Dictionary(Of String, Object)

        dict.Add("@Description", Description)
        dict.Add("@Media_Group_Id", MediaGroupId)

        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function
    ''' <summary>
    ''' No output list is passed, so only the helper's integer is returned.
    ''' </summary>
    Public Function SavePODetails(ByVal SourceId As Integer, ByVal PONO As Integer) As Integer
        Dim objDatabase As New SqlHelper()
        Dim strSPName As String = "SP_Source_PO_Linking_InsertUpdate"
        Dim dict As New Dictionary(Of String, Object)

        dict.Add("@Source_Id", SourceId)
        dict.Add("@PO_No", PONO)

        Return objDatabase.ExecuteStoredProcedure(strSPName, dict)
    End Function
    Public Function GetMediaDetails(ByVal intMEDIA_GROUP_ID As Integer, ByVal intGUID As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetMediaDetails"
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@MEDIA_GROUP_ID", intMEDIA_GROUP_ID)
        dict.Add("@GUID", intGUID)
        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function
    ''' <summary>
    ''' Filters by group id only, with no GUID, unlike GetMediaDetails above.
    ''' </summary>
    Public Function GetMediaByGroup(ByVal intMEDIA_GROUP_ID As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetMediaByGroup"
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@MEDIA_GROUP_ID", intMEDIA_GROUP_ID)
        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function
    Public Function GetAdvertisementMediaDetails(ByVal intMEDIAID As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetAdvertisementMediaDetails"
        Dim dict As New Dictionary(Of String, Object)

        dict.Add("@MEDIA_ID", intMEDIAID)

        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function
    Public Function GetMediaList(ByVal intGUID As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetMediaList"
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@GUID", intGUID)
        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function

    Public Function ADV_MEDIA_Count(ByVal description As String, ByVal media_grup_ID As Integer, ByVal intGUID As Integer) As Integer
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_ADV_MEDIA_Count"
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@description", description)
        dict.Add("@media_grup_ID", media_grup_ID)
        dict.Add("@GUID", intGUID)
        Return CInt(objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0).Rows(0).Item(0))
    End Function


    ''' <summary>
    ''' Twelve positional entries: 0 agency id (also read back as output), 1 description, 2 address,
    ''' 3 city id, 4 phone, 5 mobile, 6 email, 7 website, 8 contact person, 9 contact person mobile,
    ''' 10 remark, 11 GUID.
    ''' </summary>
    Public Function SaveAgency(ByVal ParamList As ArrayList) As Integer
        Dim objDatabase As New SqlHelper()
        Dim lstVarOutParams As List(Of String)
        Dim dict As Dictionary(Of String, Object)
        Dim strProcName As String = "SP_ADVERTISEMENT_AGENCY_InsertUpdate"
        dict = New Dictionary(Of String, Object)

        dict.Add("@Agency_Id", ParamList(0))
        dict.Add("@Description", ParamList(1))
        dict.Add("@Address", ParamList(2))
        dict.Add("@City_Id", ParamList(3))
        dict.Add("@PhoneNo", ParamList(4))
        dict.Add("@MobileNo", ParamList(5))
        dict.Add("@Email_id", ParamList(6))
        dict.Add("@WebSite", ParamList(7))
        dict.Add("@ContactPerson", ParamList(8))
        dict.Add("@ContactPersonMobile", ParamList(9))
        dict.Add("@Remark", ParamList(10))
        dict.Add("@GUID", ParamList(11))


        lstVarOutParams = New List(Of String)
        lstVarOutParams.Add("@Agency_Id")

        objDatabase.ExecuteStoredProcedure(strProcName, dict, lstVarOutParams)

        ' If the helper does not write the output value back, this returns ParamList(0) converted
        ' by CInt; a DBNull there throws InvalidCastException.
        Return CInt(dict("@Agency_Id"))

    End Function
    Public Function GetAgencyDetails(ByVal intAGENCY_ID As Integer, ByVal intGUID As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetAgencyDetails"
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@AGENCY_ID", intAGENCY_ID)
        dict.Add("@GUID", intGUID)
        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function

    ''' <summary>
    ''' Returns the budget as a table keyed by event id and GUID; callers must read the cell and
    ''' handle an empty table or DBNull.
    ''' </summary>
    Public Function GetBudgetAmount(ByVal EVENT_ID As Integer, ByVal intGUID As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetBudgetAmount"
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@EVENT_ID", EVENT_ID)
        dict.Add("@GUID", intGUID)
        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function

    Public Function GetCityList(ByVal intGUID As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetCity"
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@GUID", intGUID)
        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function

    Public Function GetAgencyList(ByVal intGUID As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetAgencyList"
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@GUID", intGUID)
        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function

    ''' <summary>
    ''' The dictionary is filled before the procedure name is set; the order makes no difference
    ''' because both are only used in the call.
    ''' </summary>
    Public Function GetMedia_ChannelList(ByVal intGUID As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@GUID", intGUID)
        Dim procedurename As String = "SP_Web_GetMedia_ChannelList"
        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function
    ''' <summary>
    ''' Only entries 0 and 1 of ParamList are read, agency id and media id; Nothing is passed where
    ''' other saves pass an output list, so no value is read back and the helper's integer is
    ''' returned as is.
    ''' </summary>
    Public Function AdvertisementAgencyMediaInsertUpdate(ByVal ParamList As ArrayList) As Integer
        Dim objDatabase As New SqlHelper()
        Dim dict As Dictionary(Of String, Object)
        Dim strProcName As String = "SP_Advertisement_Agency_Media_InsertUpdate"
        dict = New Dictionary(Of String, Object)

        dict.Add("@Agency_Id", ParamList(0))
        dict.Add("@Media_Id", ParamList(1))

        Return objDatabase.ExecuteStoredProcedure(strProcName, dict, Nothing)

    End Function
    ''' <summary>
    ''' Takes the same two-entry list as the insert above and also passes Nothing for the output
    ''' list.
    ''' </summary>
    Public Function AdvertisementAgencyMediaDelete(ByVal ParamList As ArrayList) As Integer
        Dim objDatabase As New SqlHelper()
        Dim dict As Dictionary(Of String, Object)
        Dim strProcName As String = "SP_Advertisement_Agency_Media_Delete"
        dict = New Dictionary(Of String, Object)

        dict.Add("@Agency_Id", ParamList(0))
        dict.Add("@Media_Id", ParamList(1))

        Return objDatabase.ExecuteStoredProcedure(strProcName, dict, Nothing)

    End Function
    ''' <summary>
    ''' Keyed by the same agency id the two methods above take, with no GUID.
    ''' </summary>
    Public Function GetADVERTISEMENT_AGENCY_MEDIA(ByVal intAgencyId As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetADVERTISEMENT_AGENCY_MEDIA"
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@Agency_Id", intAgencyId)
        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function

    Public Function GetADVERTISEMENT_MEDIAList(ByVal intMediagroupId As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetADVERTISEMENT_MEDIAList"
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@MEDIA_GROUP_ID", intMediagroupId)
        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function
    Public Function GetADVERTISEMENT_MEDIADetails(ByVal intMediaId As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetADVERTISEMENT_MEDIADetails"
        Dim dict As New Dictionary(Of String, Object)

        dict.Add("@MEDIA_ID", intMediaId)

        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function

    ''' <summary>
    ''' Same first-cell pattern as ADV_MEDIA_Count, with the same failures on an empty result or
    ''' NULL, but scoped by city id instead of GUID.
    ''' </summary>
    Public Function Get_ADV_AGENCY_Count(ByVal Description As String, ByVal Agency_Id As Integer, ByVal cityID As Integer) As Integer
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_ADV_AGENCY_Count"
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@description", Description)
        dict.Add("@agencyID", Agency_Id)
        dict.Add("@cityID", cityID)
        Return CInt(objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0).Rows(0).Item(0))
    End Function

    ''' <summary>
    ''' The one read that returns the whole DataSet, so callers get every result set the procedure
    ''' produces and must index them in the order the procedure emits them.
    ''' </summary>
    Public Function GetMediaTransaction_MasterDetails(ByVal intGUID As Integer) As DataSet
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetMediaTransaction_MasterDetails"
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@GUID", intGUID)
        Return objdatabase.GetMultipleResultSets(procedurename, dict)
    End Function


    ''' <summary>
    ''' Four entries: 0 media id (also the output key), 1 group id, 2 description, 3 remark; unlike
    ''' SaveMedia, no GUID is sent.
    ''' </summary>
    Public Function Advertisement_Media_InsertUpdate(ByVal ParamList As ArrayList) As Integer
        Dim objDatabase As New SqlHelper()
        Dim lstVarOutParams As List(Of String)
        Dim dict As Dictionary(Of String, Object)
        Dim strProcName As String = "SP_Advertisement_Media_InsertUpdate"
        dict = New Dictionary(Of String, Object)

        dict.Add("@Media_Id", ParamList(0))
        dict.Add("@Media_Group_Id", ParamList(1))
        dict.Add("@Description", ParamList(2))
        dict.Add("@Remark", ParamList(3))

        lstVarOutParams = New List(Of String)
        lstVarOutParams.Add("@Media_Id")

        objDatabase.ExecuteStoredProcedure(strProcName, dict, lstVarOutParams)

        Return CInt(dict("@Media_Id"))

    End Function

    ''' <summary>
    ''' Eighteen positional entries, 0 to 17; a list shorter than eighteen throws before any
    ''' database call.
    ''' </summary>
    Public Function SaveMediaTranEntry(ByVal ParamList As ArrayList) As Integer
        Dim objDatabase As New SqlHelper()
        Dim lstVarOutParams As List(Of String)
        Dim dict As Dictionary(Of String, Object)
        Dim strProcName As String = "SP_Source_InsertUpdate"
        dict = New Dictionary(Of String, Object)

        dict.Add("@Source_id", ParamList(0))
        dict.Add("@Source", ParamList(1))
        dict.Add("@Date", ParamList(2))
        dict.Add("@Day", ParamList(3))
        dict.Add("@Publication_Id", ParamList(4))
        dict.Add("@Position_Id", ParamList(5))
        dict.Add("@Page_No", ParamList(6))
        dict.Add("@Colour", ParamList(7))
        dict.Add("@Is_Active", ParamList(8))
        dict.Add("@Media_Group_Id", ParamList(9))
        dict.Add("@Media_Id", ParamList(10))
        dict.Add("@Event_Id", ParamList(11))
        dict.Add("@DateFrom", ParamList(12))
        dict.Add("@DateTo", ParamList(13))
        dict.Add("@Location", ParamList(14))
        dict.Add("@ExpectedCost", ParamList(15))
        dict.Add("@Remark", ParamList(16))
        dict.Add("@GUID", ParamList(17))

        lstVarOutParams = New List(Of String)
        ' The output key is spelled @Source_id, and the read below must use exactly that spelling,
        ' because a Dictionary(Of String, Object) built without a comparer matches keys
        ' case-sensitively.
        lstVarOutParams.Add("@Source_id")

        objDatabase.ExecuteStoredProcedure(strProcName, dict, lstVarOutParams)

        Return CInt(dict("@Source_id"))

    End Function

    Public Function GetMediaTransactionEntryDetails(ByVal intSourceId As Integer, ByVal intGUID As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetMediaTransactionEntryDetails"
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@SOURCE_Id", intSourceId)
        dict.Add("@GUID", intGUID)
        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function

    ''' <summary>
    ''' Despite the name, this returns the table from SP_Web_GetSourceofInfo, not an integer; any
    ''' count must be read from its cells.
    ''' </summary>
    Public Function GetSourceofInfoCount(ByVal intSourceId As Integer, ByVal intGUID As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetSourceofInfo"
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@SOURCE_Id", intSourceId)
        dict.Add("@GUID", intGUID)
        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function

    Public Function GetMediaTransactionList(ByVal intGUID As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "SP_Web_GetMediaTransactionList"
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@GUID", intGUID)
        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function
    ''' <summary>
    ''' Filters by group id alone with no GUID; the procedure name is sent exactly as written.
    ''' </summary>
    Public Function GetMediaChannelDetails_GroupWise(ByVal Media_Group_Id As Integer) As DataTable
        Dim objdatabase As New SqlHelper()
        Dim procedurename As String = "sp_Web_GetMediaChannelDetails_GroupWise"
        Dim dict As New Dictionary(Of String, Object)
        dict.Add("@Media_Group_Id", Media_Group_Id)
        Return objdatabase.GetMultipleResultSets(procedurename, dict).Tables(0)
    End Function

End Class
