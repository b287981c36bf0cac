''' <summary>
''' Passes media-transaction requests from the UI straight through to
''' DataAccessLayer.MediaTransactionDL. Every method creates its own fresh MediaTransactionDL,
''' forwards its arguments unchanged and returns whatever that call yields. The class holds no
''' state, so instances can be created per request and methods called in any order the data layer
''' allows. Saves take an ArrayList and return the data layer's Integer, and most reads return a
''' DataTable. There is no Try block anywhere here, so any exception from the data layer reaches the
''' caller as thrown.
''' </summary>
Public Class MediaTransactionBL
    ''' <summary>
    ''' Takes no filter, and the table comes back exactly as the data layer builds it, so its
    ''' columns and row order are fixed there.
    ''' </summary>
    Public Function GetAdvertisementTreeview() As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetAdvertisementTreeview()
    End Function
    ''' <summary>
    ''' The ArrayList is passed on untouched, so the order and types of its entries are whatever the
    ''' data layer reads. Nothing here checks or reorders them, and the Integer result is returned
    ''' without interpretation.
    ''' </summary>
    Public Function SaveEvent(ByVal ParamList As ArrayList) As Integer
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.SaveEvent(ParamList)
    End Function
    ''' <summary>
    ''' Looks up one event by intEVENT_ID together with intGUID. No row check happens here, so a
    ''' missing event shows up only in the returned table.
    ''' </summary>
    Public Function GetEventDetails(ByVal intEVENT_ID As Integer, ByVal intGUID As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetEventDetails(intEVENT_ID, intGUID)
    End Function
    ''' <summary>
    ''' GetEventList and GetAllEvents below take the same intGUID but call different data-layer
    ''' methods, so any difference between their rows is defined there.
    ''' </summary>
    Public Function GetEventList(ByVal intGUID As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetEventList(intGUID)
    End Function
    Public Function GetAllEvents(ByVal intGUID As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetAllEvents(intGUID)
    End Function
    ''' <summary>
    ''' The manager list comes from the media transaction data layer, not from ProjectDL.
    ''' </summary>
    Public Function GetManagerList(ByVal intGUID As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetManagerList(intGUID)
    End Function
    ''' <summary>
    ''' Despite the Get prefix, this returns an Integer from the data-layer method of the same name,
    ''' built from the advertisement name, event ID and GUID.
    ''' </summary>
    Public Function Get_Advertisement_Event_Update(ByVal AdvertisementName As String, ByVal eventID As Integer, ByVal intGUID As Integer) As Integer

        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.Get_Advertisement_Event_Update(AdvertisementName, eventID, intGUID)

    End Function
    Public Function SaveMedia(ByVal ParamList As ArrayList) As Integer
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.SaveMedia(ParamList)
    End Function
    ''' <summary>
    ''' BillDate is forwarded with its time part intact, along with GUID. The result is a DataTable,
    ''' so the caller reads the value out of its rows.
    ''' </summary>
    Public Function GetSTPercent(ByVal BillDate As Date, ByVal GUID As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetSTPercent(BillDate, GUID)
    End Function
    ''' <summary>
    ''' Like the other ArrayList saves, the list reaches the data layer unchanged and its Integer
    ''' result comes straight back.
    ''' </summary>
    Public Function SaveSourceBills(ByVal ParamList As ArrayList) As Integer
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.SaveSourceBills(ParamList)
    End Function
    ''' <summary>
    ''' Bill calls are keyed two ways: GetBillList and GetTotalBillAmt take a SourceId, while
    ''' GetBillDetails and DeleteBillDetails take a single BillId.
    ''' </summary>
    Public Function GetBillList(ByVal SourceId As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetBillList(SourceId)
    End Function
    Public Function GetBillDetails(ByVal BillId As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetBillDetails(BillId)
    End Function
    ''' <summary>
    ''' The total comes back as a DataTable rather than a number, so callers pull the value from its
    ''' rows and deal with an empty table on their side.
    ''' </summary>
    Public Function GetTotalBillAmt(ByVal SourceId As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetTotalBillAmt(SourceId)
    End Function
    Public Function DeleteBillDetails(ByVal BillId As Integer) As Integer
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.DeleteBillDetails(BillId)
    End Function
    ''' <summary>
    ''' A work-order link is identified by SourceId together with WONO. SaveWODetails below takes
    ''' the same pair, so the two calls mirror each other.
    ''' </summary>
    Public Function DeleteWODetails(ByVal SourceId As Integer, ByVal WONO As Integer) As Integer
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.DeleteWODetails(SourceId, WONO)
    End Function
    ''' <summary>
    ''' GetWorkOrderNoList is filtered by ProjectId, GetWorkOrderList by source, and
    ''' GetWorkOrderDetails by one work-order number.
    ''' </summary>
    Public Function GetWorkOrderNoList(ByVal ProjectId As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetWorkOrderNoList(ProjectId)
    End Function
    Public Function GetWorkOrderList(ByVal sourceid As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetWorkOrderList(sourceid)
    End Function
    Public Function GetWorkOrderDetails(ByVal WONo As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetWorkOrderDetails(WONo)
    End Function
    Public Function SaveWODetails(ByVal SourceId As Integer, ByVal WorkOrderNO As Integer) As Integer
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.SaveWODetails(SourceId, WorkOrderNO)
    End Function

    ''' <summary>
    ''' Returns a DataTable for the description and media group rather than a Boolean, so the caller
    ''' decides from its rows whether the media is in use.
    ''' </summary>
    Public Function MediaIsUsed(ByVal Description As String, ByVal MediaGroupId As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.MediaIsUsed(Description, MediaGroupId)
    End Function

    ''' <summary>
    ''' The purchase-order methods follow the work-order pattern, keyed by source, PONO or project.
    ''' GetPurOrderNoList also takes GUID, which GetWorkOrderNoList does not.
    ''' </summary>
    Public Function GetPurOrderList(ByVal sourceid As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetPurOrderList(sourceid)
    End Function
    Public Function GetPurOrderDetails(ByVal PONO As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetPurOrderDetails(PONO)
    End Function
    Public Function GetPurOrderNoList(ByVal ProjectId As Integer, ByVal GUID As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetPurOrderNoList(ProjectId, GUID)
    End Function

    ''' <summary>
    ''' Saving and deleting a purchase-order link both take the SourceId and PONO pair and return
    ''' the data layer's Integer unchanged.
    ''' </summary>
    Public Function SavePODetails(ByVal SourceId As Integer, ByVal PONO As Integer) As Integer
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.SavePODetails(SourceId, PONO)
    End Function

    Public Function DeletePODetails(ByVal SourceId As Integer, ByVal PONO As Integer) As Integer
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.DeletePODetails(SourceId, PONO)
    End Function

    ''' <summary>
    ''' GetMediaDetails scopes a media group by intGUID, whereas GetMediaByGroup takes only the
    ''' group ID. Each is answered by its own data-layer method.
    ''' </summary>
    Public Function GetMediaDetails(ByVal intMEDIA_GROUP_ID As Integer, ByVal intGUID As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetMediaDetails(intMEDIA_GROUP_ID, intGUID)
    End Function
    Public Function GetMediaByGroup(ByVal intMEDIA_GROUP_ID As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetMediaByGroup(intMEDIA_GROUP_ID)
    End Function
    Public Function GetAdvertisementMediaDetails(ByVal intMEDIAID As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetAdvertisementMediaDetails(intMEDIAID)
    End Function

    Public Function GetMediaList(ByVal intGUID As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetMediaList(intGUID)
    End Function
    ''' <summary>
    ''' Returns an Integer count for the description, media group and GUID. Nothing here compares
    ''' it, so the caller decides what a nonzero value means.
    ''' </summary>
    Public Function ADV_MEDIA_Count(ByVal description As String, ByVal media_grup_ID As Integer, ByVal intGUID As Integer) As Integer
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.ADV_MEDIA_Count(description, media_grup_ID, intGUID)
    End Function
    Public Function SaveAgency(ByVal ParamList As ArrayList) As Integer
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.SaveAgency(ParamList)
    End Function
    Public Function GetAgencyDetails(ByVal intAGENCY_ID As Integer, ByVal intGUID As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetAgencyDetails(intAGENCY_ID, intGUID)
    End Function
    ''' <summary>
    ''' The budget for an event comes back as a DataTable keyed by EVENT_ID and intGUID, not as a
    ''' single amount.
    ''' </summary>
    Public Function GetBudgetAmount(ByVal EVENT_ID As Integer, ByVal intGUID As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetBudgetAmount(EVENT_ID, intGUID)
    End Function
    ''' <summary>
    ''' The city, agency and media-channel lists are each filtered only by intGUID.
    ''' </summary>
    Public Function GetCityList(ByVal intGUID As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetCityList(intGUID)
    End Function

    Public Function GetAgencyList(ByVal intGUID As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetAgencyList(intGUID)
    End Function
    Public Function GetMedia_ChannelList(ByVal intGUID As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetMedia_ChannelList(intGUID)
    End Function
    ''' <summary>
    ''' Insert-or-update and delete of agency-media links both take an ArrayList that is forwarded
    ''' unchanged. What the list holds is set by the data layer.
    ''' </summary>
    Public Function AdvertisementAgencyMediaInsertUpdate(ByVal ParamList As ArrayList) As Integer
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.AdvertisementAgencyMediaInsertUpdate(ParamList)
    End Function
    Public Function AdvertisementAgencyMediaDelete(ByVal ParamList As ArrayList) As Integer
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.AdvertisementAgencyMediaDelete(ParamList)
    End Function
    Public Function GetADVERTISEMENT_AGENCY_MEDIA(ByVal intAgencyId As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetADVERTISEMENT_AGENCY_MEDIA(intAgencyId)
    End Function
    Public Function GetADVERTISEMENT_MEDIAList(ByVal intMediagroupId As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetADVERTISEMENT_MEDIAList(intMediagroupId)
    End Function
    Public Function GetADVERTISEMENT_MEDIADetails(ByVal intMediaId As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetADVERTISEMENT_MEDIADetails(intMediaId)
    End Function

    ''' <summary>
    ''' Unlike ADV_MEDIA_Count, this count takes a cityID and no GUID, and it hands back the data
    ''' layer's Integer as is.
    ''' </summary>
    Public Function Get_ADV_AGENCY_Count(ByVal Description As String, ByVal Agency_Id As Integer, ByVal cityID As Integer) As Integer
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.Get_ADV_AGENCY_Count(Description, Agency_Id, cityID)
    End Function
    ''' <summary>
    ''' This is the only method here that returns a DataSet, so one call for intGUID can bring back
    ''' several tables.
    ''' </summary>
    Public Function GetMediaTransaction_MasterDetails(ByVal intGUID As Integer) As DataSet
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetMediaTransaction_MasterDetails(intGUID)
    End Function
    '---------------- Media Transaction--------
    Public Function Advertisement_Media_InsertUpdate(ByVal ParamList As ArrayList) As Integer
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.Advertisement_Media_InsertUpdate(ParamList)
    End Function
    ''' <summary>
    ''' Forwards the transaction entry list unchanged. GetMediaTransactionEntryDetails reads the
    ''' saved entries back per source.
    ''' </summary>
    Public Function SaveMediaTranEntry(ByVal ParamList As ArrayList) As Integer
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.SaveMediaTranEntry(ParamList)
    End Function
    '------  GETTING DATA FROM BD TO SHOW IN GRID------------------
    Public Function GetMediaTransactionEntryDetails(ByVal intSourceId As Integer, ByVal intGUID As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetMediaTransactionEntryDetails(intSourceId, intGUID)
    End Function
    '-----------CHECK IF BEFORE DELETE--------------
    Public Function GetSourceofInfoCount(ByVal intSourceId As Integer, ByVal intGUID As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetSourceofInfoCount(intSourceId, intGUID)
    End Function
    'GET MEDIA TRANSACTION 
    Public Function GetMediaTransactionList(ByVal intGUID As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetMediaTransactionList(intGUID)
    End Function
    ''' <summary>
    ''' Takes only the media group ID, with no GUID, and returns that group's channel rows as the
    ''' data layer builds them.
    ''' </summary>
    Public Function GetMediaChannelDetails_GroupWise(ByVal Media_Group_Id As Integer) As DataTable
        Dim objMediaTransactionDL As New DataAccessLayer.MediaTransactionDL
        Return objMediaTransactionDL.GetMediaChannelDetails_GroupWise(Media_Group_Id)
    End Function
End Class
