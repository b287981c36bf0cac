''' <summary>
''' Holds one project's descriptive, legal, area and scheduling values, plus a Buildings list, as a
''' mutable property bag. Each explicit property reads and writes one m-prefixed private field with
''' no validation. Buildings is the only auto-implemented property and the only reference to other
''' objects. The class implements IDisposable with an empty Dispose, so it can sit in a Using block
''' while holding no resources to release. Properties can be set in any order.
''' </summary>
Public Class Project
    Implements IDisposable
    Private mintCompanyNo As Integer
    Private mstrCompanyName As String
    Private mintLibraryNumber As Integer
    Private mstrLibraryName As String
    Private mintProjectNumber As Integer
    Private mstrProjectName As String
    Private mstrProjectAddress As String
    Private mstrLegalAddress As String
    Private mintCategory1 As Integer
    Private mintCategory2 As Integer
    Private mstrJobNo As String
    Private mstrStructural1 As String
    Private mstrPlotSpecification As String
    Private mstrLegalAdviser As String
    Private mstrEngineerInCharge As String
    Private mstrSiteContactNo As String
    Private mstrECCNo As String
    Private mstrVATNo As String
    Private mstrESTNo As String
    ''' <summary>
    ''' Project areas, FSI and TDR are Double, unlike the Decimal areas in PaymentSchedule. Moving
    ''' an area between the two classes needs a conversion, and going from Double to Decimal is
    ''' narrowing.
    ''' </summary>
    Private mdblSaleableArea As Double
    Private mdblPlotArea As Double
    Private mdblBuiltupArea As Double
    Private mdblCarpetArea As Double
    Private mstrArchitect1 As String
    Private mdblFSI As Double
    Private mdblTDR As Double
    ''' <summary>
    ''' Both dates are Date.MinValue until assigned, and nothing checks that the sanction date
    ''' relates to the start date.
    ''' </summary>
    Private mdtProjectStartDate As Date
    Private mdtProjectSanctionDate As Date
    Private mstrSanctionNo As String
    Private mintScheduleType As Integer
    Private mintSchedulestatus As Integer
    Private mintProjectStatus As Integer
    ''' <summary>
    ''' Defaults to False, so a new Project reads as not approved until IsApproved is set.
    ''' </summary>
    Private mblnIsApproved As Boolean
    Private mstrUsername As String
    Private mintLevelcount As Integer
    Private mintnewprojno As Integer
    Private mintCSTno As Integer
    ''' <summary>
    ''' An auto-implemented property that is Nothing on a new Project. Calling Buildings.Add before
    ''' assigning a list throws NullReferenceException. Assigning stores the list reference itself,
    ''' so the caller and the project then share that list.
    ''' </summary>
    Public Property Buildings As List(Of Building)

    Public Property CompanyNo() As Integer
        Get
            Return Me.mintCompanyNo
        End Get
        Set(ByVal value As Integer)
            Me.mintCompanyNo = value
        End Set
    End Property

    Public Property Username() As String
        Get
            Return Me.mstrUsername
        End Get
        Set(ByVal value As String)
            Me.mstrUsername = value
        End Set
    End Property
    Public Property CompanyName() As String
        Get
            Return Me.mstrCompanyName
        End Get
        Set(ByVal value As String)
            Me.mstrCompanyName = value
        End Set
    End Property

    ''' <summary>
    ''' LibraryNo stores mintLibraryNumber, and ProjectNumber stores mintProjectNumber.
    ''' </summary>
    Public Property LibraryNo() As Integer
        Get
            Return Me.mintLibraryNumber
        End Get
        Set(ByVal value As Integer)
            Me.mintLibraryNumber = value
        End Set
    End Property
    Public Property LibraryName() As String
        Get
            Return Me.mstrLibraryName
        End Get
        Set(ByVal value As String)
            Me.mstrLibraryName = value
        End Set
    End Property

    Public Property ProjectNumber() As Integer
        Get
            Return Me.mintProjectNumber
        End Get
        Set(ByVal value As Integer)
            Me.mintProjectNumber = value
        End Set
    End Property
    Public Property ProjectName() As String
        Get
            Return Me.mstrProjectName
        End Get
        Set(ByVal value As String)
            Me.mstrProjectName = value
        End Set
    End Property
    Public Property ProjectAddress() As String
        Get
            Return Me.mstrProjectAddress
        End Get
        Set(ByVal value As String)
            Me.mstrProjectAddress = value
        End Set
    End Property
    Public Property LegalAddress() As String
        Get
            Return Me.mstrLegalAddress
        End Get
        Set(ByVal value As String)
            Me.mstrLegalAddress = value
        End Set
    End Property
    Public Property Category1() As Integer
        Get
            Return Me.mintCategory1
        End Get
        Set(ByVal value As Integer)
            Me.mintCategory1 = value
        End Set
    End Property
    Public Property Category2() As Integer
        Get
            Return Me.mintCategory2
        End Get
        Set(ByVal value As Integer)
            Me.mintCategory2 = value
        End Set
    End Property
    Public Property JobNo() As String
        Get
            Return Me.mstrJobNo
        End Get
        Set(ByVal value As String)
            Me.mstrJobNo = value
        End Set
    End Property
    ''' <summary>
    ''' The getter reads mstrStructural1 without Me, which refers to the same field the setter
    ''' writes.
    ''' </summary>
    Public Property Structural1() As String
        Get
            Return mstrStructural1
        End Get
        Set(ByVal value As String)
            Me.mstrStructural1 = value
        End Set
    End Property
    Public Property PlotSpecification() As String
        Get
            Return Me.mstrPlotSpecification
        End Get
        Set(ByVal value As String)
            Me.mstrPlotSpecification = value
        End Set
    End Property
    Public Property LegalAdviser() As String
        Get
            Return Me.mstrLegalAdviser
        End Get
        Set(ByVal value As String)
            Me.mstrLegalAdviser = value
        End Set
    End Property
    Public Property EngineerInCharge() As String
        Get
            Return Me.mstrEngineerInCharge
        End Get
        Set(ByVal value As String)
            Me.mstrEngineerInCharge = value
        End Set
    End Property
    ''' <summary>
    ''' Kept as String, so leading zeros, spaces and symbols in the contact number survive.
    ''' </summary>
    Public Property SiteContactNo() As String
        Get
            Return Me.mstrSiteContactNo
        End Get
        Set(ByVal value As String)
            Me.mstrSiteContactNo = value
        End Set
    End Property
    Public Property ECCNo() As String
        Get
            Return Me.mstrECCNo
        End Get
        Set(ByVal value As String)
            Me.mstrECCNo = value
        End Set
    End Property
    Public Property VATNo() As String
        Get
            Return Me.mstrVATNo
        End Get
        Set(ByVal value As String)
            Me.mstrVATNo = value
        End Set
    End Property
    Public Property ESTNo() As String
        Get
            Return Me.mstrESTNo
        End Get
        Set(ByVal value As String)
            Me.mstrESTNo = value
        End Set
    End Property
    Public Property SaleableArea() As Double
        Get
            Return Me.mdblSaleableArea
        End Get
        Set(ByVal value As Double)
            Me.mdblSaleableArea = value
        End Set
    End Property
    Public Property PlotArea() As Double
        Get
            Return Me.mdblPlotArea
        End Get
        Set(ByVal value As Double)
            Me.mdblPlotArea = value
        End Set
    End Property
    Public Property BuiltupArea() As Double
        Get
            Return Me.mdblBuiltupArea
        End Get
        Set(ByVal value As Double)
            Me.mdblBuiltupArea = value
        End Set
    End Property
    Public Property CarpetArea() As Double
        Get
            Return Me.mdblCarpetArea
        End Get
        Set(ByVal value As Double)
            Me.mdblCarpetArea = value
        End Set
    End Property
    Public Property Architect1() As String
        Get
            Return Me.mstrArchitect1
        End Get
        Set(ByVal value As String)
            Me.mstrArchitect1 = value
        End Set
    End Property
    Public Property FSI() As Double
        Get
            Return Me.mdblFSI
        End Get
        Set(ByVal value As Double)
            Me.mdblFSI = value
        End Set
    End Property
    Public Property TDR() As Double
        Get
            Return Me.mdblTDR
        End Get
        Set(ByVal value As Double)
            Me.mdblTDR = value
        End Set
    End Property
    Public Property ProjectStartDate() As Date
        Get
            Return Me.mdtProjectStartDate
        End Get
        Set(ByVal value As Date)
            Me.mdtProjectStartDate = value
        End Set
    End Property
    Public Property ProjectSanctionDate() As Date
        Get
            Return Me.mdtProjectSanctionDate
        End Get
        Set(ByVal value As Date)
            Me.mdtProjectSanctionDate = value
        End Set
    End Property
    Public Property SanctionNo() As String
        Get
            Return Me.mstrSanctionNo
        End Get
        Set(ByVal value As String)
            Me.mstrSanctionNo = value
        End Set
    End Property
    ''' <summary>
    ''' ScheduleType, Schedulestatus and ProjectStatus accept any integer. No allowed range is
    ''' enforced here.
    ''' </summary>
    Public Property ScheduleType() As Integer
        Get
            Return Me.mintScheduleType
        End Get
        Set(ByVal value As Integer)
            Me.mintScheduleType = value
        End Set
    End Property
    Public Property Schedulestatus() As Integer
        Get
            Return Me.mintSchedulestatus
        End Get
        Set(ByVal value As Integer)
            Me.mintSchedulestatus = value
        End Set
    End Property
    Public Property ProjectStatus() As Integer
        Get
            Return Me.mintProjectStatus
        End Get
        Set(ByVal value As Integer)
            Me.mintProjectStatus = value
        End Set
    End Property
    Public Property IsApproved() As Boolean
        Get
            Return Me.mblnIsApproved
        End Get
        Set(ByVal value As Boolean)
            Me.mblnIsApproved = value
        End Set
    End Property
    Public Property Levelcount() As Integer
        Get
            Return Me.mintLevelcount
        End Get
        Set(ByVal value As Integer)
            Me.mintLevelcount = value
        End Set
    End Property
    ''' <summary>
    ''' Kept separate from ProjectNumber. Setting one never changes the other.
    ''' </summary>
    Public Property newprojno() As Integer
        Get
            Return Me.mintnewprojno
        End Get
        Set(ByVal value As Integer)
            Me.mintnewprojno = value
        End Set
    End Property
    ''' <summary>
    ''' CSTno is an Integer while ECCNo, VATNo and ESTNo are Strings. It therefore cannot hold
    ''' letters or leading zeros, and an unset value reads as 0.
    ''' </summary>
    Public Property CSTno() As Integer
        Get
            Return Me.mintCSTno
        End Get
        Set(ByVal value As Integer)
            Me.mintCSTno = value
        End Set
    End Property
    ''' <summary>
    ''' Does nothing beyond the default construction. All fields, including Buildings, start at
    ''' their type defaults.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Releases nothing and records no disposed state. Calling it more than once does no harm, and
    ''' the object stays fully usable afterwards.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose

    End Sub
End Class
