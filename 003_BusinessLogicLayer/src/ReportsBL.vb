' Serves report screens by forwarding master, group, filter and building lookups and temp-data
' preparation to ReportsDL. Most methods use the one ReportsDL held in a field. Report_Master_Get
' and ReportGroup_Get each make a local ReportsDL that hides the field. Only
' GetNoteForCallCenterPerformanceRpt does work of its own, turning grade rows into a capped note
' string.
Imports DataAccessLayer
Imports EntityFramework
Imports System.Data
Imports System.Data.SqlClient

Public Class ReportsBL
    Private DEFAULT_INT As Integer = 0
    Private DEFAULT_CHAR As Char = ""
    Private DEFAULT_STRING As String = Nothing
    Private DEFAULT_DATE As Date = Nothing
    ''' <summary>
    ''' Upper bound on the note built by GetNoteForCallCenterPerformanceRpt; Left trims anything
    ''' longer to this many characters.
    ''' </summary>
    Private NOTE_LENGTH As Integer = 254
    ''' <summary>
    ''' Created once per ReportsBL and reused by every method that does not declare its own
    ''' ReportsDL.
    ''' </summary>
    Private objReportsDL As New ReportsDL()
    Private intProjectID As Integer
    Private intPublicationID As Integer
    Private intBuildingID As Integer
    Private dtFromDate As Date
    Private dtToDate As Date
    Private strUserName As String
    Private intSOEnquiryID As Integer

    Public Function Report_Master_Get(ByVal Group_Id As Integer) As System.Data.DataTable
        Dim objReportsDL As New ReportsDL
        Report_Master_Get = objReportsDL.Report_Master_Get(Group_Id)
    End Function

    Public Function ReportGroup_Get(ByVal Module_Id As Integer, ByVal OrganizationById As String) As System.Data.DataTable
        'OrganizationById =1 (Region tab), =2 (Area Tab), 3= Location Tab)
        Dim objReportsDL As New ReportsDL
        ReportGroup_Get = objReportsDL.ReportGroup_Get(Module_Id, OrganizationById)
    End Function

    ''' <summary>
    ''' Its parameters share names with private fields, so inside the body they refer to the
    ''' arguments and the fields stay untouched.
    ''' </summary>
    Public Sub PrepareDataForMediaSchedule(ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal intProjectID As Integer, ByVal strCompName As String, ByVal strUserName As String)
        objReportsDL.PrepareDataForMediaSchedule(dtFromDate, dtToDate, intProjectID, strCompName, strUserName)
    End Sub

    ''' <summary>
    ''' Builds a grade legend from the data layer's grade rows; with Nothing or no rows it returns
    ''' an empty string.
    ''' </summary>
    Function GetNoteForCallCenterPerformanceRpt(ByVal intGUID As Integer) As String
        Dim objRow As DataRow
        Dim Dt_Temp As DataTable
        Dim StrNote As String = ""

        Dt_Temp = objReportsDL.GetProspectGradeAndDescription(intGUID)
        If Dt_Temp Is Nothing = False Then

            If Dt_Temp.Rows.Count > 0 Then
                For Each objRow In Dt_Temp.Rows
                    ' Single quotes are stripped from each trimmed value. For rows (A, Hot) and
                    ' (B, Warm) the note becomes " A = Hot,  B = Warm, " with a leading space and
                    ' a trailing comma kept.
                    StrNote = StrNote & " " & Replace(Trim(objRow("CustomerGrade")), "'", "") & " = " & Replace(Trim(objRow("GradeDesc")), "'", "") & ", "
                Next
            End If
        End If

        ' Semicolons are removed before the cut, so the length limit applies to the cleaned text;
        ' a shorter string is returned whole.
        StrNote = Left(Replace(StrNote, ";", ""), NOTE_LENGTH)

        Return StrNote
    End Function

    Public Sub FillFollowupTemp(ByVal strUserName As String, ByVal strCompName As String, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal GUID As Integer)
        objReportsDL.FillFollowupTemp(strUserName, strCompName, dtFromDate, dtToDate, GUID)
    End Sub

    Function GetReportsFilterData(ByVal intGUID As Integer) As DataSet
        GetReportsFilterData = objReportsDL.GetReportsFilterData(intGUID)
    End Function

    Public Function GetBuildingsForProject(ByVal intProjectNo As Integer, ByVal intGUID As Integer) As DataTable
        GetBuildingsForProject = objReportsDL.GetBuildingsForProject(intProjectNo, intGUID)
    End Function

End Class
