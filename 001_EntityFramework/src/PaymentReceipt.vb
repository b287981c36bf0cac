' Holds the data for one payment receipt: header values such as date, sale, amount, bank account,
' cheque number and date, narration and bank name; the UsrNm and CompNm text; three Boolean flags;
' totals; and installment amounts with percentages. All properties are direct read/write wrappers
' over private fields with no calculation, so totals and percentages are whatever the caller
' stored and are not kept consistent with each other. Callers may set the fields in any order.
Imports Microsoft.VisualBasic

Public Class PaymentReceipt
    Private dtReceiptdate As Date
    Private intSaleid As Integer
    ''' <summary>
    ''' All amounts are Double, so adding 0.1 and 0.2 yields 0.30000000000000004; round to the
    ''' needed decimals before comparing two amounts for equality.
    ''' </summary>
    Private dblReceiptamt As Double
    Private intBankaccno As Integer
    ''' <summary>
    ''' Chequeno is a String, so cheque numbers keep leading zeros, while Bankaccno is an Integer
    ''' and holds only whole numbers up to 2,147,483,647.
    ''' </summary>
    Private strChequeno As String
    Private dtChequedate As Date
    Private strNarration As String
    Private strBankname As String
    ''' <summary>
    ''' InstrumentId, LoaningId and IsJV are Booleans that start as False, so an unset flag cannot
    ''' be told apart from one that was set to False.
    ''' </summary>
    Private boolInstrumentId As Boolean
    Private boolLoaningId As Boolean
    ''' <summary>
    ''' NewRecptId and NewRecptSr are two separate Integers, and setting one leaves the other at its
    ''' old value or 0.
    ''' </summary>
    Private intNewRecptId As Integer
    Private intNewRecptSr As Integer
    Private boolIsJV As Boolean
    Private strUsrNm As String
    Private strCompNm As String
    ''' <summary>
    ''' TotAmt is not derived from the component amounts and reads 0 until a caller assigns it.
    ''' </summary>
    Private dblTotAmt As Double
    ''' <summary>
    ''' STAmt, EDUAmt, SHEAmt and VATAmt use backing fields separate from those of ST_Amt, ECAmt,
    ''' SHE_Amt and VAT_Amt below. Writing STAmt never changes ST_Amt, so code must read the same
    ''' property it wrote.
    ''' </summary>
    Private dblSTAmt As Double
    Private dblEDUAmt As Double
    Private dblSHEAmt As Double
    Private dblVATAmt As Double
    ''' <summary>
    ''' Receiptid and Installmentid are independent Integers, and one instance holds a single
    ''' Installmentid, so each installment row needs its own object.
    ''' </summary>
    Private intReceiptid As Integer
    Private intInstallmentid As Integer
    Private dblAmount As Double
    Private dblST_Amt As Double
    Private dblECAmt As Double
    Private dblSHE_Amt As Double
    ''' <summary>
    ''' Percentages are stored apart from the amounts, and nothing here recomputes one from the
    ''' other. If STPer is 10 and Amount is 500, ST_Amt still reads whatever was assigned, not 50.
    ''' </summary>
    Private dblSTPer As Double
    Private dblECPer As Double
    Private dblSHEPer As Double
    Private dblVAT_Amt As Double
    Private dblVATPer As Double
    ''' <summary>
    ''' LandCost is a plain Double like the other amounts, and this class does not add it into any
    ''' total.
    ''' </summary>
    Private dblLandCost As Double
    ''' <summary>
    ''' Receiptdate and Chequedate default to Date.MinValue, because Date is a value type and is
    ''' never Nothing.
    ''' </summary>
    Public Property Receiptdate() As Date
        Get
            Return dtReceiptdate
        End Get
        Set(ByVal value As Date)
            dtReceiptdate = value
        End Set
    End Property
    Public Property Saleid() As Integer
        Get
            Return intSaleid
        End Get
        Set(ByVal value As Integer)
            intSaleid = value
        End Set
    End Property
    Public Property Receiptamt() As Double
        Get
            Return dblReceiptamt
        End Get
        Set(ByVal value As Double)
            dblReceiptamt = value
        End Set
    End Property
    Public Property Bankaccno() As Integer
        Get
            Return intBankaccno
        End Get
        Set(ByVal value As Integer)
            intBankaccno = value
        End Set
    End Property
    Public Property Chequeno() As String
        Get
            Return strChequeno
        End Get
        Set(ByVal value As String)
            strChequeno = value
        End Set
    End Property
    Public Property Chequedate() As Date
        Get
            Return dtChequedate
        End Get
        Set(ByVal value As Date)
            dtChequedate = value
        End Set
    End Property
    Public Property Narration() As String
        Get
            Return strNarration
        End Get
        Set(ByVal value As String)
            strNarration = value
        End Set
    End Property
    Public Property Bankname() As String
        Get
            Return strBankname
        End Get
        Set(ByVal value As String)
            strBankname = value
        End Set
    End Property
    Public Property InstrumentId() As Boolean
        Get
            Return boolInstrumentId
        End Get
        Set(ByVal value As Boolean)
            boolInstrumentId = value
        End Set
    End Property
    Public Property LoaningId() As Boolean
        Get
            Return boolLoaningId
        End Get
        Set(ByVal value As Boolean)
            boolLoaningId = value
        End Set
    End Property
    Public Property NewRecptId() As Integer
        Get
            Return intNewRecptId
        End Get
        Set(ByVal value As Integer)
            intNewRecptId = value
        End Set
    End Property
    Public Property NewRecptSr() As Integer
        Get
            Return intNewRecptSr
        End Get
        Set(ByVal value As Integer)
            intNewRecptSr = value
        End Set
    End Property
    Public Property IsJV() As Boolean
        Get
            Return boolIsJV
        End Get
        Set(ByVal value As Boolean)
            boolIsJV = value
        End Set
    End Property
    ''' <summary>
    ''' UsrNm and CompNm are stored as given, with no trimming or case change, and read Nothing
    ''' until they are set.
    ''' </summary>
    Public Property UsrNm() As String
        Get
            Return strUsrNm
        End Get
        Set(ByVal value As String)
            strUsrNm = value
        End Set
    End Property
    Public Property CompNm() As String
        Get
            Return strCompNm
        End Get
        Set(ByVal value As String)
            strCompNm = value
        End Set
    End Property
    Public Property TotAmt() As Double
        Get
            Return dblTotAmt
        End Get
        Set(ByVal value As Double)
            dblTotAmt = value
        End Set
    End Property
    Public Property STAmt() As Double
        Get
            Return dblSTAmt
        End Get
        Set(ByVal value As Double)
            dblSTAmt = value
        End Set
    End Property
    Public Property EDUAmt() As Double
        Get
            Return dblEDUAmt
        End Get
        Set(ByVal value As Double)
            dblEDUAmt = value
        End Set
    End Property
    Public Property SHEAmt() As Double
        Get
            Return dblSHEAmt
        End Get
        Set(ByVal value As Double)
            dblSHEAmt = value
        End Set
    End Property
    Public Property VATAmt() As Double
        Get
            Return dblVATAmt
        End Get
        Set(ByVal value As Double)
            dblVATAmt = value
        End Set
    End Property
    Public Property Receiptid() As Integer
        Get
            Return intReceiptid
        End Get
        Set(ByVal value As Integer)
            intReceiptid = value
        End Set
    End Property
    Public Property Installmentid() As Integer
        Get
            Return intInstallmentid
        End Get
        Set(ByVal value As Integer)
            intInstallmentid = value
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
    Public Property ST_Amt() As Double
        Get
            Return dblST_Amt
        End Get
        Set(ByVal value As Double)
            dblST_Amt = value
        End Set
    End Property
    Public Property ECAmt() As Double
        Get
            Return dblECAmt
        End Get
        Set(ByVal value As Double)
            dblECAmt = value
        End Set
    End Property
    Public Property SHE_Amt() As Double
        Get
            Return dblSHE_Amt
        End Get
        Set(ByVal value As Double)
            dblSHE_Amt = value
        End Set
    End Property
    Public Property STPer() As Double
        Get
            Return dblSTPer
        End Get
        Set(ByVal value As Double)
            dblSTPer = value
        End Set
    End Property
    Public Property ECPer() As Double
        Get
            Return dblECPer
        End Get
        Set(ByVal value As Double)
            dblECPer = value
        End Set
    End Property
    Public Property SHEPer() As Double
        Get
            Return dblSHEPer
        End Get
        Set(ByVal value As Double)
            dblSHEPer = value
        End Set
    End Property
    Public Property VAT_Amt() As Double
        Get
            Return dblVAT_Amt
        End Get
        Set(ByVal value As Double)
            dblVAT_Amt = value
        End Set
    End Property
    Public Property VATPer() As Double
        Get
            Return dblVATPer
        End Get
        Set(ByVal value As Double)
            dblVATPer = value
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
End Class
