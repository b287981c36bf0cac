''' <summary>
''' Pairs a customer type id with its text through properties that read and write private backing
''' fields without any checks.
''' </summary>
Public Class CustomerType
    ''' <summary>
    ''' Until assigned, the id reads as 0 and the text as Nothing.
    ''' </summary>
    Private mintCustTypeId As Integer
    Private mstrCusType As String

    Public Property CustTypeId() As Integer
        Get
            Return mintCustTypeId
        End Get
        Set(ByVal value As Integer)
            mintCustTypeId = value
        End Set
    End Property

    Public Property CusType() As String
        Get
            Return mstrCusType
        End Get
        Set(ByVal value As String)
            mstrCusType = value
        End Set
    End Property

End Class
