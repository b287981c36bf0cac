' Describes one parking unit record: its id and number, the project and building it belongs to,
' the sale and customer it may be tied to, and pricing values such as rate, area, discount,
' government rate, price-list id and calculation type. Each public property reads and writes a
' single private field directly, so the object is a passive container that other code fills and
' reads.
Imports Microsoft.VisualBasic

Public Class ParkingUnitDef
    Private intP_Id As Integer
    Private strP_No As String
    Private intProj_no As Integer
    Private intBldg_no As Integer
    Private intSale_Id As Integer
    ''' <summary>
    ''' Rate and Area are Double, while Discount and Govt_Rate are Decimal. In Visual Basic an
    ''' expression such as Rate * Discount widens the Decimal to Double, so 100.5 * 2D gives the
    ''' Double 201.
    ''' </summary>
    Private dblRate As Double
    Private intParkingLevel_id As Integer
    Private intParkingType_id As Integer
    Private intStatus As Integer
    Private dblArea As Double
    Private strRemark As String
    Private intCustomerId As Integer
    Private strCustomerName As String
    ''' <summary>
    ''' Decimal fields start at 0D, Double fields at 0.0 and the string fields at Nothing.
    ''' </summary>
    Private decDiscount As Decimal
    Private decGovt_Rate As Decimal
    Private intPriceList_ID As Integer
    ''' <summary>
    ''' Calc_Type and Status are plain Integers with no enumeration or check to limit them, so any
    ''' Integer that is set is returned as is.
    ''' </summary>
    Private intCalc_Type As Integer
    Public Property P_Id() As Integer
        Get
            Return intP_Id
        End Get
        Set(ByVal value As Integer)
            intP_Id = value
        End Set
    End Property
    Public Property Proj_no() As Integer
        Get
            Return intProj_no
        End Get
        Set(ByVal value As Integer)
            intProj_no = value
        End Set
    End Property
    Public Property Bldg_no() As Integer
        Get
            Return intBldg_no
        End Get
        Set(ByVal value As Integer)
            intBldg_no = value
        End Set
    End Property
    Public Property Sale_Id() As Integer
        Get
            Return intSale_Id
        End Get
        Set(ByVal value As Integer)
            intSale_Id = value
        End Set
    End Property
    Public Property ParkingLevel_id() As Integer
        Get
            Return intParkingLevel_id
        End Get
        Set(ByVal value As Integer)
            intParkingLevel_id = value
        End Set
    End Property
    Public Property ParkingType_id() As Integer
        Get
            Return intParkingType_id
        End Get
        Set(ByVal value As Integer)
            intParkingType_id = value
        End Set
    End Property
    Public Property Status() As Integer
        Get
            Return intStatus
        End Get
        Set(ByVal value As Integer)
            intStatus = value
        End Set
    End Property
    ''' <summary>
    ''' P_No is a String while P_Id is an Integer, so P_No keeps leading zeros and letters exactly
    ''' as they were assigned.
    ''' </summary>
    Public Property P_No() As String
        Get
            Return strP_No
        End Get
        Set(ByVal value As String)
            strP_No = value
        End Set
    End Property
    Public Property Rate() As Double
        Get
            Return dblRate
        End Get
        Set(ByVal value As Double)
            dblRate = value
        End Set
    End Property
    Public Property Area() As Double
        Get
            Return dblArea
        End Get
        Set(ByVal value As Double)
            dblArea = value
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
    ''' <summary>
    ''' CustID and CustName read and write intCustomerId and strCustomerName, so the public names
    ''' differ from the field names; search for both when tracing how they are used.
    ''' </summary>
    Public Property CustID() As Integer
        Get
            Return intCustomerId
        End Get
        Set(ByVal value As Integer)
            intCustomerId = value
        End Set
    End Property
    Public Property CustName() As String
        Get
            Return strCustomerName
        End Get
        Set(ByVal value As String)
            strCustomerName = value
        End Set
    End Property
    Public Property Discount() As Decimal
        Get
            Return decDiscount
        End Get
        Set(ByVal value As Decimal)
            decDiscount = value
        End Set
    End Property
    Public Property Govt_Rate() As Decimal
        Get
            Return decGovt_Rate
        End Get
        Set(ByVal value As Decimal)
            decGovt_Rate = value
        End Set
    End Property
    Public Property PriceList_ID() As Integer
        Get
            Return intPriceList_ID
        End Get
        Set(ByVal value As Integer)
            intPriceList_ID = value
        End Set
    End Property
    Public Property Calc_Type() As Integer
        Get
            Return intCalc_Type
        End Get
        Set(ByVal value As Integer)
            intCalc_Type = value
        End Set
    End Property
End Class
