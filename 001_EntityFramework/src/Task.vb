' Holds one task's record as auto-implemented properties: ids, hierarchy fields, dates, day
' counts, costs and work volumes. Nothing here reads or validates them, so keeping DaysWorked
' within DaysReqd or finish_date after Start_Date is left to callers.
Imports System
Public Class Task
#Region "Enums"
    ''' <summary>
    ''' Task_Type is typed Integer, not TaskTypes, so these members are stored as their underlying
    ''' Integer values and stored values are not checked against them.
    ''' </summary>
    Enum TaskTypes
        NonLeafNode = 31
        LeafNode = 4
    End Enum
#End Region


    Public Property actual_cost() As Double
    Public Property ActualDaysWorked() As Double
    Public Property actualearliest() As Long
    ''' <summary>
    ''' Unset Date properties hold Date.MinValue rather than Nothing, so code testing whether a date
    ''' was given must compare against that.
    ''' </summary>
    Public Property actualstart_date() As Date
    Public Property Built_Up() As Double
    Public Property category_code() As Long
    Public Property Childpresent() As Long
    Public Property Completion_date() As Date
    Public Property DaysReqd() As Double
    Public Property DayStarted() As Long
    Public Property DaysWorked() As Double
    Public Property EarliestStartday() As Long
    Public Property effdaysworked() As Double
    Public Property estimated_cost() As Double
    Public Property finish_date() As Date
    Public Property inspection_incharge() As String
    Public Property is_Completed() As Integer
    Public Property is_started() As String
    Public Property Level() As Long
    Public Property LibTaskNo() As Long
    Public Property minimum_qty() As Double
    Public Property Parent() As Long
    Public Property Projno() As Long
    Public Property Start_Date() As Date
    Public Property StartDay() As Long
    Public Property Status() As Integer
    Public Property Task_Type() As Integer
    Public Property tasknm() As String
    Public Property TaskNo() As Long
    Public Property time_for_unit_vol() As Double
    Public Property Tree_Id() As String
    Public Property unit_code() As Long
    Public Property unit_codelab() As Long
    Public Property unit_name() As String
    Public Property unit_namelab() As String
    Public Property VolCode() As String
    Public Property volcomplete() As Double
    Public Property VolOfWork() As Double
    Public Property VolOfWorkLab() As Double
    Public Property workseqno() As Long

End Class
