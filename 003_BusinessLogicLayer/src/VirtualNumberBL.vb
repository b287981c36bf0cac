Imports DataAccessLayer

''' <summary>
''' This class holds no state. Each method builds its own VirtualNumberDL, so calls share nothing
''' and can run independently.
''' </summary>
Public Class VirtualNumberBL

    ''' <summary>
    ''' This function is used to Save VirtualNumberHeader. This fucntion will pass the parameter to SaveVirtualNumberHeader function of VirtualNumberDL.
    ''' </summary>
    ''' <remarks>Created on 30 Jan 2013.</remarks>
    Public Function SaveVirtualNumberHeader(ByVal Id As Integer, ByVal VirtualNumber As String, ByVal Acquired_Date As String, ByVal Surrender_Date As String, ByVal isActive As String, ByVal SourceID As Integer, ByVal GUID As Integer) As Integer
        ' Dates and isActive arrive as strings and are forwarded untouched. No parsing or range
        ' checks happen here, so the data layer decides which formats it accepts.
        Dim mobjVirtualNumberDL As New VirtualNumberDL
        Return mobjVirtualNumberDL.SaveVirtualNumberHeader(Id, VirtualNumber, Acquired_Date, Surrender_Date, isActive, SourceID, GUID)
    End Function

    ''' <summary>
    ''' This function is used to Save VirtualNumberDetails. This fucntion will pass the parameter to SaveVirtualNumberDetails function of VirtualNumberDL.
    ''' </summary>
    ''' <remarks>Created on 30 Jan 2013.</remarks>
    Public Function SaveVirtualNumberDetails(ByVal Id As Integer, ByVal VirtualNumber As String, ByVal FromDate As String, ByVal ToDate As String, ByVal isTested As String, ByVal SourceID As Integer, ByVal GUID As Integer) As Integer
        ' Same argument shape as the header save, with isTested in place of isActive. All values
        ' pass through unchanged.
        Dim mobjVirtualNumberDL As New VirtualNumberDL
        Return mobjVirtualNumberDL.SaveVirtualNumberDetails(Id, VirtualNumber, FromDate, ToDate, isTested, SourceID, GUID)
    End Function

    ''' <summary>
    ''' This function is used to Get Virtual Number List. This fucntion will pass the parameter to GetVirtualNumberList function of VirtualNumberDL.
    ''' </summary>
    ''' <returns>DataTable.</returns>
    ''' <remarks>Created on 30 Jan 2013.</remarks>
    Public Function GetVirtualNumberList(ByVal GUID As Integer) As DataTable
        ' Returns the data layer's table as it is. Handling of empty results is left to the data
        ' layer.
        Dim mobjVirtualNumberDL As New VirtualNumberDL
        Return mobjVirtualNumberDL.GetVirtualNumberList(GUID)
    End Function

    ''' <summary>
    ''' This function is used to Get Virtual Number Details. This fucntion will pass the parameter to GetVirtualNumberDetails function of VirtualNumberDL.
    ''' </summary>
    ''' <returns>DataTable.</returns>
    ''' <remarks>Created on 30 Jan 2013.</remarks>
    Public Function GetVirtualNumberDetails(ByVal VirtualNumber As String, ByVal GUID As Integer) As DataTable
        ' Filters by both number and GUID. The number string is forwarded without trimming or
        ' normalising, so callers must pass it in the stored form.
        Dim mobjVirtualNumberDL As New VirtualNumberDL
        Return mobjVirtualNumberDL.GetVirtualNumberDetails(VirtualNumber, GUID)
    End Function

#Region "Virtual Number History"
    ''' <summary>
    ''' This function is used to Save VirtualNumberDetail. This fucntion will pass the parameter to VirtualNumberDetail_Insert function of VirtualNumberDL.
    ''' </summary>
    ''' <remarks>Created on 18 feb 2013.</remarks>
    Public Function VirtualNumberDetail_Insert(ByVal Id As Integer, ByVal VirtualNumber As String, ByVal FromDate As String, ByVal ToDate As String, ByVal isTested As String, ByVal SourceID As Integer, GUID As Integer) As Integer
        ' The history insert takes the same arguments as SaveVirtualNumberDetails but calls a
        ' different data method.
        Dim mobjVirtualNumberDL As New VirtualNumberDL
        Return mobjVirtualNumberDL.VirtualNumberDetail_Insert(Id, VirtualNumber, FromDate, ToDate, isTested, SourceID, GUID)
    End Function

    ''' <summary>
    ''' This function is used to Save VirtualNumberDetail. This fucntion will pass the parameter to VirtualNumberDetail_Update function of VirtualNumberDL.
    ''' </summary>
    ''' <remarks>Created on 18 feb 2013.</remarks>
    Public Function VirtualNumberDetail_Update(ByVal Id As Integer, ByVal VirtualNumber As String, ByVal FromDate As String, ByVal ToDate As String, ByVal isTested As String, ByVal SourceID As Integer, ByVal IsActive As Integer, GUID As Integer) As Integer
        ' Unlike the insert, the update also takes IsActive, here as an Integer rather than a
        ' string.
        Dim mobjVirtualNumberDL As New VirtualNumberDL
        Return mobjVirtualNumberDL.VirtualNumberDetail_Update(Id, VirtualNumber, FromDate, ToDate, isTested, SourceID, IsActive, GUID)
    End Function

#End Region

#Region "Physical Number"
    ''' <summary>
    ''' This function is used to Save PhysicalNumberHeader. This fucntion will pass the parameter to SavePhysicalNumberHeader function of VirtualNumberDL.
    ''' </summary>
    ''' <remarks>Created on 04 Feb 2013.</remarks>
    Public Function SavePhysicalNumberHeader(ByVal Id As Integer, ByVal PhysicalNumber As String, ByVal FromDate As String, ByVal ToDate As String, ByVal isActive As String, ByVal EmpID As Integer, ByVal GUID As Integer) As Integer
        ' Physical numbers are also saved through VirtualNumberDL. EmpID is forwarded with the
        ' header.
        Dim mobjVirtualNumberDL As New VirtualNumberDL
        Return mobjVirtualNumberDL.SavePhysicalNumberHeader(Id, PhysicalNumber, FromDate, ToDate, isActive, EmpID, GUID)
    End Function

    ''' <summary>
    ''' This function is used to Save PhysicalNumberDetails. This fucntion will pass the parameter to SavePhysicalNumberDetails function of VirtualNumberDL.
    ''' </summary>
    ''' <remarks>Created on 04 Feb 2013.
    ''' Check Number'</remarks>
    Public Function SavePhysicalNumberDetails(ByVal Id As Integer, ByVal PhysicalNumber As String, ByVal FromDate As String, ByVal ToDate As String, ByVal status As String, ByVal VirtualNO As String, ByVal GUID As Integer) As Integer
        Dim mobjVirtualNumberDL As New VirtualNumberDL
        ' Status and the virtual number string are passed along with the physical number, both
        ' unchanged.
        Return mobjVirtualNumberDL.SavePhysicalNumberDetails(Id, PhysicalNumber, FromDate, ToDate, status, VirtualNO, GUID)
    End Function

    ''' <summary>
    ''' This function is used to Save PhysicalNumberEmpDetails. This fucntion will pass the parameter to SavePhysicalNumberEmpDetails function of VirtualNumberDL.
    ''' </summary>
    ''' <remarks>Created on 04 Feb 2013.
    ''' Saving data in history table'</remarks>
    Public Function SavePhysicalNumberEmpDetails(ByVal Id As Integer, ByVal PhysicalNumber As String, ByVal FromDate As String, ByVal ToDate As String, ByVal EMPID As Integer, ByVal GUID As Integer) As Integer
        Dim mobjVirtualNumberDL As New VirtualNumberDL
        ' EMPID and the date range go to the employee detail save.
        Return mobjVirtualNumberDL.SavePhysicalNumberEmpDetails(Id, PhysicalNumber, FromDate, ToDate, EMPID, GUID)
    End Function

    ''' <summary>
    ''' This function is used to Get Physical Number List. This fucntion will pass the parameter to GetPhysicalNumberList function of VirtualNumberDL.
    ''' </summary>
    ''' <returns>DataSet.</returns>
    ''' <remarks>Created on 04 Feb 2013.</remarks>
    Public Function GetPhysicalNumberList(ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal GUID As Integer) As DataSet
        Dim mobjVirtualNumberDL As New VirtualNumberDL
        ' Paged list. intPageIndex and intPageSize go straight through, and the result is a
        ' DataSet, unlike the DataTable lookups.
        Return mobjVirtualNumberDL.GetPhysicalNumberList(intPageIndex, intPageSize, GUID)
    End Function

    ''' <summary>
    ''' This function is used to Get PhysicalNumberDetails List. This fucntion will pass the parameter to GetPhysicalNumberDetails function of VirtualNumberDL.
    ''' </summary>
    ''' <returns>DataTable.</returns>
    ''' <remarks>Created on 05 Feb 2013.</remarks>
    Public Function GetPhysicalNumberDetails(ByVal PhysicalNumber As String, ByVal GUID As Integer) As DataTable
        Dim mobjVirtualNumberDL As New VirtualNumberDL
        Return mobjVirtualNumberDL.GetPhysicalNumberDetails(PhysicalNumber, GUID)
    End Function

    ''' <summary>
    ''' This function is used to Get PhysicalNumberEmpHistory List. This fucntion will pass the parameter to GetPhysicalNumberEmpHistory function of VirtualNumberDL.
    ''' </summary>
    ''' <returns>DataTable.</returns>
    ''' <remarks>Created on 06 Feb 2013.</remarks>
    Public Function GetPhysicalNumberEmpHistory(ByVal GUID As Integer) As DataTable
        Dim mobjVirtualNumberDL As New VirtualNumberDL
        ' Reads the employee history for the given GUID only.
        Return mobjVirtualNumberDL.GetPhysicalNumberEmpHistory(GUID)
    End Function
#End Region

End Class
