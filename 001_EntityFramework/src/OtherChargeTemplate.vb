' Holds one other-charge template record: ids for the template, project, building and detail row,
' plus a date, description, amount, payment type, task number, expected delay and formula. Every
' property reads and writes its own private field directly, so values pass through unchanged and
' no field is computed from another.
Imports Microsoft.VisualBasic

Public Class OtherChargeTemplate
    ''' <summary>
    ''' Ids default to 0 and strings to Nothing until they are assigned, and callers must treat
    ''' these values as unset.
    ''' </summary>
    Private intOCTemplateId As Integer
    Private strOCTName As String
    Private intProjectId As Integer
    Private intBuildingno As Integer
    Private intOCDetailId As Integer
    ''' <summary>
    ''' An unset OCDate is Date.MinValue, because a Date cannot be Nothing.
    ''' </summary>
    Private dtOCDate As Date
    Private strDescription As String
    ''' <summary>
    ''' Amount is a Double and Expecteddelay is an Integer, and neither is range-checked, so
    ''' negative values are stored as given.
    ''' </summary>
    Private dblAmount As Double
    Private intPaymenttype As Integer
    Private intTaskno As Integer
    Private intExpecteddelay As Integer
    ''' <summary>
    ''' Formula is kept only as text, and this class never parses or evaluates it, so any meaning it
    ''' has comes from the code that reads it.
    ''' </summary>
    Private strFormula As String
    Public Property OCTemplateId() As Integer
        Get
            Return intOCTemplateId
        End Get
        Set(ByVal value As Integer)
            intOCTemplateId = value
        End Set
    End Property
    Public Property OCTName() As String
        Get
            Return strOCTName
        End Get
        Set(ByVal value As String)
            strOCTName = value
        End Set
    End Property
    Public Property ProjectId() As Integer
        Get
            Return intProjectId
        End Get
        Set(ByVal value As Integer)
            intProjectId = value
        End Set
    End Property
    Public Property Buildingno() As Integer
        Get
            Return intBuildingno
        End Get
        Set(ByVal value As Integer)
            intBuildingno = value
        End Set
    End Property
    Public Property OCDetailId() As Integer
        Get
            Return intOCDetailId
        End Get
        Set(ByVal value As Integer)
            intOCDetailId = value
        End Set
    End Property
    Public Property OCDate() As Date
        Get
            Return dtOCDate
        End Get
        Set(ByVal value As Date)
            dtOCDate = value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return strDescription
        End Get
        Set(ByVal value As String)
            strDescription = value
        End Set
    End Property
    Public Property Amount() As Double
        Get
            Return dblAmount
        End Get
        Set(ByVal value As Double)
            dblAmount = value
        End Set
    End Property
    Public Property Paymenttype() As Integer
        Get
            Return intPaymenttype
        End Get
        Set(ByVal value As Integer)
            intPaymenttype = value
        End Set
    End Property
    Public Property Taskno() As Integer
        Get
            Return intTaskno
        End Get
        Set(ByVal value As Integer)
            intTaskno = value
        End Set
    End Property
    Public Property Expecteddelay() As Integer
        Get
            Return intExpecteddelay
        End Get
        Set(ByVal value As Integer)
            intExpecteddelay = value
        End Set
    End Property
    Public Property Formula() As String
        Get
            Return strFormula
        End Get
        Set(ByVal value As String)
            strFormula = value
        End Set
    End Property
End Class
