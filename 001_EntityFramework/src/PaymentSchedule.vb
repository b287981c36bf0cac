''' <summary>
''' Holds the values of one payment-schedule record as a mutable property bag. Each public property
''' reads and writes exactly one private field, with no validation, conversion or computation.
''' Callers fill it by setting properties and read them back later, so this class does not enforce
''' how areas, rates, discounts and charges combine into an amount. A fresh instance carries the
''' type defaults: 0 for numbers, DateTime.MinValue for the date and Nothing for the strings. No
''' member depends on another, so properties can be set in any order.
''' </summary>
Public Class PaymentSchedule

    ''' <summary>
    ''' Each backing field is touched only by its matching property, but the names do not always
    ''' line up: PriceListId stores intPLId, AgreementValue stores dblAggValue, GridAmount stores
    ''' dblAmountInGrid and IsRequiredSum stores strRequiredSum.
    ''' </summary>
    Private intSaleId As Integer
    ''' <summary>
    ''' Areas are Decimal while rates and charges are Double. A Decimal widens implicitly to Double,
    ''' so an expression like Area1 * Rate1 yields a Double with Double rounding. For example,
    ''' 1000.5D * 2500.0 gives 2501250.0 as a Double, not an exact Decimal.
    ''' </summary>
    Private decArea1 As Decimal
    Private decArea2 As Decimal
    Private decArea3 As Decimal
    Private dblRate1 As Double
    Private dblRate2 As Double
    Private dblRate3 As Double
    Private dblMSEBChgs As Double
    Private dblParkingChgs As Double
    Private dblMaintChgs As Double
    Private dblAggValue As Double
    Private intPLId As Integer
    ''' <summary>
    ''' These twelve fields form a grid of four rate numbers by three discount numbers. The class
    ''' stores each one independently and applies none of them to any rate.
    ''' </summary>
    Private dblRate1Discount1 As Double
    Private dblRate1Discount2 As Double
    Private dblRate1Discount3 As Double
    Private dblRate2Discount1 As Double
    Private dblRate2Discount2 As Double
    Private dblRate2Discount3 As Double
    Private dblRate3Discount1 As Double
    Private dblRate3Discount2 As Double
    Private dblRate3Discount3 As Double
    Private dblRate4Discount1 As Double
    Private dblRate4Discount2 As Double
    Private dblRate4Discount3 As Double
    Private intPaymentScheduleTemplate As Integer
    Private dblAmount As Double
    Private intTypeId As Integer
    ''' <summary>
    ''' Left unset, this stays DateTime.MinValue, which a reader cannot tell apart from a minimum
    ''' date that was stored on purpose.
    ''' </summary>
    Private dtPaymentDate As DateTime
    Private intTaskNo As Integer
    Private dblAmountInGrid As Double
    Private intDelay As Integer
    ''' <summary>
    ''' Nothing until assigned, so callers should expect a Nothing remark as well as an empty one.
    ''' </summary>
    Private strRemark As String
    Private intInstallmentId As Integer
    Private dblLandCost As Double
    ''' <summary>
    ''' These are Integer and String rather than Boolean. Nothing here limits the allowed values, so
    ''' any integer or string is stored exactly as given.
    ''' </summary>
    Private intIsSheduled As Integer
    Private strRequiredSum As String


    ''' <summary>
    ''' Setters assign the value unchanged. A zero or negative id is accepted, because no property
    ''' in this class checks its input.
    ''' </summary>
    Public Property Sale_Id() As Integer
        Get
            Return intSaleId
        End Get
        Set(ByVal value As Integer)
            intSaleId = value
        End Set
    End Property
    ''' <summary>
    ''' The area properties keep Decimal precision. Assigning a Double from outside is a narrowing
    ''' conversion, so it needs CDec when Option Strict is on.
    ''' </summary>
    Public Property Area1() As Decimal
        Get
            Return decArea1
        End Get
        Set(ByVal value As Decimal)
            decArea1 = value
        End Set
    End Property
    Public Property Area2() As Decimal
        Get
            Return decArea2
        End Get
        Set(ByVal value As Decimal)
            decArea2 = value
        End Set
    End Property
    Public Property Area3() As Decimal
        Get
            Return decArea3
        End Get
        Set(ByVal value As Decimal)
            decArea3 = value
        End Set
    End Property
    Public Property Rate1() As Double
        Get
            Return dblRate1
        End Get
        Set(ByVal value As Double)
            dblRate1 = value
        End Set
    End Property
    Public Property Rate2() As Double
        Get
            Return dblRate2
        End Get
        Set(ByVal value As Double)
            dblRate2 = value
        End Set
    End Property
    Public Property Rate3() As Double
        Get
            Return dblRate3
        End Get
        Set(ByVal value As Double)
            dblRate3 = value
        End Set
    End Property
    ''' <summary>
    ''' MSEBCharges, ParkingCharges and MaintainaceCharges are separate amounts. This class never
    ''' sums them into AgreementValue, so a caller that changes one must recompute any total itself.
    ''' </summary>
    Public Property MSEBCharges() As Double
        Get
            Return dblMSEBChgs
        End Get
        Set(ByVal value As Double)
            dblMSEBChgs = value
        End Set
    End Property
    Public Property ParkingCharges() As Double
        Get
            Return dblParkingChgs
        End Get
        Set(ByVal value As Double)
            dblParkingChgs = value
        End Set
    End Property
    Public Property MaintainaceCharges() As Double
        Get
            Return dblMaintChgs
        End Get
        Set(ByVal value As Double)
            dblMaintChgs = value
        End Set
    End Property
    Public Property AgreementValue() As Double
        Get
            Return dblAggValue
        End Get
        Set(ByVal value As Double)
            dblAggValue = value
        End Set
    End Property
    Public Property PriceListId() As Integer
        Get
            Return intPLId
        End Get
        Set(ByVal value As Integer)
            intPLId = value
        End Set
    End Property
    ''' <summary>
    ''' Each discount property maps to its own field. Setting Rate1Discount1, for example, leaves
    ''' Rate1 and the other discounts untouched.
    ''' </summary>
    Public Property Rate1Discount1() As Double
        Get
            Return dblRate1Discount1
        End Get
        Set(ByVal value As Double)
            dblRate1Discount1 = value
        End Set
    End Property
    Public Property Rate1Discount2() As Double
        Get
            Return dblRate1Discount2
        End Get
        Set(ByVal value As Double)
            dblRate1Discount2 = value
        End Set
    End Property
    Public Property Rate1Discount3() As Double
        Get
            Return dblRate1Discount3
        End Get
        Set(ByVal value As Double)
            dblRate1Discount3 = value
        End Set
    End Property
    Public Property Rate2Discount1() As Double
        Get
            Return dblRate2Discount1
        End Get
        Set(ByVal value As Double)
            dblRate2Discount1 = value
        End Set
    End Property
    Public Property Rate2Discount2() As Double
        Get
            Return dblRate2Discount2
        End Get
        Set(ByVal value As Double)
            dblRate2Discount2 = value
        End Set
    End Property
    Public Property Rate2Discount3() As Double
        Get
            Return dblRate2Discount3
        End Get
        Set(ByVal value As Double)
            dblRate2Discount3 = value
        End Set
    End Property
    Public Property Rate3Discount1() As Double
        Get
            Return dblRate3Discount1
        End Get
        Set(ByVal value As Double)
            dblRate3Discount1 = value
        End Set
    End Property
    Public Property Rate3Discount2() As Double
        Get
            Return dblRate3Discount2
        End Get
        Set(ByVal value As Double)
            dblRate3Discount2 = value
        End Set
    End Property
    Public Property Rate3Discount3() As Double
        Get
            Return dblRate3Discount3
        End Get
        Set(ByVal value As Double)
            dblRate3Discount3 = value
        End Set
    End Property
    Public Property Rate4Discount1() As Double
        Get
            Return dblRate4Discount1
        End Get
        Set(ByVal value As Double)
            dblRate4Discount1 = value
        End Set
    End Property
    Public Property Rate4Discount2() As Double
        Get
            Return dblRate4Discount2
        End Get
        Set(ByVal value As Double)
            dblRate4Discount2 = value
        End Set
    End Property
    Public Property Rate4Discount3() As Double
        Get
            Return dblRate4Discount3
        End Get
        Set(ByVal value As Double)
            dblRate4Discount3 = value
        End Set
    End Property

    ''' <summary>
    ''' Stores only an Integer, not a reference to a PaymentScheduleTemplate instance, so resolving
    ''' it to a template object is up to the caller.
    ''' </summary>
    Public Property PaymentScheduleTemplate() As Integer
        Get
            Return intPaymentScheduleTemplate
        End Get
        Set(ByVal value As Integer)
            intPaymentScheduleTemplate = value
        End Set
    End Property
    ''' <summary>
    ''' Amount and GridAmount are backed by different fields. Setting one never updates the other,
    ''' so they can disagree unless the caller keeps them in step.
    ''' </summary>
    Public Property Amount() As Double
        Get
            Return dblAmount
        End Get
        Set(ByVal value As Double)
            dblAmount = value
        End Set
    End Property
    Public Property TypeId() As Integer
        Get
            Return intTypeId
        End Get
        Set(ByVal value As Integer)
            intTypeId = value
        End Set
    End Property
    ''' <summary>
    ''' The property is typed DateTime while the setter parameter is Date. These are the same type,
    ''' so no conversion takes place.
    ''' </summary>
    Public Property PaymentDate() As DateTime
        Get
            Return dtPaymentDate
        End Get
        Set(ByVal value As Date)
            dtPaymentDate = value
        End Set
    End Property
    Public Property TaskNo() As Integer
        Get
            Return intTaskNo
        End Get
        Set(ByVal value As Integer)
            intTaskNo = value
        End Set
    End Property
    Public Property GridAmount() As Double
        Get
            Return dblAmountInGrid
        End Get
        Set(ByVal value As Double)
            dblAmountInGrid = value
        End Set
    End Property
    ''' <summary>
    ''' Any integer, including a negative one, is stored as given.
    ''' </summary>
    Public Property Delay() As Integer
        Get
            Return intDelay
        End Get
        Set(ByVal value As Integer)
            intDelay = value
        End Set
    End Property
    Public Property Remark() As String
        Get
            Return strRemark
        End Get
        Set(ByVal value As String)
            strRemark = value
        End Set
    End Property
    Public Property InstallmentId() As Integer
        Get
            Return intInstallmentId
        End Get
        Set(ByVal value As Integer)
            intInstallmentId = value
        End Set
    End Property
    Public Property LandCost() As Double
        Get
            Return dblLandCost
        End Get
        Set(ByVal value As Double)
            dblLandCost = value
        End Set
    End Property
    Public Property IsSheduled() As Integer
        Get
            Return intIsSheduled
        End Get
        Set(ByVal value As Integer)
            intIsSheduled = value
        End Set
    End Property
    ''' <summary>
    ''' The Is prefix notwithstanding, this holds a String, not a Boolean. Tests against it must be
    ''' string comparisons, and the value is Nothing when unset.
    ''' </summary>
    Public Property IsRequiredSum() As String
        Get
            Return strRequiredSum
        End Get
        Set(ByVal value As String)
            strRequiredSum = value
        End Set
    End Property
End Class
