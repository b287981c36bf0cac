Imports BusinessLogicLayer
Imports Xunit

Public Class CityTests
    Private ReadOnly guid As Integer = TestDatabase.NewGUID()
    Private ReadOnly cities As New CityBL()

    ''' <summary>
    ''' Returns the City_Id of the first row in table 0 whose City equals name. If no row matches,
    ''' the (0) index throws and fails the test, so a renamed or deleted city can only be looked up
    ''' in a data set read before that change.
    ''' </summary>
    Private Function CityId(ByVal list As DataSet, ByVal name As String) As Integer
        Return list.Tables(0).Select("City = '" & name & "'")(0)("City_Id")
    End Function

    <Fact>
    Public Sub AddsEditsPagesAndDeletesCities()
        ' Passing 0 as the id adds a new city. All rows carry this instance's guid, and xUnit
        ' builds a new instance for each test, so each test sees only its own cities.
        cities.InsertUpdateCity(0, "Pune", guid)
        cities.InsertUpdateCity(0, "Nashik", guid)
        cities.InsertUpdateCity(0, "Thane", guid)

        ' Asks for page 0 with two rows. The assertions expect alphabetical order (Nashik, Pune)
        ' in table 0 and the full total of 3 in table 1.
        Dim firstPage As DataSet = cities.GetAllRecord(0, 2, guid)
        Assert.Equal({"Nashik", "Pune"}, firstPage.Tables(0).AsEnumerable().Select(Function(r) r.Field(Of String)("City")))
        Assert.Equal(3, CInt(firstPage.Tables(1).Rows(0)("RecordCount")))
        ' Page 1 with page size 2 holds only the leftover third city, Thane.
        Assert.Single(cities.GetAllRecord(1, 2, guid).Tables(0).Rows)

        Dim puneId As Integer = CityId(firstPage, "Pune")
        ' A non-zero id renames the existing row instead of adding one. The later check that
        ' Mumbai keeps puneId relies on this.
        cities.InsertUpdateCity(puneId, "Mumbai", guid)
        cities.DeleteCity(CityId(firstPage, "Nashik"))

        Dim all As DataSet = cities.GetAllRecord(0, 10, guid)
        Assert.Equal({"Mumbai", "Thane"}, all.Tables(0).AsEnumerable().Select(Function(r) r.Field(Of String)("City")))
        Assert.Equal(puneId, CityId(all, "Mumbai"))
    End Sub

    <Fact>
    Public Sub FindsDuplicateNamesAndCitiesInUse()
        cities.InsertUpdateCity(0, "Pune", guid)
        cities.InsertUpdateCity(0, "Nagpur", guid)
        Dim all As DataSet = cities.GetAllRecord(0, 10, guid)
        Dim puneId As Integer = CityId(all, "Pune")
        ' A Location row that points at Pune marks Pune as in use for CheckBeforeDelete.
        TestDatabase.Execute("INSERT INTO Location (Location, City_Id, GUID) VALUES (@p0, @p1, @p2)", "Hinjewadi", puneId, guid)

        ' The count excludes the row whose id is passed and only looks within the given guid. So
        ' the same name gives 1 when adding, 0 when editing Pune itself, and 0 for another tenant.
        Assert.Equal(1, cities.Get_City_Count("Pune", 0, guid))
        Assert.Equal(0, cities.Get_City_Count("Pune", puneId, guid))
        Assert.Equal(0, cities.Get_City_Count("Pune", 0, TestDatabase.NewGUID()))
        Assert.Single(cities.CheckBeforeDelete(puneId, guid).Rows)
        ' Nagpur has no references yet, so no blocking rows come back. The Enquiry insert below
        ' then makes it report one.
        Assert.Empty(cities.CheckBeforeDelete(CityId(all, "Nagpur"), guid).Rows)
        TestDatabase.Execute("INSERT INTO Enquiry (Name, City_Id, GUID) VALUES ('Ravi', @p0, @p1)", CityId(all, "Nagpur"), guid)
        Assert.Single(cities.CheckBeforeDelete(CityId(all, "Nagpur"), guid).Rows)
    End Sub
End Class
