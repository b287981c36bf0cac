' Holds one quotation record as plain auto-implemented properties with no logic of its own, so any
' totals, discounts or checks are worked out by code that fills or reads it. The priced values
' come in four parallel slots grouped by the suffix 1 to 4, where each Area, Rate, Discount and
' Applicable member shares its index.
Imports System

Public Class Quotation
    Public Property QuotationID As Int32
    Public Property EnquiryID As Int32
    Public Property UnitID As Int32
    Public Property Quotation_Date As DateTime
    Public Property Price_List_ID As Int32
    Public Property PST_ID As Int32
    Public Property OCT_ID As Int32
    Public Property Area1 As Decimal
    Public Property Area2 As Decimal
    Public Property Area3 As Decimal
    Public Property Area4 As Decimal
    ''' <summary>
    ''' The Applicable flags are Int32 rather than Boolean, so callers must agree on which integers
    ''' count as applicable; nothing here limits them.
    ''' </summary>
    Public Property Area1_Applicable As Int32
    Public Property Area2_Applicable As Int32
    Public Property Area3_Applicable As Int32
    Public Property Area4_Applicable As Int32
    Public Property Rate1 As Decimal
    Public Property Rate2 As Decimal
    Public Property Rate3 As Decimal
    Public Property Rate4 As Decimal
    Public Property Discount1 As Decimal
    Public Property Discount2 As Decimal
    Public Property Discount3 As Decimal
    Public Property Discount4 As Decimal
    Public Property Agg_Value As Decimal
    Public Property Government_Rate As Decimal
    Public Property Government_Value As Decimal
    Public Property Remark As String
    Public Property Status As String
    Public Property UserName As String
    Public Property HostName As String
    Public Property InstallmentID As Int32
    Public Property IsSchedule As Int32
    Public Property PaymentType As Int32
    Public Property PaymentDate As DateTime
    Public Property TaskNo As Int32
    ''' <summary>
    ''' Remarks is stored apart from Remark above, and setting one leaves the other unchanged.
    ''' </summary>
    Public Property Remarks As String
    Public Property Amount As Decimal
End Class
