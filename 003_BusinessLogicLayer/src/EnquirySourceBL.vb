Imports DataAccessLayer

''' <summary>
''' Plain data holder for one enquiry source. Each of the six properties reads and writes its own
''' private field with no checks, so any value is accepted.
''' </summary>
Public Class EnquirySource

#Region " Properties "

    Dim _SOEnquiryID As Integer
    Dim _SourceEnquiry As String
    Dim _Remark As String
    Dim _CreatedBy As String
    Dim _CreatedDate As Date
    Dim _Status As Int32
    Public Property SOEnquiryID() As Integer
        Get
            Return _SOEnquiryID
        End Get
        Set(ByVal value As Integer)
            _SOEnquiryID = value
        End Set
    End Property


    Public Property SourceEnquiry() As String
        Get
            Return _SourceEnquiry
        End Get
        Set(ByVal value As String)
            _SourceEnquiry = value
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

    Public Property [CreatedBy]() As String
        Get
            Return _CreatedBy
        End Get
        Set(ByVal value As String)
            _CreatedBy = value
        End Set
    End Property

    Public Property [CreatedDate]() As Date
        Get
            Return _CreatedDate
        End Get
        Set(ByVal value As Date)
            _CreatedDate = value
        End Set
    End Property

    Public Property [Status]() As Int32
        Get
            Return _Status
        End Get
        Set(ByVal value As Int32)
            _Status = value
        End Set
    End Property

#End Region


#Region "Code-Behind Properties "

    ''' <summary>
    ''' Id and Name are auto-implemented and separate from SOEnquiryID and SourceEnquiry. Neither
    ''' mapping method in EnquirySourceBL fills them, so they stay at 0 and Nothing unless set
    ''' elsewhere.
    ''' </summary>
    Property Id As Int32

    Property Name As String

#End Region

End Class

''' <summary>
''' Turns rows from EnquirySourceDL into EnquirySource objects. The two CreateEnquirySource
''' overloads are told apart by their parameters: a DataRow versus an ID and GUID.
''' </summary>
Public Class EnquirySourceBL

#Region "Class Methods "

#Region "Get Enquiry Source List "

    ''' <summary>
    ''' Always returns a list, with one object per row in table order. The list is empty when the
    ''' data layer gives Nothing.
    ''' </summary>
    Public Function GetEnquirySourceList(ByVal intGUID As Integer) As List(Of EnquirySource)

        Dim objEnquirySourceDL As EnquirySourceDL = New EnquirySourceDL()
        Dim objDataTable As DataTable
        Dim objEnquirySourceList As List(Of EnquirySource)

        objDataTable = objEnquirySourceDL.GetAllEnquirySources(intGUID)
        objEnquirySourceList = New List(Of EnquirySource)
        If Not objDataTable Is Nothing Then

            For Each objEachRow As DataRow In objDataTable.Rows
                objEnquirySourceList.Add(CreateEnquirySource(objEachRow))
            Next

        End If

        Return objEnquirySourceList

    End Function

#End Region

    ''' <summary>
    ''' Copies columns straight into the properties without DBNull checks. A null Remark,
    ''' SourceEnquiry or Created_By therefore makes the String conversion throw
    ''' InvalidCastException.
    ''' </summary>
    Private Function CreateEnquirySource(ByVal objEachRow As DataRow) As EnquirySource
        Dim objEnquirySource As EnquirySource = New EnquirySource()

        With objEnquirySource
            .SOEnquiryID = objEachRow("SOEnquiry_Id")
            .SourceEnquiry = objEachRow("SourceEnquiry")
            .Remark = objEachRow("Remark")
            .CreatedBy = objEachRow("Created_By")
            .CreatedDate = objEachRow("Created_Date")
            .Status = objEachRow("Status")
            .Remark = objEachRow("Remark")

        End With

        Return objEnquirySource

    End Function

#End Region

#Region "Constructors "

    ''' <summary>
    ''' The class holds no state, so construction does nothing.
    ''' </summary>
    Public Sub New()

    End Sub

#End Region

#Region " Private Methods  "

#Region "Create EnquirySource "

    ''' <summary>
    ''' Fetches by ID and GUID and keeps only the first row whose SOEnquiry_Id equals the requested
    ''' ID. With no table or no match, it returns a new empty EnquirySource rather than Nothing.
    ''' </summary>
    Private Function CreateEnquirySource(ByVal intEnquirySourceID As Integer, ByVal intGUID As Integer)

        Dim objDataTable As DataTable
        Dim objEnquirySourceDL As EnquirySourceDL
        Dim objEnquirySource As EnquirySource
        objEnquirySourceDL = New EnquirySourceDL()
        objEnquirySource = New EnquirySource()

        objDataTable = objEnquirySourceDL.GetEnquirySource(intEnquirySourceID, intGUID)

        If Not objDataTable Is Nothing Then

            For Each oEachRow As DataRow In objDataTable.Rows

                ' Asking for 4 when the table holds rows 3 and 4 copies row 4 and then leaves the
                ' loop.
                If intEnquirySourceID = oEachRow("SOEnquiry_Id") Then
                    objEnquirySource.SOEnquiryID = oEachRow("SOEnquiry_Id")
                    objEnquirySource.SourceEnquiry = oEachRow("SourceEnquiry")
                    objEnquirySource.Remark = oEachRow("Remark")
                    objEnquirySource.CreatedBy = oEachRow("Created_By")
                    objEnquirySource.CreatedDate = oEachRow("Created_Date")
                    objEnquirySource.Status = oEachRow("Status")
                    objEnquirySource.Remark = oEachRow("Remark")
                    Exit For
                End If

            Next

        End If

        Return objEnquirySource

    End Function

#End Region

#End Region

End Class
