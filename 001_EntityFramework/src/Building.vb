''' <summary>
''' Plain data holder for one building: integer ids and type, decimal areas, a double rate, and
''' lists of its Wing and Unit objects.
''' </summary>
Public Class Building
    Public Property BldgId As Integer
    Public Property Bldg As String
    Public Property Projno As Integer
    Public Property BuildingType As Integer
    Public Property LandArea As Decimal
    Public Property BuiltUpArea As Decimal
    Public Property GovtRate As Double
    Public Property Wings As List(Of EntityFramework.Wing)
    Public Property Units As List(Of EntityFramework.Unit)
End Class
