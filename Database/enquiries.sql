-- Enquiries, follow-ups, audit trail, documents, enquiry alerts and call records
-- (EnquiryDL, CustomerFollowupDL). Masters, employees, logins and projects they join to belong to
-- the other files.

-- Titles and educations offered on the entry form.
CREATE TABLE Title (Title_Id INT AUTO_INCREMENT PRIMARY KEY, Title VARCHAR(20) NOT NULL);
CREATE TABLE Education (Education_Id INT AUTO_INCREMENT PRIMARY KEY, Education VARCHAR(100) NOT NULL, GUID INT NOT NULL DEFAULT 0);
CREATE TABLE Enquiry (
  Enquiry_Id INT AUTO_INCREMENT PRIMARY KEY,
  Enquiry_SrNo VARCHAR(50),
  Title VARCHAR(20),
  Name VARCHAR(200) NOT NULL,
  Address VARCHAR(500),
  Address_Temp VARCHAR(500),
  Office_Address VARCHAR(500),
  EDate DATETIME,
  NRI TINYINT NOT NULL DEFAULT 0,
  Broker_Id INT NOT NULL DEFAULT 0,
  Finance_Id INT NOT NULL DEFAULT 0,
  Employee_Id INT NOT NULL DEFAULT 0,
  Preffered_Location INT NOT NULL DEFAULT 0,
  Preffered_Location2 INT NOT NULL DEFAULT 0,
  Preffered_Location3 INT NOT NULL DEFAULT 0,
  Occupation_Id INT NOT NULL DEFAULT 0,
  Reffered_project1 INT NOT NULL DEFAULT 0,
  Reffered_project2 INT NOT NULL DEFAULT 0,
  Reffered_unit1 INT NOT NULL DEFAULT 0,
  Reffered_unit2 INT NOT NULL DEFAULT 0,
  Information_Source INT NOT NULL DEFAULT 0,
  Age INT NOT NULL DEFAULT 0,
  Expected_Possation VARCHAR(100),
  Family_Members VARCHAR(50),
  Phone_Office VARCHAR(50),
  Phone_Resi VARCHAR(50),
  Phone_Offi2 VARCHAR(50),
  Phone_Resi2 VARCHAR(50),
  Mobile VARCHAR(50),
  Mobile2 VARCHAR(50),
  Email VARCHAR(200),
  Email2 VARCHAR(200),
  Fax VARCHAR(50),
  Website VARCHAR(200),
  Purchase_Before VARCHAR(50),
  Toilets_Required VARCHAR(50),
  City_Id INT NOT NULL DEFAULT 0,
  Pin VARCHAR(20),
  Organization VARCHAR(200),
  Organization_Id INT NOT NULL DEFAULT 0,
  Designation VARCHAR(100),
  Income VARCHAR(50),
  Loan_required INT NOT NULL DEFAULT 0,
  Loan_amount INT NOT NULL DEFAULT 0,
  Floor_Id INT NOT NULL DEFAULT 0,
  Budget_Id INT NOT NULL DEFAULT 0,
  Booked_upto DATETIME,
  Rooms_Id INT NOT NULL DEFAULT 0,
  EnquiryType_Id INT NOT NULL DEFAULT 0,
  Ready_Possession INT NOT NULL DEFAULT 0,
  Under_Construction INT NOT NULL DEFAULT 0,
  Luxurious INT NOT NULL DEFAULT 0,
  Remark VARCHAR(1000),
  ActionTaken_Id INT NOT NULL DEFAULT 0,
  FirstQuestion_Id INT NOT NULL DEFAULT 0,
  SalesPoint_Id INT NOT NULL DEFAULT 0,
  Nationality_Id INT NOT NULL DEFAULT 0,
  UnitType_Id INT NOT NULL DEFAULT 0,
  Contact_Person VARCHAR(200),
  Building_Id INT NOT NULL DEFAULT 0,
  ProspectLocation_Id INT NOT NULL DEFAULT 0,
  AreaRequirement_Id INT NOT NULL DEFAULT 0,
  Parking_Id INT NOT NULL DEFAULT 0,
  SOFunding_Id INT NOT NULL DEFAULT 0,
  SOEnquiry_Id INT NOT NULL DEFAULT 0,
  Community_Id INT NOT NULL DEFAULT 0,
  Spouse_Organization VARCHAR(200),
  Staying_Status INT NOT NULL DEFAULT 0,
  Education_Id INT NOT NULL DEFAULT 0,
  Spouse_Working INT NOT NULL DEFAULT 0,
  EnquiryStage_Id INT NOT NULL DEFAULT 0,
  ProspectGrade_Id INT NOT NULL DEFAULT 0,
  StageChangeDate DATETIME,
  Site_Visit1 CHAR(1),
  Site_Visit2 CHAR(1),
  Site_Visit3 CHAR(1),
  Final_Result INT NOT NULL DEFAULT 0,
  Final_Remark VARCHAR(1000),
  GTC VARCHAR(100),
  CustomerType_Id INT NOT NULL DEFAULT 0,
  KindOfCust VARCHAR(100),
  Booked CHAR(1) NOT NULL DEFAULT 'N',
  Booking_Date DATETIME,
  DecisionWithin VARCHAR(100),
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE Followup (
  Followup_Id INT AUTO_INCREMENT PRIMARY KEY,
  Enquiry_Id INT NOT NULL,
  FollowUp_Date DATETIME,
  Next_FollowUp DATETIME,
  Remark1 VARCHAR(1000),
  Remark2 VARCHAR(1000),
  Remark3 VARCHAR(1000),
  ProspectGrade_Id INT NOT NULL DEFAULT 0,
  EnquiryStage_Id INT NOT NULL DEFAULT 0,
  StageChangeRemark VARCHAR(1000),
  StageChangeDate DATETIME,
  Employee_Id INT NOT NULL DEFAULT 0,
  NextEmployee_Id INT NOT NULL DEFAULT 0,
  Status INT NOT NULL DEFAULT 0,
  FollowupMode_Id INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE FollowupSwitching (
  FollowupSwitching_Id INT AUTO_INCREMENT PRIMARY KEY,
  Followup_Id INT NOT NULL,
  OldEmployee_Id INT NOT NULL,
  NewEmployee_Id INT NOT NULL,
  User_Name VARCHAR(100),
  Comp_Name VARCHAR(100),
  Switch_Date DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
);

CREATE TABLE AuditTrail (
  AuditTrail_Id INT AUTO_INCREMENT PRIMARY KEY,
  Trail_Id INT NOT NULL DEFAULT 0,
  Trail_Type INT NOT NULL,
  User_Name VARCHAR(100),
  Host_Name VARCHAR(100),
  Trail_Date DATETIME,
  Remark VARCHAR(1000),
  Ref_ID INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE DocumentGroup (
  DocumentGroup_Id INT AUTO_INCREMENT PRIMARY KEY,
  DocumentGroup VARCHAR(100) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE Document (
  Document_Id INT AUTO_INCREMENT PRIMARY KEY,
  Document VARCHAR(200) NOT NULL,
  DocumentGroup_Id INT NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

-- Which documents a record (an enquiry, ...: Type) has handed in.
CREATE TABLE DocumentLink (
  DocumentLink_Id INT AUTO_INCREMENT PRIMARY KEY,
  Type INT NOT NULL,
  Ref_ID INT NOT NULL,
  Document_Id INT NOT NULL,
  Status INT NOT NULL DEFAULT 0,
  Remark VARCHAR(1000)
);

CREATE TABLE EnquiryAlert (
  EnquiryAlert_Id INT AUTO_INCREMENT PRIMARY KEY,
  Enquiry_Id INT NOT NULL,
  Event_Id INT NOT NULL,
  Sms_Msg VARCHAR(1000),
  UName VARCHAR(100),
  Is_Sms INT NOT NULL DEFAULT 0,
  Is_Email INT NOT NULL DEFAULT 0,
  Alert_Date DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  GUID INT NOT NULL DEFAULT 0
);

-- Per tenant: search enquiries by the sales tree of the login, click-to-call on or off.
CREATE TABLE Setting (
  Setting_Id INT AUTO_INCREMENT PRIMARY KEY,
  EnquirySearchBy_TreeId INT NOT NULL DEFAULT 0,
  ClickToCall INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL DEFAULT 0
);

-- Calls as the telephony service reports them: the live call, then its call record.
CREATE TABLE Knowlarity_Temp (
  Id INT AUTO_INCREMENT PRIMARY KEY,
  k_api_key VARCHAR(100),
  business_call_type VARCHAR(50),
  agent_number VARCHAR(50),
  call_recording VARCHAR(500),
  call_type VARCHAR(50),
  uuid VARCHAR(100),
  customer_number VARCHAR(50),
  application VARCHAR(50),
  k_number VARCHAR(50),
  knowlarity_number VARCHAR(50),
  event_type VARCHAR(50),
  called VARCHAR(50),
  Enquiry_id INT NOT NULL DEFAULT 0,
  Followup_id INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE Knowlarity_Temp_CDR (
  CDRId INT AUTO_INCREMENT PRIMARY KEY,
  dispnumber VARCHAR(50),
  k_api_key VARCHAR(100),
  business_call_type VARCHAR(50),
  caller_id VARCHAR(50),
  call_type VARCHAR(50),
  start_time DATETIME,
  uuid VARCHAR(100),
  call_duration INT NOT NULL DEFAULT 0,
  destination VARCHAR(50),
  konnect_id VARCHAR(100),
  application VARCHAR(50),
  end_time DATETIME,
  resource_url VARCHAR(500),
  type VARCHAR(50),
  timezone_offset VARCHAR(20),
  Enquiry_id INT NOT NULL DEFAULT 0,
  Followup_id INT NOT NULL DEFAULT 0,
  Recording_url VARCHAR(500),
  APISourceId INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL DEFAULT 0
);

DELIMITER //

-- ---------------------------------------------------------------- recording an enquiry

-- New enquiry when Enquiry_id is 0, else an edit; NewEnqID gives the enquiry's id back.
CREATE PROCEDURE SP_Enquiry_InsertUpdate(
  IN Enquiry_id INT, IN Name VARCHAR(200), IN Address VARCHAR(500), IN Address_Temp VARCHAR(500),
  IN EDate DATETIME, IN NRI TINYINT, IN Broker INT, IN Finance INT, IN Handled_By INT,
  IN Preffered_Location INT, IN Occupation INT, IN Reffered_project1 INT, IN Reffered_project2 INT,
  IN Reffered_unit1 INT, IN Reffered_unit2 INT, IN Information_Source INT, IN Age INT,
  IN Expected_Possation VARCHAR(100), IN Family_Members VARCHAR(50), IN Phone_Office VARCHAR(50),
  IN Phone_Resi VARCHAR(50), IN Purchase_Before VARCHAR(50), IN Toilets_Required VARCHAR(50),
  IN City_id INT, IN Pin VARCHAR(20), IN Mobile VARCHAR(50), IN Email VARCHAR(200),
  IN Organization VARCHAR(200), IN Income VARCHAR(50), IN Title VARCHAR(20), IN Loan_required INT,
  IN Loan_amount INT, IN Floor_id INT, IN Budget_id INT, IN Booked_upto DATETIME, IN Rooms_id INT,
  IN Fax VARCHAR(50), IN Designation VARCHAR(100), IN Preffered_Location2 INT,
  IN Preffered_Location3 INT, IN Enquirytype_id INT, IN Ready_Possession INT,
  IN Under_Construction INT, IN Remark VARCHAR(1000), IN Actiontaken_id INT, IN FirstQuestion_Id INT,
  IN SalesPoints_Id INT, IN Nationality INT, IN Office_Address VARCHAR(500), IN UnitType_No INT,
  IN Contact_Person VARCHAR(200), IN Bldg_Id INT, IN Organization_id INT, IN Phone_Resi2 VARCHAR(50),
  IN Phone_Offi2 VARCHAR(50), IN Mobile2 VARCHAR(50), IN Email2 VARCHAR(200),
  IN ProspectLocation_Id INT, IN AreaRequirement_Id INT, IN Parking_Id INT, IN SOFunding_Id INT,
  IN SOEnquiry_Id INT, IN Community_Id INT, IN Website VARCHAR(200), IN Luxurious INT,
  IN Spouse_Organization VARCHAR(200), IN Staying_Status INT, IN Education_ID INT,
  IN Spouse_Working INT, IN GUID INT, INOUT NewEnqID INT)
BEGIN
  IF Enquiry_id = 0 THEN
    INSERT INTO Enquiry (Name, Address, Address_Temp, EDate, NRI, Broker_Id, Finance_Id, Employee_Id,
      Preffered_Location, Occupation_Id, Reffered_project1, Reffered_project2, Reffered_unit1,
      Reffered_unit2, Information_Source, Age, Expected_Possation, Family_Members, Phone_Office,
      Phone_Resi, Purchase_Before, Toilets_Required, City_Id, Pin, Mobile, Email, Organization,
      Income, Title, Loan_required, Loan_amount, Floor_Id, Budget_Id, Booked_upto, Rooms_Id, Fax,
      Designation, Preffered_Location2, Preffered_Location3, EnquiryType_Id, Ready_Possession,
      Under_Construction, Remark, ActionTaken_Id, FirstQuestion_Id, SalesPoint_Id, Nationality_Id,
      Office_Address, UnitType_Id, Contact_Person, Building_Id, Organization_Id, Phone_Resi2,
      Phone_Offi2, Mobile2, Email2, ProspectLocation_Id, AreaRequirement_Id, Parking_Id,
      SOFunding_Id, SOEnquiry_Id, Community_Id, Website, Luxurious, Spouse_Organization,
      Staying_Status, Education_Id, Spouse_Working, GUID)
    VALUES (Name, Address, Address_Temp, EDate, NRI, Broker, Finance, Handled_By,
      Preffered_Location, Occupation, Reffered_project1, Reffered_project2, Reffered_unit1,
      Reffered_unit2, Information_Source, Age, Expected_Possation, Family_Members, Phone_Office,
      Phone_Resi, Purchase_Before, Toilets_Required, City_id, Pin, Mobile, Email, Organization,
      Income, Title, Loan_required, Loan_amount, Floor_id, Budget_id, Booked_upto, Rooms_id, Fax,
      Designation, Preffered_Location2, Preffered_Location3, Enquirytype_id, Ready_Possession,
      Under_Construction, Remark, Actiontaken_id, FirstQuestion_Id, SalesPoints_Id, Nationality,
      Office_Address, UnitType_No, Contact_Person, Bldg_Id, Organization_id, Phone_Resi2,
      Phone_Offi2, Mobile2, Email2, ProspectLocation_Id, AreaRequirement_Id, Parking_Id,
      SOFunding_Id, SOEnquiry_Id, Community_Id, Website, Luxurious, Spouse_Organization,
      Staying_Status, Education_ID, Spouse_Working, GUID);
    SET NewEnqID = LAST_INSERT_ID();
    UPDATE Enquiry e SET e.Enquiry_SrNo = NewEnqID WHERE e.Enquiry_Id = NewEnqID;
  ELSE
    UPDATE Enquiry e SET e.Name = Name, e.Address = Address, e.Address_Temp = Address_Temp,
      e.EDate = EDate, e.NRI = NRI, e.Broker_Id = Broker, e.Finance_Id = Finance,
      e.Employee_Id = Handled_By, e.Preffered_Location = Preffered_Location,
      e.Occupation_Id = Occupation, e.Reffered_project1 = Reffered_project1,
      e.Reffered_project2 = Reffered_project2, e.Reffered_unit1 = Reffered_unit1,
      e.Reffered_unit2 = Reffered_unit2, e.Information_Source = Information_Source, e.Age = Age,
      e.Expected_Possation = Expected_Possation, e.Family_Members = Family_Members,
      e.Phone_Office = Phone_Office, e.Phone_Resi = Phone_Resi, e.Purchase_Before = Purchase_Before,
      e.Toilets_Required = Toilets_Required, e.City_Id = City_id, e.Pin = Pin, e.Mobile = Mobile,
      e.Email = Email, e.Organization = Organization, e.Income = Income, e.Title = Title,
      e.Loan_required = Loan_required, e.Loan_amount = Loan_amount, e.Floor_Id = Floor_id,
      e.Budget_Id = Budget_id, e.Booked_upto = Booked_upto, e.Rooms_Id = Rooms_id, e.Fax = Fax,
      e.Designation = Designation, e.Preffered_Location2 = Preffered_Location2,
      e.Preffered_Location3 = Preffered_Location3, e.EnquiryType_Id = Enquirytype_id,
      e.Ready_Possession = Ready_Possession, e.Under_Construction = Under_Construction,
      e.Remark = Remark, e.ActionTaken_Id = Actiontaken_id, e.FirstQuestion_Id = FirstQuestion_Id,
      e.SalesPoint_Id = SalesPoints_Id, e.Nationality_Id = Nationality,
      e.Office_Address = Office_Address, e.UnitType_Id = UnitType_No,
      e.Contact_Person = Contact_Person, e.Building_Id = Bldg_Id, e.Organization_Id = Organization_id,
      e.Phone_Resi2 = Phone_Resi2, e.Phone_Offi2 = Phone_Offi2, e.Mobile2 = Mobile2,
      e.Email2 = Email2, e.ProspectLocation_Id = ProspectLocation_Id,
      e.AreaRequirement_Id = AreaRequirement_Id, e.Parking_Id = Parking_Id,
      e.SOFunding_Id = SOFunding_Id, e.SOEnquiry_Id = SOEnquiry_Id, e.Community_Id = Community_Id,
      e.Website = Website, e.Luxurious = Luxurious, e.Spouse_Organization = Spouse_Organization,
      e.Staying_Status = Staying_Status, e.Education_Id = Education_ID,
      e.Spouse_Working = Spouse_Working
    WHERE e.Enquiry_Id = Enquiry_id;
    SET NewEnqID = Enquiry_id;
  END IF;
END //

CREATE PROCEDURE SP_Web_GetEnquiry(IN Enquiry_id INT)
BEGIN
  SELECT e.* FROM Enquiry e WHERE e.Enquiry_Id = Enquiry_id;
END //

-- How many other enquiries of the tenant already carry the name.
CREATE PROCEDURE SP_Web_Enquiry_Count(IN Name VARCHAR(200), IN Enquiry_id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM Enquiry e WHERE e.Name = Name AND e.Enquiry_Id <> Enquiry_id AND e.GUID = GUID;
END //

-- Closes the enquiry with a final result (EnquiryDL and CustomerFollowupDL both call it).
CREATE PROCEDURE SP_Enquiry_Cancel(IN Enquiry_id INT, IN Final_Result INT)
BEGIN
  UPDATE Enquiry e SET e.Final_Result = Final_Result WHERE e.Enquiry_Id = Enquiry_id;
END //

CREATE PROCEDURE SP_Enquiry_Open(IN Enquiry_id INT)
BEGIN
  UPDATE Enquiry e SET e.Final_Result = 0 WHERE e.Enquiry_Id = Enquiry_id;
END //

CREATE PROCEDURE SP_AuditTrail_Insert(IN Trail_Id INT, IN Trail_Type INT, IN User_Name VARCHAR(100),
  IN Host_Name VARCHAR(100), IN Trail_Date DATETIME, IN Remark VARCHAR(1000), IN Ref_ID INT, IN GUID INT)
BEGIN
  INSERT INTO AuditTrail (Trail_Id, Trail_Type, User_Name, Host_Name, Trail_Date, Remark, Ref_ID, GUID)
  VALUES (Trail_Id, Trail_Type, User_Name, Host_Name, Trail_Date, Remark, Ref_ID, GUID);
END //

CREATE PROCEDURE SP_ENQUIRY_ALERT_INSERT(IN enquiry_id INT, IN event_id INT, IN Sms_Msg VARCHAR(1000),
  IN uname VARCHAR(100), IN Is_Sms INT, IN Is_Email INT)
BEGIN
  INSERT INTO EnquiryAlert (Enquiry_Id, Event_Id, Sms_Msg, UName, Is_Sms, Is_Email, GUID)
  SELECT e.Enquiry_Id, event_id, Sms_Msg, uname, Is_Sms, Is_Email, e.GUID
  FROM Enquiry e WHERE e.Enquiry_Id = enquiry_id;
END //

-- Marks one document of a group as handed in (Status) for a record; a second call updates it.
CREATE PROCEDURE SP_Document_Link_InsertUpdate(IN Type INT, IN Ref_ID INT, IN Document_ID INT,
  IN Status INT, IN Remark VARCHAR(1000))
BEGIN
  IF EXISTS (SELECT 1 FROM DocumentLink l WHERE l.Type = Type AND l.Ref_ID = Ref_ID AND l.Document_Id = Document_ID) THEN
    UPDATE DocumentLink l SET l.Status = Status, l.Remark = Remark
    WHERE l.Type = Type AND l.Ref_ID = Ref_ID AND l.Document_Id = Document_ID;
  ELSE
    INSERT INTO DocumentLink (Type, Ref_ID, Document_Id, Status, Remark)
    VALUES (Type, Ref_ID, Document_ID, Status, Remark);
  END IF;
END //

-- The documents of a group, each with what the record has handed in (Status 0 when nothing).
CREATE PROCEDURE Sp_web_GetDocumentListGroupWise(IN group_id INT, IN Ref_ID INT)
BEGIN
  SELECT d.Document_Id, d.Document, IFNULL(l.Status, 0) AS Status, l.Remark
  FROM Document d LEFT JOIN DocumentLink l ON l.Document_Id = d.Document_Id AND l.Ref_ID = Ref_ID
  WHERE d.DocumentGroup_Id = group_id ORDER BY d.Document;
END //

CREATE PROCEDURE Sp_web_GetDocumentGroupList(IN GUID INT)
BEGIN
  SELECT g.DocumentGroup_Id, g.DocumentGroup FROM DocumentGroup g WHERE g.GUID = GUID ORDER BY g.DocumentGroup;
END //

-- Open, unbooked enquiries that asked for the project: who a unit may be held for.
CREATE PROCEDURE SP_Web_GetCustNameforTempBooking(IN Projno INT, IN unit INT, IN GUID INT)
BEGIN
  SELECT e.Enquiry_Id, e.Name FROM Enquiry e
  WHERE e.GUID = GUID AND Projno IN (e.Reffered_project1, e.Reffered_project2)
    AND e.Final_Result = 0 AND e.Booked <> 'Y'
  ORDER BY e.Name;
END //

CREATE PROCEDURE SP_Web_EnquiryName_Show(IN GUID INT)
BEGIN
  SELECT e.Enquiry_Id, e.Name FROM Enquiry e WHERE e.GUID = GUID ORDER BY e.Name;
END //

-- The project, its buildings, and its units.
CREATE PROCEDURE SP_Web_TreeviewProjects(IN projno INT, IN GUID INT)
BEGIN
  SELECT p.Project_Id, p.Project FROM Project p WHERE p.Project_Id = projno AND p.GUID = GUID;
  SELECT b.Building_Id, b.Building FROM Building b JOIN Project p ON p.Project_Id = b.Project_Id
  WHERE b.Project_Id = projno AND p.GUID = GUID ORDER BY b.Building;
  SELECT u.Unit_Id, u.Building_Id, u.Unit FROM Unit u JOIN Project p ON p.Project_Id = u.Project_Id
  WHERE u.Project_Id = projno AND p.GUID = GUID ORDER BY u.Building_Id, u.Unit;
END //

-- The rights the login's category holds on the menu (right) given: a row means yes.
CREATE PROCEDURE SP_Web_CheckUserRight(IN PCUSer_Name VARCHAR(100), IN rightid INT, IN GUID INT)
BEGIN
  SELECT l.Login_Id, r.Menu_Id, r.Permission FROM Login l JOIN MenuRights r ON r.Cat_Id = l.Cat_Id
  WHERE l.LoginName = PCUSer_Name AND l.GUID = GUID AND r.Menu_Id = rightid AND r.Permission = 1;
END //

-- ---------------------------------------------------------------- lookups for the entry form

-- Every list the entry form offers, one result set each, in this order: cities, locations,
-- nationalities, occupations, organizations, rooms, budgets, finance, enquiry types, brokers,
-- actions taken, first questions, projects, sales points, employees, sources of enquiry.
CREATE PROCEDURE SP_Web_Enquiry_Master_Show(IN RoleId VARCHAR(100), IN GUID INT)
BEGIN
  CALL SP_Web_GetCityList(GUID);
  CALL SP_Web_GetLocationList(GUID);
  CALL SP_Web_GetNationalityList(GUID);
  CALL SP_Web_GetOccupationList(GUID);
  CALL SP_Web_GetOrganizationList(GUID);
  CALL SP_Web_GetRoomsList(GUID);
  CALL SP_Web_GetBudgetList(GUID);
  CALL SP_Web_GetFinanceList(GUID);
  CALL SP_Web_GetEnquirytypeList(GUID);
  CALL SP_Web_GetBrokerList(GUID);
  CALL SP_Web_GetAction_TakenList(GUID);
  CALL SP_Web_GetFirstQuestionList(GUID);
  CALL SP_Web_GetProjectsList(RoleId, GUID);
  CALL SP_Web_GetSalesPointsList(GUID);
  CALL SP_Web_GetEmployeeList(GUID);
  CALL SP_Web_GetsourceEnquiryList(GUID);
END //

CREATE PROCEDURE SP_Web_GetCityList(IN GUID INT)
BEGIN
  SELECT m.City_Id, m.City FROM City m WHERE m.GUID = GUID ORDER BY m.City;
END //

-- The prospect locations of a city (all of them when CityId is 0).
CREATE PROCEDURE SP_Web_GetProspectLocationList(IN GUID INT, IN CityId INT)
BEGIN
  SELECT m.ProspectLocation_Id, m.Prospect_Location FROM ProspectLocation m
  WHERE m.GUID = GUID AND (IFNULL(CityId, 0) = 0 OR m.City_Id = CityId) ORDER BY m.Prospect_Location;
END //

CREATE PROCEDURE SP_Web_GetCommunityList(IN GUID INT)
BEGIN
  SELECT m.Community_Id, m.Community FROM Community m WHERE m.GUID = GUID ORDER BY m.Community;
END //

CREATE PROCEDURE SP_Web_GetNationalityList(IN GUID INT)
BEGIN
  SELECT m.Nationality_Id, m.Nationality FROM Nationality m WHERE m.GUID = GUID ORDER BY m.Nationality;
END //

CREATE PROCEDURE SP_Web_GetOccupationList(IN GUID INT)
BEGIN
  SELECT m.Occupation_Id, m.Occupation FROM Occupation m WHERE m.GUID = GUID ORDER BY m.Occupation;
END //

CREATE PROCEDURE SP_Web_GetOrganizationList(IN GUID INT)
BEGIN
  SELECT m.Organization_Id, m.OrgName FROM Organization m WHERE m.GUID = GUID ORDER BY m.OrgName;
END //

CREATE PROCEDURE SP_Web_GetUNITTYPEList(IN GUID INT)
BEGIN
  SELECT m.UnitType_Id, m.UnitType FROM UnitType m ORDER BY m.UnitType;
END //

CREATE PROCEDURE SP_Web_GetRoomsList(IN GUID INT)
BEGIN
  SELECT m.Rooms_Id, m.Rooms FROM Rooms m WHERE m.GUID = GUID ORDER BY m.Rooms;
END //

CREATE PROCEDURE SP_Web_GetArea_RequirementList(IN GUID INT)
BEGIN
  SELECT m.AreaRequirement_Id, m.Area_Requirement FROM AreaRequirement m WHERE m.GUID = GUID ORDER BY m.Area_Requirement;
END //

CREATE PROCEDURE SP_Web_GetParkingList(IN GUID INT)
BEGIN
  SELECT m.Parking_Id, m.Parking FROM Parking m WHERE m.GUID = GUID ORDER BY m.Parking;
END //

-- The floors of the floor master (BuildNo names the building the form shows them for).
CREATE PROCEDURE SP_Web_GetFloorList(IN BuildNo INT, IN GUID INT)
BEGIN
  SELECT m.Floor_Id, m.Floor FROM Floor m WHERE m.GUID = GUID ORDER BY m.Floor_Id;
END //

CREATE PROCEDURE SP_Web_GetBudgetList(IN GUID INT)
BEGIN
  SELECT m.Budget_Id, m.Budget FROM Budget m WHERE m.GUID = GUID ORDER BY m.Budget_Id;
END //

CREATE PROCEDURE SP_Web_GetSourceFundingList(IN GUID INT)
BEGIN
  SELECT m.SOFunding_Id, m.SourceFunding FROM Funding m WHERE m.GUID = GUID ORDER BY m.SourceFunding;
END //

CREATE PROCEDURE SP_Web_GetFinanceList(IN GUID INT)
BEGIN
  SELECT m.Finance_Id, m.Finance FROM Finance m ORDER BY m.Finance;
END //

CREATE PROCEDURE SP_Web_GetEnquirytypeList(IN GUID INT)
BEGIN
  SELECT m.EnquiryType_Id, m.EnquiryType FROM EnquiryType m WHERE m.GUID = GUID ORDER BY m.EnquiryType;
END //

-- The advertisement sources where the enquirer heard of the project (the enquiry's Information_Source).
CREATE PROCEDURE SP_Web_GetSourceList(IN GUID INT)
BEGIN
  SELECT m.Source_Id, m.Source FROM Source m WHERE m.GUID = GUID ORDER BY m.Source;
END //

CREATE PROCEDURE SP_Web_GetSourceofInfoList(IN GUID INT)
BEGIN
  CALL SP_Web_GetSourceList(GUID);
END //

CREATE PROCEDURE SP_Web_GetFirstQuestionList(IN GUID INT)
BEGIN
  SELECT m.FirstQuestion_Id, m.FirstQuestion FROM FirstQuestion m WHERE m.GUID = GUID ORDER BY m.FirstQuestion;
END //

CREATE PROCEDURE SP_Web_GetAction_TakenList(IN GUID INT)
BEGIN
  SELECT m.ActionTaken_Id, m.ActionTaken FROM ActionTaken m WHERE m.GUID = GUID ORDER BY m.ActionTaken;
END //

-- The tenant's projects (RoleId is the login name of the form's user).
CREATE PROCEDURE SP_Web_GetProjectsList(IN RoleId VARCHAR(100), IN GUID INT)
BEGIN
  SELECT m.Project_Id, m.Project FROM Project m WHERE m.GUID = GUID ORDER BY m.Project;
END //

CREATE PROCEDURE SP_Web_GetSalesPointsList(IN GUID INT)
BEGIN
  SELECT m.SalesPoint_Id, m.SalesPoint FROM SalesPoint m WHERE m.GUID = GUID ORDER BY m.SalesPoint;
END //

CREATE PROCEDURE SP_Web_GetTitleList()
BEGIN
  SELECT m.Title_Id, m.Title FROM Title m ORDER BY m.Title_Id;
END //

CREATE PROCEDURE SP_Web_GetsourceEnquiryList(IN GUID INT)
BEGIN
  SELECT m.SOEnquiry_Id, m.SourceEnquiry FROM EnquirySource m WHERE m.GUID = GUID ORDER BY m.SourceEnquiry;
END //

CREATE PROCEDURE SP_Web_GetBuildingsList()
BEGIN
  SELECT m.Building_Id, m.Building, m.Project_Id FROM Building m ORDER BY m.Building;
END //

CREATE PROCEDURE SP_Web_GetEducationList(IN GUID INT)
BEGIN
  SELECT m.Education_Id, m.Education FROM Education m WHERE m.GUID = GUID ORDER BY m.Education;
END //

CREATE PROCEDURE Sp_Web_GetEnquiryStageList(IN GUID INT)
BEGIN
  SELECT m.EnquiryStage_Id, m.EnquiryStage FROM EnquiryStage m WHERE m.GUID = GUID ORDER BY m.EnquiryStage_Id;
END //

-- ---------------------------------------------------------------- searching and analysing

-- One row whose EnquirySearchBy_TreeId = 1 means: enquiries are searched by the sales tree.
CREATE PROCEDURE SP_Web_GetEnquirySearchByTreeID(IN GUID INT)
BEGIN
  SELECT s.EnquirySearchBy_TreeId FROM Setting s WHERE s.GUID = GUID;
END //

-- Whether an employee at Tree_Id stands at the node tree of the sales tree or under it; a NULL
-- node keeps every employee.
CREATE FUNCTION SalesTreeHas(tree VARCHAR(200), Tree_Id VARCHAR(200)) RETURNS INT DETERMINISTIC
BEGIN
  RETURN tree IS NULL OR Tree_Id = tree OR Tree_Id LIKE CONCAT(tree, '.%');
END //

-- The sales-tree node of an employee: NULL for none (0), '-' (no node) for an unknown one.
CREATE FUNCTION EmployeeSalesTree(Employee_Id INT) RETURNS VARCHAR(200) READS SQL DATA
BEGIN
  IF IFNULL(Employee_Id, 0) = 0 THEN
    RETURN NULL;
  END IF;
  RETURN (SELECT IFNULL(MAX(m.Tree_Id), '-') FROM Employee m WHERE m.Employee_Id = Employee_Id);
END //

-- Zero-based page of the enquiries that match every filter given, then the count. A filter left
-- out (NULL) matches all; by the tree, only enquiries handled by the login's employee or those
-- under it in the sales tree.
CREATE PROCEDURE SP_Web_Enquiry_Search(IN Name VARCHAR(200), IN Enquiry_id INT, IN Mobile VARCHAR(50),
  IN Phone_Resi VARCHAR(50), IN Phone_Office VARCHAR(50), IN EStartDate DATETIME, IN EEndDate DATETIME,
  IN Reffered_project INT, IN FetchBookedEnquiries INT, IN FetchOpenEnquiries INT,
  IN EnquirySearchByTreeID INT, IN LoginID INT, IN PageIndex INT, IN PageSize INT,
  IN Booked VARCHAR(10), IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  DECLARE tree VARCHAR(200) DEFAULT NULL;
  IF EnquirySearchByTreeID = 1 THEN
    SELECT IFNULL(MAX(m.Tree_Id), '-') INTO tree FROM Employee m WHERE m.Login_Id = LoginID;
  END IF;
  DROP TEMPORARY TABLE IF EXISTS EnquiryFound;
  CREATE TEMPORARY TABLE EnquiryFound AS
  SELECT e.Enquiry_Id, e.Name, e.EDate, e.Mobile, e.Phone_Resi, e.Phone_Office, e.Email,
         e.Reffered_project1, e.Employee_Id, e.Booked, e.Final_Result
  FROM Enquiry e LEFT JOIN Employee m ON m.Employee_Id = e.Employee_Id
  WHERE e.GUID = GUID
    AND (Name IS NULL OR e.Name LIKE CONCAT('%', Name, '%'))
    AND (Enquiry_id IS NULL OR e.Enquiry_Id = Enquiry_id)
    AND (Mobile IS NULL OR e.Mobile LIKE CONCAT('%', Mobile, '%') OR e.Mobile2 LIKE CONCAT('%', Mobile, '%'))
    AND (Phone_Resi IS NULL OR e.Phone_Resi LIKE CONCAT('%', Phone_Resi, '%') OR e.Phone_Resi2 LIKE CONCAT('%', Phone_Resi, '%'))
    AND (Phone_Office IS NULL OR e.Phone_Office LIKE CONCAT('%', Phone_Office, '%') OR e.Phone_Offi2 LIKE CONCAT('%', Phone_Office, '%'))
    AND (EStartDate IS NULL OR e.EDate >= EStartDate)
    AND (EEndDate IS NULL OR DATE(e.EDate) <= DATE(EEndDate))
    AND (Reffered_project IS NULL OR Reffered_project IN (e.Reffered_project1, e.Reffered_project2))
    AND (FetchBookedEnquiries IS NULL OR (FetchBookedEnquiries = 1 AND e.Booked = 'Y')
         OR (FetchOpenEnquiries = 1 AND e.Booked <> 'Y'))
    AND (IFNULL(Booked, '') = '' OR e.Booked = Booked)
    AND SalesTreeHas(tree, m.Tree_Id);
  SELECT * FROM EnquiryFound f ORDER BY f.Enquiry_Id LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM EnquiryFound;
  DROP TEMPORARY TABLE EnquiryFound;
END //

-- As SP_Web_Enquiry_Search, with every filter given: empty text, id 0 and dates before 1900
-- match all; TreeId keeps the enquiries handled by employees under that node of the sales tree,
-- Employee_Id those handled by that employee or those under it (0 keeps all).
CREATE PROCEDURE SP_Web_Enquiry_Search_New(IN Name VARCHAR(200), IN Enquiry_id INT,
  IN Mobile VARCHAR(50), IN Phone_Office VARCHAR(50), IN Phone_Resi VARCHAR(50),
  IN EStartDate DATETIME, IN EEndDate DATETIME, IN Reffered_project INT, IN Booked VARCHAR(10),
  IN TreeId VARCHAR(200), IN PageIndex INT, IN PageSize INT, IN GUID INT, IN Employee_Id INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  DECLARE tree VARCHAR(200) DEFAULT EmployeeSalesTree(Employee_Id);
  DROP TEMPORARY TABLE IF EXISTS EnquiryFound;
  CREATE TEMPORARY TABLE EnquiryFound AS
  SELECT e.Enquiry_Id, e.Name, e.EDate, e.Mobile, e.Phone_Resi, e.Phone_Office, e.Email,
         e.Reffered_project1, e.Employee_Id, m.Employee_Name, e.Booked, e.Final_Result
  FROM Enquiry e LEFT JOIN Employee m ON m.Employee_Id = e.Employee_Id
  WHERE e.GUID = GUID
    AND (IFNULL(Name, '') = '' OR e.Name LIKE CONCAT('%', Name, '%'))
    AND (IFNULL(Enquiry_id, 0) = 0 OR e.Enquiry_Id = Enquiry_id)
    AND (IFNULL(Mobile, '') = '' OR e.Mobile LIKE CONCAT('%', Mobile, '%') OR e.Mobile2 LIKE CONCAT('%', Mobile, '%'))
    AND (IFNULL(Phone_Office, '') = '' OR e.Phone_Office LIKE CONCAT('%', Phone_Office, '%') OR e.Phone_Offi2 LIKE CONCAT('%', Phone_Office, '%'))
    AND (IFNULL(Phone_Resi, '') = '' OR e.Phone_Resi LIKE CONCAT('%', Phone_Resi, '%') OR e.Phone_Resi2 LIKE CONCAT('%', Phone_Resi, '%'))
    AND (IFNULL(EStartDate, '0001-01-01') < '1900-01-01' OR e.EDate >= EStartDate)
    AND (IFNULL(EEndDate, '0001-01-01') < '1900-01-01' OR DATE(e.EDate) <= DATE(EEndDate))
    AND (IFNULL(Reffered_project, 0) = 0 OR Reffered_project IN (e.Reffered_project1, e.Reffered_project2))
    AND (IFNULL(Booked, '') = '' OR e.Booked = Booked)
    AND SalesTreeHas(NULLIF(TreeId, ''), m.Tree_Id)
    AND SalesTreeHas(tree, m.Tree_Id);
  SELECT * FROM EnquiryFound f ORDER BY f.Enquiry_Id LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM EnquiryFound;
  DROP TEMPORARY TABLE EnquiryFound;
END //

-- Zero-based page of the enquiries that match every filter set (0, empty text or no date match
-- all), then the count. Employee_Id keeps the enquiries handled by that employee or those under
-- it in the sales tree; FlagEnqBooking 1 keeps the booked ones, 2 the others.
CREATE PROCEDURE SP_Web_EnquiryAnalysis_Details(IN SOEnquiry_Id INT, IN Handled_By INT, IN Broker INT,
  IN Preffered_Location INT, IN UnitType_No INT, IN Budget_id INT, IN Actiontaken_id INT,
  IN Organization_id INT, IN Community_Id INT, IN Occupation_id INT, IN Enquirytype_id INT,
  IN Rooms_id INT, IN Ready_Possession INT, IN Under_Construction INT, IN Luxurious INT,
  IN Final_Result INT, IN Email VARCHAR(200), IN CustType_Id INT, IN SOFunding_Id INT,
  IN Reffered_project1 INT, IN Reffered_project2 INT, IN AreaRequirement_Id INT,
  IN DecisionWithin VARCHAR(100), IN SalesPoints_Id INT, IN Mobile VARCHAR(50), IN Age INT,
  IN Site_Visit1 VARCHAR(1), IN Site_Visit2 VARCHAR(1), IN Site_Visit3 VARCHAR(1),
  IN Information_Source INT, IN Bldg_Id INT, IN Parking_Id INT, IN Loan_required INT,
  IN Finance_id INT, IN Name VARCHAR(200), IN Phone_Resi VARCHAR(50), IN NRI TINYINT,
  IN ProspectLocation_Id INT, IN Floor_id INT, IN FirstQuestion_Id INT, IN City_id INT,
  IN Nationality INT, IN FromEdate DATETIME, IN ToEdate DATETIME, IN FlagEnqBooking INT,
  IN PageIndex INT, IN PageSize INT, IN EnquiryStage_Id INT, IN ProspectGrade_Id INT,
  IN StageFromDate DATETIME, IN StageToDate DATETIME, IN CreatedBy INT, IN GUID INT,
  IN Employee_Id INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  DECLARE tree VARCHAR(200) DEFAULT EmployeeSalesTree(Employee_Id);
  DROP TEMPORARY TABLE IF EXISTS EnquiryFound;
  CREATE TEMPORARY TABLE EnquiryFound AS
  SELECT e.Enquiry_Id, e.Name, e.EDate, e.Mobile, e.Email, e.Phone_Resi, e.Employee_Id,
         m.Employee_Name, e.EnquiryStage_Id, e.ProspectGrade_Id, e.Final_Result, e.Booked
  FROM Enquiry e LEFT JOIN Employee m ON m.Employee_Id = e.Employee_Id
  WHERE e.GUID = GUID
    AND (IFNULL(SOEnquiry_Id, 0) = 0 OR e.SOEnquiry_Id = SOEnquiry_Id)
    AND (IFNULL(Handled_By, 0) = 0 OR e.Employee_Id = Handled_By)
    AND (IFNULL(Broker, 0) = 0 OR e.Broker_Id = Broker)
    AND (IFNULL(Preffered_Location, 0) = 0 OR Preffered_Location IN (e.Preffered_Location, e.Preffered_Location2, e.Preffered_Location3))
    AND (IFNULL(UnitType_No, 0) = 0 OR e.UnitType_Id = UnitType_No)
    AND (IFNULL(Budget_id, 0) = 0 OR e.Budget_Id = Budget_id)
    AND (IFNULL(Actiontaken_id, 0) = 0 OR e.ActionTaken_Id = Actiontaken_id)
    AND (IFNULL(Organization_id, 0) = 0 OR e.Organization_Id = Organization_id)
    AND (IFNULL(Community_Id, 0) = 0 OR e.Community_Id = Community_Id)
    AND (IFNULL(Occupation_id, 0) = 0 OR e.Occupation_Id = Occupation_id)
    AND (IFNULL(Enquirytype_id, 0) = 0 OR e.EnquiryType_Id = Enquirytype_id)
    AND (IFNULL(Rooms_id, 0) = 0 OR e.Rooms_Id = Rooms_id)
    AND (IFNULL(Ready_Possession, 0) = 0 OR e.Ready_Possession = Ready_Possession)
    AND (IFNULL(Under_Construction, 0) = 0 OR e.Under_Construction = Under_Construction)
    AND (IFNULL(Luxurious, 0) = 0 OR e.Luxurious = Luxurious)
    AND (IFNULL(Final_Result, 0) = 0 OR e.Final_Result = Final_Result)
    AND (IFNULL(Email, '') = '' OR e.Email LIKE CONCAT('%', Email, '%'))
    AND (IFNULL(CustType_Id, 0) = 0 OR e.CustomerType_Id = CustType_Id)
    AND (IFNULL(SOFunding_Id, 0) = 0 OR e.SOFunding_Id = SOFunding_Id)
    AND (IFNULL(Reffered_project1, 0) = 0 OR e.Reffered_project1 = Reffered_project1)
    AND (IFNULL(Reffered_project2, 0) = 0 OR e.Reffered_project2 = Reffered_project2)
    AND (IFNULL(AreaRequirement_Id, 0) = 0 OR e.AreaRequirement_Id = AreaRequirement_Id)
    AND (IFNULL(DecisionWithin, '') = '' OR e.DecisionWithin = DecisionWithin)
    AND (IFNULL(SalesPoints_Id, 0) = 0 OR e.SalesPoint_Id = SalesPoints_Id)
    AND (IFNULL(Mobile, '') = '' OR e.Mobile LIKE CONCAT('%', Mobile, '%') OR e.Mobile2 LIKE CONCAT('%', Mobile, '%'))
    AND (IFNULL(Age, 0) = 0 OR e.Age = Age)
    AND (IFNULL(Site_Visit1, CHAR(0)) IN ('', CHAR(0)) OR e.Site_Visit1 = Site_Visit1)
    AND (IFNULL(Site_Visit2, CHAR(0)) IN ('', CHAR(0)) OR e.Site_Visit2 = Site_Visit2)
    AND (IFNULL(Site_Visit3, CHAR(0)) IN ('', CHAR(0)) OR e.Site_Visit3 = Site_Visit3)
    AND (IFNULL(Information_Source, 0) = 0 OR e.Information_Source = Information_Source)
    AND (IFNULL(Bldg_Id, 0) = 0 OR e.Building_Id = Bldg_Id)
    AND (IFNULL(Parking_Id, 0) = 0 OR e.Parking_Id = Parking_Id)
    AND (IFNULL(Loan_required, 0) = 0 OR e.Loan_required = Loan_required)
    AND (IFNULL(Finance_id, 0) = 0 OR e.Finance_Id = Finance_id)
    AND (IFNULL(Name, '') = '' OR e.Name LIKE CONCAT('%', Name, '%'))
    AND (IFNULL(Phone_Resi, '') = '' OR e.Phone_Resi LIKE CONCAT('%', Phone_Resi, '%'))
    AND (IFNULL(NRI, 0) = 0 OR e.NRI = NRI)
    AND (IFNULL(ProspectLocation_Id, 0) = 0 OR e.ProspectLocation_Id = ProspectLocation_Id)
    AND (IFNULL(Floor_id, 0) = 0 OR e.Floor_Id = Floor_id)
    AND (IFNULL(FirstQuestion_Id, 0) = 0 OR e.FirstQuestion_Id = FirstQuestion_Id)
    AND (IFNULL(City_id, 0) = 0 OR e.City_Id = City_id)
    AND (IFNULL(Nationality, 0) = 0 OR e.Nationality_Id = Nationality)
    AND (FromEdate IS NULL OR e.EDate >= FromEdate)
    AND (ToEdate IS NULL OR DATE(e.EDate) <= DATE(ToEdate))
    AND (IFNULL(FlagEnqBooking, 0) = 0 OR (FlagEnqBooking = 1 AND e.Booked = 'Y') OR (FlagEnqBooking = 2 AND e.Booked <> 'Y'))
    AND (IFNULL(EnquiryStage_Id, 0) = 0 OR e.EnquiryStage_Id = EnquiryStage_Id)
    AND (IFNULL(ProspectGrade_Id, 0) = 0 OR e.ProspectGrade_Id = ProspectGrade_Id)
    AND (StageFromDate IS NULL OR e.StageChangeDate >= StageFromDate)
    AND (StageToDate IS NULL OR DATE(e.StageChangeDate) <= DATE(StageToDate))
    AND SalesTreeHas(tree, m.Tree_Id);
  SELECT * FROM EnquiryFound f ORDER BY f.Enquiry_Id LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM EnquiryFound;
  DROP TEMPORARY TABLE EnquiryFound;
END //

-- ---------------------------------------------------------------- importing enquiries

-- One spreadsheet row: the enquiry (masters found by name in the sales executive's tenant) and
-- its first follow-up. Gives back the new enquiry's id as text in `new`.
CREATE PROCEDURE Sp_ImportFromExcel(IN SourceofEnquiry VARCHAR(200), IN EnquiryStageId INT,
  IN SRNO VARCHAR(50), IN InquiryType VARCHAR(200), IN Project VARCHAR(200), IN InqDt DATETIME,
  IN Name VARCHAR(200), IN Place VARCHAR(500), IN OffPhone VARCHAR(50), IN ResPhone VARCHAR(50),
  IN MoblNo VARCHAR(50), IN Email VARCHAR(200), IN UnitType VARCHAR(200), IN Rooms VARCHAR(200),
  IN Budget VARCHAR(200), IN Occupation VARCHAR(200), IN SourceOfFund VARCHAR(200),
  IN Community VARCHAR(200), IN BrokerAssisted VARCHAR(200), IN BrokerPhNo VARCHAR(50),
  IN BrokerMobNo VARCHAR(50), IN Comment VARCHAR(1000), IN Grade VARCHAR(200),
  IN SourceOfInfo VARCHAR(200), IN SalesExecutiveID INT, IN FollowUpActionDt DATETIME,
  IN FollowUpComments VARCHAR(1000), IN ReminderDays INT, IN FolloupAssignedTo INT,
  IN Organization VARCHAR(200), IN Designation VARCHAR(100), IN ResAddress VARCHAR(500),
  IN OfficeMobile VARCHAR(50), IN OfficeEmail VARCHAR(200), IN SpouseWorking INT,
  IN SpouseCompany VARCHAR(200), IN CurrentlyStaying INT, IN BrokerAddress VARCHAR(500),
  IN BrokerUniqueCode VARCHAR(100), INOUT new VARCHAR(255))
BEGIN
  DECLARE tenant INT DEFAULT 0;
  DECLARE enquiryId INT;
  SELECT IFNULL(MAX(m.GUID), 0) INTO tenant FROM Employee m WHERE m.Employee_Id = SalesExecutiveID;
  INSERT INTO Enquiry (Enquiry_SrNo, Name, EDate, Address, Address_Temp, Phone_Office, Phone_Resi,
    Mobile, Mobile2, Email, Email2, Organization, Designation, Remark, Employee_Id,
    Spouse_Working, Spouse_Organization, Staying_Status, EnquiryStage_Id, SOEnquiry_Id,
    EnquiryType_Id, Reffered_project1, UnitType_Id, Rooms_Id, Budget_Id, Occupation_Id,
    SOFunding_Id, Community_Id, Broker_Id, ProspectGrade_Id, Information_Source, GUID)
  VALUES (SRNO, Name, InqDt, ResAddress, Place, OffPhone, ResPhone, MoblNo, OfficeMobile, Email,
    OfficeEmail, Organization, Designation, Comment, SalesExecutiveID, IFNULL(SpouseWorking, 0),
    SpouseCompany, IFNULL(CurrentlyStaying, 0), IFNULL(EnquiryStageId, 0),
    IFNULL((SELECT MAX(m.SOEnquiry_Id) FROM EnquirySource m WHERE m.SourceEnquiry = SourceofEnquiry AND m.GUID = tenant), 0),
    IFNULL((SELECT MAX(m.EnquiryType_Id) FROM EnquiryType m WHERE m.EnquiryType = InquiryType AND m.GUID = tenant), 0),
    IFNULL((SELECT MAX(m.Project_Id) FROM Project m WHERE m.Project = Project AND m.GUID = tenant), 0),
    IFNULL((SELECT MAX(m.UnitType_Id) FROM UnitType m WHERE m.UnitType = UnitType), 0),
    IFNULL((SELECT MAX(m.Rooms_Id) FROM Rooms m WHERE m.Rooms = Rooms AND m.GUID = tenant), 0),
    IFNULL((SELECT MAX(m.Budget_Id) FROM Budget m WHERE m.Budget = Budget AND m.GUID = tenant), 0),
    IFNULL((SELECT MAX(m.Occupation_Id) FROM Occupation m WHERE m.Occupation = Occupation AND m.GUID = tenant), 0),
    IFNULL((SELECT MAX(m.SOFunding_Id) FROM Funding m WHERE m.SourceFunding = SourceOfFund AND m.GUID = tenant), 0),
    IFNULL((SELECT MAX(m.Community_Id) FROM Community m WHERE m.Community = Community AND m.GUID = tenant), 0),
    IFNULL((SELECT MAX(m.Broker_Id) FROM Broker m WHERE m.Broker_Name = BrokerAssisted AND m.GUID = tenant), 0),
    IFNULL((SELECT MAX(m.ProspectGrade_Id) FROM ProspectGrade m WHERE m.CustomerGrade = Grade AND m.GUID = tenant), 0),
    IFNULL((SELECT MAX(m.Source_Id) FROM Source m WHERE m.Source = SourceOfInfo AND m.GUID = tenant), 0),
    tenant);
  SET enquiryId = LAST_INSERT_ID();
  INSERT INTO Followup (Enquiry_Id, FollowUp_Date, Next_FollowUp, Remark1, EnquiryStage_Id,
    ProspectGrade_Id, Employee_Id, NextEmployee_Id, GUID)
  SELECT e.Enquiry_Id, e.EDate, FollowUpActionDt, FollowUpComments, e.EnquiryStage_Id,
    e.ProspectGrade_Id, SalesExecutiveID, IFNULL(FolloupAssignedTo, SalesExecutiveID), tenant
  FROM Enquiry e WHERE e.Enquiry_Id = enquiryId;
  SET new = enquiryId;
END //

-- ---------------------------------------------------------------- follow-ups

-- Lists the follow-up form offers, in this order: enquiry stages, prospect grades, employees,
-- follow-up modes, final results, customer types.
CREATE PROCEDURE Sp_Web_FollowUp_MasterData(IN GUID INT)
BEGIN
  SELECT m.EnquiryStage_Id, m.EnquiryStage FROM EnquiryStage m WHERE m.GUID = GUID ORDER BY m.EnquiryStage_Id;
  SELECT m.ProspectGrade_Id, m.CustomerGrade FROM ProspectGrade m WHERE m.GUID = GUID ORDER BY m.CustomerGrade;
  SELECT m.Employee_Id, m.Employee_Name FROM Employee m WHERE m.GUID = GUID ORDER BY m.Employee_Name;
  SELECT m.FollowupMode_Id, m.FollowupMode FROM FollowupMode m WHERE m.GUID = GUID ORDER BY m.FollowupMode;
  SELECT m.FinalResult_Id, m.FinalResult FROM FinalResult m WHERE m.GUID = GUID ORDER BY m.FinalResult;
  SELECT m.CustomerType_Id, m.CustomerType FROM CustomerType m WHERE m.GUID = GUID ORDER BY m.CustomerType;
END //

-- A new follow-up when Followup_id is 0, else an edit; NewID gives its id back. The enquiry
-- takes on the grade and stage the follow-up sets.
CREATE PROCEDURE SP_Enquiryfollowup_Insert(IN eid INT, IN Fdate DATETIME, IN NextFdate DATETIME,
  IN Remark1 VARCHAR(1000), IN Remark2 VARCHAR(1000), IN Remark3 VARCHAR(1000), IN Followup_id INT,
  IN ProspectGrade_Id INT, IN EnquiryStage_Id INT, IN StageChangeRemark VARCHAR(1000),
  IN StageChangeDate DATETIME, IN Employee_Id INT, IN NextEmployee_Id INT, INOUT NewID INT,
  IN Status INT, IN Followup_Mode_Id INT)
BEGIN
  IF Followup_id = 0 THEN
    INSERT INTO Followup (Enquiry_Id, FollowUp_Date, Next_FollowUp, Remark1, Remark2, Remark3,
      ProspectGrade_Id, EnquiryStage_Id, StageChangeRemark, StageChangeDate, Employee_Id,
      NextEmployee_Id, Status, FollowupMode_Id, GUID)
    SELECT eid, Fdate, NextFdate, Remark1, Remark2, Remark3, ProspectGrade_Id, EnquiryStage_Id,
      StageChangeRemark, StageChangeDate, Employee_Id, NextEmployee_Id, Status, Followup_Mode_Id, e.GUID
    FROM Enquiry e WHERE e.Enquiry_Id = eid;
    SET NewID = LAST_INSERT_ID();
  ELSE
    UPDATE Followup f SET f.FollowUp_Date = Fdate, f.Next_FollowUp = NextFdate, f.Remark1 = Remark1,
      f.Remark2 = Remark2, f.Remark3 = Remark3, f.ProspectGrade_Id = ProspectGrade_Id,
      f.EnquiryStage_Id = EnquiryStage_Id, f.StageChangeRemark = StageChangeRemark,
      f.StageChangeDate = StageChangeDate, f.Employee_Id = Employee_Id,
      f.NextEmployee_Id = NextEmployee_Id, f.Status = Status, f.FollowupMode_Id = Followup_Mode_Id
    WHERE f.Followup_Id = Followup_id;
    SET NewID = Followup_id;
  END IF;
  UPDATE Enquiry e SET
    e.StageChangeDate = IF(EnquiryStage_Id <> 0 AND EnquiryStage_Id <> e.EnquiryStage_Id, StageChangeDate, e.StageChangeDate),
    e.EnquiryStage_Id = IF(EnquiryStage_Id <> 0, EnquiryStage_Id, e.EnquiryStage_Id),
    e.ProspectGrade_Id = IF(ProspectGrade_Id <> 0, ProspectGrade_Id, e.ProspectGrade_Id)
  WHERE e.Enquiry_Id = eid;
END //

-- What the follow-up form records on the enquiry itself: site visits, result, booking.
CREATE PROCEDURE Sp_FollowUpInfo_Update(IN Enquiry_id INT, IN Site_Visit1 VARCHAR(1),
  IN Site_Visit2 VARCHAR(1), IN Site_Visit3 VARCHAR(1), IN Final_Result INT,
  IN Final_Remark VARCHAR(1000), IN GTC VARCHAR(100), IN Custtype INT, IN KindOfCust VARCHAR(100),
  IN Booked VARCHAR(1), IN Booking_Date DATETIME)
BEGIN
  UPDATE Enquiry e SET e.Site_Visit1 = Site_Visit1, e.Site_Visit2 = Site_Visit2,
    e.Site_Visit3 = Site_Visit3, e.Final_Result = Final_Result, e.Final_Remark = Final_Remark,
    e.GTC = GTC, e.CustomerType_Id = Custtype, e.KindOfCust = KindOfCust, e.Booked = Booked,
    e.Booking_Date = Booking_Date
  WHERE e.Enquiry_Id = Enquiry_id;
END //

-- The enquiry, then its follow-ups, oldest first.
CREATE PROCEDURE SP_Web_GetEnquiryDetails(IN enquiry_id INT, IN GUID INT)
BEGIN
  SELECT e.Enquiry_Id, e.Name, e.EDate, e.Mobile, e.Email, e.Employee_Id, m.Employee_Name,
         e.EnquiryStage_Id, e.ProspectGrade_Id, e.Site_Visit1, e.Site_Visit2, e.Site_Visit3,
         e.Final_Result, e.Final_Remark, e.GTC, e.CustomerType_Id, e.KindOfCust, e.Booked, e.Booking_Date
  FROM Enquiry e LEFT JOIN Employee m ON m.Employee_Id = e.Employee_Id
  WHERE e.Enquiry_Id = enquiry_id AND e.GUID = GUID;
  SELECT f.Followup_Id, f.FollowUp_Date, f.Next_FollowUp, f.Remark1, f.Remark2, f.Remark3,
         f.ProspectGrade_Id, f.EnquiryStage_Id, f.StageChangeRemark, f.StageChangeDate,
         f.Employee_Id, m.Employee_Name, f.NextEmployee_Id, f.Status, f.FollowupMode_Id
  FROM Followup f LEFT JOIN Employee m ON m.Employee_Id = f.Employee_Id
  WHERE f.Enquiry_Id = enquiry_id AND f.GUID = GUID ORDER BY f.Followup_Id;
END //

CREATE PROCEDURE SP_Web_GetFollowupEmployeeName(IN Employee_id INT, IN GUID INT)
BEGIN
  SELECT m.Employee_Id, m.Employee_Name FROM Employee m WHERE m.Employee_Id = Employee_id AND m.GUID = GUID;
END //

-- ---------------------------------------------------------------- pending follow-ups

-- Zero-based page of the open enquiries whose latest follow-up is next due between the dates
-- (a date before 1900 sets no bound), then the count. The ID lists are comma separated; NULL
-- or empty matches all. FollowupType "Pending" keeps only enquiries still open (no final
-- result, not booked).
CREATE PROCEDURE SP_Web_Get_Pending_FollowupsNew(IN FollowupType VARCHAR(50), IN FromFollowUpDate DATETIME,
  IN ToFollowUpDate DATETIME, IN PreferedProjectID INT, IN EnquiryStageID VARCHAR(1000),
  IN EnquirySourceID VARCHAR(1000), IN AssignedEmployeeID VARCHAR(1000), IN PageIndex INT,
  IN PageSize INT, IN Flag INT, IN SourceofInfo VARCHAR(1000), IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  DROP TEMPORARY TABLE IF EXISTS FollowupFound;
  CREATE TEMPORARY TABLE FollowupFound AS
  SELECT e.Enquiry_SrNo, e.Name, e.EDate AS Edate, f.FollowUp_Date, g.CustomerGrade, e.Mobile,
         e.Mobile2, e.Phone_Resi, e.Phone_Resi2, e.Phone_Office, e.Phone_Offi2,
         p1.Project AS Projnm1, p2.Project AS Projnm2, b.Broker_Name, b.Broker_PH,
         f.Remark1, f.Remark2, f.Remark3, e.GTC, m.Employee_Name, s.EnquiryStage,
         f.Next_FollowUp AS Next_FollowUp1, se.SourceEnquiry, e.Employee_Id AS Employee_id,
         f.Followup_Id AS FollowUp_Id, pl.Prospect_Location, c.City AS city, o.Occupation,
         bu.Budget, fu.SourceFunding, e.SOEnquiry_Id AS SOEnquiry_Id2,
         f.NextEmployee_Id AS FollowUpEmployee_Id, e.EnquiryStage_Id, e.SOEnquiry_Id,
         e.Reffered_project1, e.Reffered_project2, e.Enquiry_Id
  FROM Enquiry e
  JOIN Followup f ON f.Followup_Id = (SELECT MAX(l.Followup_Id) FROM Followup l WHERE l.Enquiry_Id = e.Enquiry_Id)
  LEFT JOIN ProspectGrade g ON g.ProspectGrade_Id = e.ProspectGrade_Id
  LEFT JOIN Project p1 ON p1.Project_Id = e.Reffered_project1
  LEFT JOIN Project p2 ON p2.Project_Id = e.Reffered_project2
  LEFT JOIN Broker b ON b.Broker_Id = e.Broker_Id
  LEFT JOIN Employee m ON m.Employee_Id = e.Employee_Id
  LEFT JOIN EnquiryStage s ON s.EnquiryStage_Id = e.EnquiryStage_Id
  LEFT JOIN EnquirySource se ON se.SOEnquiry_Id = e.SOEnquiry_Id
  LEFT JOIN ProspectLocation pl ON pl.ProspectLocation_Id = e.ProspectLocation_Id
  LEFT JOIN City c ON c.City_Id = e.City_Id
  LEFT JOIN Occupation o ON o.Occupation_Id = e.Occupation_Id
  LEFT JOIN Budget bu ON bu.Budget_Id = e.Budget_Id
  LEFT JOIN Funding fu ON fu.SOFunding_Id = e.SOFunding_Id
  WHERE e.GUID = GUID
    AND (IFNULL(FollowupType, '') <> 'Pending' OR (e.Final_Result = 0 AND e.Booked <> 'Y'))
    AND (IFNULL(FromFollowUpDate, '0001-01-01') < '1900-01-01' OR DATE(f.Next_FollowUp) >= DATE(FromFollowUpDate))
    AND (IFNULL(ToFollowUpDate, '0001-01-01') < '1900-01-01' OR DATE(f.Next_FollowUp) <= DATE(ToFollowUpDate))
    AND (IFNULL(PreferedProjectID, 0) = 0 OR PreferedProjectID IN (e.Reffered_project1, e.Reffered_project2))
    AND (IFNULL(EnquiryStageID, '') = '' OR FIND_IN_SET(e.EnquiryStage_Id, EnquiryStageID) > 0)
    AND (IFNULL(EnquirySourceID, '') = '' OR FIND_IN_SET(e.SOEnquiry_Id, EnquirySourceID) > 0)
    AND (IFNULL(AssignedEmployeeID, '') = '' OR FIND_IN_SET(f.NextEmployee_Id, AssignedEmployeeID) > 0)
    AND (IFNULL(SourceofInfo, '') = '' OR FIND_IN_SET(e.Information_Source, SourceofInfo) > 0);
  SELECT * FROM FollowupFound f ORDER BY f.Next_FollowUp1, f.Enquiry_Id LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM FollowupFound;
  DROP TEMPORARY TABLE FollowupFound;
END //

-- Hands a follow-up over to another employee and keeps a record of the switch.
CREATE PROCEDURE SP_FollowupSwitching_Insert(IN User_name VARCHAR(100), IN OldEmployee_Id INT,
  IN NewEmployee_Id INT, IN Followup_Id INT, IN Comp_Name VARCHAR(100))
BEGIN
  INSERT INTO FollowupSwitching (Followup_Id, OldEmployee_Id, NewEmployee_Id, User_Name, Comp_Name)
  VALUES (Followup_Id, OldEmployee_Id, NewEmployee_Id, User_name, Comp_Name);
  UPDATE Followup f SET f.NextEmployee_Id = NewEmployee_Id WHERE f.Followup_Id = Followup_Id;
END //

CREATE PROCEDURE SP_Web_GetLoginDetailsForFollowup(IN loginname VARCHAR(100), IN GUID INT)
BEGIN
  SELECT l.Login_Id, l.LoginName, l.Cat_Id FROM Login l WHERE l.LoginName = loginname AND l.GUID = GUID;
END //

-- ---------------------------------------------------------------- calls

-- Calls nobody answered (no duration), newest first.
CREATE PROCEDURE SP_Web_GetMissedCalls()
BEGIN
  SELECT c.CDRId, c.caller_id, c.call_type, c.start_time, c.destination, c.Enquiry_id, c.Followup_id, c.GUID
  FROM Knowlarity_Temp_CDR c WHERE c.call_duration = 0 ORDER BY c.start_time DESC, c.CDRId DESC;
END //

-- Zero-based page (Page) of the missed calls of a call type and agent between the dates, then the count.
CREATE PROCEDURE SP_Web_GetMissedCallEntries(IN Call_Type VARCHAR(50), IN Agent VARCHAR(50),
  IN FromDate DATETIME, IN ToDate DATETIME, IN Page INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT Page * PageSize;
  SELECT c.CDRId, c.caller_id, c.call_type, c.start_time, c.destination, c.Enquiry_id, c.Followup_id
  FROM Knowlarity_Temp_CDR c
  WHERE c.GUID = GUID AND c.call_duration = 0
    AND (IFNULL(Call_Type, '') = '' OR c.call_type = Call_Type)
    AND (IFNULL(Agent, '') = '' OR c.destination = Agent)
    AND DATE(c.start_time) BETWEEN DATE(FromDate) AND DATE(ToDate)
  ORDER BY c.start_time DESC, c.CDRId DESC LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM Knowlarity_Temp_CDR c
  WHERE c.GUID = GUID AND c.call_duration = 0
    AND (IFNULL(Call_Type, '') = '' OR c.call_type = Call_Type)
    AND (IFNULL(Agent, '') = '' OR c.destination = Agent)
    AND DATE(c.start_time) BETWEEN DATE(FromDate) AND DATE(ToDate);
END //

CREATE PROCEDURE SP_Knowlarity_Temp_Insert(IN Id INT, IN k_api_key VARCHAR(100),
  IN business_call_type VARCHAR(50), IN agent_number VARCHAR(50), IN call_recording VARCHAR(500),
  IN call_type VARCHAR(50), IN uuid VARCHAR(100), IN customer_number VARCHAR(50),
  IN application VARCHAR(50), IN k_number VARCHAR(50), IN knowlarity_number VARCHAR(50),
  IN event_type VARCHAR(50), IN called VARCHAR(50), IN Enquiry_id INT, IN Followup_id INT, IN GUID INT)
BEGIN
  INSERT INTO Knowlarity_Temp (k_api_key, business_call_type, agent_number, call_recording, call_type,
    uuid, customer_number, application, k_number, knowlarity_number, event_type, called, Enquiry_id,
    Followup_id, GUID)
  VALUES (k_api_key, business_call_type, agent_number, call_recording, call_type, uuid,
    customer_number, application, k_number, knowlarity_number, event_type, called, Enquiry_id,
    Followup_id, GUID);
END //

CREATE PROCEDURE SP_Knowlarity_Temp_CDR_Insert(IN CDRId INT, IN dispnumber VARCHAR(50),
  IN k_api_key VARCHAR(100), IN business_call_type VARCHAR(50), IN caller_id VARCHAR(50),
  IN call_type VARCHAR(50), IN start_time DATETIME, IN uuid VARCHAR(100), IN call_duration INT,
  IN destination VARCHAR(50), IN konnect_id VARCHAR(100), IN application VARCHAR(50),
  IN end_time DATETIME, IN resource_url VARCHAR(500), IN type VARCHAR(50),
  IN timezone_offset VARCHAR(20), IN Enquiry_id INT, IN Followup_id INT, IN Recording_url VARCHAR(500),
  IN APISourceId INT, IN GUID INT)
BEGIN
  INSERT INTO Knowlarity_Temp_CDR (dispnumber, k_api_key, business_call_type, caller_id, call_type,
    start_time, uuid, call_duration, destination, konnect_id, application, end_time, resource_url,
    type, timezone_offset, Enquiry_id, Followup_id, Recording_url, APISourceId, GUID)
  VALUES (dispnumber, k_api_key, business_call_type, caller_id, call_type, start_time, uuid,
    IFNULL(call_duration, 0), destination, konnect_id, application, end_time, resource_url, type,
    timezone_offset, Enquiry_id, Followup_id, Recording_url, APISourceId, GUID);
END //

CREATE PROCEDURE SP_Web_get_Knowlarity_Temp(IN Enquiry_id INT, IN Followup_id INT, IN GUID INT)
BEGIN
  SELECT k.* FROM Knowlarity_Temp k
  WHERE k.Enquiry_id = Enquiry_id AND k.Followup_id = Followup_id AND k.GUID = GUID ORDER BY k.Id;
END //

CREATE PROCEDURE SP_Web_get_Knowlarity_Temp_CDR(IN Enquiry_id INT, IN Followup_id INT, IN GUID INT)
BEGIN
  SELECT k.* FROM Knowlarity_Temp_CDR k
  WHERE k.Enquiry_id = Enquiry_id AND k.Followup_id = Followup_id AND k.GUID = GUID ORDER BY k.CDRId;
END //

-- The enquiries that carry the number as one of their phones.
CREATE PROCEDURE SP_Web_GetEnquiryContactNoWise(IN No VARCHAR(50))
BEGIN
  SELECT e.Enquiry_Id, e.Name, e.Mobile, e.Employee_Id, e.GUID FROM Enquiry e
  WHERE No IN (e.Mobile, e.Mobile2, e.Phone_Resi, e.Phone_Resi2, e.Phone_Office, e.Phone_Offi2)
  ORDER BY e.Enquiry_Id DESC;
END //

CREATE PROCEDURE SP_Web_GetClickToCallStatus(IN GUID INT)
BEGIN
  SELECT s.ClickToCall FROM Setting s WHERE s.GUID = GUID;
END //

-- Employees that hold a physical number now: the agents calls go to.
CREATE PROCEDURE SP_Web_GetAgentList(IN GUID INT)
BEGIN
  SELECT m.Employee_Id, m.Employee_Name, p.PhysicalNumber FROM PhysicalNo_Emp_Details p
  JOIN Employee m ON m.Employee_Id = p.Employee_Id
  WHERE p.GUID = GUID AND (p.ToDate IS NULL OR p.ToDate >= NOW()) ORDER BY m.Employee_Name;
END //

CREATE PROCEDURE SP_Web_GetPhysicalNumberByEmpID(IN EmpId INT, IN GUID INT)
BEGIN
  SELECT p.PhysicalNumber, p.Employee_Id FROM PhysicalNo_Emp_Details p
  WHERE p.Employee_Id = EmpId AND p.GUID = GUID AND (p.ToDate IS NULL OR p.ToDate >= NOW());
END //

-- The virtual number the physical number answers now.
CREATE PROCEDURE SP_Web_GetVirtualNumberByPhysical(IN PhysicalNo VARCHAR(50), IN GUID INT)
BEGIN
  SELECT d.Virtual_Number, d.PhysicalNumber FROM PhysicalNumberDetails d
  WHERE d.PhysicalNumber = PhysicalNo AND d.GUID = GUID AND NOW() BETWEEN d.FromDate AND d.ToDate;
END //

DELIMITER ;
