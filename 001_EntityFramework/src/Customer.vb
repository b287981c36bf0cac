''' <summary>
''' Holds one customer record as a flat set of auto-implemented read/write properties with no
''' validation, so each value is exactly what the caller assigns.
''' </summary>
Public Class Customer

    Public Property Customer_Id As Long 'Int64
    Public Property Customer_Name As String
    Public Property Joint_Customer As String
    Public Property Customer_Address As String
    Public Property Mailing_Address As String
    Public Property CityID As Integer
    Public Property Phone_Office As String
    Public Property Phone_Res As String
    Public Property Current_Unit_Id As Integer
    Public Property Account_No As Integer
    Public Property Age As Integer
    ''' <summary>
    ''' Birth_date and Anni_date are non-nullable Date values, so an unassigned one reads as
    ''' Date.MinValue rather than Nothing.
    ''' </summary>
    Public Property Birth_date As Date
    Public Property Anni_date As Date
    Public Property Customer_type As Integer
    Public Property PAN_NO As String
    Public Property Marital_Status As Integer
    Public Property Gender As String
    Public Property NationalityID As Integer
    Public Property OccupationID As Integer
    Public Property Designation As String
    Public Property Income As String
    Public Property Title As String
    Public Property Mobile As String
    Public Property Enquiry_Id As Long
    Public Property email As String
    Public Property FH_Name As String
    ''' <summary>
    ''' CustType_id and Cust_Type are independent properties, and nothing here keeps the numeric id
    ''' and the text in step.
    ''' </summary>
    Public Property CustType_id As Integer
    Public Property Cust_Type As String
    Public Property Is_DND As Integer
    Public Property Education_ID As Integer
    Public Property FAX_No As String
    Public Property Current_Address As String
    Public Property CommunicationName As String

End Class
