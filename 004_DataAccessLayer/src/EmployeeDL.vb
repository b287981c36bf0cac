' Provides employee data access over one private SqlHelper. Several methods accept a dictionary
' built by the caller, so its parameter names and values must already match the procedure, while
' the others build their own. Three methods use SP_Web_Get_Employees and differ only in which
' parameters they send and whether they return the whole DataSet or its first table.
Imports System.Data.SqlClient
Imports Infrastructure
Public Class EmployeeDL
    Private mobjSQlHelper As New SqlHelper

    ''' <summary>
    ''' Calls SP_WEB_Employee_Insert without output parameters, whereas AddEmployee calls
    ''' SP_Employee_Insert and passes the caller's output list through.
    ''' </summary>
    Public Function InsertUpadateRecord(ByVal params As Dictionary(Of String, Object)) As Integer
        Return mobjSQlHelper.ExecuteStoredProcedure("SP_WEB_Employee_Insert", params, Nothing)
    End Function
    Public Function DeleteRecord(ByVal params As Dictionary(Of String, Object)) As Integer
        Return mobjSQlHelper.ExecuteStoredProcedure("SP_Employee_Delete", params, Nothing)
    End Function
    Public Function GetEmployeeGroupAndLogins(ByVal intGUID As Integer) As DataSet
        Dim ParamArr As New Dictionary(Of String, Object)
        ParamArr.Add("@GUID", intGUID)
        Return mobjSQlHelper.GetMultipleResultSets("SP_Web_GetMasters", ParamArr)
    End Function

    ''' <summary>
    ''' Returns only the first table, so any further result sets from the procedure are dropped.
    ''' </summary>
    Public Function GetAllEmployee(ByVal params As Dictionary(Of String, Object)) As DataTable
        Return mobjSQlHelper.GetMultipleResultSets("Sp_Web_GetAllemployee", params).Tables(0)
    End Function
    Public Function GetEmployeeForEdit(ByVal params As Dictionary(Of String, Object)) As DataTable
        Return mobjSQlHelper.GetMultipleResultSets("SP_Web_Get_Employees", params).Tables(0)
    End Function
    Public Function GetAllEmployees(ByVal intGUID As Integer) As DataSet

        Dim Params As New Dictionary(Of String, Object)
        Params.Add("@GUID", intGUID)
        Return mobjSQlHelper.GetMultipleResultSets("SP_Web_Get_Employees", Params)

    End Function
    ''' <summary>
    ''' outparams is handed to the helper together with params, which lets the caller name output
    ''' parameters of SP_Employee_Insert.
    ''' </summary>
    Public Function AddEmployee(ByVal params As Dictionary(Of String, Object), ByVal outparams As List(Of String)) As Integer
        Return mobjSQlHelper.ExecuteStoredProcedure("SP_Employee_Insert", params, outparams)
    End Function
    Public Function GetEmployeeDetails(ByVal intEmployeeID As Integer, ByVal intGUID As Integer) As DataTable
        Dim ds As DataSet
        Dim Args As New Dictionary(Of String, Object)
        Args.Add("@EmployeeID", intEmployeeID)
        Args.Add("@GUID", intGUID)
        ds = mobjSQlHelper.GetMultipleResultSets("SP_Web_Get_Employees", Args)
        Return ds.Tables(0)
    End Function
    ''' <summary>
    ''' The caller's dictionary goes unchanged to the usage check, and only its first table is
    ''' returned.
    ''' </summary>
    Public Function CheckBeforeDelete(ByVal params As Dictionary(Of String, Object)) As DataTable

        Return mobjSQlHelper.GetMultipleResultSets("Sp_Web_EmployeeIsUsed", params).Tables(0)
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as an Integer, and an empty result throws.
    ''' </summary>
    Public Function Get_Emp_Count(Tree_Id As String, Parent_Id As Integer, Employee_Name As String, ByVal intGUID As Integer) As Integer
        Dim params As New Dictionary(Of String, Object)
        params.Add("@Tree_Id", Tree_Id)
        params.Add("@Parent_Id", Parent_Id)
        params.Add("@Employee_Name", Employee_Name)
        params.Add("@GUID", intGUID)
        Return mobjSQlHelper.GetMultipleResultSets("SP_Web_Emp_Count", params).Tables(0).Rows(0)(0)
    End Function
End Class
