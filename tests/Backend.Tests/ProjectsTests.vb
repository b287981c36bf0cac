Imports BusinessLogicLayer
Imports DataAccessLayer
Imports EntityFramework
Imports Xunit

''' <summary>
''' Tests the project-structure classes BuildingBL, WingBL, SaleUnitDefinationDL, ProjectBL, TaskBL
''' and QuotationBL against the test database, building the chain project → building → wing or unit
''' category → unit. Rows are seeded through these classes (NewBuilding, NewUnit, InsertUpdateWing)
''' or by raw SQL through NewId and TestDatabase.Execute. Each test then checks the reads, edits and
''' deletes against what it seeded. Project, floor, price list and template rows carry the
''' per-instance guid. Shared lookup tables such as UnitType, SMSTemplate and PayType are checked
''' with Contains or with names made unique by the guid. Several tests check paging, where a DataSet
''' holds the page rows plus a RecordCount table, along with duplicate-name lookups and in-use
''' lookups that stop deletes.
''' </summary>
Public Class ProjectsTests
    Private ReadOnly guid As Integer = TestDatabase.NewGUID()
    ''' <summary>
    ''' BuildingBL holds state: GetBuildingList fills BuildingListEntity, so each test calls it
    ''' before reading that property.
    ''' </summary>
    Private ReadOnly buildings As New BuildingBL()
    Private ReadOnly wings As New WingBL()
    Private ReadOnly units As New SaleUnitDefinationDL()

    ''' <summary>Inserts one row and gives back its new id.</summary>
    Private Function NewProject(ByVal name As String) As Integer
        ' The fixed Company_No of 7 is what GetProjectListRolewise reports as CompanyNo.
        Return NewId("INSERT INTO Project (Project, Company_No, GUID) VALUES (@p0, 7, @p1)", name, guid)
    End Function

    Private Function NewBuilding(ByVal project As Integer, ByVal name As String) As Integer
        ' Returns the id from InsertUpdateBuilding. No guid is set here, so buildings are found
        ' through their project.
        Return buildings.InsertUpdateBuilding(New Building With {.Bldg = name, .Projno = project, .LandArea = 1200.5D, .BuiltUpArea = 900, .GovtRate = 3500})
    End Function

    Private Function NewUnit(ByVal project As Integer, ByVal building As Integer, ByVal name As String, Optional ByVal wing As Integer = 0, Optional ByVal category As Integer = 0, Optional ByVal floor As Integer = 0, Optional ByVal type As Integer = 0) As Integer
        ' The return value of InsertUpdateUnit is not used; the id is looked up afterwards. Wing,
        ' category, floor and type default to 0 when not given.
        units.InsertUpdateUnit(New SaleUnitDefination With {.UnitNo = name, .ProjectNo = project, .BuildNo = building, .wingNO = wing, .UnitCatId = category, .Floor = floor, .UnitTypeNo = type, .Amenities = "", .Area_1 = 650, .Rate_1 = 5000})
        ' The lookup uses building plus unit name, so each test keeps unit names unique within a
        ' building; Rows(0) throws if the unit was not saved.
        Return CInt(TestDatabase.Query("SELECT Unit_Id FROM Unit WHERE Building_Id = @p0 AND Unit = @p1", building, name).Rows(0)(0))
    End Function

    <Fact>
    Public Sub ListsProjectsTheirTowersFloorsTypesAndUnits()
        Dim alpha As Integer = NewProject("Alpha")
        Dim beta As Integer = NewProject("Beta")
        Dim tower As Integer = NewBuilding(alpha, "Tower A")
        Dim floor As Integer = NewId("INSERT INTO Floor (Floor, GUID) VALUES ('Ground', @p0)", guid)
        ' UnitType has no GUID column in this insert, so the type reaches the project only through
        ' the unit that uses it.
        Dim type As Integer = NewId("INSERT INTO UnitType (UnitType) VALUES ('2BHK')")
        NewUnit(alpha, tower, "A-101", floor:=floor, type:=type)
        ' Putting the guid in the text lets the Contains check find this test's row in a table
        ' that other tests also fill.
        Dim template As String = "Visit us " & guid
        TestDatabase.Execute("INSERT INTO SMSTemplate (SMSTemplate) VALUES (@p0)", template)
        Dim projects As New ProjectBL()

        ' GetProjectList is Shared and is called on the class itself.
        Assert.Equal({"Alpha", "Beta"}, Column(ProjectBL.GetProjectList(guid), "Projnm"))
        Dim rolewise As List(Of EntityFramework.Project) = projects.GetProjectListRolewise("sales", guid)
        ' The role "sales" lists both projects, in id order.
        Assert.Equal({alpha, beta}, rolewise.Select(Function(p) p.ProjectNumber))
        Assert.Equal(7, rolewise(0).CompanyNo)
        ' GetProjectListNew takes no tenant and may list other tests' projects, so Contains is
        ' used.
        Assert.Contains(projects.GetProjectListNew(), Function(p) p.ProjectNumber = beta AndAlso p.ProjectName = "Beta")
        Assert.Equal("Tower A", projects.GetBuildingList(alpha, guid).Single().Bldg)
        Assert.Equal({"Tower A"}, Column(projects.GetTowerList(alpha), "Building"))
        Assert.Equal({"A-101"}, Column(projects.GetUnitInformation(alpha, tower), "Unitno"))
        ' The type and floor reach the project only through unit A-101, which links them to Tower
        ' A.
        Assert.Equal({"2BHK"}, Column(projects.GetTypeListByProject(alpha), "UnitType"))
        Assert.Equal({"Ground"}, Column(projects.GetFloorListByProject(alpha), "Floor"))
        Assert.Contains(template, Column(projects.GetSMSTemplate(), "SMSTemplate"))
        Dim tree As DataSet = projects.getProjectForTreeview(alpha)
        ' Tables 0, 1 and 3 of the tree hold the project, the building and the unit; table 2 is
        ' not checked here.
        Assert.Equal({"Alpha", "Tower A", "A-101"}, {CStr(tree.Tables(0).Rows(0)("Project")), CStr(tree.Tables(1).Rows(0)("Building")), CStr(tree.Tables(3).Rows(0)("Unit"))})
    End Sub

    <Fact>
    Public Sub AddsEditsListsAndDeletesBuildings()
        Dim project As Integer = NewProject("Alpha")
        ' Suffixing the guid makes the shared BuildingType row identifiable for the Contains check
        ' below.
        Dim type As Integer = NewId("INSERT INTO BuildingType (BuildingType) VALUES (@p0)", "Type " & guid)
        Dim towerA As Integer = buildings.InsertUpdateBuilding(New Building With {.Bldg = "Tower A", .Projno = project, .LandArea = 1200.5D, .BuiltUpArea = 900, .GovtRate = 3500, .BuildingType = type})
        Dim towerB As Integer = NewBuilding(project, "Tower B")
        ' Saving with an existing BldgId updates that building, renaming B to C, and returns the
        ' same id.
        Assert.Equal(towerB, buildings.InsertUpdateBuilding(New Building With {.BldgId = towerB, .Bldg = "Tower C", .Projno = project}))
        wings.InsertUpdateWing(New Wing With {.Wing = "East", .Projno = project, .BldgNo = towerA})
        NewUnit(project, towerA, "A-101")

        buildings.GetBuildingList(project, guid)
        ' After the rename the list reads Tower A, Tower C.
        Assert.Equal({"Tower A", "Tower C"}, buildings.BuildingListEntity.Select(Function(b) b.Bldg))
        Assert.Equal("East", buildings.BuildingListEntity(0).Wings.Single().Wing)
        ' Each building entity carries its wings and units, here the East wing and A-101 added
        ' above.
        Assert.Equal("A-101", buildings.BuildingListEntity(0).Units.Single().UnitNoOrName)
        ' This constructor loads a single building into BuildingEntity.
        Dim loaded As Building = New BuildingBL(project, towerA, guid).BuildingEntity
        ' Decimal values round-trip unchanged, including the fractional land area of 1200.5.
        Assert.Equal({1200.5D, 900D, CDec(type)}, {loaded.LandArea, loaded.BuiltUpArea, CDec(loaded.BuildingType)})
        Assert.Equal("A-101", buildings.GetUnitList(towerA).Single().UnitNoOrName)
        Assert.Equal("East", buildings.GetWingList(towerA).Single().Wing)
        Assert.Contains("Type " & guid, Column(buildings.GetBuildingType(), "BuildingType"))
        ' With 1 and 1 as the last two arguments, the page holds only the second building, Tower
        ' C; RecordCount still counts both.
        Dim page As DataSet = buildings.GetBuilding(0, project, 1, 1)
        Assert.Equal({"Tower C"}, Column(page.Tables(0), "Building"))
        Assert.Equal(2, CInt(page.Tables(1).Rows(0)("RecordCount")))

        ' Tower B has no units, so deleting it goes ahead.
        buildings.DeleteBuilding(towerB)
        buildings.GetBuildingList(project, guid)
        Assert.Equal({"Tower A"}, buildings.BuildingListEntity.Select(Function(b) b.Bldg))
    End Sub

    <Fact>
    Public Sub AddsEditsListsAndDeletesWingsWithTheirUnits()
        Dim project As Integer = NewProject("Alpha")
        Dim tower As Integer = NewBuilding(project, "Tower A")
        Dim east As Integer = wings.InsertUpdateWing(New Wing With {.Wing = "East", .Projno = project, .BldgNo = tower})
        Dim west As Integer = wings.InsertUpdateWing(New Wing With {.Wing = "West", .Projno = project, .BldgNo = tower})
        ' Saving with an existing Wingno renames West to North and returns the same id.
        Assert.Equal(west, wings.InsertUpdateWing(New Wing With {.Wingno = west, .Wing = "North", .Projno = project, .BldgNo = tower}))
        NewUnit(project, tower, "E-1", wing:=east)

        ' The first page of size 1 holds East, and RecordCount reports both wings.
        Dim page As DataSet = wings.GetWings(tower, 0, 1)
        Assert.Equal({"East"}, Column(page.Tables(0), "Wing"))
        Assert.Equal(2, CInt(page.Tables(1).Rows(0)("RecordCount")))
        Dim list As List(Of Wing) = wings.GetWingList(tower)
        Assert.Equal({"East", "North"}, list.Select(Function(w) w.Wing))
        ' Wing entities carry their units, like buildings do.
        Assert.Equal("E-1", list(0).Units.Single().UnitNoOrName)
        Assert.Equal({east, west}, wings.GetWingListProjectWise(project).Select(Function(w) w.Wingno))
        Assert.Equal("E-1", wings.GetUnitList(east, project).Single().UnitNoOrName)

        ' West has no units, so the delete returns 1. Compare the 0 returned for a wing that still
        ' holds a unit in FindsDuplicateNamesAndRecordsInUse.
        Assert.Equal(1, wings.DeleteWing(west))
        Assert.Equal({"East"}, wings.GetWingList(tower).Select(Function(w) w.Wing))
    End Sub

    <Fact>
    Public Sub DefinesUnitCategoriesUnitsAndRemarks()
        Dim project As Integer = NewProject("Alpha")
        Dim tower As Integer = NewBuilding(project, "Tower A")
        units.InsertUpdateUnitCategory(New SaleUnitDefination With {.UnitCategoryName = "2BHK", .BuildNo = tower, .Area_1 = 700, .Area_2 = 800, .Amenities = "", .status = 1, .useName = "tester"})
        ' The category id is read back from GetUnitCategory, with 0 as its second argument.
        Dim category As Integer = CInt(units.GetUnitCategory(tower, 0).Rows(0)("UnitCategory_Id"))
        Dim unit As Integer = NewUnit(project, tower, "101", category:=category)
        ' Iunitno set to the unit's id makes this save an update of unit 101, which becomes 102
        ' with Garden and rate 5200.
        units.InsertUpdateUnit(New SaleUnitDefination With {.Iunitno = unit, .UnitNo = "102", .ProjectNo = project, .BuildNo = tower, .UnitCatId = category, .Amenities = "Garden", .Area_1 = 650, .Rate_1 = 5200})
        units.updateSoldAndUnsoldUnit(category, 0, "Y", "N", "N", "N")

        Dim saved As Unit = units.GetUnitBuildingWise(tower).Single()
        Assert.Equal({"102", "Garden"}, {saved.UnitNoOrName, saved.Amenities})
        ' The unit reports the category's areas, 700 and 800, not the 650 it was saved with, while
        ' the rate 5200 is its own.
        Assert.Equal({700.0, 800.0, 5200.0}, {saved.Area1, saved.Area2, saved.Rate1})
        Assert.Equal(category, saved.UnitCategoryID)
        Assert.Equal("102", CStr(units.GetUnit(project, tower, unit).Rows(0)("Unitno")))
        Assert.Equal(3, units.GetMasterData(tower).Tables.Count)
        ' The remark is stored against the category through RefrenceID.
        units.SaveRemarkDetail(New SaleUnitDefination With {.RefrenceID = category, .Remark = "Corner flats"})
        Assert.Equal({"Corner flats"}, Column(units.GetRemarkDetail(New SaleUnitDefination With {.RefrenceID = category}), "Remark"))
        ' DeleteRemark takes no argument, yet afterwards the category's remark is gone.
        units.DeleteRemark()
        Assert.Empty(units.GetRemarkDetail(New SaleUnitDefination With {.RefrenceID = category}).Rows)

        ' The unit is deleted before its category.
        units.DeleteUnit(unit)
        units.DeleteUnitCategory(category)
        ' GetUnitProjectWise takes its parameters as a dictionary keyed by "@Projno".
        Assert.Empty(units.GetUnitProjectWise(New Dictionary(Of String, Object) From {{"@Projno", project}}))
        Assert.Empty(units.GetUnitCategory(tower, 0).Rows)
    End Sub

    <Fact>
    Public Sub ReadsTaskTreeOfProject()
        Dim project As Integer = NewProject("Alpha")
        ' The parameters are name, project, parent, task type and volume; the dates are fixed, and
        ' Completion_Date 2024-03-10 is checked below.
        Const taskSql As String = "INSERT INTO Task (Task, Project_Id, Parent_Id, Task_Type, VolOfWork, UnitOfWork, Start_Date, Finish_Date, ActualStart_Date, Completion_Date) VALUES (@p0, @p1, @p2, @p3, @p4, 'm3', '2024-01-01', '2024-03-01', '2024-01-05', '2024-03-10')"
        ' Parent 0 makes Structure the only first-level task.
        Dim frame As Integer = NewId(taskSql, "Structure", project, 0, 31, 0)
        Dim slab As Integer = NewId(taskSql, "Slab", project, frame, 4, 12.5)
        NewId(taskSql, "Plinth", project, frame, 31, 0)
        Dim tasks As New TaskBL()

        Dim first As EntityFramework.Task = tasks.GetFirstLevelTasks(project).Single()
        Assert.Equal({CLng(frame), 0L}, {first.TaskNo, first.Parent})
        ' Slab, with volume 12.5 in m3, is shown as "Slab - 12.5 m3", while Plinth, with volume 0,
        ' keeps its plain name.
        Assert.Equal({"Slab - 12.5 m3", "Plinth"}, tasks.GetChildTasks(project, frame).Select(Function(t) t.tasknm))
        Assert.Equal(3, tasks.GetTasksForProject(project).Count)
        Dim details As EntityFramework.Task = tasks.GetTaskDetails(slab)
        ' Is_started reads "N" even though ActualStart_Date is set in the insert.
        Assert.Equal({"Slab", "N"}, {details.tasknm, details.is_started})
        Assert.Equal(New Date(2024, 3, 10), details.Completion_date)
    End Sub

    <Fact>
    Public Sub MakesQuotationsFromPriceListsAndTemplates()
        Dim project As Integer = NewProject("Alpha")
        Dim tower As Integer = NewBuilding(project, "Tower A")
        Dim category As Integer = NewId("INSERT INTO UnitCategory (UnitCategory, Building_Id) VALUES ('2BHK', @p0)", tower)
        Dim unit As Integer = NewUnit(project, tower, "101", category:=category)
        Dim priceList As Integer = NewId("INSERT INTO PriceList (PriceList, UnitCategory_Id, Rate_1, GUID) VALUES ('Launch', @p0, 4800, @p1)", category, guid)
        Dim pst As Integer = NewId("INSERT INTO PaymentScheduleTemplate (PaymentScheduleTemplate, Building_Id, GUID) VALUES ('Standard', @p0, @p1)", tower, guid)
        ' Two schedule rows, 10 and 90 percent, are why two detail rows come back below.
        TestDatabase.Execute("INSERT INTO PaymentScheduleTemplateDetail (PaymentScheduleTemplate_Id, Percent) VALUES (@p0, 10), (@p0, 90)", pst)
        Dim oct As Integer = NewId("INSERT INTO OtherChargeTemplate (OtherChargeTemplate, Building_Id, GUID) VALUES ('Charges', @p0, @p1)", tower, guid)
        TestDatabase.Execute("INSERT INTO OtherChargeTemplateDetail (OtherChargeTemplate_Id, Description, Amount) VALUES (@p0, 'Club house', 50000)", oct)
        ' The guid keeps this pay type distinct in the shared PayType table.
        Dim payType As String = "Cheque " & guid
        TestDatabase.Execute("INSERT INTO PayType (PayType) VALUES (@p0)", payType)
        Dim quotations As New QuotationBL()

        ' Enquiry 501 is never seeded; tables 0 to 3 of the result hold the unit, price list,
        ' payment schedule template and other-charge template.
        Dim master As DataSet = quotations.LoadMasterData(501, unit, guid)
        Assert.Equal({"101", "Launch", "Standard", "Charges"}, {CStr(master.Tables(0).Rows(0)("Unitno")), CStr(master.Tables(1).Rows(0)("PriceList")), CStr(master.Tables(2).Rows(0)("PaymentScheduleTemplate")), CStr(master.Tables(3).Rows(0)("OtherChargeTemplate"))})
        Assert.Equal({"Launch"}, Column(quotations.GetPriceListUnitCategoryWise(category, guid), "PriceList"))
        Assert.Equal(4800, CInt(quotations.GetPriceListRateDetails(priceList, guid).Rows(0)("Rate_1")))
        Assert.Contains(payType, Column(quotations.GetPayTypes(), "PayType"))
        Assert.Equal(2, quotations.GetPSTDetsilsforQuotation(pst, guid).Rows.Count)
        Assert.Equal({"Club house"}, Column(quotations.GetOtherChargeDetsilsforQuotation(oct, guid), "Description"))

        ' The aggregate value 3120000 is area times rate: 650 × 4800.
        Dim id As Integer = quotations.InsertQuotation(New Quotation With {.EnquiryID = 501, .UnitID = unit, .Quotation_Date = New Date(2024, 5, 1), .Price_List_ID = priceList, .PST_ID = pst, .OCT_ID = oct, .Area1 = 650, .Rate1 = 4800, .Agg_Value = 3120000, .Status = "Open", .UserName = "tester"})
        quotations.InsertQuotationPS(New Quotation With {.QuotationID = id, .InstallmentID = 1, .IsSchedule = 1, .PaymentDate = New Date(2024, 5, 1), .Amount = 312000, .Remarks = "Booking"})
        ' The two installments, 312000 (10 percent) and 2808000 (90 percent), add up to the
        ' aggregate 3120000.
        quotations.InsertQuotationPS(New Quotation With {.QuotationID = id, .InstallmentID = 2, .IsSchedule = 1, .PaymentDate = New Date(2024, 8, 1), .Amount = 2808000, .Remarks = "Possession"})
        ' After this call with 2 and 1, only the Booking installment (InstallmentID 1) remains.
        quotations.QuotationPSRowDelete(2, 1, id)

        Dim details As DataSet = quotations.GetQuotationDetails(id, guid)
        Assert.Equal(3120000, CInt(details.Tables(0).Rows(0)("Agg_Value")))
        Assert.Equal({"Booking"}, Column(details.Tables(1), "Remarks"))
        ' Quotation_Id is compared as text, so the id is converted with CStr.
        Assert.Equal({CStr(id)}, Column(quotations.GetQuotationId(501, guid), "Quotation_Id"))
        ' Quotation ids are looked up per tenant, so another GUID finds none.
        Assert.Empty(quotations.GetQuotationId(501, TestDatabase.NewGUID()).Rows)
    End Sub

    <Fact>
    Public Sub FindsDuplicateNamesAndRecordsInUse()
        Dim project As Integer = NewProject("Alpha")
        Dim towerA As Integer = NewBuilding(project, "Tower A")
        Dim towerB As Integer = NewBuilding(project, "Tower B")
        Dim east As Integer = wings.InsertUpdateWing(New Wing With {.Wing = "East", .Projno = project, .BldgNo = towerA})
        Dim category As Integer = NewId("INSERT INTO UnitCategory (UnitCategory, Building_Id) VALUES ('2BHK', @p0)", towerA)
        Dim unit As Integer = NewUnit(project, towerA, "101", wing:=east, category:=category)
        Dim idle As Integer = NewUnit(project, towerA, "102")
        ' This raw quotation row makes unit 101 in use, and through it Tower A, the East wing and
        ' the category.
        TestDatabase.Execute("INSERT INTO Quotation (Enquiry_Id, Unit_Id) VALUES (501, @p0)", unit)

        Assert.True(buildings.IsBuildingPresent("Tower A", project, 0))
        ' Passing the building's own id leaves it out of the duplicate check, as when a building
        ' is edited.
        Assert.False(buildings.IsBuildingPresent("Tower A", project, towerA))
        ' Building names are checked only within one project.
        Assert.False(buildings.IsBuildingPresent("Tower A", NewProject("Beta"), 0))
        Assert.NotEmpty(buildings.IsBuildingUsed(towerA).Rows)
        Assert.Empty(buildings.IsBuildingUsed(towerB).Rows)
        ' East holds unit 101, so the delete returns 0 and the wing stays.
        Assert.Equal(0, wings.DeleteWing(east))
        Assert.Single(wings.GetWingList(towerA))
        Assert.Single(units.IsUnitCategoryPresent("2BHK", 0, towerA).Rows)
        ' Excluding the category's own id finds no duplicate, as with buildings.
        Assert.Empty(units.IsUnitCategoryPresent("2BHK", category, towerA).Rows)
        Assert.Single(units.UnitCategoryIsUsed(category).Rows)
        Assert.Single(units.IsUnitUsed(unit).Rows)
        ' Unit 102 has no quotation, so it is not in use.
        Assert.Empty(units.IsUnitUsed(idle).Rows)
    End Sub
End Class
