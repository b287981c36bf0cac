''' <summary>
''' Carries one payment-schedule template row. It puts identifying fields (id, name, project and
''' building numbers, validity) alongside per-line fields (detail id, payment type, date, task
''' number, amount, delay, remarks, percentage, days). Each property maps to one private field. Only
''' Percent converts, exposing a Decimal field as a String in both directions, so it is the one
''' property whose getter or setter can throw.
''' </summary>
Public Class PaymentScheduleTemplate
    Private intPstid As Integer
    Private strPstname As String
    Private intProjectno As Integer
    Private intBuildingno As Integer
    ''' <summary>
    ''' This is a Char, not a Boolean. Unset, it holds Chr(0), and comparisons against it must use
    ''' Char or String literals.
    ''' </summary>
    Private chrIsvalid As Char
    Private intPstDetailid As Integer
    Private intPaymentType As Integer
    Private dtPaymentdate As DateTime
    Private intTaskno As Integer
    Private dblAmount As Double
    Private intExpecteddelay As Integer
    Private strRemarks As String
    ''' <summary>
    ''' Stored as Decimal but exposed through Percent as a String, so callers never see the Decimal
    ''' directly.
    ''' </summary>
    Private decPercent As Decimal
    Private intPDays As Integer
    Public Property Pstid() As Integer
        Get
            Return Me.intPstid
        End Get
        Set(ByVal value As Integer)
            Me.intPstid = value
        End Set
    End Property
    Public Property Pstname() As String
        Get
            Return Me.strPstname
        End Get
        Set(ByVal value As String)
            Me.strPstname = value
        End Set
    End Property
    Public Property Projectno() As Integer
        Get
            Return Me.intProjectno
        End Get
        Set(ByVal value As Integer)
            Me.intProjectno = value
        End Set
    End Property
    Public Property Buildingno() As Integer
        Get
            Return Me.intBuildingno
        End Get
        Set(ByVal value As Integer)
            Me.intBuildingno = value
        End Set
    End Property
    Public Property Isvalid() As Char
        Get
            Return Me.chrIsvalid
        End Get
        Set(ByVal value As Char)
            Me.chrIsvalid = value
        End Set
    End Property
    Public Property PstDetailid() As Integer
        Get
            Return Me.intPstDetailid
        End Get
        Set(ByVal value As Integer)
            Me.intPstDetailid = value
        End Set
    End Property
    Public Property PaymentType() As Integer
        Get
            Return Me.intPaymentType
        End Get
        Set(ByVal value As Integer)
            Me.intPaymentType = value
        End Set
    End Property
    Public Property Paymentdate() As DateTime
        Get
            Return Me.dtPaymentdate
        End Get
        Set(ByVal value As DateTime)
            Me.dtPaymentdate = value
        End Set
    End Property
    Public Property Taskno() As Integer
        Get
            Return Me.intTaskno
        End Get
        Set(ByVal value As Integer)
            Me.intTaskno = value
        End Set
    End Property
    Public Property Amount() As Double
        Get
            Return Me.dblAmount
        End Get
        Set(ByVal value As Double)
            Me.dblAmount = value
        End Set
    End Property
    Public Property Expecteddelay() As Integer
        Get
            Return Me.intExpecteddelay
        End Get
        Set(ByVal value As Integer)
            Me.intExpecteddelay = value
        End Set
    End Property
    Public Property Remarks() As String
        Get
            Return Me.strRemarks
        End Get
        Set(ByVal value As String)
            Me.strRemarks = value
        End Set
    End Property
    ''' <summary>
    ''' Converts on every access. Setting "12.5" stores 12.5D through CDec, and reading it back
    ''' returns "12.5" through CStr. An unset value reads as "0". Both conversions use the current
    ''' culture, so the decimal separator depends on it. CDec throws InvalidCastException for text
    ''' that is not a number, and in that case the field keeps its previous value.
    ''' </summary>
    Public Property Percent() As String
        Get
            Return CStr(Me.decPercent)
        End Get
        Set(ByVal value As String)
            Me.decPercent = CDec(value)
        End Set
    End Property
    Public Property PDays() As Integer
        Get
            Return Me.intPDays
        End Get
        Set(ByVal value As Integer)
            Me.intPDays = value
        End Set
    End Property
End Class
