Imports BusinessLogicLayer
Imports DataAccessLayer
Imports Xunit

Public Class MediaTests
    ''' <summary>
    ''' xUnit makes a new instance per test, so each test gets its own tenant number and fresh
    ''' helper objects.
    ''' </summary>
    Private ReadOnly guid As Integer = TestDatabase.NewGUID()
    ''' <summary>
    ''' Broker is both the object that makes the broker calls and the item type GetBrokersList
    ''' returns.
    ''' </summary>
    Private ReadOnly brokers As New Broker()
    Private ReadOnly media As New MediaTransactionBL()
    Private ReadOnly adverts As New AdvertismentDL()

    ' The 29 positions BrokerDL.BrokerInsertUpdate reads.
    Private Function BrokerFields(ByVal id As Integer, ByVal name As String, ByVal code As String, ByVal categoryId As Integer, ByVal parentId As Integer, ByVal parentIsCategory As Integer) As ArrayList
        ' Index 8 is the parent id and index 14 the category. Index 16 is 1 when the parent is a
        ' category and 0 when it is a broker. The code is the broker code that CheckBrokerDetails
        ' compares, and it also forms the email. The tenant comes last.
        Return New ArrayList From {id, name, "020-5550101", "MG Road", "", code & "@example.com", "", 0, parentId, 0, New Date(2026, 1, 5), 0, 0, code,
                                   categoryId, 1, parentIsCategory, "", "", New Date(1980, 3, 1), "Married", "", "ABCDE1234F", "M", 0, 0, 0, "", guid}
    End Function

    ' The 18 positions MediaTransactionDL.SaveMediaTranEntry reads.
    Private Function SourceFields(ByVal id As Integer, ByVal name As String, ByVal groupId As Integer, ByVal mediaId As Integer, ByVal eventId As Integer) As ArrayList
        ' Index 9 is the media group, index 10 the media and index 11 the event, with 0 meaning
        ' none. The 25000 at index 15 is read back as ExpectedCost.
        Return New ArrayList From {id, name, New Date(2026, 2, 1), "Sunday", 0, 0, "3", "Colour", 1, groupId, mediaId, eventId,
                                   New Date(2026, 2, 1), New Date(2026, 2, 7), "Pune", 25000D, "", guid}
    End Function

    ' The 30 positions MediaTransactionDL.SaveSourceBills reads.
    Private Function BillFields(ByVal sourceId As Integer, ByVal billNo As String, ByVal netAmount As Decimal) As ArrayList
        ' Bill id 0 adds a new bill. The net amount is passed at index 10 and again at index 21,
        ' and is read back as Net_Amount.
        Return New ArrayList From {0, sourceId, New Date(2026, 2, 10), billNo, New Date(2026, 2, 10), 0, 0, "10x4", "cm", 1000D, netAmount, 0D, 100D, 14D,
                                   0D, 0D, 0D, 0D, 0D, 0D, 0D, netAmount, 0D, 0, 0, 0D, 0D, "", 0D, 0D}
    End Function

    <Fact>
    Public Sub KeepsBrokerCategoriesAndBrokerTrees()
        ' Category fields are id, name, 0 and tenant, and id 0 adds a category.
        brokers.BrokerCategoryInsertUpdate(New ArrayList From {0, "Individuals", 0, guid})
        brokers.BrokerCategoryInsertUpdate(New ArrayList From {0, "Channel partners", 0, guid})
        ' A page of size one holds only the first name in order, Channel partners, while
        ' RecordCount is still 2.
        Dim page As DataSet = brokers.GetAllRecord(0, 1, guid)
        Assert.Equal({"Channel partners"}, Column(page.Tables(0), "Broker_Category"))
        Assert.Equal(2, CInt(page.Tables(1).Rows(0)("RecordCount")))
        Dim categories As DataTable = brokers.GetBrokerCategoryList(guid)
        Dim partnersId As Integer = categories.Select("Broker_Category = 'Channel partners'")(0)("Broker_Category_Id")
        ' Saving with the existing id renames the category. Deleting Individuals then leaves
        ' Partners alone.
        brokers.BrokerCategoryInsertUpdate(New ArrayList From {partnersId, "Partners", 0, guid})
        brokers.BrokerCategoryDelete(categories.Select("Broker_Category = 'Individuals'")(0)("Broker_Category_Id"))
        Assert.Equal({"Partners"}, Column(brokers.GetBrokerCategoryList(guid), "Broker_Category"))

        ' The lead's parent is the category itself (flag 1), and the other two name the lead as
        ' parent (flag 0). Saving with an existing id returns that same id.
        Dim leadId As Integer = brokers.BrokerInsertUpdate(BrokerFields(0, "Homes Realty", "B1", partnersId, partnersId, 1))
        Dim subId As Integer = brokers.BrokerInsertUpdate(BrokerFields(0, "Kumar", "B2", partnersId, leadId, 0))
        Dim otherId As Integer = brokers.BrokerInsertUpdate(BrokerFields(0, "Joshi", "B3", partnersId, leadId, 0))
        Assert.Equal(subId, brokers.BrokerInsertUpdate(BrokerFields(subId, "Kumar Estates", "B2", partnersId, leadId, 0)))
        brokers.BrokerDelete(otherId)

        ' Parent 0 lists only the category's top-level brokers. The lead's id lists its children:
        ' after the delete, just the renamed one. Its Tree_Id joins the parent and child ids with
        ' a dot, so parent 12 and child 15 give 12.15.
        Assert.Equal({"Homes Realty"}, brokers.GetBrokersList(partnersId, 0, guid).Select(Function(b) b.Broker_Name))
        Dim team As List(Of Broker) = brokers.GetBrokersList(partnersId, leadId, guid)
        Assert.Equal({"Kumar Estates"}, team.Select(Function(b) b.Broker_Name))
        Assert.Equal(leadId & "." & subId, team(0).Tree_Id)
        Assert.Equal(leadId, team(0).Parent_Id)
        Dim details As DataRow = brokers.GetBrokerDetails(subId, guid).Tables(0).Rows(0)
        Assert.Equal("B2@example.com", CStr(details("Email")))
        Assert.Equal(2, brokers.GetMastersForBroker(partnersId, guid).Tables(1).Rows.Count)
    End Sub

    <Fact>
    Public Sub KeepsEventsMediaAgenciesAndChannels()
        ' Event fields are id, name, start, end, budget, an empty text, 0 and tenant. SaveEvent
        ' returns the new id, or the same id when updating.
        Dim expoId As Integer = media.SaveEvent(New ArrayList From {0, "Home expo", New Date(2026, 3, 1), New Date(2026, 3, 3), 50000D, "", 0, guid})
        media.SaveEvent(New ArrayList From {0, "Diwali offer", New Date(2026, 10, 20), New Date(2026, 11, 5), 80000D, "", 0, guid})
        Assert.Equal(expoId, media.SaveEvent(New ArrayList From {expoId, "Spring home expo", New Date(2026, 3, 1), New Date(2026, 3, 3), 60000D, "", 0, guid}))
        ' Events are listed by name, so the renamed expo follows the offer. Its new budget appears
        ' both in the details and in GetBudgetAmount.
        Assert.Equal({"Diwali offer", "Spring home expo"}, Column(media.GetEventList(guid), "Event"))
        Assert.Equal(60000D, CDec(media.GetEventDetails(expoId, guid).Rows(0)("Budget_Amount")))
        Assert.Equal(60000D, CDec(media.GetBudgetAmount(expoId, guid).Rows(0)("Budget_Amount")))

        Dim printId As Integer = media.SaveMedia(New ArrayList From {0, "Print", "", guid})
        media.SaveMedia(New ArrayList From {0, "Radio", "", guid})
        ' Channels are added under the Print group with no tenant field. The tenant's channel list
        ' is still expected to show both.
        Dim dailyId As Integer = media.Advertisement_Media_InsertUpdate(New ArrayList From {0, printId, "Daily Times", ""})
        Dim eveningId As Integer = media.Advertisement_Media_InsertUpdate(New ArrayList From {0, printId, "Evening News", ""})
        Assert.Equal({"Print", "Radio"}, Column(media.GetMediaList(guid), "Description"))
        Assert.Equal({"Daily Times", "Evening News"}, Column(media.GetMediaByGroup(printId), "Description"))
        Assert.Equal({"Daily Times", "Evening News"}, Column(media.GetMedia_ChannelList(guid), "Media"))

        ' GetCityList needs a city under this tenant before the agency can be given one.
        TestDatabase.Execute("INSERT INTO City (City, GUID) VALUES ('Pune', @p0)", guid)
        Dim cityId As Integer = media.GetCityList(guid).Rows(0)("City_Id")
        Dim agencyId As Integer = media.SaveAgency(New ArrayList From {0, "AdWorks", "FC Road", cityId, "020-5550102", "9800000001", "ad@example.com", "", "Rao", "9800000002", "", guid})
        ' Linking and unlinking each return 1. With the first channel unlinked, the agency keeps
        ' only the evening channel.
        Assert.Equal(1, media.AdvertisementAgencyMediaInsertUpdate(New ArrayList From {agencyId, dailyId}))
        media.AdvertisementAgencyMediaInsertUpdate(New ArrayList From {agencyId, eveningId})
        Assert.Equal(1, media.AdvertisementAgencyMediaDelete(New ArrayList From {agencyId, dailyId}))
        Assert.Equal({"Evening News"}, Column(media.GetADVERTISEMENT_AGENCY_MEDIA(agencyId), "Media"))
        ' The agency list shows the city by name.
        Assert.Equal({"Pune"}, Column(media.GetAgencyList(guid), "City"))
        Assert.Equal("Rao", CStr(media.GetAgencyDetails(agencyId, guid).Rows(0)("ContactPerson")))
    End Sub

    <Fact>
    Public Sub LinksOrdersAndTotalsBillsOfAnEntry()
        Dim groupId As Integer = media.SaveMedia(New ArrayList From {0, "Print", "", guid})
        Dim sourceId As Integer = media.SaveMediaTranEntry(SourceFields(0, "Times ad", groupId, 0, 0))
        ' Saving the entry with its id renames it and returns the same id.
        Assert.Equal(sourceId, media.SaveMediaTranEntry(SourceFields(sourceId, "Times front page", groupId, 0, 0)))
        Assert.Equal({"Times front page"}, Column(media.GetMediaTransactionList(guid), "Source"))
        Assert.Equal(25000D, CDec(media.GetMediaTransactionEntryDetails(sourceId, guid).Rows(0)("ExpectedCost")))

        ' The tenant number doubles as the project id. Order numbers are guid*10+i, so tenant 37
        ' gives 371 and 372.
        Dim projectId As Integer = guid
        For i As Integer = 1 To 2
            TestDatabase.Execute("INSERT INTO WorkOrder (WO_No, Project_Id, Description, GUID) VALUES (@p0, @p1, @p2, @p3)", guid * 10 + i, projectId, "WO " & i, guid)
            TestDatabase.Execute("INSERT INTO PurchaseOrder (PO_No, Project_Id, Description, GUID) VALUES (@p0, @p1, @p2, @p3)", guid * 10 + i, projectId, "PO " & i, guid)
            media.SaveWODetails(sourceId, guid * 10 + i)
            media.SavePODetails(sourceId, guid * 10 + i)
        Next
        Assert.Equal(2, media.GetWorkOrderNoList(projectId).Rows.Count)
        Assert.Equal(2, media.GetPurOrderNoList(projectId, guid).Rows.Count)
        ' Different orders are unlinked from each list, so each list keeps the other order. The
        ' detail lookups still find the unlinked orders, so unlinking leaves the order rows in
        ' place.
        media.DeleteWODetails(sourceId, guid * 10 + 1)
        media.DeletePODetails(sourceId, guid * 10 + 2)
        Assert.Equal({"WO 2"}, Column(media.GetWorkOrderList(sourceId), "Description"))
        Assert.Equal({"PO 1"}, Column(media.GetPurOrderList(sourceId), "Description"))
        Assert.Equal("WO 1", CStr(media.GetWorkOrderDetails(guid * 10 + 1).Rows(0)("Description")))
        Assert.Equal("PO 2", CStr(media.GetPurOrderDetails(guid * 10 + 2).Rows(0)("Description")))

        ' The tenant has two rates, and the given date lies after the first From_Date and before
        ' the second. GetSTPercent must therefore return 14, the earlier rate.
        TestDatabase.Execute("INSERT INTO ServiceTax (From_Date, ST_Percent, GUID) VALUES ('2015-06-01', 14, @p0), ('2016-06-01', 15, @p0)", guid)
        Assert.Equal(14D, CDec(media.GetSTPercent(New Date(2016, 2, 10), guid).Rows(0)("ST_Percent")))
        media.SaveSourceBills(BillFields(sourceId, "B-1", 11400D))
        media.SaveSourceBills(BillFields(sourceId, "B-2", 5700D))
        Dim bills As DataTable = media.GetBillList(sourceId)
        Assert.Equal({"B-1", "B-2"}, Column(bills, "Bill_No"))
        ' The two net amounts add up: 11400 + 5700 = 17100. Bills are listed by number, so row 0
        ' is B-1, and deleting it drops the total to 5700.
        Assert.Equal(17100D, CDec(media.GetTotalBillAmt(sourceId).Rows(0)(0)))
        Dim firstBill As Integer = bills.Rows(0)("Bill_Id")
        Assert.Equal(11400D, CDec(media.GetBillDetails(firstBill).Rows(0)("Net_Amount")))
        media.DeleteBillDetails(firstBill)
        Assert.Equal(5700D, CDec(media.GetTotalBillAmt(sourceId).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub GivesSourcesOfAdvertisementToProjects()
        Dim ids As New List(Of Integer)
        For Each name As String In {"Hoarding", "Newspaper"}
            ' @sourceId starts at 0 to add a source. Because it is named as an output, the new id
            ' is what InsertUpdateRecord returns.
            Dim params As New Dictionary(Of String, Object) From {{"@sourceId", 0}, {"@Source", name}, {"@Is_Active", 1}, {"@GUID", guid}}
            ids.Add(adverts.InsertUpdateRecord(params, New List(Of String) From {"@sourceId"}))
        Next
        Assert.Equal({"Hoarding", "Newspaper"}, Column(adverts.GetAllSource(New Dictionary(Of String, Object) From {{"@GUID", guid}}).Tables(0), "Source"))

        Dim hoarding As New Dictionary(Of String, Object) From {{"@sourceId", ids(0)}}
        For Each projectId As Integer In {guid, guid + 1}
            ' The first source is linked to two projects. GetAllSourceForEdit returns the source
            ' in its first table and its projects in the second.
            adverts.InsertUpdateSourceProject(New Dictionary(Of String, Object) From {{"@sourceId", ids(0)}, {"@projectId", projectId}})
        Next
        Dim forEdit As DataSet = adverts.GetAllSourceForEdit(hoarding)
        Assert.Equal("Hoarding", CStr(forEdit.Tables(0).Rows(0)("Source")))
        Assert.Equal({guid, guid + 1}, forEdit.Tables(1).AsEnumerable().Select(Function(r) CInt(r("Project_Id"))))
        ' DeleteSourceProject takes only the source id, and both project links must be gone
        ' afterwards. The source itself stays until DeleteRecord.
        adverts.DeleteSourceProject(hoarding)
        Assert.Empty(adverts.GetAllSourceForEdit(hoarding).Tables(1).Rows)
        Assert.NotEmpty(adverts.FillDropdown().Tables)

        adverts.DeleteRecord(hoarding)
        Assert.Equal({"Newspaper"}, Column(adverts.GetAllSource(New Dictionary(Of String, Object) From {{"@GUID", guid}}).Tables(0), "Source"))
    End Sub

    <Fact>
    Public Sub FindsBrokersAndSourcesInUseAndDuplicateNames()
        brokers.BrokerCategoryInsertUpdate(New ArrayList From {0, "Individuals", 0, guid})
        Dim categoryId As Integer = brokers.GetBrokerCategoryList(guid).Rows(0)("Broker_Category_Id")
        ' A category's name counts 1 when checked as a new record (id 0) and 0 when checked
        ' against its own id.
        Assert.Equal(1, brokers.Get_Broker_Category_Count("Individuals", 0, guid))
        Assert.Equal(0, brokers.Get_Broker_Category_Count("Individuals", categoryId, guid))

        Dim usedId As Integer = brokers.BrokerInsertUpdate(BrokerFields(0, "Kumar", "K1", categoryId, categoryId, 1))
        Dim freeId As Integer = brokers.BrokerInsertUpdate(BrokerFields(0, "Joshi", "J1", categoryId, categoryId, 1))
        ' CheckBrokerDetails finds a clash for an existing name with a new code, and for an
        ' existing code under a new name. It finds none when the record checked is the one that
        ' holds both.
        Assert.Single(brokers.CheckBrokerDetails(0, "Kumar", categoryId, "X9", guid).Tables(0).Rows)
        Assert.Single(brokers.CheckBrokerDetails(0, "Patil", categoryId, "J1", guid).Tables(0).Rows)
        Assert.Empty(brokers.CheckBrokerDetails(usedId, "Kumar", categoryId, "K1", guid).Tables(0).Rows)

        Dim params As New Dictionary(Of String, Object) From {{"@sourceId", 0}, {"@Source", "Hoarding"}, {"@GUID", guid}}
        Dim usedSource As Integer = adverts.InsertUpdateRecord(params, New List(Of String) From {"@sourceId"})
        ' This one enquiry references both the first broker and the source. That reference drives
        ' every in-use check and every count of 1 below.
        TestDatabase.Execute("INSERT INTO Enquiry (Name, Broker_Id, Information_Source, GUID) VALUES ('Ravi', @p0, @p1, @p2)", usedId, usedSource, guid)

        Assert.Single(brokers.CheckBrokerUsed(usedId, guid).Tables(0).Rows)
        Assert.Empty(brokers.CheckBrokerUsed(freeId, guid).Tables(0).Rows)
        Assert.Single(adverts.CheckBeforeDelete(New Dictionary(Of String, Object) From {{"@sourceId", usedSource}}).Rows)
        Dim count As New Dictionary(Of String, Object) From {{"@sourceId", usedSource}, {"@count", 0}}
        ' @count is named as an output, and the value returned must equal the single referencing
        ' enquiry.
        Assert.Equal(1, adverts.GetEnquiryCount(count, New List(Of String) From {"@count"}))
        Assert.Equal(1, CInt(media.GetSourceofInfoCount(usedSource, guid).Rows(0)("EnquiryCount")))
    End Sub
End Class
