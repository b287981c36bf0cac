Imports BusinessLogicLayer
Imports DataAccessLayer
Imports Xunit

''' <summary>
''' The lookup masters. Most keep a list of names per tenant with the same five calls, so one test
''' walks each of them through its own class's calls, and one test tries the harmless mistakes.
''' </summary>
Public Class MastersTests
    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test gets its own tenant number here.
    ''' Every master below is added and listed under it, so lists filtered by it are expected to
    ''' hold just this test's rows.
    ''' </summary>
    Private ReadOnly guid As Integer = TestDatabase.NewGUID()
    Private ReadOnly cityId As Integer

    ''' <summary>
    ''' Every test starts with one city named Pune under its tenant. Location needs this id to add
    ''' and rename rows, and the finance dropdown is expected to return exactly this city.
    ''' </summary>
    Public Sub New()
        TestDatabase.Execute("INSERT INTO City (City, GUID) VALUES ('Pune', @p0)", guid)
        cityId = CInt(TestDatabase.Query("SELECT City_Id FROM City WHERE GUID = @p0", guid).Rows(0)(0))
    End Sub

    ' The first column of a master's list is its id, the second its name.
    Private Shared Function Names(ByVal list As DataSet) As String()
        ' Reads the name by position, so it works for any master whatever its column names are.
        Return list.Tables(0).AsEnumerable().Select(Function(r) CStr(r(1))).ToArray()
    End Function

    Private Shared Function IdOf(ByVal list As DataSet, ByVal name As String) As Integer
        ' First throws InvalidOperationException when no row carries the name, so a missing record
        ' fails the test at the lookup.
        Return CInt(list.Tables(0).AsEnumerable().First(Function(r) CStr(r(1)) = name)(0))
    End Function

    ''' <summary>Adds three names, pages them, renames one, deletes one and lists the rest.</summary>
    Private Shared Sub Walk(ByVal add As Action(Of String), ByVal rename As Action(Of Integer, String), ByVal delete As Action(Of Integer), ByVal list As Func(Of Integer, Integer, DataSet))
        ' The names go in out of alphabetical order, so the listing below shows whether the list
        ' is sorted by name or by insertion.
        add("Beta")
        add("Alpha")
        add("Gamma")
        ' The first page of size two must be Alpha and Beta. The second table's RecordCount of 3
        ' is the total count, not the page size.
        Dim page As DataSet = list(0, 2)
        Assert.Equal({"Alpha", "Beta"}, Names(page))
        Assert.Equal(3, CInt(page.Tables(1).Rows(0)("RecordCount")))
        ' Both ids come from the page fetched before the changes. Afterwards the list holds Delta
        ' (the renamed Alpha) and Gamma, again in name order.
        rename(IdOf(page, "Alpha"), "Delta")
        delete(IdOf(page, "Beta"))
        Assert.Equal({"Delta", "Gamma"}, Names(list(0, 10)))
    End Sub

    <Fact>
    Public Sub AddsEditsPagesAndDeletesEachMaster()
        ' ActionTaken is driven through its data-layer class, while the rest go through BL
        ' classes. Masters with one InsertUpdate call pass id 0 to add and the real id to rename.
        ' Masters with separate Insert and Update calls get those wired into the two slots.
        Dim actions As New ActionTakenDL()
        Walk(Sub(n) actions.InsertUpdateActionTaken(0, n, guid), Sub(id, n) actions.InsertUpdateActionTaken(id, n, guid), Sub(id) actions.DeleteActionTaken(id), Function(i, s) actions.GetAllRecord(i, s, guid))
        Dim budgets As New BudgetBL()
        Walk(Sub(n) budgets.InsertUpdateBudget(0, n, guid), Sub(id, n) budgets.InsertUpdateBudget(id, n, guid), Sub(id) budgets.DeleteBudget(id), Function(i, s) budgets.GetAllRecord(i, s, guid))
        Dim customerTypes As New CustomerTypeBL()
        Walk(Sub(n) customerTypes.InsertUpdateCustomerType(0, n, guid), Sub(id, n) customerTypes.InsertUpdateCustomerType(id, n, guid), Sub(id) customerTypes.DeleteCustomerType(id), Function(i, s) customerTypes.GetAllRecord(i, s, guid))
        Dim enquiryTypes As New EnquiryTypeBL()
        Walk(Sub(n) enquiryTypes.InsertEnquiryType(n, guid), Sub(id, n) enquiryTypes.UpdateEnquiryType(id, n, guid), Sub(id) enquiryTypes.DeleteEnquiryType(id), Function(i, s) enquiryTypes.GetAllRecord(i, s, guid))
        Dim finalResults As New FinalResultBL()
        Walk(Sub(n) finalResults.InsertFinalResult(n, guid), Sub(id, n) finalResults.UpdateFinalResult(id, n, guid), Sub(id) finalResults.DeleteFinalResult(id), Function(i, s) finalResults.GetAllMaster(i, s, guid))
        Dim questions As New FirstQuestionBL()
        Walk(Sub(n) questions.InsertUpdateFirstQuestion(0, n, guid), Sub(id, n) questions.InsertUpdateFirstQuestion(id, n, guid), Sub(id) questions.DeleteFirstQuestion(id), Function(i, s) questions.GetAllRecord(i, s, guid))
        Dim floors As New FloorBL()
        Walk(Sub(n) floors.InsertUpdateFloor(0, n, guid), Sub(id, n) floors.InsertUpdateFloor(id, n, guid), Sub(id) floors.DeleteFloor(id), Function(i, s) floors.GetAllRecord(i, s, guid))
        ' Locations carry the constructor's city both when added and when renamed.
        Dim locations As New LocationBL()
        Walk(Sub(n) locations.InsertLocation(n, cityId, guid), Sub(id, n) locations.UpdateLocation(id, n, cityId, guid), Sub(id) locations.DeleteLocation(id), Function(i, s) locations.GetAllMaster(i, s, guid))
        Dim nationalities As New NationalityBL()
        Walk(Sub(n) nationalities.InsertUpdateNationality(0, n, guid), Sub(id, n) nationalities.InsertUpdateNationality(id, n, guid), Sub(id) nationalities.DeleteNationality(id), Function(i, s) nationalities.GetAllRecord(i, s, guid))
        Dim occupations As New OccupationBL()
        Walk(Sub(n) occupations.InsertOccupation(n, guid), Sub(id, n) occupations.UpdateOccupation(id, n, guid), Sub(id) occupations.DeleteOccupation(id), Function(i, s) occupations.GetAllMaster(i, s, guid))
        Dim positions As New PositionBL()
        Walk(Sub(n) positions.InsertPosition(n, guid), Sub(id, n) positions.UpdatePosition(id, n, guid), Sub(id) positions.DeletePosition(id), Function(i, s) positions.GetAllRecord(i, s, guid))
        Dim rooms As New RoomsBL()
        ' Rooms adds each name with 2 rooms and renames with 3.
        Walk(Sub(n) rooms.InsertUpdateRooms(0, n, "2", guid), Sub(id, n) rooms.InsertUpdateRooms(id, n, "3", guid), Sub(id) rooms.DeleteRooms(id), Function(i, s) rooms.GetAllRecord(i, s, guid))
        ' Only Delta (renamed from Alpha, so set to 3) and Gamma (added with 2) remain, listed by
        ' name, which gives {3, 2}.
        Assert.Equal({3, 2}, rooms.GetAllRecord(0, 10, guid).Tables(0).AsEnumerable().Select(Function(r) CInt(r("Noof_Rooms"))))
        Dim salesPoints As New SalesPointBL()
        Walk(Sub(n) salesPoints.InsertUpdateSalesPoint(0, n, guid), Sub(id, n) salesPoints.InsertUpdateSalesPoint(id, n, guid), Sub(id) salesPoints.DeleteSalesPoint(id), Function(i, s) salesPoints.GetAllRecord(i, s, guid))
    End Sub

    ''' <summary>Lets one enquiry (or media transaction, in Source) point at the master record id.</summary>
    Private Sub UseIn(ByVal table As String, ByVal column As String, ByVal id As Integer)
        ' The name text goes into Name for Enquiry and into Source for any other table. The row
        ' takes the master id in the given column and carries this test's tenant.
        TestDatabase.Execute("INSERT INTO " & table & " (" & If(table = "Enquiry", "Name", "Source") & ", " & column & ", GUID) VALUES ('Rao', @p0, @p1)", id, guid)
    End Sub

    ''' <summary>
    ''' Adds "Used" and "Free", counts the name "Used" as a new record and as itself, lets one row of
    ''' table use "Used", and checks which of the two is in use.
    ''' </summary>
    Private Sub TryMistakes(ByVal add As Action(Of String), ByVal list As Func(Of DataSet), ByVal count As Func(Of String, Integer, Integer), ByVal isUsed As Func(Of Integer, DataTable), ByVal table As String, ByVal column As String)
        ' count(name, id) counts other records with that name. Checking "Used" as a new record (id
        ' 0) gives 1. Checking it against its own id gives 0, so renaming a record to its current
        ' name is not a duplicate.
        add("Used")
        add("Free")
        Dim usedId As Integer = IdOf(list(), "Used")
        Assert.Equal(1, count("Used", 0))
        Assert.Equal(0, count("Used", usedId))
        ' Only "Used" gets a referencing row, so its check must return exactly one row and the
        ' check for "Free" none.
        UseIn(table, column, usedId)
        Assert.Single(isUsed(usedId).Rows)
        Assert.Empty(isUsed(IdOf(list(), "Free")).Rows)
    End Sub

    <Fact>
    Public Sub CountsDuplicateNamesAndFindsMastersInUse()
        Dim actions As New ActionTakenDL()
        ' Each call names the column that references the master. The counters have differing
        ' method names but the same name, id, tenant shape.
        TryMistakes(Sub(n) actions.InsertUpdateActionTaken(0, n, guid), Function() actions.GetAllRecord(0, 10, guid), Function(n, id) actions.Get_Action_Taken_Update(n, id, guid), Function(id) actions.CheckBeforeDelete(id, guid), "Enquiry", "ActionTaken_Id")
        Dim budgets As New BudgetBL()
        TryMistakes(Sub(n) budgets.InsertUpdateBudget(0, n, guid), Function() budgets.GetAllRecord(0, 10, guid), Function(n, id) budgets.Get_Budget_Count(n, id, guid), Function(id) budgets.CheckBeforeDelete(id, guid), "Enquiry", "Budget_Id")
        Dim customerTypes As New CustomerTypeBL()
        TryMistakes(Sub(n) customerTypes.InsertUpdateCustomerType(0, n, guid), Function() customerTypes.GetAllRecord(0, 10, guid), Function(n, id) customerTypes.Get_Customer_Count(n, id, guid), Function(id) customerTypes.CheckBeforeDelete(id, guid), "Enquiry", "CustomerType_Id")
        Dim enquiryTypes As New EnquiryTypeBL()
        TryMistakes(Sub(n) enquiryTypes.InsertEnquiryType(n, guid), Function() enquiryTypes.GetAllRecord(0, 10, guid), Function(n, id) enquiryTypes.Get_Enquiry_Type_Count(n, id, guid), Function(id) enquiryTypes.CheckBeforeDelete(id, guid), "Enquiry", "EnquiryType_Id")
        Dim finalResults As New FinalResultBL()
        TryMistakes(Sub(n) finalResults.InsertFinalResult(n, guid), Function() finalResults.GetAllMaster(0, 10, guid), Function(n, id) finalResults.Get_Final_Result_Count(n, id, guid), Function(id) finalResults.CheckBeforeDelete(id, guid), "Enquiry", "Final_Result")
        Dim questions As New FirstQuestionBL()
        TryMistakes(Sub(n) questions.InsertUpdateFirstQuestion(0, n, guid), Function() questions.GetAllRecord(0, 10, guid), Function(n, id) questions.Get_First_Question_Count(n, id, guid), Function(id) questions.CheckBeforeDelete(id, guid), "Enquiry", "FirstQuestion_Id")
        Dim floors As New FloorBL()
        TryMistakes(Sub(n) floors.InsertUpdateFloor(0, n, guid), Function() floors.GetAllRecord(0, 10, guid), Function(n, id) floors.Get_Floor_Count(n, id, guid), Function(id) floors.CheckBeforeDelete(id, guid), "Enquiry", "Floor_Id")
        Dim locations As New LocationBL()
        ' Location is referenced through Enquiry.Preffered_Location2, and its counter also takes
        ' the city.
        TryMistakes(Sub(n) locations.InsertLocation(n, cityId, guid), Function() locations.GetAllMaster(0, 10, guid), Function(n, id) locations.Get_Location_Count(n, id, cityId, guid), Function(id) locations.CheckBeforeDelete(id, guid), "Enquiry", "Preffered_Location2")
        ' The same name under another city id counts 0, so duplicate location names are checked
        ' per city.
        Assert.Equal(0, locations.Get_Location_Count("Used", 0, cityId + 1, guid))
        Dim nationalities As New NationalityBL()
        TryMistakes(Sub(n) nationalities.InsertUpdateNationality(0, n, guid), Function() nationalities.GetAllRecord(0, 10, guid), Function(n, id) nationalities.Get_Nationality_Update(n, id, guid), Function(id) nationalities.CheckBeforeDelete(id, guid), "Enquiry", "Nationality_Id")
        Dim occupations As New OccupationBL()
        TryMistakes(Sub(n) occupations.InsertOccupation(n, guid), Function() occupations.GetAllMaster(0, 10, guid), Function(n, id) occupations.Get_Occupation_Update(n, id, guid), Function(id) occupations.CheckBeforeDelete(id, guid), "Enquiry", "Occupation_Id")
        Dim positions As New PositionBL()
        ' Position is the only master here referenced from Source rather than Enquiry.
        TryMistakes(Sub(n) positions.InsertPosition(n, guid), Function() positions.GetAllRecord(0, 10, guid), Function(n, id) positions.Get_Position_Count(n, id, guid), Function(id) positions.CheckBeforeDelete(id, guid), "Source", "Position_Id")
        Dim rooms As New RoomsBL()
        TryMistakes(Sub(n) rooms.InsertUpdateRooms(0, n, "1", guid), Function() rooms.GetAllRecord(0, 10, guid), Function(n, id) rooms.Get_Rooms_Count(n, id, guid), Function(id) rooms.CheckBeforeDelete(id, guid), "Enquiry", "Rooms_Id")
        Dim salesPoints As New SalesPointBL()
        TryMistakes(Sub(n) salesPoints.InsertUpdateSalesPoint(0, n, guid), Function() salesPoints.GetAllRecord(0, 10, guid), Function(n, id) salesPoints.Get_SalePoint_Count(n, id, guid), Function(id) salesPoints.CheckBeforeDelete(id, guid), "Enquiry", "SalesPoint_Id")
    End Sub

    <Fact>
    Public Sub KeepsFinanceCompanies()
        Dim finance As New FinanceBL()
        ' GetAllFinance gets no tenant, so the names carry the tenant number to keep other tests'
        ' banks out of the search.
        Dim name As String = "Bank " & guid
        ' Assert.Single checks that the dropdown has one row for this tenant and returns that row.
        ' Its City_Id must be the constructor's city.
        Dim puneId As Integer = CInt(Assert.Single(finance.FillDropdown(guid).AsEnumerable())("City_Id"))
        Assert.Equal(cityId, puneId)
        finance.InsertUpdateRecord(0, name & " A", "MG Road", puneId, "Rao", "020-1", "020-2", "a@bank.in")
        finance.InsertUpdateRecord(0, name & " B", "FC Road", puneId, "Joshi", "020-3", "020-4", "b@bank.in")
        ' The search text is the shared prefix of both banks. The results are expected in name
        ' order, so row 0 is A and row 1 is B.
        Dim found As DataTable = finance.GetAllFinance(0, name & " ")
        Assert.Equal({name & " A", name & " B"}, found.AsEnumerable().Select(Function(r) CStr(r("Finance"))))
        Dim aId As Integer = CInt(found.Rows(0)("Finance_Id"))

        ' Passing A's id makes InsertUpdateRecord an edit. Name, address and phone are then read
        ' back through GetAllFinanceForEdit.
        finance.InsertUpdateRecord(aId, name & " C", "JM Road", puneId, "Rao", "020-5", "020-2", "c@bank.in")
        Dim edited As DataTable = finance.GetAllFinanceForEdit(aId)
        Assert.Equal({name & " C", "JM Road", "020-5"}, {CStr(edited.Rows(0)("Finance")), CStr(edited.Rows(0)("Address")), CStr(edited.Rows(0)("Phone"))})

        ' Only A is referenced by an enquiry, so only A's check returns a row. After B is deleted,
        ' the prefix search finds A alone, now under its new name C.
        UseIn("Enquiry", "Finance_Id", aId)
        Assert.Single(finance.CheckBeforeDelete(aId).Rows)
        Dim bId As Integer = CInt(found.Rows(1)("Finance_Id"))
        Assert.Empty(finance.CheckBeforeDelete(bId).Rows)
        finance.DeleteFinance(bId)
        Assert.Single(finance.GetAllFinance(0, name & " ").Rows)
    End Sub

    <Fact>
    Public Sub KeepsOrganizations()
        Dim organizations As New OrganizationBL()
        ' The arguments are positional. The thirteenth is stored as Remark, as the check at the
        ' end shows, and the last is the tenant.
        organizations.InsertUpdate(0, "Infotech", "Hinjewadi", "Rao", "1", "r@i.in", "", "", "", "", "", "", "new", "Active", guid)
        organizations.InsertUpdate(0, "Autoparts", "Chakan", "Joshi", "2", "j@a.in", "Kale", "3", "k@a.in", "", "", "", "", "Active", guid)
        Dim all As DataTable = organizations.LoadData(guid)
        ' LoadData returns this tenant's organizations sorted by name, so row 0 is Autoparts and
        ' row 1 Infotech.
        Assert.Equal({"Autoparts", "Infotech"}, all.AsEnumerable().Select(Function(r) CStr(r("OrgName"))))

        organizations.InsertUpdate(CInt(all.Rows(1)("Organization_Id")), "Infotech Ltd", "Hinjewadi", "Rao", "1", "r@i.in", "", "", "", "", "", "", "renamed", "Active", guid)
        ' DeleteRecord takes a remark with the id. Afterwards LoadData returns only the renamed
        ' organization, whose Remark is the one given on its update.
        organizations.DeleteRecord(CInt(all.Rows(0)("Organization_Id")), "closed")
        Dim left As DataRow = Assert.Single(organizations.LoadData(guid).AsEnumerable())
        Assert.Equal({"Infotech Ltd", "renamed"}, {CStr(left("OrgName")), CStr(left("Remark"))})
    End Sub

    <Fact>
    Public Sub KeepsPublications()
        Dim publications As New PublicationBL()
        Dim name As String = "Times " & guid
        ' Publications are added without a tenant, so mine narrows any list to names carrying this
        ' test's tenant number.
        publications.InsertPublication(name & " A")
        publications.InsertPublication(name & " B")
        Dim mine As Func(Of DataTable, String()) = Function(t) t.AsEnumerable().Select(Function(r) CStr(r("Publication"))).Where(Function(n) n.StartsWith(name & " ")).ToArray()
        Dim all As DataTable = publications.GetAllPublication()
        Assert.Equal({name & " A", name & " B"}, mine(all))
        ' DataTable.Select takes the name inside single quotes, which holds because these names
        ' contain no quote.
        Dim aId As Integer = CInt(all.Select("Publication = '" & name & " A'")(0)("Publication_Id"))
        Dim bId As Integer = CInt(all.Select("Publication = '" & name & " B'")(0)("Publication_Id"))

        publications.UpdatePublication(aId, name & " C")
        UseIn("Source", "Publication_Id", aId)
        Assert.Single(publications.CheckBeforeDelete(aId).Rows)
        Assert.Empty(publications.CheckBeforeDelete(bId).Rows)
        publications.DeletePublication(bId)
        ' A page size of 100000 fetches the list in one page, so RecordCount equals the row count
        ' while the total stays under that size. Of this test's names only C remains after the
        ' rename and delete.
        Dim page As DataSet = publications.GetAllRecord(0, 100000)
        Assert.Equal({name & " C"}, mine(page.Tables(0)))
        Assert.Equal(page.Tables(0).Rows.Count, CInt(page.Tables(1).Rows(0)("RecordCount")))
    End Sub

    ''' <summary>The one screen for many masters: its own adds, the list and check by type name.</summary>
    <Fact>
    Public Sub MasterScreenAddsListsAndChecksByTypeName()
        Dim masters As New MasterInformationBL()
        ' Several of these calls take no tenant, so the shared name carries the tenant number to
        ' keep it apart from other tests' rows.
        Dim name As String = "M" & guid
        masters.InsertUpdateActionTaken(0, name, guid)
        masters.InsertUpdateBudget(0, name, guid)
        masters.InsertUpdateCity(0, name, guid)
        masters.InsertUpdateCustomerType(0, name, guid)
        ' EnquiryType, Floor and Position start with an x suffix, so their later renames to the
        ' plain name can be told apart from the adds.
        masters.InsertEnquiryType(name & "x", guid)
        masters.InsertUpdateFirstQuestion(0, name)
        masters.InsertUpdateFloor(0, name & "x")
        masters.InsertUpdateNationality(0, name, guid)
        masters.InsertPosition(name & "x")
        masters.InsertUpdateRooms(0, name, "4", guid)
        masters.InsertUpdateSalesPoints(0, name)
        Dim ids As New Dictionary(Of String, Integer)
        For Each type As String In {"ActionTaken", "Budget", "City", "CustomerType", "EnquiryType", "FirstQuestion", "Floor", "Nationality", "Position", "Rooms", "SalesPoint"}
            ' GetAllRecord picks the master by the type string. Each list comes back as one large
            ' page whose RecordCount must equal its rows.
            Dim list As DataSet = masters.GetAllRecord(0, 100000, type)
            Assert.Equal(list.Tables(0).Rows.Count, CInt(list.Tables(1).Rows(0)("RecordCount")))
            ids(type) = IdOf(list, If(type = "EnquiryType" OrElse type = "Floor" OrElse type = "Position", name & "x", name))
        Next
        Dim floorId As Integer = ids("Floor")
        Dim positionId As Integer = ids("Position")
        masters.UpdateEnquiryType(ids("EnquiryType"), name, guid)
        ' A nonzero id makes InsertUpdateFloor rename the existing floor instead of adding one.
        masters.InsertUpdateFloor(floorId, name)
        masters.UpdatePosition(positionId, name)
        ' The renamed position must be found under its old id.
        Assert.Equal(positionId, IdOf(masters.GetAllRecord(0, 100000, "Position"), name))
        masters.DeleteFloor(floorId)
        masters.DeletePosition(positionId)
        Assert.DoesNotContain(name, Names(masters.GetAllRecord(0, 100000, "Floor")))
        Assert.DoesNotContain(name, Names(masters.GetAllRecord(0, 100000, "Position")))
        ' The enquiry type is never deleted, so its rename is checked directly in its table.
        Assert.Equal(name, CStr(TestDatabase.Query("SELECT EnquiryType FROM EnquiryType WHERE EnquiryType_Id = @p0", ids("EnquiryType")).Rows(0)(0)))

        ' Budget and Rooms get referencing enquiries, while Nationality and City stay unused. Each
        ' check below selects its master by type name.
        UseIn("Enquiry", "Budget_Id", ids("Budget"))
        UseIn("Enquiry", "Rooms_Id", ids("Rooms"))
        Assert.Single(masters.CheckBeforeDelete(ids("Budget"), "Budget").Rows)
        Assert.Single(masters.CheckBeforeDelete(ids("Rooms"), "Rooms").Rows)
        Assert.Empty(masters.CheckBeforeDelete(ids("Nationality"), "Nationality").Rows)
        Assert.Empty(masters.CheckBeforeDelete(ids("City"), "City").Rows)
    End Sub

    ''' <summary>
    ''' UpdateData sends each changed table as XML: Flag I adds the row, U renames row ID, D deletes
    ''' row ID; Rooms carries its number of rooms as ExtraCol.
    ''' </summary>
    <Fact>
    Public Sub MasterScreenSavesChangedTablesAsXml()
        Dim masters As New MasterInformationBL()
        Dim name As String = "X" & guid
        ' One budget will be renamed and one deleted through XML. Their ids come from BudgetBL's
        ' first page for this tenant.
        masters.InsertUpdateBudget(0, name & " old", guid)
        masters.InsertUpdateBudget(0, name & " gone", guid)
        Dim budgets As DataSet = New BudgetBL().GetAllRecord(0, 10, guid)

        Dim ds As New DataSet
        Dim budget As DataTable = ds.Tables.Add("Budget")
        budget.Columns.Add("Name")
        budget.Columns.Add("ID")
        budget.Columns.Add("Flag")
        ' The added name holds angle brackets, an ampersand and double quotes, all of which must
        ' be escaped in XML. The read-back expects them stored unchanged. The add row uses ID 0,
        ' and the delete row leaves Name empty because it needs only its ID.
        budget.Rows.Add(name & " <new> & ""quoted""", 0, "I")
        budget.Rows.Add(name & " renamed", IdOf(budgets, name & " old"), "U")
        budget.Rows.Add("", IdOf(budgets, name & " gone"), "D")
        Dim rooms As DataTable = ds.Tables.Add("Rooms")
        For Each column As String In {"Name", "ID", "Flag", "ExtraCol"}
            rooms.Columns.Add(column)
        Next
        ' ExtraCol 2 is expected to land in Rooms.Noof_Rooms.
        rooms.Rows.Add(name & " 2 BHK", 0, "I", 2)
        Assert.True(masters.UpdateData(ds))

        ' The pattern matches this test's budgets by name plus a space. "Old" and "gone" must both
        ' be absent, leaving the added and the renamed budget in sort order.
        Dim saved As DataTable = TestDatabase.Query("SELECT Budget FROM Budget WHERE Budget LIKE @p0 ORDER BY Budget", name & " %")
        Assert.Equal({name & " <new> & ""quoted""", name & " renamed"}, saved.AsEnumerable().Select(Function(r) CStr(r(0))))
        Assert.Equal(2, CInt(TestDatabase.Query("SELECT Noof_Rooms FROM Rooms WHERE Rooms = @p0", name & " 2 BHK").Rows(0)(0)))
    End Sub
End Class
