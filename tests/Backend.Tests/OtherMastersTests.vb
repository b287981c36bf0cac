Imports BusinessLogicLayer
Imports Xunit

''' <summary>
''' Tests MasterotherinfoBL across ten lookup masters, driven by the AllMasters table, so each test
''' runs the same steps once for every master. Add saves a record with InsertUpdateRecord and then
''' finds its new id by name on the first page that GetAllMaster returns. All rows are written under
''' the per-instance guid. A second value from TestDatabase.NewGUID stands for another tenant, so a
''' test can show that its rows are filtered out. The tests cover paging and edits, the table order
''' of ShowAll, duplicate-name counts, in-use checks through CheckDelete, and the typed lists from
''' EnquirySourceBL and EnquiryStageBL.
''' </summary>
Public Class OtherMastersTests
    ''' <summary>
    ''' xUnit makes a new class instance for each test, so each test writes under its own guid and
    ''' never sees another test's master rows.
    ''' </summary>
    Private ReadOnly guid As Integer = TestDatabase.NewGUID()
    Private ReadOnly masters As New MasterotherinfoBL()

    ' Each master: its type name, its tag (see Database/othermasters.sql), and its id and name columns.
    Private Shared ReadOnly AllMasters As (Type As String, Tag As Integer, Id As String, Name As String)() = {
        ("Area_Requirement", 1, "AreaRequirement_Id", "Area_Requirement"),
        ("Funding_Source", 2, "SOFunding_Id", "SourceFunding"),
        ("Enquiry_Source", 3, "SOEnquiry_Id", "SourceEnquiry"),
        ("Enquiry_Stage", 4, "EnquiryStage_Id", "EnquiryStage"),
        ("Community", 5, "Community_Id", "Community"),
        ("Parking_Type", 6, "ParkingType_Id", "Description"),
        ("Prospect_Location", 7, "ProspectLocation_Id", "Prospect_Location"),
        ("Prospect_Grade", 8, "ProspectGrade_Id", "CustomerGrade"),
        ("Parking", 9, "Parking_Id", "Parking"),
        ("Followup_Mode", 10, "FollowupMode_Id", "FollowupMode")}

    ''' <summary>
    ''' Yields the column's values in row order, so the ordered Assert.Equal checks below also check
    ''' the sort order of each query.
    ''' </summary>
    Private Function Names(ByVal table As DataTable, ByVal column As String) As IEnumerable(Of String)
        Return table.AsEnumerable().Select(Function(r) r.Field(Of String)(column))
    End Function

    ''' <summary>Saves a record through InsertUpdateRecord and returns its id, read from its page.</summary>
    Private Function Add(ByVal type As String, ByVal name As String, Optional ByVal id2 As Integer = 0, Optional ByVal cityId As Integer = 0) As Integer
        ' Single throws if the type is missing from AllMasters, so every type passed to Add must
        ' appear there; Tag picks the master in InsertUpdateRecord.
        Dim m = AllMasters.Single(Function(x) x.Type = type)
        ' Id 0 inserts a new record. The fixed remark "note", creator "tester" and date 2024-05-01
        ' are read back by the enquiry source and stage tests. Id2 and cityId become
        ' ParkingType_Id and City_Id, as the checks after the loop in
        ' AddsEditsPagesAndDeletesEachMaster show.
        masters.InsertUpdateRecord(0, id2, name, "note", "", "", "", "", "tester", New Date(2024, 5, 1), m.Tag, cityId, guid)
        ' Finds the record by exact name among the first 100 rows; Select(...)(0) throws if the
        ' save produced no matching row.
        Return masters.GetAllMaster(0, 100, type, guid).Tables(0).Select(m.Name & " = '" & name & "'")(0)(m.Id)
    End Function

    <Fact>
    Public Sub AddsEditsPagesAndDeletesEachMaster()
        For Each m In AllMasters
            ' "B" is added before "A", so getting "A" on a one-row first page shows the page is
            ' sorted by name, not by insertion.
            Dim first As Integer = Add(m.Type, "B " & m.Type, 7, 9)
            Add(m.Type, "A " & m.Type, 7, 9)
            Dim page As DataSet = masters.GetAllMaster(0, 1, m.Type, guid)
            Assert.Equal({"A " & m.Type}, Names(page.Tables(0), m.Name))
            ' Tables(1) carries the total RecordCount, 2, even though the page holds only one row.
            Assert.Equal(2, CInt(page.Tables(1).Rows(0)("RecordCount")))

            ' Passing an existing id updates that record and returns 1. B becomes C with id2 8 and
            ' city 10; after the loop these are the only rows left.
            Assert.Equal(1, masters.InsertUpdateRecord(first, 8, "C " & m.Type, "note", "", "", "", "", "tester", Date.Today, m.Tag, 10, guid))
            ' Deletes "A", the row shown on the page, so only the edited C remains.
            masters.DeleteRecord(page.Tables(0).Rows(0)(m.Id), m.Tag)
            Assert.Equal({"C " & m.Type}, Names(masters.GetAllMaster(0, 10, m.Type, guid).Tables(0), m.Name))
        Next
        ' For Parking, the id2 of 8 set by the edit is stored as ParkingType_Id.
        Assert.Equal(8, CInt(masters.GetAllMaster(0, 10, "Parking", guid).Tables(0).Rows(0)("ParkingType_Id")))
        Assert.Equal(10, CInt(masters.GetAllMaster(0, 10, "Prospect_Location", guid).Tables(0).Rows(0)("City_Id")))
        ' An unknown type gives Nothing, not an empty DataSet.
        Assert.Null(masters.GetAllMaster(0, 10, "Unknown", guid))
    End Sub

    <Fact>
    Public Sub ShowsAllMastersInTagOrder()
        Add("Community", "Baner")
        Add("Parking", "Basement 1")
        ' ShowAll returns one table per master, indexed by tag minus 1: Community (tag 5) is
        ' Tables(4) and Parking (tag 9) is Tables(8).
        Dim all As DataSet = masters.ShowAll(guid)
        Assert.Equal(10, all.Tables.Count)
        Assert.Equal({"Baner"}, Names(all.Tables(4), "Community"))
        Assert.Equal({"Basement 1"}, Names(all.Tables(8), "Parking"))
        ' Tables(0) is Area_Requirement, where this test added nothing.
        Assert.Empty(all.Tables(0).Rows)
    End Sub

    <Fact>
    Public Sub ListsTheCitiesOfTheTenant()
        Dim cities As New CityBL()
        cities.InsertUpdateCity(0, "Pune", guid)
        cities.InsertUpdateCity(0, "Nashik", guid)
        ' Thane goes to another tenant and so must not be listed.
        cities.InsertUpdateCity(0, "Thane", TestDatabase.NewGUID())
        ' Pune was added first, yet Nashik comes first, so the cities are sorted by name.
        Assert.Equal({"Nashik", "Pune"}, Names(masters.GetAllCity(guid), "City"))
    End Sub

    <Fact>
    Public Sub CountsDuplicateNamesOfEachMaster()
        ' This parking type is the id2 of every record below and the type that scopes the Parking
        ' count.
        Dim typeId As Integer = Add("Parking_Type", "Covered")
        Dim counts As New Dictionary(Of String, Func(Of String, Integer, Integer)) From {
            {"Area_Requirement", Function(n, id) masters.Get_Area_Requirement_Count(n, id, guid)},
            {"Funding_Source", Function(n, id) masters.Get_Funding_Count(n, id, guid)},
            {"Enquiry_Source", Function(n, id) masters.Get_Enquiry_Source_Count(n, id, guid)},
            {"Enquiry_Stage", Function(n, id) masters.Get_Enquiry_Stage_Count(n, id, guid)},
            {"Community", Function(n, id) masters.Get_Community_Count(n, id, guid)},
            {"Parking_Type", Function(n, id) masters.Get_ParkingType_Count(n, id, guid)},
            {"Prospect_Location", Function(n, id) masters.Get_ProspectLocation_Count(n, id, guid)},
            {"Prospect_Grade", Function(n, id) masters.Get_ProspectGrade_Count(n, id, guid)},
            {"Parking", Function(n, id) masters.Get_Parking_Count(n, id, typeId, guid)},
            {"Followup_Mode", Function(n, id) masters.Get_FollowupMode_Count(n, id, guid)}}

        For Each m In AllMasters
            Dim id As Integer = Add(m.Type, "Same", typeId)
            ' Id 0 stands for a new record, so the one saved "Same" counts as a duplicate.
            Assert.Equal(1, counts(m.Type)("Same", 0))
            ' Passing the record's own id leaves it out of the count, as happens when an existing
            ' record is edited.
            Assert.Equal(0, counts(m.Type)("Same", id))
        Next
        ' Parking duplicates are counted only within one parking type, so typeId + 1 finds none.
        Assert.Equal(0, masters.Get_Parking_Count("Same", 0, typeId + 1, guid))
        ' Counts are per tenant, so another GUID sees no "Same".
        Assert.Equal(0, masters.Get_Community_Count("Same", 0, TestDatabase.NewGUID()))
    End Sub

    <Fact>
    Public Sub FindsMasterRecordsStillInUse()
        ' Where each master is used: a table and its column (parking types by a parking), beside
        ' the column the table requires.
        Dim uses As New Dictionary(Of String, String) From {
            {"Area_Requirement", "Enquiry.AreaRequirement_Id"}, {"Funding_Source", "Enquiry.SOFunding_Id"},
            {"Enquiry_Source", "Enquiry.SOEnquiry_Id"}, {"Enquiry_Stage", "Followup.EnquiryStage_Id"},
            {"Community", "Enquiry.Community_Id"}, {"Prospect_Location", "Enquiry.ProspectLocation_Id"},
            {"Prospect_Grade", "Followup.ProspectGrade_Id"}, {"Parking", "Enquiry.Parking_Id"},
            {"Followup_Mode", "Followup.FollowupMode_Id"}}

        For Each m In AllMasters
            Dim used As Integer = Add(m.Type, "Used")
            Dim unused As Integer = Add(m.Type, "Unused")
            If m.Type = "Parking_Type" Then
                ' Parking_Type has no entry in uses; a Parking that points at it through id2 is
                ' what puts it in use.
                Add("Parking", "Stilt", used)
            Else
                Dim use() As String = uses(m.Type).Split("."c)
                ' Per the comment above, Enquiry rows need Name and Followup rows need Enquiry_Id;
                ' both are filled with 1.
                Dim required As String = If(use(0) = "Enquiry", "Name", "Enquiry_Id")
                TestDatabase.Execute("INSERT INTO " & use(0) & " (" & use(1) & ", " & required & ", GUID) VALUES (@p0, 1, @p1)", used, guid)
            End If
            ' CheckDelete takes the id as a string and returns one row for a referenced record and
            ' none for an unreferenced one.
            Assert.Single(masters.CheckDelete(CStr(used), m.Type, guid).Rows)
            Assert.Empty(masters.CheckDelete(CStr(unused), m.Type, guid).Rows)
        Next
        ' As with GetAllMaster, an unknown type gives Nothing.
        Assert.Null(masters.CheckDelete("1", "Unknown", guid))
    End Sub

    <Fact>
    Public Sub ListsTheEnquirySourcesOfTheTenant()
        Add("Enquiry_Source", "Newspaper")
        Dim hoardingId As Integer = Add("Enquiry_Source", "Hoarding")
        ' Tag 3 is Enquiry_Source, but this row belongs to another tenant and must not be listed.
        masters.InsertUpdateRecord(0, 0, "Website", "", "", "", "", "", "tester", Date.Today, 3, 0, TestDatabase.NewGUID())

        Dim sources As List(Of EnquirySource) = New EnquirySourceBL().GetEnquirySourceList(guid)
        ' Newspaper was added first, yet Hoarding comes first, so the list is sorted by name.
        Assert.Equal({"Hoarding", "Newspaper"}, sources.Select(Function(s) s.SourceEnquiry))
        Assert.Equal(hoardingId, sources(0).SOEnquiryID)
        ' Status is never passed by Add, yet it reads back as 1.
        Assert.Equal(("note", "tester", New Date(2024, 5, 1), 1), (sources(0).Remark, sources(0).CreatedBy, sources(0).CreatedDate, sources(0).Status))
        ' This call takes no tenant, so the row is found by its id rather than by position.
        Dim allSources As DataTable = New DataAccessLayer.SourceofEnquiryDL().SP_Web_GetSourceofEnquiryList()
        Assert.Equal("Hoarding", CStr(allSources.Select("SOEnquiry_Id = " & hoardingId)(0)("SourceEnquiry")))
    End Sub

    <Fact>
    Public Sub ListsTheEnquiryStagesOfTheTenant()
        Dim hotId As Integer = Add("Enquiry_Stage", "Hot")
        Add("Enquiry_Stage", "Cold")
        ' Tag 4 is Enquiry_Stage under another tenant, so Warm stays out of the list.
        masters.InsertUpdateRecord(0, 0, "Warm", "", "", "", "", "", "tester", Date.Today, 4, 0, TestDatabase.NewGUID())

        Dim stages As List(Of EnquiryStage) = New EnquiryStageBL().GetEnquiryStageList(guid)
        Assert.Equal({"Cold", "Hot"}, stages.Select(Function(s) s.EnquiryStage))
        ' Cold sorts before Hot, so Hot is at index 1.
        Assert.Equal(hotId, stages(1).EnquiryStageID)
        Assert.Equal(("note", "tester", New Date(2024, 5, 1), 1), (stages(1).Remark, stages(1).CreatedBy, stages(1).CreatedDate, stages(1).Status))
    End Sub
End Class
