Imports DataAccessLayer
Imports System.Collections.Generic
Imports System.Data
''' <summary>
''' Business layer over EmployeeDL. Each public method either forwards straight to the data layer or
''' first packs its arguments into a dictionary of named parameters. The two methods that return
''' Employee objects share the private CreateEmployee row mapper.
''' </summary>
Public Class EmployeeBL

#Region "Class Variables"
    ''' <summary>
    ''' Created once in the constructor and reused by every method of the instance.
    ''' </summary>
    Private mobjEmployeeDL As EmployeeDL
#End Region

#Region "Constructor"
    Public Sub New()
        mobjEmployeeDL = New EmployeeDL
    End Sub
#End Region

#Region "functions"

#Region "Get Employee Details"

    ''' <summary>
    ''' Returns Nothing only when the data layer returns no table. An empty table, or one with no
    ''' matching row, yields a new unfilled Employee instead, so callers must check for both.
    ''' </summary>
    Public Function GetEmployeeDetails(ByVal intEmployeeID As Integer, ByVal intGUID As Integer) As Employee

        Dim objDataTable As DataTable
        Dim mEmployee As New Employee
        objDataTable = mobjEmployeeDL.GetEmployeeDetails(intEmployeeID, intGUID)

        If (objDataTable IsNot Nothing) Then

            For Each row As DataRow In objDataTable.Rows()

                ' Rows are filtered again by ID here and the first match wins; asking for 7 when
                ' the table holds rows 5 and 7 maps only row 7 and then stops.
                If intEmployeeID = row("Employee_id") Then
                    mEmployee = CreateEmployee(row)
                    Exit For
                End If
            Next
            Return mEmployee
        End If

        Return Nothing
    End Function

#End Region

#Region "Insert"

    Public Function InsertUpdateEmployee(ByVal objEmployee As Employee) As Integer
        Dim mDictParameters As New Dictionary(Of String, Object)
        mDictParameters.Add("@Emp_id", objEmployee.Employee_id)
        mDictParameters.Add("@EmpNm", objEmployee.Employee_Name)
        mDictParameters.Add("@EmpPH", objEmployee.Employee_Ph)
        mDictParameters.Add("@EmpAdd", objEmployee.Employee_Address)
        mDictParameters.Add("@Desi", objEmployee.Designation)
        mDictParameters.Add("@Employee_Mobile", objEmployee.Employee_Mobile)
        mDictParameters.Add("@CTC", objEmployee.CTC)
        mDictParameters.Add("@LoginWeb_Id", objEmployee.Login_Id)
        mDictParameters.Add("@Parent_Id", objEmployee.Parent_Id)
        mDictParameters.Add("@Created_By", objEmployee.Created_By)
        mDictParameters.Add("@Created_Date", objEmployee.Created_Date)
        mDictParameters.Add("@Group_Id", objEmployee.Group_Id)
        mDictParameters.Add("@Tree_Id", objEmployee.Tree_Id)
        mDictParameters.Add("@GUID", objEmployee.GUID)
        Return mobjEmployeeDL.InsertUpadateRecord(mDictParameters)
    End Function

#End Region

#Region "Delete"

    Public Function DeleteEmployee(ByVal intEmployeeID As Integer) As Integer
        Dim mDictParameters As New Dictionary(Of String, Object)
        '****************************Delete************************************
        mDictParameters.Add("@id", intEmployeeID)

        '****************************Delete************************************

        Return mobjEmployeeDL.DeleteRecord(mDictParameters)
    End Function

#End Region

#Region "GetEmployeeGroupAndLogins"

    Public Function GetEmployeeGroupAndLogins(ByVal intGUID As Integer) As DataSet
        Return mobjEmployeeDL.GetEmployeeGroupAndLogins(intGUID)
    End Function

#End Region

#Region "GetAllEmployee"

    ''' <summary>
    ''' Declared ByRef but only reads Login_Id, Employee_id and GUID, so the caller's object is left
    ''' unchanged.
    ''' </summary>
    Public Function GetAllEmployee(ByRef objEmployee As Employee) As DataTable
        Dim mDictParameters As New Dictionary(Of String, Object)
        mDictParameters.Add("@Login_Id", objEmployee.Login_Id)
        mDictParameters.Add("@Employee_id", objEmployee.Employee_id)
        mDictParameters.Add("@GUID", objEmployee.GUID)

        Return mobjEmployeeDL.GetAllEmployee(mDictParameters)
    End Function

    Public Function GetEmployeeForEdit(ByVal intEmployeeId As Integer, ByVal intGUID As Integer) As DataTable
        Dim mDictParameters As New Dictionary(Of String, Object)
        mDictParameters.Add("@EmployeeID", intEmployeeId)
        mDictParameters.Add("@GUID", intGUID)

        Return mobjEmployeeDL.GetEmployeeForEdit(mDictParameters)

    End Function
#End Region

#Region "GetEmployeeList"

    ''' <summary>
    ''' Always returns a list. It is empty when the data layer gives Nothing; otherwise it holds one
    ''' Employee per row of the first table only. A dataset with no tables makes Tables(0) throw.
    ''' </summary>
    Public Function GetEmployeeList(ByVal intGUID As Integer) As List(Of Employee)
        Dim ds As DataSet
        Dim mEmployeeList As List(Of Employee)

        ds = mobjEmployeeDL.GetAllEmployees(intGUID)
        mEmployeeList = New List(Of Employee)

        If Not ds Is Nothing Then

            For Each objEachRow As DataRow In ds.Tables(0).Rows
                mEmployeeList.Add(CreateEmployee(objEachRow))
            Next

        End If

        Return mEmployeeList

    End Function

#End Region

#End Region

#Region "Methods"

#Region "Create Employee"

    ''' <summary>
    ''' Employee_id, Employee_Name, Status and Created_By are cast directly, so a DBNull in any of
    ''' them throws InvalidCastException. Nullable text columns become an empty string, and
    ''' Parent_Id becomes 0. CTC, Created_Date and Group_Id are assigned as they arrive, so their
    ''' conversion depends on the property types.
    ''' </summary>
    Private Function CreateEmployee(ByVal objEachRow As DataRow) As Employee

        Dim mEmployee As New Employee
        mEmployee.Employee_id = CType(objEachRow("Employee_id"), Integer)
        mEmployee.Employee_Name = CType(objEachRow("Employee_Name"), String)
        mEmployee.Employee_Ph = IIf(IsDBNull(objEachRow("Employee_Ph")), "", objEachRow("Employee_Ph"))
        mEmployee.Employee_Address = IIf(IsDBNull(objEachRow("Employee_Address")), "", objEachRow("Employee_Address"))
        mEmployee.Designation = IIf(IsDBNull(objEachRow("Designation")), "", objEachRow("Designation"))
        ' Converted to Byte, so a stored value outside 0 to 255 throws an OverflowException.
        mEmployee.Status = CType(objEachRow("Status"), Byte)
        mEmployee.Employee_Status = IIf(IsDBNull(objEachRow("Employee_Status")), "", objEachRow("Employee_Status"))
        mEmployee.Employee_Mobile = IIf(IsDBNull(objEachRow("Employee_Mobile")), "", objEachRow("Employee_Mobile"))
        mEmployee.CTC = objEachRow("CTC")
        mEmployee.Login_Id = IIf(IsDBNull(objEachRow("LoginWeb_Id")), "", objEachRow("LoginWeb_Id"))
        mEmployee.Tree_Id = IIf(IsDBNull(objEachRow("Tree_Id")), "", objEachRow("Tree_Id"))
        mEmployee.Parent_Id = IIf(IsDBNull(objEachRow("Parent_Id")), 0, objEachRow("Parent_Id"))
        mEmployee.Created_By = CType(objEachRow("Created_By"), String)
        mEmployee.Created_Date = objEachRow("Created_Date")
        mEmployee.Remark = IIf(IsDBNull(objEachRow("Remark")), "", objEachRow("Remark"))
        mEmployee.Group_Id = objEachRow("Group_Id")


        Return mEmployee

    End Function

#End Region

#Region "---- Check Before Delete----"

    ''' <summary>
    ''' Forwards the employee ID and GUID to the data layer's pre-delete check and returns its table
    ''' without interpreting it.
    ''' </summary>
    Public Function CheckBeforeDelete(ByVal intEmployeeId As Integer, ByVal intGUID As Integer) As DataTable
        Dim mDictParameters As New Dictionary(Of String, Object)
        mDictParameters.Add("@EmployeeId", intEmployeeId)
        mDictParameters.Add("@GUID", intGUID)

        Return mobjEmployeeDL.CheckBeforeDelete(mDictParameters)

    End Function

#End Region

#Region "Get Employee Count using filter condition "
    ''' <summary>
    ''' Filters are passed positionally, so the order Tree_Id, Parent_Id, Employee_Name, intGUID
    ''' must match the data-layer signature.
    ''' </summary>
    Public Function Get_Emp_Count(ByVal Tree_Id As String, ByVal Parent_Id As Integer, ByVal Employee_Name As String, ByVal intGUID As Integer) As Integer

        Return mobjEmployeeDL.Get_Emp_Count(Tree_Id, Parent_Id, Employee_Name, intGUID)
    End Function
#End Region
#End Region

End Class
