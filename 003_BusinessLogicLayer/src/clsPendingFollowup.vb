' Shared methods call CustomerFollowupDL or EnquiryDL and return data sets, a login record or a
' flag, while the properties describe one pending follow-up row. For the flagged listing,
' GetPendingFollowupDetails first adds empty preference columns. It then has SetSequence fix the
' column order and drop the id columns, and finally renames the columns to display captions. This
' order is required, because the later steps look columns up by the names the query returned. The
' private constructor leaves the shared methods as the only way in from other classes.
Imports DataAccessLayer

Public Class clsPendingFollowup

#Region "Declaration"
    ''' <summary>
    ''' CreatePendingFollowup fills every one of these properties from the matching columns of a
    ''' result row.
    ''' </summary>
    Public Property FollowUpID As Integer
    Public Property EnquiryName As String
    Public Property EnquiryDate As Date
    Public Property LastFollowupDate As Date
    Public Property EnquirySource As String
    Public Property EnquiryStage As String
    Public Property EmployeeID As Integer
    Public Property Employee As String
    Public Property BrokerName As String
    Public Property Remark1 As String
    Public Property Remark2 As String
    Public Property Remark3 As String

    ''' <summary>
    ''' Every argument is forwarded to the data layer as given. Optional ones default to project 0,
    ''' empty id lists, type "Pending", page index 0 and ten rows per page.
    ''' </summary>
    Public Shared Function GetPendingFollowupDetails(ByVal fromDate As Date, ByVal toDate As Date, ByVal intFlag As Integer, ByVal intGUID As Integer, Optional ByVal PreferedProjectID As Integer = 0, Optional ByVal EnquiryStageIDs As String = "", Optional ByVal EnquirySourceIDs As String = "", Optional ByVal AssignedEmployeeIDs As String = "", Optional ByVal strFollowupType As String = "Pending", Optional ByVal intPageIndex As Integer = 0, Optional ByVal intPageSize As Integer = 10, Optional ByVal SourceofInfo As String = "") As DataSet

        Dim objCF As New CustomerFollowupDL
        Dim ds As New DataSet
        ds = objCF.GetPendingFollowupDetails(fromDate, toDate, intFlag, intGUID, PreferedProjectID, EnquiryStageIDs, EnquirySourceIDs, AssignedEmployeeIDs, strFollowupType, intPageIndex, intPageSize, SourceofInfo)
        ' Only flag 1 reshapes the first table, and any other value returns the data layer's set
        ' untouched.
        If intFlag = 1 Then
            ' These nine columns are added empty, so each row holds DBNull in them. SetSequence
            ' needs them to exist and removes GradeId again. If the query already returned any of
            ' these names, Add throws.
            ds.Tables(0).Columns.Add(New DataColumn("GradeId", System.Type.[GetType]("System.Int32")))
            ds.Tables(0).Columns.Add(New DataColumn("UnitType", System.Type.[GetType]("System.Int32")))
            ds.Tables(0).Columns.Add(New DataColumn("Rooms", System.Type.[GetType]("System.String")))
            ds.Tables(0).Columns.Add(New DataColumn("Area", System.Type.[GetType]("System.String")))
            ds.Tables(0).Columns.Add(New DataColumn("Parking", System.Type.[GetType]("System.String")))
            ds.Tables(0).Columns.Add(New DataColumn("Location1", System.Type.[GetType]("System.String")))
            ds.Tables(0).Columns.Add(New DataColumn("Location2", System.Type.[GetType]("System.String")))
            ds.Tables(0).Columns.Add(New DataColumn("Location3", System.Type.[GetType]("System.String")))
            ds.Tables(0).Columns.Add(New DataColumn("Floor_Preferred", System.Type.[GetType]("System.String")))

            ' Commits pending row state before the columns are moved and renamed.
            ds.AcceptChanges()
            ' This must come before the renames, because SetSequence finds columns by their query
            ' names such as Enquiry_SrNo.
            SetSequence(ds.Tables(0))
            ' Renaming keeps the order SetSequence set. If a name is missing, Columns(name)
            ' returns Nothing and the rename throws a NullReferenceException.
            ds.Tables(0).Columns("Enquiry_SrNo").ColumnName = "Enquiry Id"
            ds.Tables(0).Columns("Name").ColumnName = "Enquiry Name"
            ds.Tables(0).Columns("Edate").ColumnName = "Enquiry Date"
            ds.Tables(0).Columns("FollowUp_Date").ColumnName = "FollowUp Date"
            ds.Tables(0).Columns("Mobile").ColumnName = "Mobile 1"
            ds.Tables(0).Columns("Mobile2").ColumnName = "Mobile 2"
            ds.Tables(0).Columns("Phone_Resi").ColumnName = "Ph. Resi. 1"
            ds.Tables(0).Columns("Phone_Resi2").ColumnName = "Ph. Resi. 2"
            ds.Tables(0).Columns("Phone_Office").ColumnName = "Ph. Off. 1"
            ds.Tables(0).Columns("Phone_Offi2").ColumnName = "Ph. Off. 2"
            ds.Tables(0).Columns("Projnm1").ColumnName = "Preferred Project 1"
            ds.Tables(0).Columns("Projnm2").ColumnName = "Preferred Project 2"
            ds.Tables(0).Columns("CustomerGrade").ColumnName = "Grade"
            ds.Tables(0).Columns("Broker_Name").ColumnName = "Broker Name"
            ds.Tables(0).Columns("Broker_PH").ColumnName = "Broker Phone No."
            ds.Tables(0).Columns("Remark1").ColumnName = "Remark 1"
            ds.Tables(0).Columns("Remark2").ColumnName = "Remark 2"
            ds.Tables(0).Columns("Remark3").ColumnName = "Remark 3"
            ds.Tables(0).Columns("GTC").ColumnName = "Good Time To Call"
            ds.Tables(0).Columns("Employee_Name").ColumnName = "Handled By"
            ds.Tables(0).Columns("EnquiryStage").ColumnName = "Enquiry Stage"
            ds.Tables(0).Columns("Next_FollowUp1").ColumnName = "Next Followup Date"
            ds.Tables(0).Columns("SourceEnquiry").ColumnName = "Enquiry Source"
            ds.Tables(0).Columns("Employee_id").ColumnName = "Employee Id"
            ds.Tables(0).Columns("FollowUp_Id").ColumnName = "FollowUp Id"
            ds.Tables(0).Columns("Prospect_Location").ColumnName = "Prospect Location"
            ds.Tables(0).Columns("city").ColumnName = "City"
            ds.Tables(0).Columns("Occupation").ColumnName = "Occupation"
            ds.Tables(0).Columns("SourceFunding").ColumnName = "SourceFunding"

            ds.AcceptChanges()
            Return ds
        Else
            Return ds
        End If


    End Function

    ''' <summary>
    ''' Each call builds a fresh data-layer object and returns its set unchanged.
    ''' </summary>
    Public Shared Function GetMissedCalls() As DataSet
        Dim objCF As New CustomerFollowupDL
        Return objCF.GetMissedCalls()


    End Function

    ''' <summary>
    ''' Moves 38 named columns to positions 0 through 37 and then drops eight id columns. Each
    ''' SetOrdinal only shifts columns at or after its target, so running the calls from 0 upward
    ''' leaves earlier positions fixed. For example, once Enquiry_SrNo sits at 0, moving Name to 1
    ''' cannot disturb it. Columns not named here keep their relative order after position 37. With
    ''' no declared return type the same table comes back as Object, and the caller ignores it.
    ''' </summary>
    Private Shared Function SetSequence(ByVal dt As DataTable)

        dt.Columns("Enquiry_SrNo").SetOrdinal(0)
        dt.Columns("Name").SetOrdinal(1)
        dt.Columns("Edate").SetOrdinal(2)
        dt.Columns("FollowUp_Date").SetOrdinal(3)
        dt.Columns("CustomerGrade").SetOrdinal(4)
        dt.Columns("Mobile").SetOrdinal(5)
        dt.Columns("Mobile2").SetOrdinal(6)
        dt.Columns("Phone_Resi").SetOrdinal(7)
        dt.Columns("Phone_Resi2").SetOrdinal(8)
        dt.Columns("Phone_Office").SetOrdinal(9)
        dt.Columns("Phone_Offi2").SetOrdinal(10)
        dt.Columns("Projnm1").SetOrdinal(11)
        dt.Columns("Projnm2").SetOrdinal(12)
        dt.Columns("Broker_Name").SetOrdinal(13)
        dt.Columns("Broker_PH").SetOrdinal(14)
        dt.Columns("Remark1").SetOrdinal(15)
        dt.Columns("Remark2").SetOrdinal(16)
        dt.Columns("Remark3").SetOrdinal(17)
        dt.Columns("GTC").SetOrdinal(18)
        dt.Columns("Employee_Name").SetOrdinal(19)
        dt.Columns("EnquiryStage").SetOrdinal(20)
        dt.Columns("Next_FollowUp1").SetOrdinal(21)
        dt.Columns("SourceEnquiry").SetOrdinal(22)
        dt.Columns("Employee_id").SetOrdinal(23)
        dt.Columns("FollowUp_Id").SetOrdinal(24)
        dt.Columns("Prospect_Location").SetOrdinal(25)
        dt.Columns("city").SetOrdinal(26)
        dt.Columns("Occupation").SetOrdinal(27)
        dt.Columns("UnitType").SetOrdinal(28)
        dt.Columns("Rooms").SetOrdinal(29)
        dt.Columns("Area").SetOrdinal(30)
        dt.Columns("Parking").SetOrdinal(31)
        dt.Columns("Location1").SetOrdinal(32)
        dt.Columns("Location2").SetOrdinal(33)
        dt.Columns("Location3").SetOrdinal(34)
        dt.Columns("Floor_Preferred").SetOrdinal(35)
        ' Budget is not among the columns the caller adds, so it must come from the query itself.
        dt.Columns("Budget").SetOrdinal(36)
        dt.Columns("SourceFunding").SetOrdinal(37)

        ' Removing an absent column throws an ArgumentException, so the query must return all of
        ' these and GradeId must already have been added by the caller.
        dt.Columns.Remove("SOEnquiry_Id2")
        dt.Columns.Remove("FollowUpEmployee_Id")
        dt.Columns.Remove("EnquiryStage_Id")
        dt.Columns.Remove("SOEnquiry_Id")
        dt.Columns.Remove("Reffered_project1")
        dt.Columns.Remove("Reffered_project2")
        dt.Columns.Remove("GradeId")
        dt.Columns.Remove("Enquiry_Id")
        dt.AcceptChanges()
        Return dt
    End Function

    ''' <summary>
    ''' The old and new employee ids and the follow-up id go to the data layer, and its integer
    ''' result is returned as is.
    ''' </summary>
    Public Shared Function AddFollowupSwitching(ByVal OldEmployeeId As Integer, ByVal NewEmployeeId As Integer, ByVal FollowupId As Integer) As Integer
        Dim obj As New CustomerFollowupDL
        Return obj.AddFollowupSwitching(OldEmployeeId, NewEmployeeId, FollowupId)
    End Function

    ''' <summary>
    ''' intGUID is typed String here and forwarded that way. Only the first row is read, and Nothing
    ''' comes back when the table is Nothing or empty, so callers must check the result. CStr or
    ''' CInt throws if Login_Id, LoginName or Cat_Id holds DBNull.
    ''' </summary>
    Public Shared Function GetLoginDetails(ByVal strUserName As String, ByVal intGUID As String) As clsLogin
        Dim objCF As New CustomerFollowupDL
        Dim dt As DataTable
        dt = objCF.GetLoginDetails(strUserName, intGUID)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                Dim login As New clsLogin()
                login.LoginID = CStr(dt.Rows(0)("Login_Id"))
                login.LoginName = CStr(dt.Rows(0)("LoginName"))
                login.CategoryID = CInt(dt.Rows(0)("Cat_Id"))

                Return login

            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Builds one clsPendingFollowup from a result row, turning DBNull text into an empty string so
    ''' the string properties are never null.
    ''' </summary>
    Private Shared Function CreatePendingFollowup(ByVal row As DataRow) As clsPendingFollowup
        Dim PendingFollowup As New clsPendingFollowup

        PendingFollowup.EnquiryName = CStr(IIf(IsDBNull(row("Name")), "", row("Name")))
        ' A DBNull date becomes Nothing, which CDate turns into Date's default value, so a missing
        ' date shows as that value instead of failing.
        PendingFollowup.EnquiryDate = CDate(IIf(IsDBNull(row("EDate")), Nothing, row("EDate")))
        PendingFollowup.LastFollowupDate = CDate(IIf(IsDBNull(row("FollowUp_Date")), Nothing, row("FollowUp_Date")))
        PendingFollowup.EnquirySource = CStr(IIf(IsDBNull(row("SourceEnquiry")), "", row("SourceEnquiry")))
        PendingFollowup.EnquiryStage = CStr(IIf(IsDBNull(row("EnquiryStage")), "", row("EnquiryStage")))
        PendingFollowup.Employee = CStr(IIf(IsDBNull(row("Employee_Name")), "", row("Employee_Name")))
        PendingFollowup.Remark1 = CStr(IIf(IsDBNull(row("Remark1")), "", row("Remark1")))
        PendingFollowup.Remark2 = CStr(IIf(IsDBNull(row("Remark2")), "", row("Remark2")))
        PendingFollowup.Remark3 = CStr(IIf(IsDBNull(row("Remark3")), "", row("Remark3")))
        PendingFollowup.BrokerName = CStr(IIf(IsDBNull(row("Broker_Name")), "", row("Broker_Name")))
        PendingFollowup.FollowUpID = CInt(IIf(IsDBNull(row("FollowUp_Id")), "", row("FollowUp_Id")))
        PendingFollowup.EmployeeID = CInt(IIf(IsDBNull(row("Employee_Id")), "", row("Employee_Id")))
        Return PendingFollowup

    End Function

    ''' <summary>
    ''' The False assignment only stands until the next line. The result is whatever
    ''' GetEnquirySearchByTreeID returns for this GUID, and any exception from that call propagates.
    ''' </summary>
    Public Shared Function IsEmployeeTreeLoginWise(ByVal intGUID As Integer) As Boolean
        Dim objDL As New EnquiryDL
        IsEmployeeTreeLoginWise = False
        IsEmployeeTreeLoginWise = objDL.GetEnquirySearchByTreeID(intGUID)
    End Function

    ''' <summary>
    ''' Other classes cannot create instances, but CreatePendingFollowup can still build them from
    ''' inside the class.
    ''' </summary>
    Private Sub New()
    End Sub


#End Region


End Class
