' Plain employee record; the Nullable fields can hold no value at all, and Partial lets more
' members of Employee live in other files.
Imports System

Partial Public Class Employee

    Public Property Employee_id As Int32
    Public Property Employee_Name As String
    Public Property Employee_Ph As String
    Public Property Employee_Address As String
    Public Property Designation As String
    Public Property Status As Nullable(Of Byte)
    Public Property Employee_Status As String
    Public Property Employee_Mobile As String
    Public Property CTC As Nullable(Of Decimal)
    Public Property Login_Id As String
    Public Property Tree_Id As String
    Public Property Parent_Id As Nullable(Of Int32)
    Public Property Created_By As String
    Public Property Created_Date As Nullable(Of Date)
    Public Property Remark As String
    Public Property Group_Id As Nullable(Of Int32)
    ''' <summary>
    ''' GUID holds a nullable 32-bit integer, not a System.Guid value.
    ''' </summary>
    Public Property GUID As Nullable(Of Int32)

End Class
