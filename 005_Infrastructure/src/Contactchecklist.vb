''' <summary>
''' The choices a sender ticks to pick the contacts of an alert: which projects, event, broker,
''' enquiry status, locations and categories, the date range, and which kinds of contact.
''' </summary>
Public Class Contactchecklist
    Public Property ProjNo As String
    Public Property EventId As String
    Public Property Broker As String
    Public Property Enquieries As String
    Public Property LocationList As String
    Public Property CategoryList1 As String
    Public Property CategoryList2 As String
    Public Property CategoryList3 As String
    Public Property CategoryList4 As String
    Public Property CategoryList5 As String
    Public Property FromDate As Date
    Public Property ToDate As Date
    Public Property ISDatabase As Integer
    Public Property ISBroker As Integer
    Public Property ISContractor As Integer
    Public Property ISCustomer As Integer
    Public Property ISEmployees As Integer
    Public Property ISEnquires As Integer
    Public Property ISSupplier As Integer
End Class
