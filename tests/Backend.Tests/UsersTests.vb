Imports BusinessLogicLayer
Imports DataAccessLayer
Imports Xunit

''' <summary>
''' Integration tests of logins, user rights, menus, employees, and virtual and physical numbers
''' against the test database. Each test instance gets its own GUID, and the helpers add logins and
''' employees under it. Tables with no GUID column get the GUID in their names instead. A test
''' writes through the business classes or straight through TestDatabase, then reads back through
''' the business or data classes and checks the rows.
''' </summary>
Public Class UsersTests
    Private ReadOnly guid As Integer = TestDatabase.NewGUID()

    ''' <summary>
    ''' Logins are looked up by name alone, so callers pass a name carrying the GUID to find the row
    ''' just added.
    ''' </summary>
    Private Function AddLogin(ByVal name As String, ByVal password As String, ByVal catId As Integer) As Integer
        TestDatabase.Execute("INSERT INTO Login (LoginName, Password, Cat_Id, GUID) VALUES (@p0, @p1, @p2, @p3)", name, password, catId, guid)
        Return CInt(TestDatabase.Query("SELECT Login_Id FROM Login WHERE LoginName = @p0", name).Rows(0)(0))
    End Function

    ''' <summary>
    ''' An Employee_id of 0 makes InsertUpdateEmployee add a new row, and loginId stays empty for an
    ''' employee with no login; the other fields are fixed values, of which CTC is checked later.
    ''' </summary>
    Private Function NewEmployee(ByVal name As String, ByVal parentId As Integer, ByVal treeId As String, Optional ByVal loginId As String = "") As Employee
        Return New Employee With {.Employee_id = 0, .Employee_Name = name, .Employee_Ph = "020-1111", .Employee_Address = "Pune",
            .Designation = "Sales", .Employee_Mobile = "98220", .CTC = 500000D, .Login_Id = loginId, .Parent_Id = parentId,
            .Created_By = "admin", .Created_Date = New Date(2024, 1, 15), .Group_Id = 0, .Tree_Id = treeId, .GUID = guid}
    End Function

    ''' <summary>
    ''' Looks the employee up by name within this test's GUID, so equal names from other tests do
    ''' not collide.
    ''' </summary>
    Private Function EmployeeId(ByVal name As String) As Integer
        Return CInt(TestDatabase.Query("SELECT Employee_Id FROM Employee WHERE Employee_Name = @p0 AND GUID = @p1", name, guid).Rows(0)(0))
    End Function

    <Fact>
    Public Sub ConnectsLogsInAndFindsTheEmployee()
        ' Sets the same string that the TestDatabase module sets when it is first used.
        DBConnectionBL.SetConnectionString = TestDatabase.ConnectionString
        Dim login As New LoginBL(TestDatabase.ConnectionString)
        Dim asha As String = "asha" & guid
        Dim ashaId As Integer = AddLogin(asha, "s3cret", 2)
        AddLogin("ravi" & guid, "other", 2)
        Dim employees As New EmployeeBL()
        ' Only Asha's employee row is linked to her login, through Login_Id.
        employees.InsertUpdateEmployee(NewEmployee("Asha", 0, "1", CStr(ashaId)))
        employees.InsertUpdateEmployee(NewEmployee("Ravi", 0, "2"))

        ' Authenticate gives the login's id and GUID for the right password, and no rows for a
        ' wrong one.
        Dim user As DataTable = login.Authenticate(asha, "s3cret").Tables(0)
        Assert.Equal(ashaId, CInt(user.Rows(0)("Login_Id")))
        Assert.Equal(guid, CInt(user.Rows(0)("GUID")))
        Assert.Empty(login.Authenticate(asha, "other").Tables(0).Rows)

        Assert.Equal(EmployeeId("Asha"), login.GetEmployeeId(CStr(ashaId), guid))
        ' The same login under a fresh, unused GUID finds no employee, and the result is 0.
        Assert.Equal(0, login.GetEmployeeId(CStr(ashaId), TestDatabase.NewGUID()))
        Assert.Equal("1", CStr(login.GetEmployeeIdAndTreeId(CStr(ashaId), guid).Rows(0)("Tree_Id")))
        Assert.Equal(ashaId, CInt(New LoginDL().GetLoginIDFromLoginName(asha).Rows(0)("Login_Id")))
    End Sub

    <Fact>
    Public Sub RecordsAgreementsAndChecksUserRights()
        Dim login As New LoginBL()
        Dim asha As String = "asha" & guid
        Dim ashaId As Integer = AddLogin(asha, "pw", 1)
        AddLogin("ravi" & guid, "pw", 1)
        ' Asha holds right 7 of type 1 with value 1 and right 8 with value 0, while Ravi holds
        ' none.
        TestDatabase.Execute("INSERT INTO UserRights (Login_Id, Right_Id, RightType, `Right`) VALUES (@p0, 7, 1, 1), (@p0, 8, 1, 0)", ashaId)

        Assert.Empty(login.CheckIsAgreementDone(asha).Rows)
        ' Recording the agreement makes CheckIsAgreementDone return Asha's row with the address
        ' given, while Ravi's stays empty.
        login.InsertUserAgreement(True, New Date(2024, 3, 1), "10.0.0.5", asha)
        Dim agreement As DataTable = login.CheckIsAgreementDone(asha)
        Assert.Equal("10.0.0.5", CStr(agreement.Rows(0)("IPAdress")))
        Assert.Empty(login.CheckIsAgreementDone("ravi" & guid).Rows)

        Dim rights As New LoginDL()
        ' Spaces around the login name still match, and only a right with value 1 counts as
        ' granted.
        Assert.True(rights.CheckUserRights(1, 7, " " & asha & " "))
        Assert.False(rights.CheckUserRights(1, 8, asha))
        ' A login with no rights rows gets false.
        Assert.False(rights.CheckUserRights(1, 7, "ravi" & guid))
    End Sub

    <Fact>
    Public Sub ListsMenusRightsAndCategoryLogins()
        Dim validFor As String = "V" & guid
        ' Cities and Budgets share this test's ValidFor and Reports has another, so GetMenu leaves
        ' Reports out while the master list includes all three.
        TestDatabase.Execute("INSERT INTO Menu (Menu_Name, ValidFor, Sort_Order) VALUES (@p0, @p1, 2), (@p2, @p1, 1), (@p3, 'other', 3)",
                             "Cities" & guid, validFor, "Budgets" & guid, "Reports" & guid)
        TestDatabase.Execute("INSERT INTO LoginCategory (Cat_Name) VALUES (@p0)", "Sales" & guid)
        Dim catId As Integer = CInt(TestDatabase.Query("SELECT Cat_Id FROM LoginCategory WHERE Cat_Name = @p0", "Sales" & guid).Rows(0)(0))
        Dim citiesId As Integer = CInt(TestDatabase.Query("SELECT Menu_Id FROM Menu WHERE Menu_Name = @p0", "Cities" & guid).Rows(0)(0))
        TestDatabase.Execute("INSERT INTO MenuRights (Cat_Id, Menu_Id, Permission) VALUES (@p0, @p1, 1)", catId, citiesId)

        ' Budgets comes before Cities, since both its sort order of 1 and its name put it first.
        Assert.Equal({"Budgets" & guid, "Cities" & guid}, New MenuBL().GetMenu(validFor).AsEnumerable().Select(Function(r) r.Field(Of String)("Menu_Name")))
        Assert.Equal(3, New LoginBL().GetMasterMenuList().Select("Menu_Name LIKE '%" & guid & "'").Length)

        Dim menuRights As New MenuRightsBL()
        ' Menus without a rights row still show, with Permission 0, while Cities has Permission 1
        ' from its row.
        Dim rights As DataTable = menuRights.GetMenuRights(catId)
        Assert.Equal(1, CInt(rights.Select("Menu_Id = " & citiesId)(0)("Permission")))
        Assert.Equal(0, CInt(rights.Select("Menu_Name = 'Budgets" & guid & "'")(0)("Permission")))
        ' The rights screen hands the table it loaded back to SaveMenuRecord, for any category.
        For Each category As Integer In {catId, catId + 2}
            Dim grid As DataTable = menuRights.GetMenuRights(category)
            grid.Select("Menu_Name = 'Budgets" & guid & "'")(0)("Permission") = 1
            Call New DataAccessLayer.MenuRightsDL().SaveMenuRecord(category, grid)
            Dim saved As DataTable = menuRights.GetMenuRights(category)
            Assert.Equal(1, CInt(saved.Select("Menu_Name = 'Budgets" & guid & "'")(0)("Permission")))
            Assert.Equal(If(category = catId, 1, 0), CInt(saved.Select("Menu_Id = " & citiesId)(0)("Permission")))
        Next

        Dim name As String = "neha" & guid
        Assert.Empty(menuRights.ValidateLogin(name).Rows)
        ' A login id of 0 inserts a new login under the category.
        menuRights.LoginInsert(0, catId, name)
        Dim loginId As Integer = CInt(menuRights.ValidateLogin(name).Rows(0)("Login_Id"))
        ' A non-zero id updates that login, here renaming it, so the old name no longer validates.
        menuRights.LoginInsert(loginId, catId, "neha2" & guid)
        Assert.Empty(menuRights.ValidateLogin(name).Rows)

        ' Table 0 holds one row per category, and table 1 holds each login with its category.
        Dim categorywise As DataSet = menuRights.GetCategorywiseLogin()
        Assert.Single(categorywise.Tables(0).Select("Cat_Id = " & catId))
        Assert.Equal(catId, CInt(categorywise.Tables(1).Select("Login_Id = " & loginId)(0)("Cat_Id")))
    End Sub

    <Fact>
    Public Sub AddsEditsListsAndDeletesEmployees()
        Dim employees As New EmployeeBL()
        TestDatabase.Execute("INSERT INTO EmployeeGroup (Group_Name, GUID) VALUES ('Site', @p0), ('Office', @p0)", guid)
        Dim loginId As Integer = AddLogin("kiran" & guid, "pw", 1)
        employees.InsertUpdateEmployee(NewEmployee("Kiran", 0, "1", CStr(loginId)))
        employees.InsertUpdateEmployee(NewEmployee("Meera", 0, "2"))
        employees.InsertUpdateEmployee(NewEmployee("Omkar", 0, "3"))

        ' Giving the existing id turns the same call into an update that renames Meera and moves
        ' her under Kiran with tree id 1.1.
        Dim meera As Employee = NewEmployee("Meera Joshi", EmployeeId("Kiran"), "1.1")
        meera.Employee_id = EmployeeId("Meera")
        employees.InsertUpdateEmployee(meera)
        ' Omkar is deleted, so the list below holds only Kiran and the renamed Meera.
        employees.DeleteEmployee(EmployeeId("Omkar"))

        Assert.Equal({"Kiran", "Meera Joshi"}, employees.GetEmployeeList(guid).Select(Function(e) e.Employee_Name))
        Dim details As Employee = employees.GetEmployeeDetails(meera.Employee_id, guid)
        Assert.Equal(EmployeeId("Kiran"), details.Parent_Id)
        Assert.Equal("1.1", details.Tree_Id)
        Assert.Equal(500000D, CDec(details.CTC))
        Assert.Equal("Meera Joshi", CStr(employees.GetEmployeeForEdit(meera.Employee_id, guid).Rows.Cast(Of DataRow).Single()("Employee_Name")))
        ' With a login id and an Employee_id of 0, GetAllEmployee returns only the employee tied
        ' to that login.
        Dim mine As DataTable = employees.GetAllEmployee(New Employee With {.Login_Id = CStr(loginId), .Employee_id = 0, .GUID = guid})
        Assert.Equal("Kiran", CStr(mine.Rows.Cast(Of DataRow).Single()("Employee_Name")))

        Dim masters As DataSet = employees.GetEmployeeGroupAndLogins(guid)
        ' Groups were added Site then Office and come back Office then Site, so they are sorted by
        ' name.
        Assert.Equal({"Office", "Site"}, masters.Tables(0).AsEnumerable().Select(Function(r) r.Field(Of String)("Group_Name")))
        ' Only Kiran's login was added under this GUID, so the logins table has that single row.
        Assert.Equal(loginId, CInt(masters.Tables(1).Rows.Cast(Of DataRow).Single()("Login_Id")))
    End Sub

    <Fact>
    Public Sub FindsDuplicateEmployeesAndEmployeesInUse()
        Dim employees As New EmployeeBL()
        employees.InsertUpdateEmployee(NewEmployee("Kiran", 0, "1"))
        Dim kiranId As Integer = EmployeeId("Kiran")
        employees.InsertUpdateEmployee(NewEmployee("Meera", kiranId, "1.1"))
        employees.InsertUpdateEmployee(NewEmployee("Sunil", kiranId, "1.2"))
        employees.InsertUpdateEmployee(NewEmployee("Tanvi", kiranId, "1.3"))
        ' Sunil is now used by an enquiry and Tanvi by a physical number, while Meera is used
        ' nowhere.
        TestDatabase.Execute("INSERT INTO Enquiry (Name, Employee_Id, GUID) VALUES ('Ravi', @p0, @p1)", EmployeeId("Sunil"), guid)
        Call New VirtualNumberBL().SavePhysicalNumberHeader(0, "5550001", "2024-01-01", "", "1", EmployeeId("Tanvi"), guid)

        ' Counting Meera under Kiran finds her; passing her own tree id 1.1 excludes her row, and
        ' a parent of 0 or another GUID finds nothing.
        Assert.Equal(1, employees.Get_Emp_Count("", kiranId, "Meera", guid))
        Assert.Equal(0, employees.Get_Emp_Count("1.1", kiranId, "Meera", guid))
        Assert.Equal(0, employees.Get_Emp_Count("", 0, "Meera", guid))
        Assert.Equal(0, employees.Get_Emp_Count("", kiranId, "Meera", TestDatabase.NewGUID()))

        ' Kiran, parent of three employees and used nowhere else, gets three rows.
        Assert.Equal(3, employees.CheckBeforeDelete(kiranId, guid).Rows.Count)
        Assert.Equal("Enquiry", CStr(employees.CheckBeforeDelete(EmployeeId("Sunil"), guid).Rows(0)("UsedIn")))
        Assert.Equal("PhysicalNumber", CStr(employees.CheckBeforeDelete(EmployeeId("Tanvi"), guid).Rows(0)("UsedIn")))
        Assert.Empty(employees.CheckBeforeDelete(EmployeeId("Meera"), guid).Rows)
    End Sub

    <Fact>
    Public Sub KeepsVirtualAndPhysicalNumbersWithTheirHistory()
        Dim numbers As New VirtualNumberBL()
        ' 1800200 is saved before 1800100, yet the list comes back in number order.
        numbers.SaveVirtualNumberHeader(0, "1800200", "2024-01-01", "", "1", 3, guid)
        numbers.SaveVirtualNumberHeader(0, "1800100", "2024-02-01", "", "1", 4, guid)
        Dim headerId As Integer = CInt(numbers.GetVirtualNumberList(guid).Select("Virtual_Number = '1800200'")(0)("VirtualNumberHeader_Id"))
        ' Passing the header id updates that header and adds a surrender date of 30 June.
        numbers.SaveVirtualNumberHeader(headerId, "1800200", "2024-01-01", "2024-06-30", "0", 3, guid)
        Dim list As DataTable = numbers.GetVirtualNumberList(guid)
        Assert.Equal({"1800100", "1800200"}, list.AsEnumerable().Select(Function(r) r.Field(Of String)("Virtual_Number")))
        Assert.Equal(New Date(2024, 6, 30), CDate(list.Rows(1)("Surrender_Date")))

        numbers.SaveVirtualNumberDetails(0, "1800200", "2024-01-01", "2024-03-31", "1", 3, guid)
        ' The detail saved through SaveVirtualNumberDetails and the one saved through
        ' VirtualNumberDetail_Insert both land in the same number's history.
        numbers.VirtualNumberDetail_Insert(0, "1800200", "2024-04-01", "", "0", 5, guid)
        Dim details As DataTable = numbers.GetVirtualNumberDetails("1800200", guid)
        Assert.Equal(2, details.Rows.Count)
        ' The update targets the second detail by its id, setting isTested to 1 and IsActive to 0.
        numbers.VirtualNumberDetail_Update(CInt(details.Rows(1)("VirtualNumberDetail_Id")), "1800200", "2024-04-01", "2024-06-30", "1", 5, 0, guid)
        details = numbers.GetVirtualNumberDetails("1800200", guid)
        Assert.Equal(0, CInt(details.Rows(1)("IsActive")))
        Assert.Equal("1", CStr(details.Rows(1)("isTested")))

        numbers.SavePhysicalNumberHeader(0, "9822001", "2024-01-01", "", "1", 11, guid)
        numbers.SavePhysicalNumberHeader(0, "9822002", "2024-01-01", "", "1", 12, guid)
        numbers.SavePhysicalNumberHeader(0, "9822003", "2024-01-01", "", "1", 13, guid)
        ' Page index 1 with page size 2 holds only the third number, while the second table still
        ' counts all 3.
        Dim page As DataSet = numbers.GetPhysicalNumberList(1, 2, guid)
        Assert.Equal("9822003", CStr(page.Tables(0).Rows.Cast(Of DataRow).Single()("PhysicalNumber")))
        Assert.Equal(3, CInt(page.Tables(1).Rows(0)("RecordCount")))

        ' The physical number is tied to virtual number 1800200 for the first quarter.
        numbers.SavePhysicalNumberDetails(0, "9822001", "2024-01-01", "2024-03-31", "A", "1800200", guid)
        Assert.Equal("1800200", CStr(numbers.GetPhysicalNumberDetails("9822001", guid).Rows(0)("Virtual_Number")))
        numbers.SavePhysicalNumberEmpDetails(0, "9822001", "2024-01-01", "2024-02-29", 11, guid)
        numbers.SavePhysicalNumberEmpDetails(0, "9822001", "2024-03-01", "", 14, guid)
        ' The history lists both assignments, employee 11 then employee 14.
        Assert.Equal({11, 14}, numbers.GetPhysicalNumberEmpHistory(guid).AsEnumerable().Select(Function(r) r.Field(Of Integer)("Employee_Id")))
    End Sub
End Class
