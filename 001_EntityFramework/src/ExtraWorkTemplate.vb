' Holds one extra-work template record as private fields, each behind a read/write property with
' no validation, conversion or side effect. Callers can set the properties in any order and read
' them back unchanged. No field is checked against another, so Amount, for example, is never
' compared with Paymenttype or Taskno.
Imports Microsoft.VisualBasic

Public Class ExtraWorkTemplate
    ''' <summary>
    ''' Integer fields start at 0, so an object whose id was never assigned reads the same as one
    ''' whose id is 0.
    ''' </summary>
    Private intEWTid As Integer
    Private strEWTname As String
    Private intProjectId As Integer
    Private intBuildingno As Integer
    Private intEWDetailid As Integer
    Private intPaymenttype As Integer
    ''' <summary>
    ''' Date is a value type, so an unset payment date reads as Date.MinValue rather than Nothing,
    ''' and a test for a missing date must compare against Date.MinValue.
    ''' </summary>
    Private dtPaymentdate As Date
    Private intTaskno As Integer
    ''' <summary>
    ''' Amount is a Double stored as the nearest binary fraction, so 0.1 plus 0.2 gives
    ''' 0.30000000000000004; round before comparing or displaying sums.
    ''' </summary>
    Private dblAmount As Double
    Private intExpecteddelay As Integer
    Private strRemarks As String
    Private intOnArea As Integer

    Public Property EWTid() As Integer
        Get
            Return intEWTid
        End Get
        Set(ByVal value As Integer)
            intEWTid = value
        End Set
    End Property
    Public Property EWTname() As String
        Get
            Return strEWTname
        End Get
        Set(ByVal value As String)
            strEWTname = value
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
    Public Property EWDetailid() As Integer
        Get
            Return intEWDetailid
        End Get
        Set(ByVal value As Integer)
            intEWDetailid = value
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
    Public Property Paymentdate() As Date
        Get
            Return dtPaymentdate
        End Get
        Set(ByVal value As Date)
            dtPaymentdate = value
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
    Public Property Amount() As Double
        Get
            Return dblAmount
        End Get
        Set(ByVal value As Double)
            dblAmount = value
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
    Public Property Remarks() As String
        Get
            Return strRemarks
        End Get
        Set(ByVal value As String)
            strRemarks = value
        End Set
    End Property
    Public Property OnArea() As Integer
        Get
            Return intOnArea
        End Get
        Set(ByVal value As Integer)
            intOnArea = value
        End Set
    End Property
End Class
