-- Brokers and broker categories (BrokerDL); advertising events, media groups, media (channels),
-- agencies, sources (media transaction entries), their bills, work and purchase orders
-- (MediaTransactionDL); sources of advertisement per project (AdvertismentDL).
CREATE TABLE Broker_Category (
  Broker_Category_Id INT AUTO_INCREMENT PRIMARY KEY,
  Broker_Category VARCHAR(100) NOT NULL,
  Parent_Id INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE Broker (
  Broker_Id INT AUTO_INCREMENT PRIMARY KEY,
  Broker_Name VARCHAR(100) NOT NULL,
  Broker_PH VARCHAR(50),
  Broker_Address VARCHAR(500),
  Fax VARCHAR(50),
  Email VARCHAR(100),
  Agency VARCHAR(100),
  Location_Id INT,
  Parent_Id INT NOT NULL DEFAULT 0,
  SMEmployee_Id INT,
  Broker_Date DATETIME,
  SOEnquiry_Id INT,
  Source_Id INT,
  Code VARCHAR(50),
  Broker_Category_Id INT,
  Broker_Level_Id INT,
  Parent_is_Category INT,
  Fathers_Name VARCHAR(100),
  Spouse_Name VARCHAR(100),
  DOB DATETIME,
  Marital_Status VARCHAR(20),
  Photo VARCHAR(500),
  PAN_Number VARCHAR(20),
  Gender VARCHAR(10),
  SelfEmployee_Id INT,
  City_Id INT,
  ST_Applicable INT,
  CST_No VARCHAR(50),
  Tree_Id VARCHAR(500) NOT NULL DEFAULT '',
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE Event (
  Event_Id INT AUTO_INCREMENT PRIMARY KEY,
  Event VARCHAR(200) NOT NULL,
  From_Date DATETIME,
  To_Date DATETIME,
  Budget_Amount DECIMAL(18,2),
  Remark VARCHAR(500),
  Employee_Id INT,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE Media_Group (
  Media_Group_Id INT AUTO_INCREMENT PRIMARY KEY,
  Description VARCHAR(200) NOT NULL,
  Remark VARCHAR(500),
  GUID INT NOT NULL DEFAULT 0
);

-- A media (channel) belongs to a group and carries the group's tenant.
CREATE TABLE Media (
  Media_Id INT AUTO_INCREMENT PRIMARY KEY,
  Media_Group_Id INT NOT NULL,
  Description VARCHAR(200) NOT NULL,
  Remark VARCHAR(500)
);

CREATE TABLE Agency (
  Agency_Id INT AUTO_INCREMENT PRIMARY KEY,
  Description VARCHAR(200) NOT NULL,
  Address VARCHAR(500),
  City_Id INT,
  PhoneNo VARCHAR(50),
  MobileNo VARCHAR(50),
  Email_Id VARCHAR(100),
  WebSite VARCHAR(200),
  ContactPerson VARCHAR(100),
  ContactPersonMobile VARCHAR(50),
  Remark VARCHAR(500),
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE Agency_Media (
  Agency_Media_Id INT AUTO_INCREMENT PRIMARY KEY,
  Agency_Id INT NOT NULL,
  Media_Id INT NOT NULL
);

-- A source of advertisement: one media transaction entry.
CREATE TABLE Source (
  Source_Id INT AUTO_INCREMENT PRIMARY KEY,
  Source VARCHAR(200) NOT NULL,
  Date DATETIME,
  Day VARCHAR(20),
  Publication_Id INT,
  Position_Id INT,
  Page_No VARCHAR(20),
  Colour VARCHAR(50),
  Is_Active INT,
  Media_Group_Id INT,
  Media_Id INT,
  Event_Id INT,
  DateFrom DATETIME,
  DateTo DATETIME,
  Location VARCHAR(200),
  ExpectedCost DECIMAL(18,2),
  Remark VARCHAR(500),
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE SourceProject (
  SourceProject_Id INT AUTO_INCREMENT PRIMARY KEY,
  Source_Id INT NOT NULL,
  Project_Id INT NOT NULL
);

CREATE TABLE SourceBill (
  Bill_Id INT AUTO_INCREMENT PRIMARY KEY,
  Source_Id INT NOT NULL,
  Date DATETIME,
  Bill_No VARCHAR(50),
  Bill_Date DATETIME,
  Project_Id INT,
  Agency_Id INT,
  Size VARCHAR(50),
  Unit_No VARCHAR(50),
  Rate DECIMAL(18,2),
  Amount DECIMAL(18,2),
  Discount DECIMAL(18,2),
  ST_On_Per DECIMAL(18,2),
  STNetRate DECIMAL(18,2),
  ST_Amt DECIMAL(18,2),
  EC_Amt DECIMAL(18,2),
  SHE_Amt DECIMAL(18,2),
  SBC_Amt DECIMAL(18,2),
  SBCNetRate DECIMAL(18,2),
  VAT_Amt DECIMAL(18,2),
  TDS_Amt DECIMAL(18,2),
  Net_Amount DECIMAL(18,2),
  Advance DECIMAL(18,2),
  Status INT,
  Voucher_Id INT,
  Other_Amt1 DECIMAL(18,2),
  Other_Amt2 DECIMAL(18,2),
  Remark VARCHAR(500),
  KKC_Amt DECIMAL(18,2),
  KKCNetRate DECIMAL(18,2)
);

-- Service tax rates, each in force from its From_Date.
CREATE TABLE ServiceTax (
  ServiceTax_Id INT AUTO_INCREMENT PRIMARY KEY,
  From_Date DATETIME NOT NULL,
  ST_Percent DECIMAL(18,2),
  EC_Percent DECIMAL(18,2),
  SHE_Percent DECIMAL(18,2),
  SBC_Percent DECIMAL(18,2),
  KKC_Percent DECIMAL(18,2),
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE WorkOrder (
  WO_No INT PRIMARY KEY,
  WO_Date DATETIME,
  Project_Id INT,
  Agency_Id INT,
  Description VARCHAR(500),
  Amount DECIMAL(18,2),
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE PurchaseOrder (
  PO_No INT PRIMARY KEY,
  PO_Date DATETIME,
  Project_Id INT,
  Agency_Id INT,
  Description VARCHAR(500),
  Amount DECIMAL(18,2),
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE Source_WO_Linking (
  Source_Id INT NOT NULL,
  WO_No INT NOT NULL
);

CREATE TABLE Source_PO_Linking (
  Source_Id INT NOT NULL,
  PO_No INT NOT NULL
);

DELIMITER //

-- ---------------------------------------------------------------- brokers (BrokerDL)

CREATE PROCEDURE SP_web_GetMastersForBroker(IN Broker_Category_id INT, IN GUID INT)
BEGIN
  SELECT c.Broker_Category_Id, c.Broker_Category, c.Parent_Id FROM Broker_Category c WHERE c.GUID = GUID ORDER BY c.Broker_Category;
  SELECT b.Broker_Id, b.Broker_Name, b.Tree_Id, b.Parent_Id FROM Broker b
    WHERE b.Broker_Category_Id = Broker_Category_id AND b.GUID = GUID ORDER BY b.Broker_Name;
  SELECT c.City_Id, c.City FROM City c WHERE c.GUID = GUID ORDER BY c.City;
  SELECT l.Location_Id, l.Location, l.City_Id FROM Location l WHERE l.GUID = GUID ORDER BY l.Location;
END //

-- Parent_id 0: the brokers placed straight under the category; else the brokers under that broker.
CREATE PROCEDURE SP_web_GetBrokersList(IN Broker_Category_id INT, IN Parent_id INT, IN GUID INT)
BEGIN
  SELECT b.Broker_Id, b.Broker_Name, b.Tree_Id, b.Parent_Id FROM Broker b
    WHERE b.Broker_Category_Id = Broker_Category_id AND b.GUID = GUID
      AND IF(Parent_id = 0, b.Parent_is_Category = 1, b.Parent_is_Category = 0 AND b.Parent_Id = Parent_id)
    ORDER BY b.Broker_Name;
END //

CREATE PROCEDURE SP_web_GetBrokerCategoryList(IN GUID INT)
BEGIN
  SELECT c.Broker_Category_Id, c.Broker_Category, c.Parent_Id FROM Broker_Category c WHERE c.GUID = GUID ORDER BY c.Broker_Category;
END //

CREATE PROCEDURE Sp_Web_GetBrokerDetails(IN Broker_id INT, IN GUID INT)
BEGIN
  SELECT b.* FROM Broker b WHERE b.Broker_Id = Broker_id AND b.GUID = GUID;
END //

-- Id 0 adds a broker and hands its new id back in Id. The tree id is the parent broker's tree id
-- followed by the broker's own id (its own id alone under a category).
CREATE PROCEDURE SP_Broker_InsertUpdate(INOUT Id INT, IN Broker_Name VARCHAR(100), IN Ph VARCHAR(50),
  IN Address VARCHAR(500), IN Fax VARCHAR(50), IN email VARCHAR(100), IN Agency VARCHAR(100),
  IN Location_Id INT, IN Parent_Id INT, IN SMEmployee_Id INT, IN Bdate DATETIME, IN SOEnquiry_Id INT,
  IN Source_id INT, IN Code VARCHAR(50), IN Broker_Category_id INT, IN Broker_Level_id INT,
  IN Parent_is_Category INT, IN FatherName VARCHAR(100), IN SpouseName VARCHAR(100), IN DOB DATETIME,
  IN MaritalStatus VARCHAR(20), IN Photo VARCHAR(500), IN PAN VARCHAR(20), IN Gender VARCHAR(10),
  IN SelfEmp_Id INT, IN City_Id INT, IN ST_Applicable INT, IN CST_No VARCHAR(50), IN GUID INT)
BEGIN
  DECLARE parentTree VARCHAR(500) DEFAULT NULL;
  IF Parent_is_Category = 0 THEN
    SELECT p.Tree_Id INTO parentTree FROM Broker p WHERE p.Broker_Id = Parent_Id;
  END IF;
  IF Id = 0 THEN
    INSERT INTO Broker (Broker_Name, Broker_PH, Broker_Address, Fax, Email, Agency, Location_Id, Parent_Id,
      SMEmployee_Id, Broker_Date, SOEnquiry_Id, Source_Id, Code, Broker_Category_Id, Broker_Level_Id,
      Parent_is_Category, Fathers_Name, Spouse_Name, DOB, Marital_Status, Photo, PAN_Number, Gender,
      SelfEmployee_Id, City_Id, ST_Applicable, CST_No, GUID)
    VALUES (Broker_Name, Ph, Address, Fax, email, Agency, Location_Id, Parent_Id, SMEmployee_Id, Bdate,
      SOEnquiry_Id, Source_id, Code, Broker_Category_id, Broker_Level_id, Parent_is_Category, FatherName,
      SpouseName, DOB, MaritalStatus, Photo, PAN, Gender, SelfEmp_Id, City_Id, ST_Applicable, CST_No, GUID);
    SET Id = LAST_INSERT_ID();
  ELSE
    UPDATE Broker b SET b.Broker_Name = Broker_Name, b.Broker_PH = Ph, b.Broker_Address = Address, b.Fax = Fax,
      b.Email = email, b.Agency = Agency, b.Location_Id = Location_Id, b.Parent_Id = Parent_Id,
      b.SMEmployee_Id = SMEmployee_Id, b.Broker_Date = Bdate, b.SOEnquiry_Id = SOEnquiry_Id,
      b.Source_Id = Source_id, b.Code = Code, b.Broker_Category_Id = Broker_Category_id,
      b.Broker_Level_Id = Broker_Level_id, b.Parent_is_Category = Parent_is_Category,
      b.Fathers_Name = FatherName, b.Spouse_Name = SpouseName, b.DOB = DOB, b.Marital_Status = MaritalStatus,
      b.Photo = Photo, b.PAN_Number = PAN, b.Gender = Gender, b.SelfEmployee_Id = SelfEmp_Id,
      b.City_Id = City_Id, b.ST_Applicable = ST_Applicable, b.CST_No = CST_No
    WHERE b.Broker_Id = Id;
  END IF;
  UPDATE Broker b SET b.Tree_Id = CONCAT_WS('.', parentTree, Id) WHERE b.Broker_Id = Id;
END //

CREATE PROCEDURE SP_Broker_Delete(IN Id INT)
BEGIN
  DELETE FROM Broker WHERE Broker_Id = Id;
END //

-- The enquiries that name the broker: none means it may be deleted.
CREATE PROCEDURE SP_Web_CheckBrokerUsed(IN Broker_Id INT, IN GUID INT)
BEGIN
  SELECT e.Enquiry_Id FROM Enquiry e WHERE e.Broker_Id = Broker_Id AND e.GUID = GUID;
END //

-- Zero-based page of the broker categories, then the total count.
CREATE PROCEDURE SP_Web_GetBrokerCategory(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT c.Broker_Category_Id, c.Broker_Category, c.Parent_Id FROM Broker_Category c WHERE c.GUID = GUID
    ORDER BY c.Broker_Category LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM Broker_Category c WHERE c.GUID = GUID;
END //

CREATE PROCEDURE SP_BrokerCategory_InsertUpdate(IN Broker_Category_Id INT, IN Broker_Category VARCHAR(100), IN Parent_ID INT, IN GUID INT)
BEGIN
  IF Broker_Category_Id = 0 THEN
    INSERT INTO Broker_Category (Broker_Category, Parent_Id, GUID) VALUES (Broker_Category, Parent_ID, GUID);
  ELSE
    UPDATE Broker_Category c SET c.Broker_Category = Broker_Category, c.Parent_Id = Parent_ID
      WHERE c.Broker_Category_Id = Broker_Category_Id;
  END IF;
END //

CREATE PROCEDURE SP_BrokerCategory_Delete(IN Id INT)
BEGIN
  DELETE FROM Broker_Category WHERE Broker_Category_Id = Id;
END //

-- Other brokers with the same name in the category, or with the same code.
CREATE PROCEDURE Sp_web_CheckBrokerDetails(IN Broker_Id INT, IN Broker_Name VARCHAR(100), IN Broker_Category_Id INT, IN Code VARCHAR(50), IN GUID INT)
BEGIN
  SELECT b.Broker_Id, b.Broker_Name, b.Code FROM Broker b
    WHERE b.Broker_Id <> Broker_Id AND b.GUID = GUID
      AND ((b.Broker_Name = Broker_Name AND b.Broker_Category_Id = Broker_Category_Id) OR (Code <> '' AND b.Code = Code));
END //

-- How many other categories already carry the name.
CREATE PROCEDURE SP_Web_Broker_Category_Count(IN Broker_Category VARCHAR(100), IN Broker_Category_Id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM Broker_Category c
    WHERE c.Broker_Category = Broker_Category AND c.Broker_Category_Id <> Broker_Category_Id AND c.GUID = GUID;
END //

-- ---------------------------------------------------------------- events (MediaTransactionDL)

CREATE PROCEDURE SP_Advertisement_Event_InsertUpdate(INOUT Event_Id INT, IN Description VARCHAR(200),
  IN From_Date DATETIME, IN To_Date DATETIME, IN Budget_Amount DECIMAL(18,2), IN Remark VARCHAR(500),
  IN Employee_Id INT, IN GUID INT)
BEGIN
  IF Event_Id = 0 THEN
    INSERT INTO Event (Event, From_Date, To_Date, Budget_Amount, Remark, Employee_Id, GUID)
      VALUES (Description, From_Date, To_Date, Budget_Amount, Remark, Employee_Id, GUID);
    SET Event_Id = LAST_INSERT_ID();
  ELSE
    UPDATE Event e SET e.Event = Description, e.From_Date = From_Date, e.To_Date = To_Date,
      e.Budget_Amount = Budget_Amount, e.Remark = Remark, e.Employee_Id = Employee_Id
    WHERE e.Event_Id = Event_Id;
  END IF;
END //

CREATE PROCEDURE SP_Web_GetEventDetails(IN EVENT_ID INT, IN GUID INT)
BEGIN
  SELECT e.Event_Id, e.Event, e.From_Date, e.To_Date, e.Budget_Amount, e.Remark, e.Employee_Id
    FROM Event e WHERE e.Event_Id = EVENT_ID AND e.GUID = GUID;
END //

-- Also called by the alert lookups (EventDL), which pass no GUID: then every event.
CREATE PROCEDURE SP_Web_GetEventList(IN GUID INT)
BEGIN
  SELECT e.Event_Id, e.Event FROM Event e WHERE GUID IS NULL OR e.GUID = GUID ORDER BY e.Event;
END //

CREATE PROCEDURE SP_Web_GetAllEvents(IN GUID INT)
BEGIN
  SELECT e.Event_Id, e.Event, e.From_Date, e.To_Date, e.Budget_Amount, e.Remark, e.Employee_Id
    FROM Event e WHERE e.GUID = GUID ORDER BY e.Event;
END //

-- How many other events already carry the name.
CREATE PROCEDURE SP_Web_Advertisement_Event_Update(IN description VARCHAR(200), IN eventID INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM Event e WHERE e.Event = description AND e.Event_Id <> eventID AND e.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_GetBudgetAmount(IN EVENT_ID INT, IN GUID INT)
BEGIN
  SELECT e.Budget_Amount FROM Event e WHERE e.Event_Id = EVENT_ID AND e.GUID = GUID;
END //

-- ---------------------------------------------------------------- media groups and media

CREATE PROCEDURE SP_Web_GetAdvertisementTreeview()
BEGIN
  SELECT g.Media_Group_Id, g.Description AS Media_Group, m.Media_Id, m.Description AS Media
    FROM Media_Group g LEFT JOIN Media m ON m.Media_Group_Id = g.Media_Group_Id
    ORDER BY g.Description, m.Description;
END //

CREATE PROCEDURE SP_ADVERTISEMENT_MEDIA_GROUP_InsertUpdate(INOUT Media_Group_Id INT, IN Description VARCHAR(200), IN Remark VARCHAR(500), IN GUID INT)
BEGIN
  IF Media_Group_Id = 0 THEN
    INSERT INTO Media_Group (Description, Remark, GUID) VALUES (Description, Remark, GUID);
    SET Media_Group_Id = LAST_INSERT_ID();
  ELSE
    UPDATE Media_Group g SET g.Description = Description, g.Remark = Remark WHERE g.Media_Group_Id = Media_Group_Id;
  END IF;
END //

CREATE PROCEDURE SP_Web_GetMediaDetails(IN MEDIA_GROUP_ID INT, IN GUID INT)
BEGIN
  SELECT g.Media_Group_Id, g.Description, g.Remark FROM Media_Group g WHERE g.Media_Group_Id = MEDIA_GROUP_ID AND g.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_GetMediaList(IN GUID INT)
BEGIN
  SELECT g.Media_Group_Id, g.Description, g.Remark FROM Media_Group g WHERE g.GUID = GUID ORDER BY g.Description;
END //

-- How many other media groups already carry the name.
CREATE PROCEDURE SP_Web_ADV_MEDIA_Count(IN description VARCHAR(200), IN media_grup_ID INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM Media_Group g WHERE g.Description = description AND g.Media_Group_Id <> media_grup_ID AND g.GUID = GUID;
END //

-- The media transaction entries that use the media group.
CREATE PROCEDURE SP_Web_MediaIsUsed(IN Description VARCHAR(200), IN Media_Group_Id INT)
BEGIN
  SELECT s.Source_Id, s.Source FROM Source s WHERE s.Media_Group_Id = Media_Group_Id;
END //

CREATE PROCEDURE SP_Advertisement_Media_InsertUpdate(INOUT Media_Id INT, IN Media_Group_Id INT, IN Description VARCHAR(200), IN Remark VARCHAR(500))
BEGIN
  IF Media_Id = 0 THEN
    INSERT INTO Media (Media_Group_Id, Description, Remark) VALUES (Media_Group_Id, Description, Remark);
    SET Media_Id = LAST_INSERT_ID();
  ELSE
    UPDATE Media m SET m.Media_Group_Id = Media_Group_Id, m.Description = Description, m.Remark = Remark WHERE m.Media_Id = Media_Id;
  END IF;
END //

CREATE PROCEDURE SP_Web_GetMediaByGroup(IN MEDIA_GROUP_ID INT)
BEGIN
  SELECT m.Media_Id, m.Description FROM Media m WHERE m.Media_Group_Id = MEDIA_GROUP_ID ORDER BY m.Description;
END //

CREATE PROCEDURE SP_Web_GetADVERTISEMENT_MEDIAList(IN MEDIA_GROUP_ID INT)
BEGIN
  SELECT m.Media_Id, m.Media_Group_Id, m.Description, m.Remark FROM Media m WHERE m.Media_Group_Id = MEDIA_GROUP_ID ORDER BY m.Description;
END //

CREATE PROCEDURE sp_Web_GetMediaChannelDetails_GroupWise(IN Media_Group_Id INT)
BEGIN
  CALL SP_Web_GetADVERTISEMENT_MEDIAList(Media_Group_Id);
END //

CREATE PROCEDURE SP_Web_GetAdvertisementMediaDetails(IN MEDIA_ID INT)
BEGIN
  SELECT m.Media_Id, m.Media_Group_Id, m.Description, m.Remark FROM Media m WHERE m.Media_Id = MEDIA_ID;
END //

CREATE PROCEDURE SP_Web_GetADVERTISEMENT_MEDIADetails(IN MEDIA_ID INT)
BEGIN
  CALL SP_Web_GetAdvertisementMediaDetails(MEDIA_ID);
END //

-- Every media (channel) of the tenant's groups.
CREATE PROCEDURE SP_Web_GetMedia_ChannelList(IN GUID INT)
BEGIN
  SELECT m.Media_Id, m.Description AS Media, g.Media_Group_Id, g.Description AS Media_Group
    FROM Media m JOIN Media_Group g ON g.Media_Group_Id = m.Media_Group_Id
    WHERE g.GUID = GUID ORDER BY g.Description, m.Description;
END //

-- ---------------------------------------------------------------- agencies

CREATE PROCEDURE SP_ADVERTISEMENT_AGENCY_InsertUpdate(INOUT Agency_Id INT, IN Description VARCHAR(200),
  IN Address VARCHAR(500), IN City_Id INT, IN PhoneNo VARCHAR(50), IN MobileNo VARCHAR(50),
  IN Email_id VARCHAR(100), IN WebSite VARCHAR(200), IN ContactPerson VARCHAR(100),
  IN ContactPersonMobile VARCHAR(50), IN Remark VARCHAR(500), IN GUID INT)
BEGIN
  IF Agency_Id = 0 THEN
    INSERT INTO Agency (Description, Address, City_Id, PhoneNo, MobileNo, Email_Id, WebSite, ContactPerson, ContactPersonMobile, Remark, GUID)
      VALUES (Description, Address, City_Id, PhoneNo, MobileNo, Email_id, WebSite, ContactPerson, ContactPersonMobile, Remark, GUID);
    SET Agency_Id = LAST_INSERT_ID();
  ELSE
    UPDATE Agency a SET a.Description = Description, a.Address = Address, a.City_Id = City_Id, a.PhoneNo = PhoneNo,
      a.MobileNo = MobileNo, a.Email_Id = Email_id, a.WebSite = WebSite, a.ContactPerson = ContactPerson,
      a.ContactPersonMobile = ContactPersonMobile, a.Remark = Remark
    WHERE a.Agency_Id = Agency_Id;
  END IF;
END //

CREATE PROCEDURE SP_Web_GetAgencyDetails(IN AGENCY_ID INT, IN GUID INT)
BEGIN
  SELECT a.Agency_Id, a.Description, a.Address, a.City_Id, a.PhoneNo, a.MobileNo, a.Email_Id, a.WebSite,
    a.ContactPerson, a.ContactPersonMobile, a.Remark
  FROM Agency a WHERE a.Agency_Id = AGENCY_ID AND a.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_GetAgencyList(IN GUID INT)
BEGIN
  SELECT a.Agency_Id, a.Description, c.City FROM Agency a LEFT JOIN City c ON c.City_Id = a.City_Id
    WHERE a.GUID = GUID ORDER BY a.Description;
END //

-- How many other agencies in the city already carry the name.
CREATE PROCEDURE SP_Web_ADV_AGENCY_Count(IN description VARCHAR(200), IN agencyID INT, IN cityID INT)
BEGIN
  SELECT COUNT(*) FROM Agency a WHERE a.Description = description AND a.Agency_Id <> agencyID AND a.City_Id = cityID;
END //

CREATE PROCEDURE SP_Advertisement_Agency_Media_InsertUpdate(IN Agency_Id INT, IN Media_Id INT)
BEGIN
  IF NOT EXISTS (SELECT 1 FROM Agency_Media am WHERE am.Agency_Id = Agency_Id AND am.Media_Id = Media_Id) THEN
    INSERT INTO Agency_Media (Agency_Id, Media_Id) VALUES (Agency_Id, Media_Id);
  END IF;
END //

CREATE PROCEDURE SP_Advertisement_Agency_Media_Delete(IN Agency_Id INT, IN Media_Id INT)
BEGIN
  DELETE am FROM Agency_Media am WHERE am.Agency_Id = Agency_Id AND am.Media_Id = Media_Id;
END //

CREATE PROCEDURE SP_Web_GetADVERTISEMENT_AGENCY_MEDIA(IN Agency_Id INT)
BEGIN
  SELECT am.Agency_Id, m.Media_Id, m.Description AS Media, m.Media_Group_Id
    FROM Agency_Media am JOIN Media m ON m.Media_Id = am.Media_Id
    WHERE am.Agency_Id = Agency_Id ORDER BY m.Description;
END //

-- ---------------------------------------------------------------- media transaction entries (sources)

-- Masters of the entry form: media groups, media, events, publications, positions.
CREATE PROCEDURE SP_Web_GetMediaTransaction_MasterDetails(IN GUID INT)
BEGIN
  SELECT g.Media_Group_Id, g.Description FROM Media_Group g WHERE g.GUID = GUID ORDER BY g.Description;
  SELECT m.Media_Id, m.Media_Group_Id, m.Description FROM Media m JOIN Media_Group g ON g.Media_Group_Id = m.Media_Group_Id
    WHERE g.GUID = GUID ORDER BY m.Description;
  SELECT e.Event_Id, e.Event FROM Event e WHERE e.GUID = GUID ORDER BY e.Event;
  SELECT p.Publication_Id, p.Publication FROM Publication p ORDER BY p.Publication;
  SELECT p.Position_Id, p.Position FROM Position p WHERE p.GUID = GUID ORDER BY p.Position;
END //

-- Saves a source. MediaTransactionDL passes the id as Source_id, AdvertismentDL as sourceId; an id
-- of 0 adds the source and hands the new id back in both.
CREATE PROCEDURE SP_Source_InsertUpdate(INOUT Source_id INT, IN Source VARCHAR(200), IN Date DATETIME,
  IN Day VARCHAR(20), IN Publication_Id INT, IN Position_Id INT, IN Page_No VARCHAR(20), IN Colour VARCHAR(50),
  IN Is_Active INT, IN Media_Group_Id INT, IN Media_Id INT, IN Event_Id INT, IN DateFrom DATETIME,
  IN DateTo DATETIME, IN Location VARCHAR(200), IN ExpectedCost DECIMAL(18,2), IN Remark VARCHAR(500),
  IN GUID INT, INOUT sourceId INT)
BEGIN
  DECLARE id INT DEFAULT COALESCE(Source_id, sourceId, 0);
  IF id = 0 THEN
    INSERT INTO Source (Source, Date, Day, Publication_Id, Position_Id, Page_No, Colour, Is_Active, Media_Group_Id,
      Media_Id, Event_Id, DateFrom, DateTo, Location, ExpectedCost, Remark, GUID)
    VALUES (Source, Date, Day, Publication_Id, Position_Id, Page_No, Colour, Is_Active, Media_Group_Id,
      Media_Id, Event_Id, DateFrom, DateTo, Location, ExpectedCost, Remark, GUID);
    SET id = LAST_INSERT_ID();
  ELSE
    UPDATE Source s SET s.Source = Source, s.Date = Date, s.Day = Day, s.Publication_Id = Publication_Id,
      s.Position_Id = Position_Id, s.Page_No = Page_No, s.Colour = Colour, s.Is_Active = Is_Active,
      s.Media_Group_Id = Media_Group_Id, s.Media_Id = Media_Id, s.Event_Id = Event_Id, s.DateFrom = DateFrom,
      s.DateTo = DateTo, s.Location = Location, s.ExpectedCost = ExpectedCost, s.Remark = Remark
    WHERE s.Source_Id = id;
  END IF;
  SET Source_id = id, sourceId = id;
END //

CREATE PROCEDURE SP_Web_GetMediaTransactionEntryDetails(IN SOURCE_Id INT, IN GUID INT)
BEGIN
  SELECT s.Source_Id, s.Source, s.Date, s.Day, s.Publication_Id, s.Position_Id, s.Page_No, s.Colour, s.Is_Active,
    s.Media_Group_Id, s.Media_Id, s.Event_Id, s.DateFrom, s.DateTo, s.Location, s.ExpectedCost, s.Remark
  FROM Source s WHERE s.Source_Id = SOURCE_Id AND s.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_GetMediaTransactionList(IN GUID INT)
BEGIN
  SELECT s.Source_Id, s.Source, s.Date, g.Description AS Media_Group, m.Description AS Media, e.Event, s.ExpectedCost, s.Is_Active
  FROM Source s
    LEFT JOIN Media_Group g ON g.Media_Group_Id = s.Media_Group_Id
    LEFT JOIN Media m ON m.Media_Id = s.Media_Id
    LEFT JOIN Event e ON e.Event_Id = s.Event_Id
  WHERE s.GUID = GUID ORDER BY s.Date, s.Source;
END //

-- How many enquiries came from the source: 0 means it may be deleted.
CREATE PROCEDURE SP_Web_GetSourceofInfo(IN SOURCE_Id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) AS EnquiryCount FROM Enquiry e WHERE e.Information_Source = SOURCE_Id AND e.GUID = GUID;
END //

-- ---------------------------------------------------------------- bills, work and purchase orders

-- The service tax rates in force on the date.
CREATE PROCEDURE SP_WEB_GET_STPERCENT(IN Date DATETIME, IN GUID INT)
BEGIN
  SELECT t.ST_Percent, t.EC_Percent, t.SHE_Percent, t.SBC_Percent, t.KKC_Percent FROM ServiceTax t
    WHERE t.From_Date <= Date AND t.GUID = GUID ORDER BY t.From_Date DESC LIMIT 1;
END //

CREATE PROCEDURE SP_SourceBill_InsertUpdate(IN Bill_Id INT, IN Source_ID INT, IN Date DATETIME, IN Bill_No VARCHAR(50),
  IN Bill_Date DATETIME, IN Project_Id INT, IN Agency_Id INT, IN Size VARCHAR(50), IN Unit_No VARCHAR(50),
  IN Rate DECIMAL(18,2), IN Amount DECIMAL(18,2), IN Discount DECIMAL(18,2), IN ST_On_Per DECIMAL(18,2),
  IN STNetRate DECIMAL(18,2), IN ST_Amt DECIMAL(18,2), IN EC_Amt DECIMAL(18,2), IN SHE_Amt DECIMAL(18,2),
  IN SBC_Amt DECIMAL(18,2), IN SBCNetRate DECIMAL(18,2), IN VAT_Amt DECIMAL(18,2), IN TDS_Amt DECIMAL(18,2),
  IN Net_Amount DECIMAL(18,2), IN Advance DECIMAL(18,2), IN Status INT, IN Voucher_ID INT,
  IN Other_Amt1 DECIMAL(18,2), IN Other_Amt2 DECIMAL(18,2), IN Remark VARCHAR(500), IN KKC_Amt DECIMAL(18,2),
  IN KKCNetRate DECIMAL(18,2))
BEGIN
  IF Bill_Id = 0 THEN
    INSERT INTO SourceBill (Source_Id, Date, Bill_No, Bill_Date, Project_Id, Agency_Id, Size, Unit_No, Rate, Amount,
      Discount, ST_On_Per, STNetRate, ST_Amt, EC_Amt, SHE_Amt, SBC_Amt, SBCNetRate, VAT_Amt, TDS_Amt, Net_Amount,
      Advance, Status, Voucher_Id, Other_Amt1, Other_Amt2, Remark, KKC_Amt, KKCNetRate)
    VALUES (Source_ID, Date, Bill_No, Bill_Date, Project_Id, Agency_Id, Size, Unit_No, Rate, Amount,
      Discount, ST_On_Per, STNetRate, ST_Amt, EC_Amt, SHE_Amt, SBC_Amt, SBCNetRate, VAT_Amt, TDS_Amt, Net_Amount,
      Advance, Status, Voucher_ID, Other_Amt1, Other_Amt2, Remark, KKC_Amt, KKCNetRate);
  ELSE
    UPDATE SourceBill b SET b.Source_Id = Source_ID, b.Date = Date, b.Bill_No = Bill_No, b.Bill_Date = Bill_Date,
      b.Project_Id = Project_Id, b.Agency_Id = Agency_Id, b.Size = Size, b.Unit_No = Unit_No, b.Rate = Rate,
      b.Amount = Amount, b.Discount = Discount, b.ST_On_Per = ST_On_Per, b.STNetRate = STNetRate, b.ST_Amt = ST_Amt,
      b.EC_Amt = EC_Amt, b.SHE_Amt = SHE_Amt, b.SBC_Amt = SBC_Amt, b.SBCNetRate = SBCNetRate, b.VAT_Amt = VAT_Amt,
      b.TDS_Amt = TDS_Amt, b.Net_Amount = Net_Amount, b.Advance = Advance, b.Status = Status,
      b.Voucher_Id = Voucher_ID, b.Other_Amt1 = Other_Amt1, b.Other_Amt2 = Other_Amt2, b.Remark = Remark,
      b.KKC_Amt = KKC_Amt, b.KKCNetRate = KKCNetRate
    WHERE b.Bill_Id = Bill_Id;
  END IF;
END //

CREATE PROCEDURE SP_Web_GetSourceBillList(IN SourceId INT)
BEGIN
  SELECT b.Bill_Id, b.Bill_No, b.Bill_Date, a.Description AS Agency, b.Amount, b.Net_Amount, b.Status
    FROM SourceBill b LEFT JOIN Agency a ON a.Agency_Id = b.Agency_Id
    WHERE b.Source_Id = SourceId ORDER BY b.Bill_Date, b.Bill_No;
END //

CREATE PROCEDURE SP_Web_GetSourceBillDetails(IN BillId INT)
BEGIN
  SELECT b.* FROM SourceBill b WHERE b.Bill_Id = BillId;
END //

CREATE PROCEDURE SP_Web_GetTotalBillAmt(IN SourceId INT)
BEGIN
  SELECT COALESCE(SUM(b.Net_Amount), 0) AS Total_Bill_Amt FROM SourceBill b WHERE b.Source_Id = SourceId;
END //

CREATE PROCEDURE SP_Source_Bill_Delete(IN Bill_Id INT)
BEGIN
  DELETE b FROM SourceBill b WHERE b.Bill_Id = Bill_Id;
END //

CREATE PROCEDURE SP_Web_GetWorkOrderNoList(IN projectId INT)
BEGIN
  SELECT w.WO_No FROM WorkOrder w WHERE w.Project_Id = projectId ORDER BY w.WO_No;
END //

CREATE PROCEDURE SP_Web_Get_WOList(IN Source_Id INT)
BEGIN
  SELECT w.WO_No, w.WO_Date, w.Description, w.Amount FROM Source_WO_Linking l JOIN WorkOrder w ON w.WO_No = l.WO_No
    WHERE l.Source_Id = Source_Id ORDER BY w.WO_No;
END //

CREATE PROCEDURE SP_Web_Get_WODetails(IN Wo_No INT)
BEGIN
  SELECT w.WO_No, w.WO_Date, w.Project_Id, w.Agency_Id, w.Description, w.Amount FROM WorkOrder w WHERE w.WO_No = Wo_No;
END //

CREATE PROCEDURE SP_Source_WO_Linking_InsertUpdate(IN Source_Id INT, IN WO_No INT)
BEGIN
  IF NOT EXISTS (SELECT 1 FROM Source_WO_Linking l WHERE l.Source_Id = Source_Id AND l.WO_No = WO_No) THEN
    INSERT INTO Source_WO_Linking (Source_Id, WO_No) VALUES (Source_Id, WO_No);
  END IF;
END //

CREATE PROCEDURE SP_Source_WO_Linking_Delete(IN Source_Id INT, IN WO_No INT)
BEGIN
  DELETE l FROM Source_WO_Linking l WHERE l.Source_Id = Source_Id AND l.WO_No = WO_No;
END //

CREATE PROCEDURE SP_Web_GetPONoList(IN ProjectId INT, IN GUID INT)
BEGIN
  SELECT p.PO_No FROM PurchaseOrder p WHERE p.Project_Id = ProjectId AND p.GUID = GUID ORDER BY p.PO_No;
END //

CREATE PROCEDURE SP_Web_Get_POList(IN Source_Id INT)
BEGIN
  SELECT p.PO_No, p.PO_Date, p.Description, p.Amount FROM Source_PO_Linking l JOIN PurchaseOrder p ON p.PO_No = l.PO_No
    WHERE l.Source_Id = Source_Id ORDER BY p.PO_No;
END //

CREATE PROCEDURE SP_Web_GetPODetails(IN PO_No INT)
BEGIN
  SELECT p.PO_No, p.PO_Date, p.Project_Id, p.Agency_Id, p.Description, p.Amount FROM PurchaseOrder p WHERE p.PO_No = PO_No;
END //

CREATE PROCEDURE SP_Source_PO_Linking_InsertUpdate(IN Source_Id INT, IN PO_No INT)
BEGIN
  IF NOT EXISTS (SELECT 1 FROM Source_PO_Linking l WHERE l.Source_Id = Source_Id AND l.PO_No = PO_No) THEN
    INSERT INTO Source_PO_Linking (Source_Id, PO_No) VALUES (Source_Id, PO_No);
  END IF;
END //

CREATE PROCEDURE SP_Source_PO_Linking_Delete(IN Source_Id INT, IN PO_No INT)
BEGIN
  DELETE l FROM Source_PO_Linking l WHERE l.Source_Id = Source_Id AND l.PO_No = PO_No;
END //

-- ---------------------------------------------------------------- sources per project (AdvertismentDL)

CREATE PROCEDURE SP_Source_Delete(IN sourceId INT)
BEGIN
  DELETE FROM Source WHERE Source_Id = sourceId;
END //

CREATE PROCEDURE Sp_GetAllSource(IN GUID INT)
BEGIN
  SELECT s.Source_Id, s.Source, s.Date, s.Is_Active FROM Source s WHERE s.GUID = GUID ORDER BY s.Source;
END //

-- The projects a source can be given to.
CREATE PROCEDURE SP_GetMasterForAdvertisment()
BEGIN
  SELECT p.Project_Id, p.Project FROM Project p ORDER BY p.Project;
END //

CREATE PROCEDURE SP_Sourceproject_Insert(IN sourceId INT, IN projectId INT)
BEGIN
  INSERT INTO SourceProject (Source_Id, Project_Id) VALUES (sourceId, projectId);
END //

-- Takes every project off the source (before its projects are saved again).
CREATE PROCEDURE SP_Sourceproject_Delete(IN sourceId INT)
BEGIN
  DELETE FROM SourceProject WHERE Source_Id = sourceId;
END //

-- The source, then the projects it is given to.
CREATE PROCEDURE Sp_GetSource(IN sourceId INT)
BEGIN
  SELECT s.Source_Id, s.Source, s.Date, s.Is_Active, s.Remark FROM Source s WHERE s.Source_Id = sourceId;
  SELECT sp.Project_Id, p.Project FROM SourceProject sp LEFT JOIN Project p ON p.Project_Id = sp.Project_Id
    WHERE sp.Source_Id = sourceId ORDER BY sp.Project_Id;
END //

CREATE PROCEDURE SP_GetEnquiryCount_Source(IN sourceId INT, INOUT count INT)
BEGIN
  SELECT COUNT(*) INTO count FROM Enquiry e WHERE e.Information_Source = sourceId;
END //

-- The enquiries that came from the source: none means it may be deleted.
CREATE PROCEDURE Sp_AdvertismentIsUsed(IN sourceId INT)
BEGIN
  SELECT e.Enquiry_Id FROM Enquiry e WHERE e.Information_Source = sourceId;
END //

DELIMITER ;
