''' <summary>
''' Holds one enquiry stage record as EnquiryStageBL fills it from a data row: the stage text, a
''' remark, the creator, the creation date, a status and an id. Each property only reads and writes
''' its backing field with no checks, so any value, including Nothing, is stored as given.
''' </summary>
Public Class EnquiryStage
    Public _EnquiryStage As String
    Private _Remark As String
    Private _CreatedBy As String
    Private _CreatedDate As Date
    Private _Status As Integer
    ''' <summary>
    ''' Public like _EnquiryStage, so code can set it directly without going through EnquiryStageID;
    ''' both paths share this one field.
    ''' </summary>
    Public _EnquiryStageID As Integer
    Public Property EnquiryStage() As String
        Get
            Return _EnquiryStage
        End Get
        Set(ByVal value As String)
            _EnquiryStage = value
        End Set
    End Property

    Public Property Remark() As String
        Get
            Return _Remark
        End Get
        Set(ByVal value As String)
            _Remark = value
        End Set
    End Property

    Public Property CreatedBy() As String
        Get
            Return _CreatedBy
        End Get
        Set(ByVal value As String)
            _CreatedBy = value
        End Set
    End Property

    Public Property CreatedDate() As Date
        Get
            Return _CreatedDate
        End Get
        Set(ByVal value As Date)
            _CreatedDate = value
        End Set
    End Property

    Public Property Status() As Integer
        Get
            Return _Status
        End Get
        Set(ByVal value As Integer)
            _Status = value
        End Set
    End Property

    Public Property EnquiryStageID() As Integer
        Get
            Return _EnquiryStageID
        End Get
        Set(ByVal value As Integer)
            _EnquiryStageID = value
        End Set
    End Property
End Class
