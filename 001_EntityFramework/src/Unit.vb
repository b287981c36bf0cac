' Holds one unit's record as auto-implemented properties: location ids, numbered area and rate
' slots, category, status and sale details. Nothing here computes from them, so pairing Area
' values with Rate values is left to callers.
Imports System
Public Class Unit

    Public Property UnitID() As Integer
    Public Property UnitNoOrName() As String
    Public Property ProjectNumber() As Integer
    Public Property UnitTypeNo() As Integer
    Public Property BuildingID() As Integer
    Public Property Floor() As Integer
    Public Property Area1() As Double
    Public Property Area2() As Double
    Public Property Area3() As Double
    Public Property Rate1() As Double
    Public Property Rate2() As Double
    Public Property Rate3() As Double
    Public Property Amenities() As String
    Public Property Tag() As Integer
    Public Property RoomsID() As Integer
    Public Property CarpetArea() As Double
    Public Property WingNo() As Integer
    Public Property Area4() As Double
    Public Property Area5() As Double
    Public Property Area6() As Double
    Public Property DisplaysEqNo() As Integer
    Public Property Area7() As Double
    Public Property Rate4() As Double
    Public Property UnitCategoryID() As Integer
    Public Property UnitCategoryName() As String
    Public Property UnitStatus() As Integer
    Public Property SanctionStatus() As Integer
    ''' <summary>
    ''' Only UnitSaleStatus is typed by an enum; UnitStatus and SanctionStatus are plain Integers
    ''' with nothing restricting their values.
    ''' </summary>
    Public Property UnitSaleStatus() As enumUnitSaleStatus
    Public Property CustomerName() As String
    ''' <summary>
    ''' Each instance starts with its own empty list, so Parkings is not Nothing after construction
    ''' and callers can add to it directly.
    ''' </summary>
    Public Property Parkings() As New List(Of ParkingUnitDef)
    Public Property SaleId() As Integer
    Public Property CustomerId() As Integer
    Public Property CustTypeId() As Integer
End Class
