''' <summary>
''' Holds one record's values as plain auto-implemented properties, with no constructor, methods,
''' validation or shared state, so callers set and read any member directly and in any order.
''' Unassigned members keep the language defaults: 0 for each Integer property, Nothing for each
''' String, Date.MinValue for each Date property, and the null character for SiteVisit1 to
''' SiteVisit3. Integer, Date and Char are value types, so an unset member looks the same as one
''' explicitly set to its default, and a 0 or Date.MinValue may simply mean unassigned. No range,
''' format or relation between members is checked, so ToEdate may, for instance, be earlier than
''' FromEdate.
''' </summary>
Public Class Enquiry


    Public Property EnquiryID() As Integer

    Public Property EnquiryName() As String

    Public Property Address() As String

    Public Property AddressTemp() As String

    Public Property EnquiryDate() As Date

    Public Property IsNRI() As Boolean

    Public Property BrokerID() As Integer

    Public Property Finance() As Integer

    Public Property HandledBy() As Integer

    Public Property PrefferedLocation() As Integer

    Public Property Occupation() As Integer

    Public Property RefferedProject1() As Integer

    Public Property RefferedProject2() As Integer

    Public Property RefferedUnit1() As Integer

    Public Property RefferedUnit2() As Integer

    Public Property InformationSource() As Integer

    Public Property Age() As Integer

    Public Property ExpectedPossession() As String

    Public Property FamilyMembers() As String

    Public Property PhoneOffice() As String

    Public Property PhoneResidence() As String

    Public Property PurchaseBefore() As String

    Public Property ToiletsRequired() As String

    Public Property CityID() As Integer

    Public Property Pin() As String

    Public Property Mobile() As String

    Public Property Email() As String

    Public Property Organization() As String

    Public Property Income() As String

    Public Property Title() As String

    Public Property LoanRequired() As Integer

    Public Property Loanamount() As Integer

    Public Property FloorID() As Integer

    Public Property BudgetID() As Integer

    Public Property BookedUpto() As Date

    Public Property RoomsID() As Integer

    Public Property Fax() As String

    Public Property Designation() As String

    Public Property PrefferedLocation2() As Integer

    Public Property PrefferedLocation3() As Integer

    Public Property EnquiryTypeID() As Integer

    Public Property ReadyPossession() As Integer

    Public Property UnderConstruction() As Integer

    Public Property Remark() As String

    Public Property ActionTakenID() As Integer

    Public Property FirstQuestionID() As Integer

    Public Property SalesPointsID() As Integer

    Public Property Nationality() As Integer

    Public Property OfficeAddress() As String

    Public Property UnitTypeNo() As Integer

    Public Property ContactPerson() As String

    Public Property BuildingID() As Integer

    Public Property OrganizationID() As Integer

    Public Property PhoneResi2() As String

    Public Property PhoneOffi2() As String

    Public Property Mobile2() As String

    Public Property Email2() As String

    Public Property ProspectLocationID() As Integer

    Public Property AreaRequirementID() As Integer

    Public Property ParkingID() As Integer

    Public Property SOFundingID() As Integer

    Public Property SOEnquiryID() As Integer

    Public Property CommunityID() As Integer

    Public Property Website() As String

    Public Property Luxurious() As Integer

    Public Property NewEnqID() As Integer

    Public Property SiteVisit1() As Char

    Public Property SiteVisit2() As Char

    Public Property SiteVisit3() As Char

    Public Property FinalResult() As Integer

    Public Property Area() As Integer

    Public Property Budget() As Integer

    Public Property PrefferedFloor() As String

    Public Property RoomsRequired() As String

    Public Property AmenityId() As Integer

    Public Property CustomerTypeId() As Integer

    Public Property DecisionWithin() As String

    Public Property FromEdate() As Date

    Public Property ToEdate() As Date

    Public Property FlagEnqBooking() As Integer


End Class
