Imports BusinessLogicLayer
Imports EntityFramework
Imports Xunit

Public Class EnquiriesTests
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets a fresh tenant guid. Queries
    ''' filtered by it cannot see rows from other tests.
    ''' </summary>
    Private ReadOnly guid As Integer = TestDatabase.NewGUID()
    Private ReadOnly enquiries As New EnquiryBL()
    Private ReadOnly followups As New CustomerFollowupBL()

    ''' <summary>Puts a row in and gives back its id.</summary>
    Private Function Employee(ByVal name As String, ByVal treeId As String, Optional ByVal loginId As Object = Nothing) As Integer
        ' Tree_Id is stored as text. The search tests rely on "1.1" sitting under the head's "1"
        ' while "2" does not.
        Return NewId("INSERT INTO Employee (Employee_Name, Tree_Id, Login_Id, Created_Date, GUID) VALUES (@p0, @p1, @p2, NOW(), @p3)", name, treeId, loginId, guid)
    End Function

    Private Function NewEnquiry(ByVal name As String, ByVal mobile As String, Optional ByVal handledBy As Integer = 0, Optional ByVal project As Integer = 0) As Enquiry
        ' Fills only name, mobile and today's date. A handledBy or project of 0 leaves the enquiry
        ' without a handling employee or referred project.
        Return New Enquiry With {.EnquiryName = name, .Mobile = mobile, .EnquiryDate = Date.Today, .HandledBy = handledBy, .RefferedProject1 = project}
    End Function

    Private Function Record(ByVal enquiry As Enquiry) As Integer
        ' Inserts with an empty spouse organization and zero for the three numeric options, and
        ' returns the new Enquiry id.
        Return enquiries.Insert(enquiry, "", 0, 0, 0, guid)
    End Function

    <Fact>
    Public Sub RecordsEditsCancelsAndReopensEnquiries()
        Dim ravi As Enquiry = NewEnquiry("Ravi Kulkarni", "9800000001")
        Dim raviId As Integer = enquiries.Insert(ravi, "Infosys", 1, 0, 1, guid)
        Dim ashaId As Integer = Record(NewEnquiry("Asha Patil", "9800000002"))
        ravi.EnquiryID = raviId
        ravi.Mobile = "9800000011"
        ' Once EnquiryID is set, Insert updates that row and hands back the same id instead of
        ' creating another enquiry.
        Assert.Equal(raviId, enquiries.Insert(ravi, "Infosys", 1, 0, 1, guid))

        Dim row As DataRow = enquiries.GetEnquiryDetails(raviId).Rows(0)
        Assert.Equal("9800000011", CStr(row("Mobile")))
        Assert.Equal("Infosys", CStr(row("Spouse_Organization")))
        ' Asha was inserted after Ravi but is listed first, so the names are expected in
        ' alphabetical order.
        Assert.Equal({"Asha Patil", "Ravi Kulkarni"}, Column(enquiries.LoadEnquiryName(guid), "Name"))

        ' The code passed to Enquiry_Cancel is stored as Final_Result. Enquiry_Open sets it back
        ' to 0, as the next two assertions check.
        enquiries.Enquiry_Cancel(ashaId, 3)
        Assert.Equal(3, CInt(enquiries.GetEnquiryDetails(ashaId).Rows(0)("Final_Result")))
        enquiries.Enquiry_Open(ashaId)
        Assert.Equal(0, CInt(enquiries.GetEnquiryDetails(ashaId).Rows(0)("Final_Result")))

        enquiries.AuditTrail_Insert(0, 1, "admin", "desk-1", Date.Now, "mobile changed", raviId, guid)
        ' EnquiryAlertInsert takes no guid, yet the query below finds the alert under this guid.
        ' The alert is expected to end up under the same guid as its enquiry.
        enquiries.EnquiryAlertInsert(raviId, 5, "Welcome", "admin", 1, 0)
        Assert.Equal(raviId, CInt(TestDatabase.Query("SELECT Ref_ID FROM AuditTrail WHERE GUID = @p0", guid).Rows(0)(0)))
        Assert.Equal("Welcome", CStr(TestDatabase.Query("SELECT Sms_Msg FROM EnquiryAlert WHERE Enquiry_Id = @p0 AND GUID = @p1", raviId, guid).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub OffersTheEntryFormItsLists()
        Dim pune As Integer = NewId("INSERT INTO City (City, GUID) VALUES ('Pune', @p0)", guid)
        NewId("INSERT INTO City (City, GUID) VALUES ('Nashik', @p0)", guid)
        NewId("INSERT INTO ProspectLocation (Prospect_Location, City_Id, GUID) VALUES ('Baner', @p0, @p1)", pune, guid)
        ' Gangapur has City_Id 0, so it must not appear in Pune's prospect location list below.
        NewId("INSERT INTO ProspectLocation (Prospect_Location, City_Id, GUID) VALUES ('Gangapur', 0, @p0)", guid)
        NewId("INSERT INTO Budget (Budget, GUID) VALUES ('40-50L', @p0)", guid)

        Dim lists As DataSet = enquiries.LoadMasterData("admin", guid)
        ' LoadMasterData returns 16 tables. Table 0 holds the cities sorted by name and table 6
        ' holds the budgets.
        Assert.Equal(16, lists.Tables.Count)
        Assert.Equal({"Nashik", "Pune"}, Column(lists.Tables(0), "City"))
        Assert.Equal({"40-50L"}, Column(lists.Tables(6), "Budget"))
        Assert.Equal({"Baner"}, Column(enquiries.GetProspectLocationList(guid, pune), "Prospect_Location"))

        Dim lookups As New List(Of Func(Of DataTable)) From {
            Function() enquiries.GetCityList(guid), Function() enquiries.GetCommunityList(guid),
            Function() enquiries.GetNationalityList(guid), Function() enquiries.GetOccupationList(guid),
            Function() enquiries.GetOrganizationList(guid), Function() enquiries.GetUNITTYPEList(guid),
            Function() enquiries.GetRoomsList(guid), Function() enquiries.GetAreaRequirementList(guid),
            Function() enquiries.GetParkingList(guid), Function() enquiries.GetLocationList(guid),
            Function() enquiries.GetFloorList(0, guid), Function() enquiries.GetBudgetList(guid),
            Function() enquiries.GetSourceFundingList(guid), Function() enquiries.GetFinanceList(guid),
            Function() enquiries.GetEnquirytypeList(guid), Function() enquiries.GetBrokerList(guid),
            Function() enquiries.GetSourceList(guid), Function() enquiries.GetFirstQuestionList(guid),
            Function() enquiries.GetActionTakenList(guid), Function() enquiries.GetProjectsList("admin", guid),
            Function() enquiries.GetSalesPointsList(guid), Function() enquiries.GetTitleList(guid),
            Function() enquiries.GetsourceEnquiryList(guid), Function() enquiries.GetBuildingsList(guid),
            Function() enquiries.GetEducationList(guid), Function() enquiries.GetSourceofInfoList(guid),
            Function() enquiries.GetEnquiryStageList(guid)}
        ' Each lookup is only checked for returning a table. Row contents are checked just for the
        ' city list, which must hold this tenant's two cities.
        For Each lookup In lookups
            Assert.NotNull(lookup())
        Next
        Assert.Equal(2, enquiries.GetCityList(guid).Rows.Count)
    End Sub

    <Fact>
    Public Sub KeepsTheDocumentsAnEnquiryHandsIn()
        Dim kyc As Integer = NewId("INSERT INTO DocumentGroup (DocumentGroup, GUID) VALUES ('KYC', @p0)", guid)
        Dim pan As Integer = NewId("INSERT INTO Document (Document, DocumentGroup_Id, GUID) VALUES ('PAN card', @p0, @p1)", kyc, guid)
        NewId("INSERT INTO Document (Document, DocumentGroup_Id, GUID) VALUES ('Passport', @p0, @p1)", kyc, guid)
        Dim enquiryId As Integer = Record(NewEnquiry("Meera Joshi", "9800000003"))

        enquiries.DocumentLinkInsertUpdate(1, enquiryId, pan, 0, "asked")
        ' The second call for the same enquiry and document replaces the first link's status and
        ' remark. The group listing therefore shows one PAN row with Status "1" and remark
        ' "received".
        enquiries.DocumentLinkInsertUpdate(1, enquiryId, pan, 1, "received")

        Assert.Equal({"KYC"}, Column(enquiries.GetDocumentGroupList(guid), "DocumentGroup"))
        ' Lists every document in the group for this enquiry. Passport, which has no link, comes
        ' back with Status "0"; statuses compare as text.
        Dim documents As DataTable = enquiries.GetDocumentListGroupWise(kyc, enquiryId, guid)
        Assert.Equal({"PAN card", "Passport"}, Column(documents, "Document"))
        Assert.Equal({"1", "0"}, Column(documents, "Status"))
        Assert.Equal("received", CStr(documents.Rows(0)("Remark")))
    End Sub

    <Fact>
    Public Sub ShowsUnitsTheirEnquirersAndRights()
        Dim skyline As Integer = NewId("INSERT INTO Project (Project, GUID) VALUES ('Skyline', @p0)", guid)
        ' Building and Unit rows carry no GUID. They are scoped through their project id.
        Dim towerA As Integer = NewId("INSERT INTO Building (Building, Project_Id) VALUES ('Tower A', @p0)", skyline)
        Dim unit As Integer = NewId("INSERT INTO Unit (Unit, Project_Id, Building_Id) VALUES ('A-101', @p0, @p1)", skyline, towerA)
        NewId("INSERT INTO Unit (Unit, Project_Id, Building_Id) VALUES ('A-102', @p0, @p1)", skyline, towerA)
        Record(NewEnquiry("Kiran Rao", "9800000004", project:=skyline))
        Dim cancelled As Integer = Record(NewEnquiry("Nitin Shah", "9800000005", project:=skyline))
        Record(NewEnquiry("Pooja Iyer", "9800000006"))
        ' Cancelling Nitin leaves Kiran as the only live enquiry referring to Skyline. Pooja has
        ' no project, so only Kiran is offered for temporary booking.
        enquiries.Enquiry_Cancel(cancelled, 2)
        Dim sales As Integer = NewId("INSERT INTO Login (LoginName, Cat_Id, GUID) VALUES (@p0, 7, @p1)", "sales" & guid, guid)
        ' Grants menu 41 to category 7, the category of the sales login above. CheckUserRights
        ' then returns that login's row.
        NewId("INSERT INTO MenuRights (Cat_Id, Menu_Id, Permission) VALUES (7, 41, 1)")

        Dim tree As DataSet = enquiries.GetUnitTreeDetails(skyline, guid)
        Assert.Equal({"Tower A"}, Column(tree.Tables(1), "Building"))
        Assert.Equal({"A-101", "A-102"}, Column(tree.Tables(2), "Unit"))
        Assert.Equal({"Kiran Rao"}, Column(enquiries.GetCustomerForTempBooking(skyline, unit, guid), "Name"))
        Assert.Equal(sales, CInt(enquiries.CheckUserRights("sales" & guid, 41, guid).Rows(0)("Login_Id")))
    End Sub

    <Fact>
    Public Sub FindsDuplicateEnquiriesAndMissingRights()
        Dim raviId As Integer = Record(NewEnquiry("Ravi Kulkarni", "9800000001"))
        ' Category 8 has no MenuRights row for menu 41, so the rights check at the end of this
        ' test returns no rows.
        NewId("INSERT INTO Login (LoginName, Cat_Id, GUID) VALUES (@p0, 8, @p1)", "clerk" & guid, guid)

        Assert.Equal(1, enquiries.Get_Enquiry_Count("Ravi Kulkarni", 0, guid))
        Assert.Equal(0, enquiries.Get_Enquiry_Count("Ravi Kulkarni", raviId, guid))
        Assert.Equal(0, enquiries.Get_Enquiry_Count("Ravi Kulkarni", 0, TestDatabase.NewGUID()))
        Assert.Empty(enquiries.CheckUserRights("clerk" & guid, 41, guid).Rows)
    End Sub

    <Fact>
    Public Sub SearchesAndAnalysesEnquiries()
        Dim north As Integer = Employee("Anil", "1.1")
        Dim south As Integer = Employee("Sunita", "2")
        Dim head As Integer = Employee("Vijay", "1", NewId("INSERT INTO Login (LoginName, GUID) VALUES (@p0, @p1)", "vijay" & guid, guid))
        ' This Setting row turns on tree-based searching for the tenant. The login-based search
        ' below then limits results to employees under the logged-in head.
        NewId("INSERT INTO Setting (EnquirySearchBy_TreeId, GUID) VALUES (1, @p0)", guid)
        Dim budget As Integer = NewId("INSERT INTO Budget (Budget, GUID) VALUES ('60-70L', @p0)", guid)
        Dim first As Integer = Record(NewEnquiry("Rahul Deshmukh", "9811111111", north))
        Dim rich As Enquiry = NewEnquiry("Rahul Mehta", "9822222222", north)
        rich.BudgetID = budget
        Dim booked As Integer = Record(rich)
        Dim other As Enquiry = NewEnquiry("Rahul Nair", "9833333333", south)
        other.BudgetID = budget
        other.EnquiryDate = Date.Today.AddDays(-10)
        Record(other)
        ' Marks Mehta as booked directly in the table, so the searches can tell booked from
        ' unbooked enquiries.
        TestDatabase.Execute("UPDATE Enquiry SET Booked = 'Y' WHERE Enquiry_Id = @p0", booked)

        ' Vijay's tree id "1" covers Anil ("1.1") but not Sunita ("2"). So Anil's two enquiries
        ' come back, ordered by id, and Sunita's Nair does not.
        Dim mine As DataSet = enquiries.GetEnquirySearchResults(New Enquiry With {.EnquiryName = "Rahul"}, True, True, "vijay" & guid, 0, 10, "", guid)
        Assert.Equal({first.ToString(), booked.ToString()}, Column(mine.Tables(0), "Enquiry_Id"))
        ' With False as the second flag, the same search keeps only the booked enquiry.
        Assert.Equal({booked.ToString()}, Column(enquiries.GetEnquirySearchResults(New Enquiry With {.EnquiryName = "Rahul"}, True, False, "vijay" & guid, 0, 10, "", guid).Tables(0), "Enquiry_Id"))

        ' Empty strings, zeros and Date.MinValue leave those filters off. The "2" tree id argument
        ' then narrows the matches to Sunita's enquiry.
        Dim southern As DataSet = enquiries.GetEnquirySearchDetails("Rahul", 0, "", "", "", Date.MinValue, Date.MinValue, 0, "", "2", 0, 10, guid, 0)
        Assert.Equal({"Rahul Nair"}, Column(southern.Tables(0), "Name"))
        ' Passing the head's employee id instead of a tree id returns enquiries handled by
        ' employees under Vijay, which means Anil's two.
        Dim byHead As DataSet = enquiries.GetEnquirySearchDetails("Rahul", 0, "", "", "", Date.MinValue, Date.MinValue, 0, "", "", 0, 10, guid, head)
        Assert.Equal({"Rahul Deshmukh", "Rahul Mehta"}, Column(byHead.Tables(0), "Name"))

        ' Pages with size 1 over the two enquiries that share the budget. Table 0 shows only
        ' Mehta, while table 1's RecordCount still reports both matches.
        Dim analysis As DataSet = enquiries.GetEnquiryAnalysis_Details(New Enquiry With {.BudgetID = budget}, 0, 1, 0, 0, Nothing, Nothing, 0, guid, 0)
        Assert.Equal({"Rahul Mehta"}, Column(analysis.Tables(0), "Name"))
        Assert.Equal(2, CInt(analysis.Tables(1).Rows(0)("RecordCount")))
        ' A from-date of yesterday drops Nair, whose enquiry date is ten days back, and leaves
        ' Mehta.
        Dim recent As DataSet = enquiries.GetEnquiryAnalysis_Details(New Enquiry With {.BudgetID = budget, .FromEdate = Date.Today.AddDays(-1)}, 0, 10, 0, 0, Nothing, Nothing, 0, guid, 0)
        Assert.Equal({"Rahul Mehta"}, Column(recent.Tables(0), "Name"))
    End Sub

    <Fact>
    Public Sub ImportsSpreadsheetRows()
        Dim executive As Integer = Employee("Anil", "1")
        Dim skyline As Integer = NewId("INSERT INTO Project (Project, GUID) VALUES ('Skyline', @p0)", guid)
        Dim budget As Integer = NewId("INSERT INTO Budget (Budget, GUID) VALUES ('50-60L', @p0)", guid)
        Dim ids As New List(Of String)
        For Each name As String In {"Sachin Pawar", "Neha Gokhale"}
            ' The import reads the row by position. Project and budget are given as names
            ' ("Skyline", "50-60L") and must resolve to the ids created above. The executive id
            ' appears twice, and "call back" becomes a follow-up remark.
            Dim row As New ArrayList From {"Walk-in", 0, "7", "Residential", "Skyline", Date.Today, name, "Kothrud",
                "020111", "020222", "9844444444", "x@example.com", "", "2 BHK", "50-60L", "", "", "",
                "", "", "", "wants east facing", "", "", executive, Date.Today.AddDays(2), "call back", 2, executive,
                "", "", "Kothrud, Pune", "", "", 0, "", 0, "", ""}
            ' EnquiryImportFromExcel returns the new id as a string, which is compared with
            ' Enquiry_Id text in insertion order.
            ids.Add(enquiries.EnquiryImportFromExcel(row))
        Next

        Dim imported As DataTable = TestDatabase.Query("SELECT Enquiry_Id, Name, Reffered_project1, Budget_Id, Employee_Id FROM Enquiry WHERE GUID = @p0 ORDER BY Enquiry_Id", guid)
        Assert.Equal(ids.ToArray(), Column(imported, "Enquiry_Id"))
        Assert.Equal({"Sachin Pawar", "Neha Gokhale"}, Column(imported, "Name"))
        Assert.Equal({skyline.ToString(), skyline.ToString()}, Column(imported, "Reffered_project1"))
        Assert.Equal(budget, CInt(imported.Rows(0)("Budget_Id")))
        Assert.Equal("call back", CStr(TestDatabase.Query("SELECT Remark1 FROM Followup WHERE Enquiry_Id = @p0", ids(0)).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub RecordsFollowupsOnAnEnquiry()
        Dim visit As Integer = NewId("INSERT INTO EnquiryStage (EnquiryStage, GUID) VALUES ('Site visit', @p0)", guid)
        Dim hot As Integer = NewId("INSERT INTO ProspectGrade (CustomerGrade, GUID) VALUES ('Hot', @p0)", guid)
        Dim anil As Integer = Employee("Anil Joshi", "1")
        Dim sunita As Integer = Employee("Sunita Rao", "2")
        Dim enquiryId As Integer = Record(NewEnquiry("Ravi Kulkarni", "9800000001", anil))

        ' Table 0 lists enquiry stages and table 2 lists employees sorted by name.
        Dim lists As DataSet = followups.LoadMasterData(guid)
        Assert.Equal({"Site visit"}, Column(lists.Tables(0), "EnquiryStage"))
        Assert.Equal({"Anil Joshi", "Sunita Rao"}, Column(lists.Tables(2), "Employee_Name"))

        Dim firstCall As New Followup With {.Eid = enquiryId, .Fdate = Date.Today, .NextFdate = Date.Today.AddDays(3), .Remark1 = "sent brochure", .Employee_Id = anil, .NextEmployee_Id = anil}
        Dim firstId As Integer = followups.Insert(firstCall, 1)
        ' Only this second follow-up carries a stage and grade. The enquiry row read later must
        ' show those values.
        Dim secondId As Integer = followups.Insert(New Followup With {.Eid = enquiryId, .Fdate = Date.Today, .NextFdate = Date.Today.AddDays(7), .Remark1 = "visited", .EnquiryStage_Id = visit, .ProspectGrade_Id = hot, .StageChangeDate = Date.Today, .Employee_Id = anil, .NextEmployee_Id = sunita}, 2)
        firstCall.Followup_id = firstId
        firstCall.Remark2 = "liked 2 BHK"
        ' A set Followup_id makes Insert update that follow-up and return its id unchanged.
        ' Remark2 is then read back from the first row.
        Assert.Equal(firstId, followups.Insert(firstCall, 1))
        ' Update picks the enquiry by Eid and writes the site visit and booking flags onto the
        ' enquiry row itself.
        followups.Update(New Followup With {.Eid = enquiryId, .Site_Visit1 = "Y"c, .GTC = "evening", .Booked = "Y"c, .Booking_Date = Date.Today})

        Dim details As DataSet = followups.GetFollowup_EnquiryWise(enquiryId, guid)
        Assert.Equal({firstId.ToString(), secondId.ToString()}, Column(details.Tables(1), "Followup_Id"))
        Assert.Equal("liked 2 BHK", CStr(details.Tables(1).Rows(0)("Remark2")))
        Dim enquiry As DataRow = details.Tables(0).Rows(0)
        Assert.Equal(visit, CInt(enquiry("EnquiryStage_Id")))
        Assert.Equal(hot, CInt(enquiry("ProspectGrade_Id")))
        Assert.Equal("Y", CStr(enquiry("Site_Visit1")))
        Assert.Equal("Y", CStr(enquiry("Booked")))

        Assert.Equal("Sunita Rao", CStr(followups.GetFollowupEmployeeName(sunita, guid).Rows(0)("Employee_Name")))
        Assert.Equal(anil, CInt(followups.GetEmployeeId("Anil Joshi", guid).Rows(0)("Employee_Id")))
        ' Cancelling through the follow-up class sets the same Final_Result that EnquiryDetails
        ' reports.
        followups.EnquiryCancel(enquiryId, 4)
        Assert.Equal(4, CInt(enquiries.GetEnquiryDetails(enquiryId).Rows(0)("Final_Result")))
    End Sub

    <Fact>
    Public Sub ListsPendingFollowupsAndMissedCalls()
        Dim anil As Integer = Employee("Anil Joshi", "1")
        Dim sunita As Integer = Employee("Sunita Rao", "2")
        Dim due As Integer = 0
        For Each name As String In {"Ravi Kulkarni", "Asha Patil", "Meera Joshi"}
            Dim enquiryId As Integer = Record(NewEnquiry(name, "98000000" & due, anil))
            ' Due dates go today, tomorrow and the day after (due 0, 1, 2). A window from today to
            ' tomorrow therefore catches only the first two.
            followups.Insert(New Followup With {.Eid = enquiryId, .Fdate = Date.Today, .NextFdate = Date.Today.AddDays(due), .Remark1 = "call " & name, .Employee_Id = anil, .NextEmployee_Id = anil}, 1)
            due += 1
        Next
        NewId("INSERT INTO Login (LoginName, Cat_Id, GUID) VALUES (@p0, 3, @p1)", "anil" & guid, guid)
        NewId("INSERT INTO Setting (EnquirySearchBy_TreeId, GUID) VALUES (1, @p0)", guid)
        ' The guid makes the caller number unique. GetMissedCalls takes no tenant, so rows from
        ' other tests could otherwise match.
        Dim caller As String = "+91" & guid
        ' Two calls from the same caller: one of zero length and one of 45 seconds. Only one of
        ' them is expected among the missed calls.
        TestDatabase.Execute("INSERT INTO Knowlarity_Temp_CDR (caller_id, call_duration, start_time, GUID) VALUES (@p0, 0, NOW(), @p1), (@p0, 45, NOW(), @p1)", caller, guid)

        Dim pending As DataSet = clsPendingFollowup.GetPendingFollowupDetails(Date.Today, Date.Today.AddDays(1), 1, guid)
        Assert.Equal("Enquiry Id", pending.Tables(0).Columns(0).ColumnName)
        ' Result columns come back under display names with spaces, 38 of them, starting with
        ' "Enquiry Id".
        Assert.Equal(38, pending.Tables(0).Columns.Count)
        Assert.Equal({"call Ravi Kulkarni", "call Asha Patil"}, Column(pending.Tables(0), "Remark 1"))
        Assert.Equal(2, CInt(pending.Tables(1).Rows(0)("RecordCount")))

        ' Row 1 is Asha's follow-up, the second one due inside the window.
        Dim followupId As Integer = CInt(pending.Tables(0).Rows(1)("FollowUp Id"))
        clsPendingFollowup.AddFollowupSwitching(anil, sunita, followupId)
        ' No dates and 0 for the third argument, filtered only by the assigned employee ids. After
        ' the switch, only Asha's follow-up belongs to Sunita.
        Dim handedOver As DataSet = clsPendingFollowup.GetPendingFollowupDetails(Nothing, Nothing, 0, guid, AssignedEmployeeIDs:=sunita.ToString())
        Assert.Equal({"Asha Patil"}, Column(handedOver.Tables(0), "Name"))

        ' The guid is passed as a string here. CategoryID comes from the login's Cat_Id of 3.
        Dim login As clsLogin = clsPendingFollowup.GetLoginDetails("anil" & guid, guid.ToString())
        Assert.Equal(3, login.CategoryID)
        ' True only because the Setting row above exists for this guid. A fresh guid has no such
        ' row and gives False.
        Assert.True(clsPendingFollowup.IsEmployeeTreeLoginWise(guid))
        Assert.False(clsPendingFollowup.IsEmployeeTreeLoginWise(TestDatabase.NewGUID()))
        Dim missed = clsPendingFollowup.GetMissedCalls().Tables(0).Select("caller_id = '" & caller & "'")
        ' Exactly one row matches the caller, and with no follow-up linked to it, its Followup_id
        ' is 0.
        Assert.Equal(0, CInt(Assert.Single(missed)("Followup_id")))
    End Sub
End Class
