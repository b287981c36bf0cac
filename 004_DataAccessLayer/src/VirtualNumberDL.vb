' Wraps stored procedures that save and read virtual numbers, physical numbers and the assignment
' of physical numbers to employees, each call carrying a GUID integer. Every method creates its
' own SqlHelper, so each call opens and closes a separate connection, and
' SqlHelper.strConnectionString must be set first. Save methods turn date strings into DateTime
' values or DBNull and return the ExecuteNonQuery row count. Read methods return the first table
' of the result, except the physical number list, which returns the whole DataSet.
Imports System.Data.SqlClient

Public Class VirtualNumberDL

#Region "Insert and update Of Virtual Number Header and Detail table..."

    ''' <summary>
    ''' Unlike the other save methods this returns a string: either the affected-row count, such as
    ''' "1", or the SqlException message. Callers must tell the two apart by content. Only
    ''' SqlException is caught, so a date string that DateTime.Parse rejects still throws out of the
    ''' method.
    ''' </summary>
    Public Function VirtualNumberDetail_Insert(ByVal Id As Integer, ByVal VirtualNumber As String, ByVal FromDate As String, ByVal ToDate As String, ByVal isTested As String, ByVal SourceID As Integer, ByVal GUID As Integer) As String

        Dim result As String = ""
        Try
            Dim objSqlHelper As SqlHelper = New SqlHelper()
            Dim sp As String = "SP_VirtualNumberDetail_Insert"

            Dim params As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
            params.Add("@Id", Id)
            params.Add("@Virtual_Number", VirtualNumber)


            ' In Visual Basic a Nothing string compares equal to "", so both an empty and a
            ' missing date are sent as DBNull. Any other text goes through DateTime.Parse under
            ' the current culture, so the same string can give a different day on a server with
            ' different regional settings.
            If FromDate = "" Then
                params.Add("@FromDate", DBNull.Value)
            Else
                params.Add("@FromDate", DateTime.Parse(FromDate))
            End If

            If ToDate = "" Then
                params.Add("@ToDate", DBNull.Value)
            Else
                params.Add("@ToDate", DateTime.Parse(ToDate))
            End If

            params.Add("@isTested", isTested)
            params.Add("@SourceID", SourceID)
            params.Add("@GUID", GUID)

            ' Passing Nothing as the third argument selects the ExecuteStoredProcedure overload
            ' with optional output names, so no output parameters are read back. The count is
            ' turned into text and can be -1 when the procedure reports no row count.
            result = CStr(objSqlHelper.ExecuteStoredProcedure(sp, params, Nothing))

        Catch exp As SqlException
            result = exp.Message
        End Try
        Return result

    End Function

    Public Function VirtualNumberDetail_Update(ByVal Id As Integer, ByVal VirtualNumber As String, ByVal FromDate As String, ByVal ToDate As String, ByVal isTested As String, ByVal SourceID As Integer, ByVal IsActive As Integer, ByVal GUID As Integer) As Integer

        Dim objSqlHelper As SqlHelper = New SqlHelper()
        Dim sp As String = "SP_VirtualNumberDetail_Update"

        Dim params As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

        params.Add("@Id", Id)
        params.Add("@Virtual_Number", VirtualNumber)

        If FromDate = "" Then
            params.Add("@FromDate", DBNull.Value)
        Else
            params.Add("@FromDate", DateTime.Parse(FromDate))
        End If

        If ToDate = "" Then
            params.Add("@ToDate", DBNull.Value)
        Else
            params.Add("@ToDate", DateTime.Parse(ToDate))
        End If

        params.Add("@isTested", isTested)
        params.Add("@SourceID", SourceID)
        params.Add("@IsActive", IsActive)
        params.Add("@GUID", GUID)

        Return objSqlHelper.ExecuteStoredProcedure(sp, params, Nothing)

    End Function

    ''' <summary>
    ''' Both dates are optional here: an empty Acquired_Date or Surrender_Date is stored as DBNull.
    ''' isActive is passed on as the given string without conversion.
    ''' </summary>
    Public Function SaveVirtualNumberHeader(ByVal Id As Integer, ByVal VirtualNumber As String, ByVal Acquired_Date As String, ByVal Surrender_Date As String, ByVal isActive As String, ByVal SourceID As Integer, ByVal GUID As Integer) As Integer

        Dim objSqlHelper As SqlHelper = New SqlHelper()
        Dim sp As String = "SP_VirtualNumberHeader_InsertUpdate"

        Dim params As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

        params.Add("@Id", Id)
        params.Add("@Virtual_Number", VirtualNumber)

        If Acquired_Date = "" Then
            params.Add("@Acquired_Date", DBNull.Value)
        Else
            params.Add("@Acquired_Date", DateTime.Parse(Acquired_Date))
        End If

        If Surrender_Date = "" Then
            params.Add("@Surrender_Date", DBNull.Value)
        Else
            params.Add("@Surrender_Date", DateTime.Parse(Surrender_Date))
        End If


        params.Add("@isActive", isActive)
        params.Add("@SourceID", SourceID)
        params.Add("@GUID", GUID)

        Return objSqlHelper.ExecuteStoredProcedure(sp, params, Nothing)

    End Function


    ''' <summary>
    ''' Builds the same parameters as VirtualNumberDetail_Insert but against the InsertUpdate
    ''' procedure, returns the Integer row count and does not catch SqlException.
    ''' </summary>
    Public Function SaveVirtualNumberDetails(ByVal Id As Integer, ByVal VirtualNumber As String, ByVal FromDate As String, ByVal ToDate As String, ByVal isTested As String, ByVal SourceID As Integer, ByVal GUID As Integer) As Integer

        Dim objSqlHelper As SqlHelper = New SqlHelper()
        Dim sp As String = "SP_VirtualNumberDetail_InsertUpdate"

        Dim params As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

        params.Add("@Id", Id)
        params.Add("@Virtual_Number", VirtualNumber)

        If FromDate = "" Then
            params.Add("@FromDate", DBNull.Value)
        Else
            params.Add("@FromDate", DateTime.Parse(FromDate))
        End If

        If ToDate = "" Then
            params.Add("@ToDate", DBNull.Value)
        Else
            params.Add("@ToDate", DateTime.Parse(ToDate))
        End If

        params.Add("@isTested", isTested)
        params.Add("@SourceID", SourceID)
        params.Add("@GUID", GUID)

        Return objSqlHelper.ExecuteStoredProcedure(sp, params, Nothing)

    End Function


    ''' <summary>
    ''' Only the first result set is returned and any further tables are dropped. If the procedure
    ''' returns no result set, Tables(0) throws.
    ''' </summary>
    Public Function GetVirtualNumberList(ByVal GUID As Integer) As DataTable

        Dim objSqlHelper As SqlHelper = New SqlHelper()
        Dim sp As String = "SP_Web_GetVirtualNumberList"

        Dim params As Dictionary(Of String, Object) = New Dictionary(Of String, Object)


        params.Add("@GUID", GUID)


        Dim ds As DataSet = objSqlHelper.GetMultipleResultSets(sp, params)
        Return ds.Tables(0)

    End Function

#End Region


#Region "Get Employee List"

    Public Function GetEmployeeList(ByVal GUID As Integer) As DataTable

        Dim objSqlHelper As SqlHelper = New SqlHelper()
        Dim sp As String = "SP_Web_GetEmployeeList"

        Dim params As Dictionary(Of String, Object) = New Dictionary(Of String, Object)


        params.Add("@GUID", GUID)


        Dim ds As DataSet = objSqlHelper.GetMultipleResultSets(sp, params)
        Return ds.Tables(0)

    End Function


#End Region


#Region "Get Virtual Number Details"

    ''' <summary>
    ''' AddWithValue sends the number as a string parameter, so its text must match exactly what the
    ''' procedure compares against, together with the GUID.
    ''' </summary>
    Public Function GetVirtualNumberDetails(ByVal VirtualNumber As String, ByVal GUID As Integer) As DataTable

        Dim objSqlHelper As SqlHelper = New SqlHelper()
        Dim sp As String = "SP_Web_GetVirtualNumberDetails"

        Dim params As Dictionary(Of String, Object) = New Dictionary(Of String, Object)


        params.Add("@Virtual_Number", VirtualNumber)
        params.Add("@GUID", GUID)

        Dim ds As DataSet = objSqlHelper.GetMultipleResultSets(sp, params)
        Return ds.Tables(0)

    End Function

#End Region

#Region "Insert and update Of Physical Number Header and Details, PhysicalNo Emp Details table..."

    ''' <summary>
    ''' FromDate is required: it is parsed with no empty check, so "" or Nothing throws before any
    ''' database call. ToDate may be empty and is then sent as DBNull.
    ''' </summary>
    Public Function SavePhysicalNumberHeader(ByVal Id As Integer, ByVal PhysicalNumber As String, ByVal FromDate As String, ByVal ToDate As String, ByVal isActive As String, ByVal EmpID As Integer, ByVal GUID As Integer) As Integer

        Dim objSqlHelper As SqlHelper = New SqlHelper()
        Dim sp As String = "SP_PhysicalNumberHeader_InsertUpdate"

        Dim params As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

        params.Add("@Id", Id)
        params.Add("@PhysicalNumber", PhysicalNumber)

        params.Add("@FromDate", DateTime.Parse(FromDate))

        If ToDate = "" Then
            params.Add("@ToDate", DBNull.Value)
        Else
            params.Add("@ToDate", DateTime.Parse(ToDate))
        End If

        params.Add("@isActive", isActive)
        params.Add("@EmpID", EmpID)

        params.Add("@GUID", GUID)


        Return objSqlHelper.ExecuteStoredProcedure(sp, params, Nothing)

    End Function

    ''' <summary>
    ''' Both dates are parsed directly with no empty check, so an open-ended period cannot be saved
    ''' through this method; an empty ToDate throws.
    ''' </summary>
    Public Function SavePhysicalNumberDetails(ByVal Id As Integer, ByVal PhysicalNumber As String, ByVal FromDate As String, ByVal ToDate As String, ByVal status As String, ByVal VirtualNO As String, ByVal GUID As Integer) As Integer

        Dim objSqlHelper As SqlHelper = New SqlHelper()
        Dim sp As String = "SP_PhysicalNumberDetails_InsertUpdate"

        Dim params As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

        params.Add("@Id", Id)
        params.Add("@PhysicalNo", PhysicalNumber)
        params.Add("@FromDate", DateTime.Parse(FromDate))
        params.Add("@ToDate", DateTime.Parse(ToDate))
        params.Add("@VirtualNo", VirtualNO)
        params.Add("@Status", status)
        params.Add("@GUID", GUID)

        Return objSqlHelper.ExecuteStoredProcedure(sp, params, Nothing)

    End Function

    ''' <summary>
    ''' Uses the same date rules as SavePhysicalNumberHeader: FromDate must parse, while an empty
    ''' ToDate is sent as DBNull.
    ''' </summary>
    Public Function SavePhysicalNumberEmpDetails(ByVal Id As Integer, ByVal PhysicalNumber As String, ByVal FromDate As String, ByVal ToDate As String, ByVal EMPID As Integer, ByVal GUID As Integer) As Integer

        Dim objSqlHelper As SqlHelper = New SqlHelper()
        Dim sp As String = "SP_PhysicalNo_Emp_Details_InsertUpdate"

        Dim params As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

        params.Add("@Id", Id)
        params.Add("@PhysicalNo", PhysicalNumber)
        params.Add("@FromDate", DateTime.Parse(FromDate))

        If ToDate = "" Then
            params.Add("@ToDate", DBNull.Value)
        Else
            params.Add("@ToDate", DateTime.Parse(ToDate))
        End If

        params.Add("@EmpID", EMPID)
        params.Add("@GUID", GUID)

        Return objSqlHelper.ExecuteStoredProcedure(sp, params, Nothing)

    End Function


#End Region

#Region "Get Physical Number List"

    ''' <summary>
    ''' Returns the whole DataSet rather than its first table, so every result set the procedure
    ''' produces reaches the caller. The page index and size are passed to the procedure rather than
    ''' applied here.
    ''' </summary>
    Public Function GetPhysicalNumberList(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal GUID As Integer) As DataSet

        Dim objSqlHelper As SqlHelper = New SqlHelper()
        Dim sp As String = "SP_Web_GetPhysicalNumberList"

        Dim params As Dictionary(Of String, Object) = New Dictionary(Of String, Object)


        params.Add("@Page", intPageIndex)
        params.Add("@PageSize", intPageSize)

        params.Add("@GUID", GUID)

        Return objSqlHelper.GetMultipleResultSets(sp, params)

    End Function

#End Region

#Region "Get Physical Number Details"

    ''' <summary>
    ''' Returns the first table for one physical number within the GUID; that table may have zero
    ''' rows.
    ''' </summary>
    Public Function GetPhysicalNumberDetails(ByVal PhysicalNumber As String, ByVal GUID As Integer) As DataTable

        Dim objSqlHelper As SqlHelper = New SqlHelper()
        Dim sp As String = "SP_Web_GetPhysicalNumberDetails"

        Dim params As Dictionary(Of String, Object) = New Dictionary(Of String, Object)


        params.Add("@PhysicalNumber", PhysicalNumber)

        params.Add("@GUID", GUID)

        Dim ds As DataSet = objSqlHelper.GetMultipleResultSets(sp, params)
        Return ds.Tables(0)

    End Function


#End Region

#Region "Get Physical Number Employee History"

    Public Function GetPhysicalNumberEmpHistory(ByVal GUID As Integer) As DataTable

        Dim objSqlHelper As SqlHelper = New SqlHelper()
        Dim sp As String = "SP_Web_GetPhysicalNumberEmpHistory"

        Dim params As Dictionary(Of String, Object) = New Dictionary(Of String, Object)


        params.Add("@GUID", GUID)
        Dim ds As DataSet = objSqlHelper.GetMultipleResultSets(sp, params)
        Return ds.Tables(0)

    End Function


#End Region

End Class
