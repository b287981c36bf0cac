' Groups the fields of one follow-up entry as auto-implemented properties, so the compiler
' supplies each backing field and nothing is validated or linked.
Imports Microsoft.VisualBasic

Public Class Followup
    Public Property Eid As Integer
    Public Property Fdate As Date
    Public Property NextFdate As Date
    Public Property Remark1 As String
    Public Property Remark2 As String
    Public Property Remark3 As String
    Public Property Followup_id As Integer
    Public Property ProspectGrade_Id As Integer
    Public Property EnquiryStage_Id As Integer
    Public Property StageChangeRemark As String
    Public Property StageChangeDate As Date
    Public Property Employee_Id As Integer
    Public Property NextEmployee_Id As Integer
    Public Property NewID As Integer
    Public Property Status As Integer
    ''' <summary>
    ''' Char properties start as Chr(0), not a space or a letter, so an unset site-visit flag must
    ''' be tested against that value.
    ''' </summary>
    Public Property Site_Visit1 As Char
    Public Property Site_Visit2 As Char
    Public Property Site_Visit3 As Char
    Public Property Final_Result As Integer
    Public Property Final_Remark As String
    Public Property GTC As String
    Public Property Custtype As Integer
    Public Property KindOfCust As String
    Public Property Booked As Char
    Public Property Booking_Date As Date

End Class
