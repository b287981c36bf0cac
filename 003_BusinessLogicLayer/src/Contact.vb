''' <summary>
''' Holds one contact's details as settable properties, with dates such as Birth_Date and
''' Anniversary_Date kept as strings rather than parsed values. The constructor sets ContactId and
''' the five category numbers to 0 and nearly every string property to an empty string, so they are
''' not Nothing after construction. AlertType is not set there and stays Nothing. Created_Date keeps
''' DateTime's default value until a caller assigns it.
''' </summary>
Public Class Contact
    Public Property ContactId As Integer
    Public Property Title As String
    Public Property Name As String
    Public Property MobileNo As String
    Public Property EmailId As String
    Public Property Birth_Date As String
    Public Property Spouse_Name As String
    Public Property Anniversary_Date As String
    Public Property Address As String
    Public Property Location As String
    Public Property City As String
    Public Property Country As String
    Public Property Budget As String
    Public Property Income As String
    Public Property Qualification As String
    Public Property Occupation As String
    Public Property Organization As String
    Public Property Community As String
    Public Property Category1 As Integer
    Public Property Category2 As Integer
    Public Property Category3 As Integer
    Public Property Category4 As Integer
    Public Property Category5 As Integer
    Public Property Remark As String
    Public Property Created_Date As DateTime
    Public Property AlertType As String

    Public Sub New()
        Me.ContactId = 0
        Me.Title = ""
        Me.Name = ""
        Me.MobileNo = ""
        Me.EmailId = ""
        Me.Birth_Date = ""
        Me.Spouse_Name = ""
        Me.Anniversary_Date = ""
        Me.Address = ""
        Me.Location = ""
        Me.City = ""
        Me.Country = ""
        Me.Budget = ""
        Me.Income = ""
        Me.Qualification = ""
        Me.Occupation = ""
        Me.Organization = ""
        Me.Community = ""
        Me.Category1 = 0
        Me.Category2 = 0
        Me.Category3 = 0
        Me.Category4 = 0
        Me.Category5 = 0
        Me.Remark = ""
    End Sub
End Class
