''' <summary>
''' Holds private booking, contact, customer and unit location fields; no member in the class
''' exposes or sets them.
''' </summary>
Public Class UnitBrowse
    Private intBookingNo As Integer
    Private intContactNo As Integer
    Private intCustomerType As Integer
    Private strEmailId As String
    Private intProjno As Integer
    Private intBldgno As Integer
    Private intWingno As Integer
    Private intIunitno As Integer
    Private intStatus As Integer
End Class
