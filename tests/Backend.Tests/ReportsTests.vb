Imports BusinessLogicLayer
Imports DataAccessLayer
Imports Xunit

''' <summary>
''' Integration tests of the report and dashboard data. Each test seeds rows straight into the
''' database, makes one report call and compares a column of the result through Column. xUnit builds
''' a new instance per test, so each Fact has its own GUID from NewGUID. Tables with no GUID column
''' get the test's number in their values instead.
''' </summary>
Public Class ReportsTests
    Private ReadOnly guid As Integer = TestDatabase.NewGUID()
    Private ReadOnly reports As New ReportsBL()

    <Fact>
    Public Sub ListsReportGroupsReportsAndFilters()
        ' The module id is this test's own number, so no other test's groups show.
        Dim sales As Integer = NewId("INSERT INTO ReportGroup (Group_Name, Module_Id, OrganizationById) VALUES ('Sales', @p0, '1')", guid)
        ' Areas belongs to organization 2, so only Enquiries and Sales match this module and
        ' organization "1".
        TestDatabase.Execute("INSERT INTO ReportGroup (Group_Name, Module_Id, OrganizationById) VALUES ('Enquiries', @p0, '1'), ('Areas', @p0, '2')", guid)
        TestDatabase.Execute("INSERT INTO Report_Master (Report_Name, Report_File, Group_Id) VALUES ('Sold units', 'sold.rpt', @p0), ('Bookings', 'book.rpt', @p0)", sales)
        Dim project As Integer = NewId("INSERT INTO Project (Project, GUID) VALUES ('Green Park', @p0)", guid)
        ' Building X hangs off a project id a million past this one, so it stands for another
        ' project's building.
        TestDatabase.Execute("INSERT INTO Building (Building, Project_Id) VALUES ('B', @p0), ('A', @p0), ('X', @p0 + 1000000)", project)
        TestDatabase.Execute("INSERT INTO Employee (Employee_Name, Created_Date, GUID) VALUES ('Asha', NOW(), @p0)", guid)
        TestDatabase.Execute("INSERT INTO EnquirySource (SourceEnquiry, GUID) VALUES ('Hoarding', @p0), ('Walk-in', @p0)", guid)

        ' Sales was inserted first, so the expected order shows the groups come back sorted by
        ' name.
        Assert.Equal({"Enquiries", "Sales"}, Column(reports.ReportGroup_Get(guid, "1"), "Group_Name"))
        Assert.Equal({"Bookings", "Sold units"}, Column(reports.Report_Master_Get(sales), "Report_Name"))
        Dim filters As DataSet = reports.GetReportsFilterData(guid)
        Assert.Equal({"Green Park"}, Column(filters.Tables(0), "Project"))
        Assert.Equal({"Asha"}, Column(filters.Tables(2), "Employee_Name"))
        Assert.Equal({"Hoarding", "Walk-in"}, Column(filters.Tables(3), "SourceEnquiry"))
        ' B was inserted before A, and X of the other project is left out.
        Assert.Equal({"A", "B"}, Column(reports.GetBuildingsForProject(project, guid), "Building"))
    End Sub

    <Fact>
    Public Sub PreparesMediaScheduleAndFollowupsOfADateRange()
        Dim project As Integer = NewId("INSERT INTO Project (Project, GUID) VALUES ('Green Park', @p0)", guid)
        Dim paper As Integer = NewId("INSERT INTO Publication (Publication) VALUES ('Daily News')")
        ' Two ads fall on the first and last day of March and one in February, so the March range
        ' keeps Launch and Offer and drops Old.
        For Each ad In {New With {.Name = "Launch", .Day = "2024-03-05"}, New With {.Name = "Offer", .Day = "2024-03-31"}, New With {.Name = "Old", .Day = "2024-02-28"}}
            Dim source As Integer = NewId("INSERT INTO Source (Source, Date, Publication_Id, GUID) VALUES (@p0, @p1, @p2, @p3)", ad.Name, CDate(ad.Day), paper, guid)
            TestDatabase.Execute("INSERT INTO SourceProject (Source_Id, Project_Id) VALUES (@p0, @p1)", source, project)
        Next
        Dim grade As Integer = NewId("INSERT INTO ProspectGrade (CustomerGrade, GradeDesc, GUID) VALUES ('A', 'Hot', @p0)", guid)
        Dim enquiry As Integer = NewId("INSERT INTO Enquiry (Name, GUID) VALUES ('Ravi', @p0)", guid)
        TestDatabase.Execute("INSERT INTO Followup (Enquiry_Id, FollowUp_Date, Remark1, ProspectGrade_Id) VALUES (@p0, '2024-03-10 16:30', 'Called', @p1), (@p0, '2024-04-02', 'Late', @p1)", enquiry, grade)
        ' Temporary rows are read back by computer and user name, so the GUID in the computer name
        ' keeps this test's rows apart.
        Dim pc As String = "PC" & guid

        reports.PrepareDataForMediaSchedule(#3/1/2024#, #3/31/2024#, project, pc, "ravi")
        reports.FillFollowupTemp("ravi", pc, #3/1/2024#, #3/31/2024#, guid)
        ' Filling twice for the same user and computer still leaves one follow-up row below, so a
        ' second fill adds no duplicates.
        reports.FillFollowupTemp("ravi", pc, #3/1/2024#, #3/31/2024#, guid)

        Dim schedule As DataTable = TestDatabase.Query("SELECT Source, Publication FROM MediaScheduleTemp WHERE CompName = @p0 AND UserName = 'ravi' ORDER BY Date", pc)
        Assert.Equal({"Launch", "Offer"}, Column(schedule, "Source"))
        Assert.Equal("Daily News", CStr(schedule.Rows(0)("Publication")))
        Dim followups As DataTable = TestDatabase.Query("SELECT EnquiryName, Remark1, CustomerGrade FROM FollowupTemp WHERE CompName = @p0 AND UserName = 'ravi'", pc)
        ' The 2 April follow-up lies after the range and is not copied.
        Assert.Single(followups.Rows)
        Assert.Equal({"Ravi", "Called", "A"}, followups.Rows(0).ItemArray.Select(Function(v) CStr(v)))
    End Sub

    <Fact>
    Public Sub BuildsCallCentreNoteFromGradesAndCleansIt()
        Assert.Equal("", reports.GetNoteForCallCenterPerformanceRpt(guid))

        ' The doubled quote stores Hot's, and Warm carries a trailing semicolon.
        TestDatabase.Execute("INSERT INTO ProspectGrade (CustomerGrade, GradeDesc, GUID) VALUES ('B', 'Warm;', @p0), ('A ', 'Hot''s', @p0)", guid)
        ' Each grade appears as " grade = description, " in grade order, with the apostrophe and
        ' semicolon dropped, so A comes first though it was inserted second.
        Assert.Equal(" A = Hots,  B = Warm, ", reports.GetNoteForCallCenterPerformanceRpt(guid))

        ' The two entries above take 22 characters, and each new one, in the same pattern, takes 5
        ' + 90 + 2 = 97, for 313 in all.
        TestDatabase.Execute("INSERT INTO ProspectGrade (CustomerGrade, GradeDesc, GUID) VALUES ('C', @p1, @p0), ('D', @p1, @p0), ('E', @p1, @p0)", guid, New String("x"c, 90))
        ' Those 313 characters are cut to 254.
        Assert.Equal(254, reports.GetNoteForCallCenterPerformanceRpt(guid).Length)
    End Sub

    <Fact>
    Public Sub PagesDndNumbersAndUnsubscribers()
        ' The two lists carry no tenant, so this test's own number in each entry keeps them apart.
        Dim number As String = "9" & guid & "0"
        ' Numbers are inserted ending in 2, 1, 3, and 'Other' lacks this test's number, so it
        ' never matches.
        TestDatabase.Execute("INSERT INTO DNDPhoneNumbers (Name, DND_MobileNo) VALUES ('Ravi', CONCAT(@p0, '2')), ('Asha', CONCAT(@p0, '1')), ('Mina', CONCAT(@p0, '3')), ('Other', '8000000000')", number)
        TestDatabase.Execute("INSERT INTO EmailUnsubscriber (UnsubscriberName, EmailID) VALUES ('Ravi', CONCAT(@p0, '@mail.test')), ('Asha', CONCAT(@p0, '@other.test'))", guid)
        Dim service As New ReportService()

        ' Argument 1 picks the DND list, and page index 0 of size 2 holds the numbers ending in 1
        ' and 2, sorted though they were inserted out of order.
        Dim firstPage As DataSet = service.GetReportList(New ReportDL(), 1, number, "", 0, 2, guid)
        Assert.Equal({number & "1", number & "2"}, Column(firstPage.Tables(0), "DND_MobileNo"))
        ' The second table counts all 3 matches, not just the rows of the page.
        Assert.Equal(3, CInt(firstPage.Tables(1).Rows(0)("RecordCount")))
        Assert.Equal({"Mina"}, Column(service.GetReportList(New ReportDL(), 1, number, "", 1, 2, guid).Tables(0), "Name"))
        ' Argument 2 picks the unsubscribers, filtered by e-mail text, which matches only Asha's
        ' address.
        Assert.Equal({"Asha"}, Column(service.GetReportList(New ReportDL(), 2, "", guid & "@other", 0, 10, guid).Tables(0), "UnsubscriberName"))
    End Sub

    <Fact>
    Public Sub SummarisesMarketingOfADateRange()
        Dim walkIn As Integer = NewId("INSERT INTO EnquirySource (SourceEnquiry, GUID) VALUES ('Walk-in', @p0)", guid)
        Dim ad As Integer = NewId("INSERT INTO Source (Source, Date, GUID) VALUES ('Launch', '2024-03-05', @p0)", guid)
        ' Unused has no enquiry and no bill, and it is not expected in the summary.
        NewId("INSERT INTO Source (Source, Date, GUID) VALUES ('Unused', '2024-03-05', @p0)", guid)
        ' Asha's enquiry at 18:00 on the last day still counts, so the end date covers that whole
        ' day; Old falls before the range.
        TestDatabase.Execute("INSERT INTO Enquiry (Name, EDate, SOEnquiry_Id, Information_Source, GUID) VALUES ('Ravi', '2024-03-10', @p1, @p2, @p0), ('Asha', '2024-03-31 18:00', @p1, 0, @p0), ('Old', '2024-01-01', @p1, @p2, @p0)", guid, walkIn, ad)
        ' Only the March bill lies in the range, so the expected amount is 1500, not 2400.
        TestDatabase.Execute("INSERT INTO SourceBill (Source_Id, Bill_Date, Net_Amount) VALUES (@p0, '2024-03-20', 1500), (@p0, '2024-04-20', 900)", ad)

        Dim summary As DataSet = New DashboardDL().Getsummary(#3/1/2024#, #3/31/2024#, guid)
        Assert.Equal({"Walk-in"}, Column(summary.Tables(0), "SourceEnquiry"))
        Assert.Equal(2, CInt(summary.Tables(0).Rows(0)("Enquiries")))
        Assert.Equal({"Launch"}, Column(summary.Tables(1), "Source"))
        ' Only Ravi names Launch as information source, while Asha's 0 names none.
        Assert.Equal(1, CInt(summary.Tables(1).Rows(0)("Enquiries")))
        Assert.Equal(1500D, CDec(summary.Tables(1).Rows(0)("Amount")))
    End Sub
End Class
