' Carries one sale unit's details: identity and location numbers, remark fields, area and rate
' figures, completion dates and a list of area entries. Most values sit in private class-level
' fields behind matching read-write properties that pass values straight through, with no
' validation or conversion. The last five members are auto-implemented properties. Nothing is
' computed or checked, so the object returns exactly what its caller stored. Unset numbers read as
' zero, unset dates as the default Date value, and unset strings or the list as Nothing.
Imports System.Collections.Generic

Public Class SaleUnitDefination
    ''' <summary>
    ''' Class-level Dim fields are private, so the properties below are the only outside access to
    ''' these values. Several property names differ from their field names; for example, RefrenceID
    ''' reads intRefId and ProjectNo reads intProjno.
    ''' </summary>
    Dim intRefId As Integer
    Dim intRemarkType As Integer
    Dim intREMARKID As Integer
    Dim strREMARK As String
    Dim intIunitno As Integer
    Dim intProjno As Integer
    Dim intUnittypeno As Integer
    Dim strUnitno As String
    Dim intBuildno As Integer
    Dim intFloor As Integer
    Dim strAmenities As String
    Dim intTag As Integer
    Dim intRoomsId As Integer
    Dim dblCarpet As Double
    Dim intwingNO As Integer
    Dim intDISPLAYSEQNO As Integer
    Dim intUnitCatId As Integer
    Dim intUnitStatus As Integer
    Dim intSanctionStatus As Integer
    ''' <summary>
    ''' These two Date fields and Completion_Date2 are value types and cannot be Nothing, so an
    ''' unassigned one holds the default Date value rather than signalling that no date exists.
    ''' </summary>
    Dim ArchCompletionDate As Date
    Dim GovtCompletionDate As Date
    Dim strUnitType As String
    ''' <summary>
    ''' intArea_1 is an Integer while every other area field is Double, so the first area slot holds
    ''' only whole numbers.
    ''' </summary>
    Dim intArea_1 As Integer
    Dim dblRate_1 As Double
    Dim dblArea_2 As Double
    Dim dblRate_2 As Double
    Dim dblArea_3 As Double
    Dim dblRate_3 As Double
    Dim dblArea_4 As Double
    ''' <summary>
    ''' Areas 5 to 7 have no matching rate field, unlike areas 1 to 4, which pair with dblRate_1 to
    ''' dblRate_4.
    ''' </summary>
    Dim dblArea_5 As Double
    Dim dblArea_6 As Double
    Dim dblArea_7 As Double
    Dim dblRate_4 As Double
    Dim Completion_Date2 As Date
    ''' <summary>
    ''' Each hand-written property below reads and writes one backing field directly, so the next
    ''' get returns a set value unchanged.
    ''' </summary>
    Property RefrenceID() As Integer
        Get
            Return intRefId
        End Get
        Set(ByVal Value As Integer)
            intRefId = Value
        End Set
    End Property
    Property RemarkType() As Integer
        Get
            Return intRemarkType
        End Get
        Set(ByVal Value As Integer)
            intRemarkType = Value
        End Set
    End Property
    Property RemarkId() As Integer
        Get
            Return intREMARKID
        End Get
        Set(ByVal Value As Integer)
            intREMARKID = Value
        End Set
    End Property
    Property Remark() As String
        Get
            Return strREMARK
        End Get
        Set(ByVal Value As String)
            strREMARK = Value
        End Set
    End Property
    Property Iunitno() As Integer
        Get
            Return intIunitno
        End Get
        Set(ByVal Value As Integer)
            intIunitno = Value
        End Set
    End Property
    Property ProjectNo() As Integer
        Get
            Return intProjno
        End Get
        Set(ByVal Value As Integer)
            intProjno = Value
        End Set
    End Property
    Property UnitTypeNo() As Integer
        Get
            Return intUnittypeno
        End Get
        Set(ByVal Value As Integer)
            intUnittypeno = Value
        End Set
    End Property
    Property UnitType() As String
        Get
            Return strUnitType
        End Get
        Set(ByVal Value As String)
            strUnitType = Value
        End Set
    End Property
    Property UnitNo() As String
        Get
            Return strUnitno
        End Get
        Set(ByVal Value As String)
            strUnitno = Value
        End Set
    End Property
    Property BuildNo() As Integer
        Get
            Return intBuildno
        End Get
        Set(ByVal Value As Integer)
            intBuildno = Value
        End Set
    End Property
    Property Floor() As Integer
        Get
            Return intFloor
        End Get
        Set(ByVal Value As Integer)
            intFloor = Value
        End Set
    End Property
    Property Amenities() As String
        Get
            Return strAmenities
        End Get
        Set(ByVal Value As String)
            strAmenities = Value
        End Set
    End Property
    Property Tag() As Integer
        Get
            Return intTag
        End Get
        Set(ByVal Value As Integer)
            intTag = Value
        End Set
    End Property
    Property RoomsId() As Integer
        Get
            Return intRoomsId
        End Get
        Set(ByVal Value As Integer)
            intRoomsId = Value
        End Set
    End Property
    Property Carpet() As Double
        Get
            Return dblCarpet
        End Get

        Set(ByVal Value As Double)
            dblCarpet = Value
        End Set

    End Property
    Property wingNO() As Integer
        Get
            Return intwingNO
        End Get

        Set(ByVal Value As Integer)
            intwingNO = Value
        End Set

    End Property
    Property DISPLAYSEQNO() As Integer
        Get
            Return intDISPLAYSEQNO
        End Get

        Set(ByVal Value As Integer)
            intDISPLAYSEQNO = Value
        End Set

    End Property
    Property UnitCatId() As Integer
        Get
            Return intUnitCatId
        End Get

        Set(ByVal Value As Integer)
            intUnitCatId = Value
        End Set

    End Property
    Property UnitStatus() As Integer
        Get
            Return intUnitStatus
        End Get
        Set(ByVal Value As Integer)
            intUnitStatus = Value
        End Set
    End Property
    Property SanctionStatus() As Integer
        Get
            Return intSanctionStatus
        End Get
        Set(ByVal Value As Integer)
            intSanctionStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Area_1 takes and returns Integer, so a Double must be converted before it is stored here.
    ''' For example, CInt(512.75) gives 513, whereas Area_2 would keep 512.75.
    ''' </summary>
    Property Area_1() As Integer
        Get
            Return intArea_1
        End Get

        Set(ByVal Value As Integer)
            intArea_1 = Value
        End Set
    End Property
    Property Rate_1() As Double
        Get
            Return dblRate_1
        End Get
        Set(ByVal Value As Double)
            dblRate_1 = Value
        End Set
    End Property
    Property Area_2() As Double
        Get
            Return dblArea_2
        End Get
        Set(ByVal Value As Double)
            dblArea_2 = Value
        End Set
    End Property
    Property Rate_2() As Double
        Get
            Return dblRate_2
        End Get
        Set(ByVal Value As Double)
            dblRate_2 = Value
        End Set
    End Property
    Property Area_3() As Double
        Get
            Return dblArea_3
        End Get
        Set(ByVal Value As Double)
            dblArea_3 = Value
        End Set
    End Property
    Property Rate_3() As Double
        Get
            Return dblRate_3
        End Get
        Set(ByVal Value As Double)
            dblRate_3 = Value
        End Set
    End Property
    Property Area_4() As Double
        Get
            Return dblArea_4
        End Get

        Set(ByVal Value As Double)
            dblArea_4 = Value
        End Set
    End Property
    Property Area_5() As Double
        Get
            Return dblArea_5
        End Get

        Set(ByVal Value As Double)
            dblArea_5 = Value
        End Set
    End Property
    Property Area_6() As Double
        Get
            Return dblArea_6
        End Get
        Set(ByVal Value As Double)
            dblArea_6 = Value
        End Set
    End Property
    Property Area_7() As Double
        Get
            Return dblArea_7
        End Get
        Set(ByVal Value As Double)
            dblArea_7 = Value
        End Set
    End Property
    Property Rate_4() As Double
        Get
            Return dblRate_4
        End Get
        Set(ByVal Value As Double)
            dblRate_4 = Value
        End Set
    End Property
    ''' <summary>
    ''' The date properties are named differently from their fields: dtArchCompletion uses
    ''' ArchCompletionDate and dtGovtCompletion uses GovtCompletionDate. Search by either name when
    ''' tracing a date.
    ''' </summary>
    Property dtArchCompletion() As Date
        Get
            Return ArchCompletionDate
        End Get

        Set(ByVal Value As Date)
            ArchCompletionDate = Value
        End Set
    End Property
    Property dtGovtCompletion() As Date
        Get
            Return GovtCompletionDate
        End Get

        Set(ByVal Value As Date)
            GovtCompletionDate = Value
        End Set
    End Property
    ''' <summary>
    ''' CompletionDate2 is independent of the two completion dates above, and nothing here copies or
    ''' compares them.
    ''' </summary>
    Property CompletionDate2() As Date
        Get
            Return Completion_Date2
        End Get

        Set(ByVal Value As Date)
            Completion_Date2 = Value
        End Set
    End Property
    ''' <summary>
    ''' These auto-implemented properties have no field declared above and, like the hand-written
    ''' ones, accept any value.
    ''' </summary>
    Public Property UnitCategoryName As String
    ''' <summary>
    ''' status is an Int32 kept apart from UnitStatus and SanctionStatus. VB names are
    ''' case-insensitive, so no other member in this class can be spelled Status.
    ''' </summary>
    Public Property status As Int32
    Public Property entryDate As Date
    Public Property useName As String
    ''' <summary>
    ''' Areas starts as Nothing because no list is created here, so a caller must assign a List
    ''' before adding to it or iterating over it.
    ''' </summary>
    Public Property Areas As List(Of clsArea)
End Class
