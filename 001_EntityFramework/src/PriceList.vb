''' <summary>
''' Holds one price-list record as a property bag. Named identifiers, a validity window, four rates
''' each paired with an IsPLCRate flag, a status flag, entry metadata and detail-level identifiers
''' (PLDetailID, PLCID, PLCRate, Buildno) sit together on one object. Each property reads and writes
''' one private field with no checks, so the class enforces no relationship between the flags and
''' rates or between the two validity dates.
''' </summary>
Public Class PriceList
    Private intPLHID As Integer
    Private strPLHName As String
    Private dtValidFrom As Date
    Private dtValidTo As Date
    Private intUnitCatNo As Integer
    Private intFTID As Integer
    Private dblRate1 As Double
    Private dblRate2 As Double
    Private dblRate3 As Double
    Private dblRate4 As Double
    ''' <summary>
    ''' IsPLCRate1 to IsPLCRate4 pair by number with Rate1 to Rate4, but nothing here links a flag
    ''' to its rate. Changing one never alters the other.
    ''' </summary>
    Private boolIsPLCRate1 As Boolean
    Private boolIsPLCRate2 As Boolean
    Private boolIsPLCRate3 As Boolean
    Private boolIsPLCRate4 As Boolean
    ''' <summary>
    ''' Defaults to False until set.
    ''' </summary>
    Private boolStatus As Boolean
    Private dtEntryDate As Date
    Private strUserName As String
    Private strCompName As String
    ''' <summary>
    ''' These detail-level values share the object with the header fields. A caller holding several
    ''' detail rows needs one PriceList instance per row.
    ''' </summary>
    Private intPLDetailID As Integer
    Private intPLCID As Integer
    Private dblPLCRate As Double
    Private intBuildno As Integer
    ''' <summary>
    ''' The empty constructor only allows New PriceList() to be written out. The fields keep their
    ''' type defaults: 0, False, Date.MinValue and Nothing.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' The setter writes intPLHID without Me, which refers to the same field as Me.intPLHID in the
    ''' getter.
    ''' </summary>
    Public Property PLHID() As Integer
        Get
            Return Me.intPLHID
        End Get
        Set(ByVal value As Integer)
            intPLHID = value
        End Set
    End Property
    Public Property PLHName() As String
        Get
            Return Me.strPLHName
        End Get
        Set(ByVal value As String)
            Me.strPLHName = value
        End Set
    End Property
    ''' <summary>
    ''' ValidFrom and ValidTo are set independently. A ValidTo earlier than ValidFrom is accepted,
    ''' and either one reads as Date.MinValue when never assigned.
    ''' </summary>
    Public Property ValidFrom() As Date
        Get
            Return Me.dtValidFrom
        End Get
        Set(ByVal value As Date)
            Me.dtValidFrom = value
        End Set
    End Property
    Public Property ValidTo() As Date
        Get
            Return Me.dtValidTo
        End Get
        Set(ByVal value As Date)
            Me.dtValidTo = value
        End Set
    End Property
    Public Property UnitCatNo() As Integer
        Get
            Return Me.intUnitCatNo
        End Get
        Set(ByVal value As Integer)
            Me.intUnitCatNo = value
        End Set
    End Property
    Public Property FTID() As Integer
        Get
            Return Me.intFTID
        End Get
        Set(ByVal value As Integer)
            Me.intFTID = value
        End Set
    End Property
    ''' <summary>
    ''' Rates are Double, so they carry binary floating-point rounding rather than exact decimal
    ''' amounts.
    ''' </summary>
    Public Property Rate1() As Double
        Get
            Return Me.dblRate1
        End Get
        Set(ByVal value As Double)
            Me.dblRate1 = value
        End Set
    End Property
    Public Property Rate2() As Double
        Get
            Return Me.dblRate2
        End Get
        Set(ByVal value As Double)
            Me.dblRate2 = value
        End Set
    End Property
    Public Property Rate3() As Double
        Get
            Return Me.dblRate3
        End Get
        Set(ByVal value As Double)
            Me.dblRate3 = value
        End Set
    End Property
    Public Property Rate4() As Double
        Get
            Return Me.dblRate4
        End Get
        Set(ByVal value As Double)
            Me.dblRate4 = value
        End Set
    End Property
    Public Property IsPLCRate1() As Boolean
        Get
            Return Me.boolIsPLCRate1
        End Get
        Set(ByVal value As Boolean)
            Me.boolIsPLCRate1 = value
        End Set
    End Property
    Public Property IsPLCRate2() As Boolean
        Get
            Return Me.boolIsPLCRate2
        End Get
        Set(ByVal value As Boolean)
            Me.boolIsPLCRate2 = value
        End Set
    End Property
    Public Property IsPLCRate3() As Boolean
        Get
            Return Me.boolIsPLCRate3
        End Get
        Set(ByVal value As Boolean)
            Me.boolIsPLCRate3 = value
        End Set
    End Property
    Public Property IsPLCRate4() As Boolean
        Get
            Return Me.boolIsPLCRate4
        End Get
        Set(ByVal value As Boolean)
            Me.boolIsPLCRate4 = value
        End Set
    End Property
    Public Property Status() As Boolean
        Get
            Return Me.boolStatus
        End Get
        Set(ByVal value As Boolean)
            Me.boolStatus = value
        End Set
    End Property
    ''' <summary>
    ''' Not filled in automatically. EntryDate stays Date.MinValue unless the caller assigns it.
    ''' </summary>
    Public Property EntryDate() As Date
        Get
            Return Me.dtEntryDate
        End Get
        Set(ByVal value As Date)
            Me.dtEntryDate = value
        End Set
    End Property
    Public Property UserName() As String
        Get
            Return Me.strUserName
        End Get
        Set(ByVal value As String)
            Me.strUserName = value
        End Set
    End Property
    Public Property CompName() As String
        Get
            Return Me.strCompName
        End Get
        Set(ByVal value As String)
            Me.strCompName = value
        End Set
    End Property
    Public Property PLDetailID() As Integer
        Get
            Return Me.intPLDetailID
        End Get
        Set(ByVal value As Integer)
            Me.intPLDetailID = value
        End Set
    End Property
    Public Property PLCID() As Integer
        Get
            Return Me.intPLCID
        End Get
        Set(ByVal value As Integer)
            Me.intPLCID = value
        End Set
    End Property
    ''' <summary>
    ''' Stored on its own field and not combined with Rate1 to Rate4 by this class.
    ''' </summary>
    Public Property PLCRate() As Double
        Get
            Return Me.dblPLCRate
        End Get
        Set(ByVal value As Double)
            Me.dblPLCRate = value
        End Set
    End Property
    Public Property Buildno() As Integer
        Get
            Return Me.intBuildno
        End Get
        Set(ByVal value As Integer)
            Me.intBuildno = value
        End Set
    End Property

End Class
