Imports BusinessLogicLayer
Imports DataAccessLayer
Imports System.IO
Imports Infrastructure
Imports MimeKit
Imports ProEmail
Imports Xunit

''' <summary>
''' xUnit runs the test classes of one named collection one after another, never in parallel; this
''' class changes app settings through SetAppSetting, so it must not overlap with any other class in
''' that collection.
''' </summary>
<Collection("App settings")>
Public Class AlertsTests
    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so each test gets its own GUID; the
    ''' rows a test writes carry it, and the calls that take a GUID then see only that test's rows.
    ''' </summary>
    Private ReadOnly guid As Integer = TestDatabase.NewGUID()
    ''' <summary>
    ''' For GUID 42 the tag is "t42"; it marks values that hold no GUID (names, addresses, LoginId,
    ''' Submittedby, ProcessedBy, SMS numbers), so a test can pick its own rows out of shared tables
    ''' and of mails received.
    ''' </summary>
    Private ReadOnly tag As String = "t" & guid

    Private Function NewCategory(ByVal name As String) As Integer
        ' The id NewId returns is the key that ContactType rows point to through Category_Id.
        Return NewId("INSERT INTO ContactCategory (Name, GUID) VALUES (@p0, @p1)", name, guid)
    End Function

    Private Function TypeId(ByVal name As String) As Integer
        ' Rows(0) throws when no type of that name exists under this GUID, so after the rename
        ' below, "Vendor" can no longer be looked up.
        Return CInt(TestDatabase.Query("SELECT Type_Id FROM ContactType WHERE Type_Name = @p0 AND GUID = @p1", name, guid).Rows(0)(0))
    End Function

    Private Function ImportContact(ByVal name As String, ByVal mobile As String, ByVal email As String, Optional ByVal category1 As Integer = 0) As Integer
        Dim contact As New Contact With {.Name = name, .MobileNo = mobile, .EmailId = email, .Category1 = category1, .Birth_Date = "1990-12-25"}
        ' Goes through the spreadsheet import, one row at a time. The fixed birth date is read
        ' back in ImportsAndPicksContacts, and a category1 of 0 keeps the contact out of a
        ' CategoryList1 filter, as Meena's absence there shows.
        Return New ContactService(New ContactDL()).ImportExcelRowWise(contact, guid)
    End Function

    Private Function NewEmailAccount(ByVal address As String) As Integer
        Dim account As New EmailAccount With {.EMailID = address, .EmailPassword = "secret", .DisplayName = "Sales", .Subject = "News",
            .MyMailServer = "127.0.0.1", .MyMailServerPort = "2525", .SSLEnable = "False", .DefaultCredinatial = "False",
            .SMTPDeliveryMethod = "Network", .LoginId = tag, .AccessTo = 0}
        Return New EmailAccountService(New EmailAcountDL(), account).RegisterEmailAccount("All", guid)
    End Function

    Private Function NewAlert() As Alert
        ' Alert_Type 2 and Is_Mail 1 make an e-mail alert, but Queue overwrites Alert_Type with
        ' the tray's type. "Launch" and "Hello" are what the mail tests find in the subject and
        ' body.
        Return New Alert With {.From_email = "sales@example.test", .Name = "", .To_email = "", .To_Mobile = "", .Alert_Type = 2, .Is_Mail = 1,
            .emailsubject = "Launch", .email_msg = "Hello", .Module_Name = "Marketing", .Submittedby = tag,
            .Submit_date = Now, .schedule_date = Now, .Sent_Date = Now, .Close_Date = Now}
    End Function

    Private Function BookTray(ByVal total As Integer, Optional ByVal type As Integer = 2, Optional ByVal htmlFile As String = Nothing, Optional ByVal image As EmbeddeImage = Nothing) As AlertTray
        Dim tray As New AlertTray With {.Type = type, .TotalRecordsForTray = total, .HTMLFilePath = htmlFile, .EmbeddedImage = image,
            .EmailAccountID = NewEmailAccount(tag & "-" & total & "-" & type & "@example.test"), .ProcessedBy = tag}
        ' Booking fills in tray.TrayId, which the alert rows and every tray query below use.
        tray.BookAlertTray(New AlertTrayDL())
        Return tray
    End Function

    ''' <summary>A contact of this test, with its own address and number.</summary>
    Private Function Person(ByVal name As String, ByVal number As Integer) As Contact
        Return New Contact With {.ContactId = number, .Name = tag & " " & name, .EmailId = name & "." & tag & "@example.test", .MobileNo = "9" & guid & number}
    End Function

    ''' <summary>Queues the alert in the tray for each contact, as the alert composer does.</summary>
    Private Sub Queue(ByVal tray As AlertTray, ByVal alert As Alert, ByVal ParamArray contacts() As Contact)
        ' The alert takes the tray's type, so a tray booked as HTML, embedded or SMS queues alerts
        ' of that kind.
        alert.Alert_Type = tray.Type
        ' The contacts go in the shape the contact lookups return: a List(Of Object) whose first
        ' item is the List(Of Contact). In this class SendAlert gets False with such a ready list
        ' and True with a Contactchecklist.
        Call New AlertService(alert, New AlertDL(), tray, New AlertTrayDL(), New ContactDL(), Nothing, New List(Of Object) From {contacts.ToList()}).SendAlert(False, 0)
    End Sub

    ''' <summary>The mails the listener received for this test's contacts, by address.</summary>
    Private Function MailsOfThisTest(ByVal smtp As SmtpListener) As Dictionary(Of String, MimeMessage)
        ' Single() throws unless a mail has exactly one To address, and ToDictionary throws if one
        ' address received two mails. Keeping only addresses that contain the tag drops mails that
        ' other trays sent in the same run.
        Return smtp.Received.Where(Function(m) m.To.Mailboxes.Single().Address.Contains(tag)).ToDictionary(Function(m) m.To.Mailboxes.Single().Address)
    End Function

    Private Function Statuses(ByVal tray As AlertTray, ByVal column As String) As String()
        ' The column name is pasted into the SQL text, so only the fixed column names the tests
        ' pass belong here. Rows come in SE_id order, which the asserts take as the order the
        ' contacts were queued, and TestDatabase.Column turns values into strings, so a status
        ' compares as "1".
        Return TestDatabase.Column(TestDatabase.Query("SELECT " & column & " FROM Alert WHERE TrayId = @p0 ORDER BY SE_id", tray.TrayId), column)
    End Function

    <Fact>
    Public Sub KeepsContactTypesByCategory()
        Dim service As New ContactService(New ContactDL())
        Dim buyers As Integer = NewCategory("Buyers")
        Dim trade As Integer = NewCategory("Trade")
        service.InsertContactType(New ContactType With {.TypeName = "Investor", .CategoryId = buyers})
        service.InsertContactType(New ContactType With {.TypeName = "Family", .CategoryId = buyers})
        service.InsertContactType(New ContactType With {.TypeName = "Vendor", .CategoryId = trade})
        service.UpdateContactType(New ContactType With {.ContactTypeId = TypeId("Vendor"), .TypeName = "Supplier", .CategoryId = trade})
        service.DeleteContactType(TypeId("Family"))

        ' Page index 0 with page size 1 lists one type, Investor, while page(1) still counts 2
        ' types: Investor, and Vendor renamed to Supplier. Family was deleted.
        Dim page As List(Of Object) = service.GetContactTypeMaster(0, 1, guid)
        Assert.Equal("Investor", CType(page(0), List(Of ContactType)).Single().TypeName)
        Assert.Equal(2, CInt(page(1)))
        Assert.Equal({"Buyers", "Trade"}, CType(service.GetCategoryMaster(guid)(0), List(Of ContactCategory)).Select(Function(c) c.CategoryName))
        Dim byCategory As List(Of Object) = service.GetContactTypeCategoryWise(guid)
        ' GetContactTypeCategoryWise returns one list per category: Buyers keeps only Investor
        ' once Family is gone, and Trade holds the renamed Supplier.
        Assert.Equal({"Investor", "Supplier"}, byCategory.Select(Function(l) CType(l, List(Of ContactType)).Single().TypeName))
        ' The lookup for one category lists "Not Assigned" ahead of that category's own types.
        Assert.Equal({"Not Assigned", "Supplier"}, CType(service.GetcontactTypeFromCategory(trade)(0), List(Of ContactType)).Select(Function(t) t.TypeName))
    End Sub

    <Fact>
    Public Sub ImportsAndPicksContacts()
        Dim service As New ContactService(New ContactDL())
        ' Category_Id is 0 here. The type's id itself is what ImportContact stores as Category1
        ' and what CategoryList1 filters on below.
        Dim investor As Integer = NewId("INSERT INTO ContactType (Type_Name, Category_Id, GUID) VALUES ('Investor', 0, @p0)", guid)
        ImportContact("Asha", "9800000001", "asha@example.test", investor)
        ImportContact("Ravi", "9800000002", "ravi@example.test", investor)
        ImportContact("Meena", "9800000003", "meena@example.test")
        Assert.Contains("Mobile", service.GetContactsTableMap().AsEnumerable().Select(Function(r) r.Field(Of String)("ColumnName")))
        ' The birth date given as the text "1990-12-25" must come back as that calendar date, not
        ' shifted or reformatted.
        Assert.Equal("1990-12-25", CDate(TestDatabase.Query("SELECT Birth_Date FROM Contact WHERE Name = 'Asha' AND GUID = @p0", guid).Rows(0)(0)).ToString("yyyy-MM-dd"))

        Dim alerts As New AlertService()
        ' A checklist with ISDatabase = 1 and the investor type picks Asha and Ravi, page 0 of
        ' size 10; Meena has no category. The 2 is the alert type: CatchesHarmlessMistakes shows
        ' that with 2, contacts without an address are left out.
        Dim byType As List(Of Object) = alerts.GetContactListForDatabase(New ContactDL(), New Contactchecklist With {.ISDatabase = 1, .CategoryList1 = CStr(investor)}, 0, 10, 2, guid)
        Assert.Equal({"asha@example.test", "ravi@example.test"}, CType(byType(0), List(Of Contact)).Select(Function(c) c.EmailId))
        Assert.Equal(2, CInt(byType(1)))

        Dim broker1 As Integer = NewId("INSERT INTO Broker (Broker_Name, Broker_PH, Email, GUID) VALUES ('Kiran', '9811111111', 'kiran@example.test', @p0)", guid)
        Dim broker2 As Integer = NewId("INSERT INTO Broker (Broker_Name, Broker_PH, Email, GUID) VALUES ('Sunil', '9822222222', 'sunil@example.test', @p0)", guid)
        ' Brokers are given as a comma list of ids. Page index 1 of size 1 returns only the second
        ' broker, Sunil, while the count still says 2. This call takes no GUID.
        Dim brokers As List(Of Object) = alerts.GetContactList(New ContactDL(), New Contactchecklist With {.ISBroker = 1, .Broker = broker1 & "," & broker2}, 1, 1, 1)
        Assert.Equal("9822222222", CType(brokers(0), List(Of Contact)).Single().MobileNo)
        Assert.Equal(2, CInt(brokers(1)))

        ' Customers are the booked enquiries of the chosen projects (the tenant's own number serves as one).
        TestDatabase.Execute("INSERT INTO Enquiry (Name, Mobile, Reffered_project1, Booked, GUID) VALUES ('Gita', '9833333333', @p0, 'Y', @p0), ('Hari', '9844444444', @p0, 'N', @p0), ('Ila', '9855555555', 0, 'Y', @p0)", guid)
        ' The GUID doubles as project number. Gita is booked in that project and picked; Hari is
        ' in it but not booked ('N'); Ila is booked but in project 0. The result is {"Gita"}.
        Dim customers As List(Of Object) = alerts.GetContactList(New ContactDL(), New Contactchecklist With {.ISCustomer = 1, .ProjNo = CStr(guid)}, 0, 10, 1)
        Assert.Equal({"Gita"}, CType(customers(0), List(Of Contact)).Select(Function(c) c.Name))
    End Sub

    <Fact>
    Public Sub RegistersEmailAccounts()
        ' The employee's id becomes the second account's AccessTo, which is why its AccessToName
        ' reads "Neha".
        Dim employee As Integer = NewId("INSERT INTO Employee (Employee_Name, Created_Date, GUID) VALUES ('Neha', NOW(), @p0)", guid)
        ' A Login row named by the tag, so that GetAllLoginIds has this test's login to return.
        TestDatabase.Execute("INSERT INTO Login (LoginName, GUID) VALUES (@p0, @p1)", tag, guid)
        Dim firstId As Integer = NewEmailAccount("first@example.test")
        Dim second As New EmailAccount With {.EMailID = "second@example.test", .EmailPassword = "pw", .DisplayName = "Desk",
            .MyMailServer = "127.0.0.1", .MyMailServerPort = "2525", .SSLEnable = "False", .DefaultCredinatial = "False",
            .SMTPDeliveryMethod = "Network", .LoginId = tag, .AccessTo = employee}
        ' The first registration of a new address inserts the account and returns its id, which
        ' the account then keeps.
        second.EmailAccountID = New EmailAccountService(New EmailAcountDL(), second).RegisterEmailAccount("All", guid)
        second.DisplayName = "Front desk"
        Assert.Equal(second.EmailAccountID, New EmailAccountService(New EmailAcountDL(), second).RegisterEmailAccount("All", guid))

        ' Only the id is given; GetEmailAccountDetail loads the server and address of that
        ' account.
        Dim service As New EmailAccountService(New EmailAcountDL(), New EmailAccount With {.EmailAccountID = firstId})
        ' Accounts are listed by LoginId (the tag) and GUID, in the order asserted next: first,
        ' second.
        Dim accounts = service.GetAllEmailAccounts(tag, guid).Cast(Of EmailAccount)().ToList()
        Assert.Equal({"first@example.test", "second@example.test"}, accounts.Select(Function(a) a.EMailID))
        Assert.Equal("Neha", accounts(1).AccessToName)
        Assert.Equal("Front desk", accounts(1).DisplayName)
        Dim detail As EmailAccount = service.GetEmailAccountDetail()
        Assert.Equal("127.0.0.1", detail.MyMailServer)
        Assert.Equal("first@example.test", detail.EMailID)
        Assert.Contains(tag, service.GetAllLoginIds().AsEnumerable().Select(Function(r) r.Field(Of String)("LoginName")))
    End Sub

    <Fact>
    Public Sub OffersLookupsWhileComposing()
        NewId("INSERT INTO Project (Project, GUID) VALUES ('Skyline', @p0)", guid)
        NewId("INSERT INTO Project (Project, GUID) VALUES ('Harbour', @p0)", guid)
        Dim eventId As Integer = NewId("INSERT INTO Event (Event, GUID) VALUES (@p0, @p1)", tag & " expo", guid)
        Dim brokerId As Integer = NewId("INSERT INTO Broker (Broker_Name, GUID) VALUES (@p0, @p1)", tag & " broker", guid)
        Dim sourceId As Integer = NewId("INSERT INTO EnquirySource (SourceEnquiry, GUID) VALUES (@p0, @p1)", tag & " hoarding", guid)
        Dim locationId As Integer = NewId("INSERT INTO Location (Location, City_Id, GUID) VALUES (@p0, 0, @p1)", tag & " Baner", guid)

        Dim service As New AlertService()
        ' Skyline is inserted first, yet Harbour comes first, so the projects come back sorted by
        ' name.
        Assert.Equal({"Harbour", "Skyline"}, CType(service.GetProjects(New Project1DL(), tag, guid)(0), List(Of Project)).Select(Function(p) p.Name))
        ' Events, brokers, sources and locations are fetched without a GUID and may include other
        ' tests' rows, so each assert singles out this test's row by its id.
        Assert.Equal(tag & " expo", service.GetEvents(New EventDL()).Single(Function(e) e.Id = eventId).Name)
        Assert.Equal(tag & " broker", CType(service.GetBrokers(New Broker1DL())(0), List(Of Broker)).Single(Function(b) b.Id = brokerId).Name)
        Assert.Equal(tag & " hoarding", service.GetSourceOfEnquieries(New EnquirySource1DL()).Single(Function(s) s.Id = sourceId).Name)
        Assert.Equal(tag & " Baner", service.GetLocationList(New Location1DL()).Single(Function(l) l.Id = locationId).Name)
    End Sub

    <Fact>
    Public Sub ComposesAlertsIntoTrays()
        Dim trayDL As New AlertTrayDL()
        ' ClearAlertTray runs with status 4 and remark "Cleared" before any tray is booked here.
        ' CheckTrayAvailability is then false while the booked tray is unfinished, and true once
        ' SendAlert has closed it with status 2.
        trayDL.ClearAlertTray(New AlertTray With {.TrayStatus = 4, .CompletedOn = Now, .Remark = "Cleared"})
        Dim tray As AlertTray = BookTray(2)
        Assert.False(tray.CheckTrayAvailability(trayDL))

        Dim contacts As New List(Of Object) From {New List(Of Contact) From {
            New Contact With {.ContactId = 1, .Name = "Asha", .EmailId = "asha@example.test"},
            New Contact With {.ContactId = 2, .Name = "Ravi", .EmailId = "ravi@example.test"}}}
        Dim alert As Alert = NewAlert()
        ' Call lets a method be invoked straight on a New expression as a statement.
        Call New AlertService(alert, New AlertDL(), tray, trayDL, New ContactDL(), Nothing, contacts).SendAlert(False, 0)

        Dim report As AlertTray = trayDL.GetAlertTrayReport(New AlertTray With {.TrayId = tray.TrayId})
        Assert.Equal(2, report.TrayStatus)
        Assert.Equal("Processed Successfully", report.Remark)
        ' The report keeps the total given at booking, 2, which here equals the two contacts
        ' queued.
        Assert.Equal(2, report.TotalRecordsForTray)
        Assert.True(tray.CheckTrayAvailability(trayDL))
        Dim draft As AlertTray = BookTray(1)
        ' SendAlertNew also closes its tray with status 2.
        Call New AlertService(NewAlert(), New AlertDL(), draft, trayDL, New ContactDL(), Nothing, contacts).SendAlertNew(0)
        Assert.Equal(2, trayDL.GetAlertTrayReport(New AlertTray With {.TrayId = draft.TrayId}).TrayStatus)
        Dim saved As DataTable = TestDatabase.Query("SELECT To_email, GUID FROM Alert WHERE TrayId = @p0 ORDER BY SE_id", tray.TrayId)
        Assert.Equal({"asha@example.test", "ravi@example.test"}, saved.AsEnumerable().Select(Function(r) r.Field(Of String)("To_email")))
        ' Each alert row takes the contact's address and the caller's GUID.
        Assert.Equal(guid, CInt(saved.Rows(0)("GUID")))
        ' Web communication is queued, listed and counted through the mail flag.
        Assert.Equal(2, New AlertDL().GetAlertsListCount(New AlertQueue With {.AlertType = AlertType.WebCommunication}, guid))

        ' All the contacts a checklist picks from the contact database, and one scheduled alert.
        Dim investor As Integer = NewId("INSERT INTO ContactType (Type_Name, Category_Id, GUID) VALUES ('Investor', 0, @p0)", guid)
        ' Meena is the only contact of this GUID with the investor type, so the checklist below
        ' picks her alone.
        ImportContact("Meena", "9800000003", "meena@example.test", investor)
        Dim picked As AlertTray = BookTray(1)
        Dim toAll As Alert = NewAlert()
        ' TrayUsed carries the id of the tray the alert fills.
        toAll.TrayUsed = picked.TrayId
        ' The checklist run adds Meena's alert and the schedule adds one more: 1 + 1 = 2 rows,
        ' with Meena's first by SE_id.
        Call New AlertService(toAll, New AlertDL(), picked, trayDL, New ContactDL(), Nothing, New Contactchecklist With {.ISDatabase = 1, .CategoryList1 = CStr(investor)}).SendAlert(True, 1)
        Call New AlertService(toAll, New AlertDL(), picked, trayDL, New ContactDL(), Nothing, contacts).ScheduleAlert()
        Assert.Equal(2, CInt(TestDatabase.Query("SELECT COUNT(*) FROM Alert WHERE TrayId = @p0", picked.TrayId).Rows(0)(0)))
        Assert.Equal("meena@example.test", CStr(TestDatabase.Query("SELECT To_email FROM Alert WHERE TrayId = @p0 ORDER BY SE_id", picked.TrayId).Rows(0)(0)))

        ' An SMS to all enquiries of a project, on a tray without an e-mail account: each alert
        ' takes the tenant of its enquiry, so the tenant's outbox shows them.
        TestDatabase.Execute("INSERT INTO Enquiry (Name, Mobile, Reffered_project1, GUID) VALUES ('Gita', @p1, @p0, @p0), ('Hari', @p2, @p0, @p0)", guid, "9" & guid & "1", "9" & guid & "2")
        ' Booked directly instead of through BookTray, so no e-mail account is registered for this
        ' tray.
        Dim sms As New AlertTray With {.Type = AlertType.SMS, .TotalRecordsForTray = 2, .ProcessedBy = tag}
        sms.BookAlertTray(trayDL)
        Dim toEnquiries As Alert = NewSmsAlert()
        toEnquiries.Alert_Type = AlertType.SMS
        toEnquiries.TrayUsed = sms.TrayId
        ' ISEnquires with ProjNo = guid picks Gita and Hari, the two enquiries referred to that
        ' project.
        Call New AlertService(toEnquiries, New AlertDL(), sms, trayDL, New ContactDL(), Nothing, New Contactchecklist With {.ISEnquires = 1, .ProjNo = CStr(guid)}).SendAlert(True, 0)
        Dim filters As New List(Of String)(Enumerable.Repeat("", 14))
        ' The outbox takes 14 filter strings, and an empty one filters nothing. Index 12 matches
        ' part of the mobile number, so "9"&guid finds both "9"&guid&"1" and "9"&guid&"2".
        filters(12) = "9" & guid
        Dim outbox As List(Of Alert) = CType(New OutboxService().GetAlertBrowseDetails(New OutboxDL(), filters, 0, 10, guid)(0), List(Of Alert))
        ' Sorted here because the outbox order is not what is tested.
        Assert.Equal({"9" & guid & "1", "9" & guid & "2"}, outbox.Select(Function(a) a.To_Mobile).OrderBy(Function(m) m))
    End Sub

    <Fact>
    Public Sub BrowsesTheOutbox()
        ' Each row is module, address, status and SMS flag. A row with flag 0 gets Is_Mail 1 and
        ' no mobile; the Followup row (flag 1) gets Is_Mail 0, Is_SMS 1 and the tag as its mobile
        ' number.
        For Each row In {({"Marketing", "a@example.test", 1, 0}), ({"Marketing", "b@example.test", 0, 0}), ({"Followup", "", 0, 1})}
            TestDatabase.Execute("INSERT INTO Alert (Module_Name, Submittedby, To_email, Status, Is_Mail, Is_SMS, To_Mobile, Submit_date, GUID) " &
                                 "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, NOW(), @p7)",
                                 row(0), tag, row(1), row(2), If(row(3) = 0, 1, 0), row(3), If(row(3) = 1, tag, ""), guid)
        Next
        Dim outbox As New OutboxService()
        Dim dl As New OutboxDL()
        Assert.Contains("Followup", CType(outbox.GetModuleNameList(dl)(0), List(Of Outbox)).Select(Function(o) o.Name))
        Assert.Contains(tag, CType(outbox.GetSubmittedByList(dl)(0), List(Of Outbox)).Select(Function(o) o.Name))
        ' In the e-mail status list, id 1 is "Sent"; in the SMS status list, id 99 is "Cancelled".
        Assert.Equal("Sent", CType(outbox.GetEmailStatusList(dl)(0), List(Of Outbox)).Single(Function(o) o.Id = 1).Name)
        Assert.Equal("Cancelled", CType(outbox.GetSMSStatusList(dl)(0), List(Of Outbox)).Single(Function(o) o.Id = 99).Name)

        Dim filters As New List(Of String)(Enumerable.Repeat("", 14))
        filters(6) = "Marketing"
        ' Filter 6 is the module name. Page size 1 returns one Marketing alert while the count
        ' stays 2.
        Dim page As List(Of Object) = outbox.GetAlertBrowseDetails(dl, filters, 0, 1, guid)
        Assert.Single(CType(page(0), List(Of Alert)))
        Assert.Equal(2, CInt(page(1)))
        filters(6) = ""
        filters(8) = "1"
        filters(13) = "example.test"
        Dim sent As Alert = CType(outbox.GetAlertBrowseDetails(dl, filters, 0, 10, guid)(0), List(Of Alert)).Single()
        Assert.Equal("a@example.test", sent.To_email)
        ' GroupOf carries the status name, "Sent" for status 1.
        Assert.Equal("Sent", sent.GroupOf)
        filters(8) = ""
        filters(12) = tag
        filters(13) = ""
        ' Filter 12 equal to the tag matches only the Followup row's mobile number. The export
        ' takes no GUID and names the module column "event".
        Dim export As DataTable = outbox.GetAlertBrowseDetailsforExport(dl, filters, 0, 10)
        Assert.Equal("Followup", CStr(export.Rows.Cast(Of DataRow)().Single()("event")))
    End Sub

    <Fact>
    Public Sub RecordsSchedulerRuns()
        Dim service As New SchedulerService(New SchedulerDL())
        Dim run As New Scheduler With {.ScheduleFor = ScheduleType.Email, .Status = SchedulerStatus.Busy}
        ' InsertUpdate returns the new id when Id is 0; the second call below, with that id,
        ' updates the run and returns the same id.
        run.Id = service.InsertUpdate(run)
        ' These are two mail alerts sent today under this GUID, one with status 1 and one with
        ' status 2, which the report counts as 2 in all and 1 successful.
        TestDatabase.Execute("INSERT INTO Alert (Is_Mail, Status, Sent_Date, GUID) VALUES (1, 1, NOW(), @p0), (1, 2, NOW(), @p0)", guid)
        run.Status = SchedulerStatus.Ideal
        Assert.Equal(run.Id, service.InsertUpdate(run))

        Dim report As List(Of Object) = service.GetSchedulerReport(New Scheduler With {.ScheduleFor = ScheduleType.Email, .Status = 0}, Today, Today, 0, 100, guid)
        Dim listed As Scheduler = CType(report(0), List(Of Scheduler)).Single(Function(s) s.Id = run.Id)
        Assert.Equal(2, listed.TotalAlerts)
        Assert.Equal(1, listed.SuccessfullAlerts)
        ' Every SendAlerts run also writes a SchedulerLog row, and runs carry no GUID, so only a
        ' lower bound on the total can be checked.
        Assert.True(CInt(report(1)) >= 1)
    End Sub

    <Fact>
    Public Sub CatchesHarmlessMistakes()
        ' A contact type still carried by a contact is in use.
        Dim service As New ContactService(New ContactDL())
        Dim used As Integer = NewId("INSERT INTO ContactType (Type_Name, Category_Id, GUID) VALUES ('Investor', 0, @p0)", guid)
        Dim unused As Integer = NewId("INSERT INTO ContactType (Type_Name, Category_Id, GUID) VALUES ('Tenant', 0, @p0)", guid)
        ' Asha has no address and shares her mobile number with the next contact, which sets up
        ' the two checks below.
        ImportContact("Asha", "9800000001", "", used)
        ImportContact("Asha again", "9800000001", "asha@example.test", used)
        ' A type is in use while any contact still carries it.
        Assert.True(service.CheckBeforeDelete(used))
        Assert.False(service.CheckBeforeDelete(unused))

        ' A contact without an e-mail address is left out of an e-mail alert.
        Dim picked As List(Of Object) = New AlertService().GetContactListForDatabase(New ContactDL(), New Contactchecklist With {.CategoryList1 = CStr(used)}, 0, 10, 2, guid)
        ' Both contacts have the type, but only "Asha again" has an address, so the e-mail alert
        ' picks her alone.
        Assert.Equal("Asha again", CType(picked(0), List(Of Contact)).Single().Name)

        ' The same mobile number twice keeps the first contact only.
        service.DeleteDuplicateMobileNo(guid)
        ' DeleteDuplicateMobileNo keeps the first contact, Asha, even though the one it deletes is
        ' the one with an address.
        Assert.Equal("Asha", CStr(TestDatabase.Query("SELECT Name FROM Contact WHERE GUID = @p0", guid).Rows.Cast(Of DataRow)().Single()(0)))

        ' The same e-mail address twice is not saved again.
        Assert.NotEqual(0, NewEmailAccount("desk@example.test"))
        ' A new account whose address is already registered is not saved and returns 0.
        Assert.Equal(0, NewEmailAccount("desk@example.test"))

        ' A failure is logged for the tray.
        Dim errorId As Integer = New AlertTrayDL().SaveTrayException(New ErrorLogger With {.ErrorMessageDescription = tag})
        ' SaveTrayException returns the ErrorMessageID of the row it wrote.
        Assert.Equal(tag, CStr(TestDatabase.Query("SELECT ErrorMessageDescription FROM ErrorMessage WHERE ErrorMessageID = @p0", errorId).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub SendsQueuedEmailAlerts()
        ' The page, brochure and picture are named by the tag in the working directory, so no
        ' other test's files clash with them.
        Dim page As String = Path.GetFullPath(tag & ".html")
        File.WriteAllText(page, "<h1>Skyline launch</h1>")
        Dim brochure As String = Path.GetFullPath(tag & "-brochure.txt")
        File.WriteAllText(brochure, "Floor plans")
        Dim picture As String = Path.GetFullPath(tag & ".jpg")
        ' Only the type given in EmbeddeImage, "image/jpeg", is checked later on the mail part,
        ' not the file's content.
        File.WriteAllBytes(picture, {255, 216, 255, 217})
        ' The text of the HTML tray's page goes into the body of each of its mails.
        Dim html As AlertTray = BookTray(2, AlertType.HTMLEmail, page)
        Dim launch As Alert = NewAlert()
        launch.Attach1 = brochure
        launch.CCEmail = "manager." & tag & "@example.test"
        Queue(html, launch, Person("asha", 1), Person("ravi", 2))
        ' The image is sent as a part with content id "msgimage", which the body refers to.
        Dim embedded As AlertTray = BookTray(1, AlertType.EmbeddedEmail, image:=New EmbeddeImage With {.Path = picture, .Type = "image/jpeg", .URL = "http://localhost/skyline"})
        Queue(embedded, NewAlert(), Person("meena", 3))
        ' An account that delivers to a pickup folder leaves its mail in the folder the settings name.
        Dim pickup As String = Directory.CreateDirectory(Path.GetFullPath(tag & "-pickup")).FullName
        ' With the delivery method set to 'Specified', the account writes .eml files into the
        ' pickup folder instead of reaching the listener.
        SetAppSetting("PickupDirectoryLocation", pickup)
        Dim picked As AlertTray = BookTray(3)
        TestDatabase.Execute("UPDATE EmailAccount SET SMTPDeliveryMethod = 'Specified' WHERE EmailAccountID = @p0", picked.EmailAccountID)
        Queue(picked, NewAlert(), Person("kiran", 4))

        ' The listener is open only while SendAlerts runs; Using closes it even when an assert
        ' fails.
        Using smtp As New SmtpListener()
            ' One run of the e-mail queue sends the HTML, embedded and pickup trays together.
            Call New SendEmailAlertServiceProxy(New AlertQueue With {.AlertType = AlertType.Email}).SendAlerts()
            Dim mails As Dictionary(Of String, MimeMessage) = MailsOfThisTest(smtp)
            ' Three mails reach the listener: Asha, Ravi and Meena. Kiran's mail goes to the
            ' pickup folder instead.
            Assert.Equal(3, mails.Count)
            Dim asha As MimeMessage = mails("asha." & tag & "@example.test")
            Assert.Equal("Launch", asha.Subject)
            Assert.Equal("manager." & tag & "@example.test", asha.Cc.Mailboxes.Single().Address)
            Assert.Contains("Dear " & tag & " asha,", asha.HtmlBody)
            Assert.Contains("<p>Hello</P>", asha.HtmlBody)
            Assert.Contains("<h1>Skyline launch</h1>", asha.HtmlBody)
            ' The unsubscribe link encodes '@' as %40 and the space in the name as %20.
            Assert.Contains("href=""http://localhost/Unsubscribe.aspx?Id=asha." & tag & "%40example.test&Name=" & tag & "%20asha""", asha.HtmlBody)
            Assert.Equal("Floor plans", New StreamReader(CType(asha.Attachments.Single(), MimePart).Content.Open()).ReadToEnd())
            Assert.Contains("<h1>Skyline launch</h1>", mails("ravi." & tag & "@example.test").HtmlBody)
            Dim meena As MimeMessage = mails("meena." & tag & "@example.test")
            ' The embedded tray wraps the message differently from the HTML tray, so each body is
            ' checked for its own form.
            Assert.Contains("<p> Hello </p>", meena.HtmlBody)
            Assert.Contains("<img src='cid:msgimage'", meena.HtmlBody)
            Assert.Contains(meena.BodyParts, Function(p) p.ContentId = "msgimage" AndAlso p.ContentType.MimeType = "image/jpeg")
        End Using
        Assert.Equal({"1", "1"}, Statuses(html, "Status"))
        Assert.Equal({"1"}, Statuses(embedded, "Status"))
        Assert.Equal({"1"}, Statuses(picked, "Status"))
        Assert.Contains("kiran." & tag & "@example.test", File.ReadAllText(Directory.GetFiles(pickup, "*.eml").Single()))
        ' After sending, the HTML tray counts 2 successes and 0 pending.
        Dim counts As DataRow = TestDatabase.Query("SELECT SuccessInNos, Pending FROM AlertTray WHERE TrayId = @p0", html.TrayId).Rows(0)
        Assert.Equal({2, 0}, {CInt(counts(0)), CInt(counts(1))})
        ' The latest SchedulerLog row is taken to be this run: type 2, status 0, with a completion
        ' time.
        Dim run As DataRow = TestDatabase.Query("SELECT ScheduleTypeId, StatusId, CompletedOn FROM SchedulerLog ORDER BY ScheduleId DESC LIMIT 1").Rows(0)
        Assert.Equal({2, 0}, {CInt(run(0)), CInt(run(1))})
        Assert.False(IsDBNull(run(2)))
    End Sub

    <Fact>
    Public Sub SendsInParallelWhenMuiltProcessingIs1()
        Dim tray As AlertTray = BookTray(2)
        Queue(tray, NewAlert(), Person("asha", 1), Person("ravi", 2))
        ' "1" turns on sending on separate threads. The Finally below restores "0", so later tests
        ' send on one thread even if an assert fails.
        SetAppSetting("MuiltProcessing", "1")
        Try
            ' With no mail server answering, each alert fails on its own thread; the run still ends
            ' and the alerts stay queued for the next run.
            Dim failing As New SendEmailAlertServiceProxy(New AlertQueue With {.AlertType = AlertType.Email})
            ' Wait returns false after 60 seconds, so a run that never ends fails the test instead
            ' of blocking it.
            Assert.True(Task.Run(AddressOf failing.SendAlerts).Wait(TimeSpan.FromSeconds(60)))
            ' With no listener open, each alert keeps status 0 and the remark "Smtp Exception", so
            ' the next run tries it again.
            Assert.Equal({"0", "0"}, Statuses(tray, "Status"))
            Assert.Equal({"Smtp Exception", "Smtp Exception"}, Statuses(tray, "Remark"))
            Using smtp As New SmtpListener()
                Call New SendEmailAlertServiceProxy(New AlertQueue With {.AlertType = AlertType.Email}).SendAlerts()
                ' The threads finish in any order, so the first names from the addresses are
                ' sorted before comparing.
                Assert.Equal({"asha", "ravi"}, MailsOfThisTest(smtp).Keys.Select(Function(k) k.Split("."c)(0)).OrderBy(Function(k) k))
            End Using
        Finally
            SetAppSetting("MuiltProcessing", "0")
        End Try
        ' This is checked after the Finally, once the setting is back to "0".
        Assert.Equal({"1", "1"}, Statuses(tray, "Status"))
    End Sub

    Private Function NewSmsAlert() As Alert
        Dim alert As Alert = NewAlert()
        alert.Is_Mail = 0
        alert.Is_SMS = 1
        alert.From_Mobile = "9800000000"
        ' The '&', '#', '%' and '+' must survive being sent to the gateway as a query string; the
        ' SMS test checks that the text arrives unchanged.
        alert.SMS_msg = "Site visit & lunch on Sunday #2: 50% off + parking"
        Return alert
    End Function

    <Fact>
    Public Sub SendsQueuedSmsAlerts()
        Dim tray As AlertTray = BookTray(2, AlertType.SMS)
        Queue(tray, NewSmsAlert(), Person("asha", 1), Person("ravi", 2))
        ' The settings must point the SMS sender at this address and account, since the send is
        ' expected to succeed against this gateway.
        Dim gateway As New SmsGateway.Gateway("http://127.0.0.1:5080/", "backend", "secret")
        gateway.Start()
        Dim account As SMSUser
        Try
            Call New SendEmailAlertServiceProxy(New AlertQueue With {.AlertType = AlertType.SMS}).SendAlerts()
            ' SendAlerts sends every queued SMS alert, so only numbers starting with "9"&guid
            ' belong to this test.
            Dim received = gateway.Messages.Where(Function(m) m.ToNo.StartsWith("9" & guid)).ToList()
            Assert.Equal({"9" & guid & "1", "9" & guid & "2"}, received.Select(Function(m) m.ToNo))
            Assert.All(received, Sub(m) Assert.Equal("Site visit & lunch on Sunday #2: 50% off + parking", m.Message))
            ' Each message's UmsgID is the SE_id of its alert, in the same order.
            Assert.Equal(Statuses(tray, "SE_id"), received.Select(Function(m) m.UmsgID))

            account = New SMSUser()
            ' The gateway's balance is its limit minus the messages it holds: 1000 - count.
            Assert.Equal(1000 - gateway.Messages.Count, account.SMSBalance)
            Assert.Equal(gateway.ExpiresOn, account.ExpiresOnDate)
            Assert.False(account.IsAccountExpired)
            Assert.True(account.IsAbletoConnectSMSGateway())
            gateway.ExpiresOn = Today.AddDays(-1)
            ' A new SMSUser is asked, and it sees the expiry date moved to yesterday.
            Assert.True(New SMSUser().IsAccountExpired)
        Finally
            ' Stopping in Finally frees port 5080 even when an assert fails.
            gateway.Stop()
        End Try
        ' The account is declared outside Try so it can be asked again after the gateway stops; it
        ' can no longer connect.
        Assert.False(account.IsAbletoConnectSMSGateway())
        ' The gateway's reply "1;Sent" is split at ';' into SMSStatus "1" and SMSRemark "Sent".
        Assert.Equal({"1", "1"}, Statuses(tray, "SMSStatus"))
        Assert.Equal({"Sent", "Sent"}, Statuses(tray, "SMSRemark"))
    End Sub

    <Fact>
    Public Sub CancelsQueuedAlerts()
        Dim tray As AlertTray = BookTray(2)
        Queue(tray, NewAlert(), Person("asha", 1), Person("ravi", 2))
        Dim proxy As New SendEmailAlertServiceProxy(New AlertQueue With {.AlertType = AlertType.Email})
        ' Cancelling before sending marks both alerts with status 3, and the run that follows
        ' sends none of them.
        proxy.CancelAlerts()
        Using smtp As New SmtpListener()
            proxy.SendAlerts()
            Assert.Empty(MailsOfThisTest(smtp))
        End Using
        Assert.Equal({"3", "3"}, Statuses(tray, "Status"))
    End Sub

    <Fact>
    Public Sub FailedAlertsAreMarkedAndLogged()
        ' A recipient without an address fails alone; the next one is still sent.
        Dim tray As AlertTray = BookTray(2)
        Dim nobody As Contact = Person("nobody", 1)
        ' An empty address makes this alert fail with "Internet Exception", while Ravi's alert is
        ' still sent: Statuses give {"2", "1"}.
        nobody.EmailId = ""
        Queue(tray, NewAlert(), nobody, Person("ravi", 2))
        ' An HTML tray whose page is missing sends none of its mails, not even through the agent of
        ' the tray before it.
        Dim missing As AlertTray = BookTray(2, AlertType.HTMLEmail, Path.GetFullPath(tag & "-missing.html"))
        ' The page file was never written, so both of this tray's alerts end with status 2.
        Queue(missing, NewAlert(), Person("gita", 3), Person("hari", 4))
        ' An account whose port is not a number fails its alert with that error.
        Dim wrongPort As AlertTray = BookTray(1)
        ' A port of 'abc' fails the conversion to a number; that error is written to the tray log
        ' and the alert gets status 2.
        TestDatabase.Execute("UPDATE EmailAccount SET MyMailServerPort = 'abc' WHERE EmailAccountID = @p0", wrongPort.EmailAccountID)
        Queue(wrongPort, NewAlert(), Person("ila", 5))
        Using smtp As New SmtpListener()
            Call New SendEmailAlertServiceProxy(New AlertQueue With {.AlertType = AlertType.Email}).SendAlerts()
            ' Ravi's is the only mail of this test that reaches the listener.
            Assert.Equal({"ravi." & tag & "@example.test"}, MailsOfThisTest(smtp).Keys)
        End Using
        Assert.Equal({"2", "1"}, Statuses(tray, "Status"))
        Assert.Equal({"2", "2"}, Statuses(missing, "Status"))
        Assert.Equal("Internet Exception", Statuses(tray, "Remark")(0))
        ' The tray log sits in the working directory and is named by the current month's name
        ' followed by the four-digit year.
        Dim trayLog As String = File.ReadAllText("./TrayErrorLog" & MonthName(Date.Now.Month) & Year(Date.Today) & ".txt")
        ' Each logged failure names the contact after "Contact:".
        Assert.Contains("Contact:" & tag & " nobody", trayLog)
        Assert.Equal({"2"}, Statuses(wrongPort, "Status"))
        Assert.Contains("Conversion from string ""abc""", trayLog)

        ' A database failure while a tray is filled terminates the tray and saves it with the error.
        Dim broken As AlertTray = BookTray(3)
        ' Dropping the procedure makes the tray fail on a database error while it is filled, here
        ' with an empty contact list.
        TestDatabase.Execute("DROP PROCEDURE SP_Web_UpdatePendingAlerts")
        Try
            Call New AlertService(NewAlert(), New AlertDL(), broken, New AlertTrayDL(), New ContactDL(), Nothing, New List(Of Object) From {New List(Of Contact)}).SendAlert(False, 0)
        Finally
            ' Recreated in Finally with the same two parameters, so the tests that follow still
            ' find it.
            TestDatabase.Execute("CREATE PROCEDURE SP_Web_UpdatePendingAlerts(IN TrayId INT, IN Pending INT) UPDATE AlertTray t SET t.Pending = Pending WHERE t.TrayId = TrayId")
        End Try
        Dim report As AlertTray = New AlertTrayDL().GetAlertTrayReport(New AlertTray With {.TrayId = broken.TrayId})
        ' The tray closes with status 3 and a remark naming the database error.
        Assert.Equal((3, "Process Terminated for Database Error"), (report.TrayStatus, report.Remark))
        ' Recounting that tray by its id counts what it did send and fail.
        TestDatabase.Execute("INSERT INTO Alert (TrayId, Alert_Type, Is_Mail, Status, GUID) VALUES (@p0, 2, 1, 1, @p1), (@p0, 2, 1, 2, @p1)", broken.TrayId, guid)
        ' The tray is recounted from its own alert rows: status 1 is a success and status 2 a
        ' failure, giving 1 and 1.
        Call New SendAlertService(New AlertDL(), New AlertQueue With {.AlertType = AlertType.Email}, New EmailAcountDL(), New AlertTrayDL(), New SchedulerDL(), New Scheduler()).UpdateAlertTray(broken.TrayId, AlertType.Email)
        report = New AlertTrayDL().GetAlertTrayReport(New AlertTray With {.TrayId = broken.TrayId})
        Assert.Equal((1, 1), (report.SuccessInNos, report.FailureInNos))

        ' With the SMS gateway not answering, the alert stays queued and the error is saved.
        Dim sms As AlertTray = BookTray(1, AlertType.SMS)
        Queue(sms, NewSmsAlert(), Person("asha", 3))
        ' No gateway is running at this point, so the access check fails.
        Assert.False(SMSAPISetting.CheckGatewayAccess())
        Call New SendEmailAlertServiceProxy(New AlertQueue With {.AlertType = AlertType.SMS}).SendAlerts()
        ' The alert stays queued with SMSStatus "0" and remark "Web Exception".
        Assert.Equal({"0"}, Statuses(sms, "SMSStatus"))
        Assert.Equal({"Web Exception"}, Statuses(sms, "SMSRemark"))
        ' Exactly one error row names "Contact:" with this test's asha followed by ';'.
        Assert.Equal(1, CInt(TestDatabase.Query("SELECT COUNT(*) FROM ErrorMessage WHERE ErrorMessageDescription LIKE @p0", "%Contact:" & tag & " asha;%").Rows(0)(0)))
    End Sub
End Class
