-- Alerts: contacts, contact types and categories, e-mail accounts, alert trays, the
-- queued alerts (outbox), scheduler runs and the error table; the procedures of ContactDL,
-- EmailAcountDL, AlertDL, AlertTrayDL, OutboxDL, SchedulerDL and the lookups offered while an
-- alert is composed (Project1DL, EventDL, Broker1DL, EnquirySource1DL, Location1DL).
-- A tray belongs to the tenant (GUID) of its e-mail account, an alert to that of its tray; an
-- alert picked for a tray without an e-mail account (an SMS tray) to that of its contact.

CREATE TABLE ContactCategory (
  Category_Id INT AUTO_INCREMENT PRIMARY KEY,
  Name VARCHAR(100) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

-- A contact carries up to five types (Category1..Category5 hold ContactType ids).
CREATE TABLE ContactType (
  Type_Id INT AUTO_INCREMENT PRIMARY KEY,
  Type_Name VARCHAR(100) NOT NULL,
  Category_Id INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE Contact (
  Contact_Id INT AUTO_INCREMENT PRIMARY KEY,
  Title VARCHAR(20), Name VARCHAR(200), Mobile VARCHAR(50), Email VARCHAR(200),
  Birth_Date DATE, Spouse_Name VARCHAR(200), Anniversary_Date DATE,
  Address VARCHAR(500), Location VARCHAR(100), City VARCHAR(100), Country VARCHAR(100),
  Budget VARCHAR(100), Income VARCHAR(100), Qualification VARCHAR(100), Occupation VARCHAR(100),
  Organization VARCHAR(200), Community VARCHAR(100),
  Category1 INT NOT NULL DEFAULT 0, Category2 INT NOT NULL DEFAULT 0, Category3 INT NOT NULL DEFAULT 0,
  Category4 INT NOT NULL DEFAULT 0, Category5 INT NOT NULL DEFAULT 0,
  Remark VARCHAR(500),
  Created_Date DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE EmailAccount (
  EmailAccountID INT AUTO_INCREMENT PRIMARY KEY,
  EMailID VARCHAR(200) NOT NULL, EmailPassword VARCHAR(200), DisplayName VARCHAR(200), Subject VARCHAR(500),
  MyMailServer VARCHAR(200), MyMailServerPort VARCHAR(10), SSLEnable VARCHAR(10), DefaultCredinatial VARCHAR(10),
  SMTPDeliveryMethod VARCHAR(50), PickupDirectoryLocation VARCHAR(500), LoginId VARCHAR(100),
  AccessTo INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL DEFAULT 0
);

-- TrayStatus: 1 open, 2 released, 3 terminated, 4 discarded/flushed.
CREATE TABLE AlertTray (
  TrayId INT AUTO_INCREMENT PRIMARY KEY,
  TrayStatus INT NOT NULL DEFAULT 1,
  Total INT NOT NULL DEFAULT 0, SuccessInNos INT NOT NULL DEFAULT 0, FailureInNos INT NOT NULL DEFAULT 0,
  Pending INT NOT NULL DEFAULT 0,
  ProcessedBy VARCHAR(100), ScheduledOn DATETIME, StartedOn DATETIME, CompletedOn DATETIME,
  Remark TEXT,
  Type INT NOT NULL DEFAULT 0,
  EmailAccountID INT NOT NULL DEFAULT 0,
  HTMLFilePath VARCHAR(500),
  Priority VARCHAR(10),
  DiscardTrayRequested INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE EmbeddeImage (
  EmbeddeImage_Id INT AUTO_INCREMENT PRIMARY KEY,
  TrayId INT NOT NULL,
  Path VARCHAR(500), Height INT, Width INT, URL VARCHAR(500),
  X1Coordinate INT, X2Coordinate INT, Y1Coordinate INT, Y2Coordinate INT,
  ContentType VARCHAR(100)
);

-- One queued alert to one recipient. Status is the e-mail status (EmailStatus codes), SMSStatus
-- the SMS status (CurrentSmsStatus codes); 0 is queued. InBatch marks the batch being sent.
CREATE TABLE Alert (
  SE_id INT AUTO_INCREMENT PRIMARY KEY,
  From_email VARCHAR(200), To_email VARCHAR(200), From_Mobile VARCHAR(50), To_Mobile VARCHAR(50),
  SE_Type INT NOT NULL DEFAULT 0, SMS_msg TEXT,
  Submit_date DATETIME, Sent_Date DATETIME,
  Status INT NOT NULL DEFAULT 0,
  Submittedby VARCHAR(100), email_msg MEDIUMTEXT, Attach1 VARCHAR(500), Attach2 VARCHAR(500),
  emailsubject VARCHAR(500), Name VARCHAR(200), Remark VARCHAR(500),
  SETypeinfo_Id INT NOT NULL DEFAULT 0, Alert_Type INT NOT NULL DEFAULT 0,
  Is_SMS INT NOT NULL DEFAULT 0, Is_Mail INT NOT NULL DEFAULT 0, Is_Popup INT NOT NULL DEFAULT 0,
  Close_Date DATETIME, Alert_to INT NOT NULL DEFAULT 0, Alert_From INT NOT NULL DEFAULT 0,
  Module_Name VARCHAR(100), Schedule_Date DATETIME, GroupBy VARCHAR(100), GroupOf VARCHAR(100),
  CC_Email VARCHAR(500), BCC_Email VARCHAR(500),
  SMSStatus INT NOT NULL DEFAULT 0, SMSRemark VARCHAR(500), SMSCount INT NOT NULL DEFAULT 0,
  TrayId INT NOT NULL DEFAULT 0,
  InBatch INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE EmailStatus (
  Status_Code INT PRIMARY KEY,
  Description_Browse VARCHAR(100) NOT NULL
);
INSERT INTO EmailStatus VALUES (0, 'Pending'), (1, 'Sent'), (2, 'Failed'), (3, 'Cancelled'), (4, 'Invalid Recipient');

CREATE TABLE SmsStatus (
  Status_Code INT PRIMARY KEY,
  Description_Browse VARCHAR(100) NOT NULL
);
INSERT INTO SmsStatus VALUES (0, 'Pending'), (1, 'Sent'), (3, 'DNC Rejected'), (6, 'Failed'), (9, 'Network Error'), (99, 'Cancelled');

CREATE TABLE EmailUnsubscriber (
  Unsubscriber_Id INT AUTO_INCREMENT PRIMARY KEY,
  UnsubscriberName VARCHAR(200), EmailID VARCHAR(200), Remark VARCHAR(500)
);

CREATE TABLE DNDPhoneNumbers (
  DND_Id INT AUTO_INCREMENT PRIMARY KEY,
  Name VARCHAR(200), DND_MobileNo VARCHAR(50), Remark VARCHAR(500)
);

-- One run of the alert scheduler. StatusId: 1 busy, 0 idle (done).
CREATE TABLE SchedulerLog (
  ScheduleId INT AUTO_INCREMENT PRIMARY KEY,
  ScheduleTypeId INT NOT NULL DEFAULT 0,
  StatusId INT NOT NULL DEFAULT 0,
  StartedOn DATETIME NOT NULL,
  CompletedOn DATETIME NULL
);

CREATE TABLE ErrorMessage (
  ErrorMessageID INT AUTO_INCREMENT PRIMARY KEY,
  ErrorMessageDescription TEXT, ProductName VARCHAR(100), ProductVersion VARCHAR(50),
  ModuleName VARCHAR(100), ModuleVersion VARCHAR(50), ErrorHostAddress VARCHAR(100),
  ErrorMessageDate DATETIME
);

DELIMITER //

-- ---------------------------------------------------------------- contact types and categories

CREATE PROCEDURE SP_Web_GetContactCategories(IN GUID INT)
BEGIN
  SELECT c.Category_Id, c.Name FROM ContactCategory c WHERE c.GUID = GUID ORDER BY c.Category_Id;
END //

-- Zero-based page of the types, then the count.
CREATE PROCEDURE SP_Web_GetContactTypes(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT t.Type_Id, t.Type_Name, t.Category_Id FROM ContactType t WHERE t.GUID = GUID
    ORDER BY t.Type_Name, t.Type_Id LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM ContactType t WHERE t.GUID = GUID;
END //

-- The new type takes the tenant of its category.
CREATE PROCEDURE SP_ContactType_Insert(IN Type_Name VARCHAR(100), IN Category_Id INT)
BEGIN
  INSERT INTO ContactType (Type_Name, Category_Id, GUID)
    VALUES (Type_Name, Category_Id, COALESCE((SELECT c.GUID FROM ContactCategory c WHERE c.Category_Id = Category_Id), 0));
END //

CREATE PROCEDURE SP_ContactType_Update(IN id INT, IN Type_Name VARCHAR(100), IN Category_ID INT)
BEGIN
  UPDATE ContactType t SET t.Type_Name = Type_Name, t.Category_Id = Category_ID WHERE t.Type_Id = id;
END //

-- The contacts that still carry the type: none means it may be deleted.
CREATE PROCEDURE SP_Web_ContactTypeIsUsed(IN id INT)
BEGIN
  SELECT c.Contact_Id, c.Name FROM Contact c
   WHERE id IN (c.Category1, c.Category2, c.Category3, c.Category4, c.Category5);
END //

CREATE PROCEDURE SP_Web_ContactTypeDelete(IN id INT)
BEGIN
  DELETE FROM ContactType WHERE Type_Id = id;
END //

-- One result set of types per category of the tenant, in category order.
CREATE PROCEDURE sp_Web_GetContactTypesCategoryWise(IN GUID INT)
BEGIN
  DECLARE done INT DEFAULT 0;
  DECLARE catId INT;
  DECLARE cur CURSOR FOR SELECT c.Category_Id FROM ContactCategory c WHERE c.GUID = GUID ORDER BY c.Category_Id;
  DECLARE CONTINUE HANDLER FOR NOT FOUND SET done = 1;
  OPEN cur;
  next_category: LOOP
    FETCH cur INTO catId;
    IF done = 1 THEN LEAVE next_category; END IF;
    SELECT t.Type_Id, t.Type_Name FROM ContactType t WHERE t.Category_Id = catId ORDER BY t.Type_Name;
  END LOOP;
  CLOSE cur;
END //

CREATE PROCEDURE sp_web_GetContactTypeFromCategory(IN Category_Id INT)
BEGIN
  SELECT t.Type_Id, t.Type_Name FROM ContactType t WHERE t.Category_Id = Category_Id ORDER BY t.Type_Name;
END //

-- ---------------------------------------------------------------- contacts

-- The columns of Contact an imported sheet maps onto.
CREATE PROCEDURE sp_Web_GetContactsTableSchema()
BEGIN
  SELECT c.COLUMN_NAME AS ColumnName, c.DATA_TYPE AS DataType FROM information_schema.COLUMNS c
   WHERE c.TABLE_SCHEMA = DATABASE() AND c.TABLE_NAME = 'Contact'
     AND c.COLUMN_NAME NOT IN ('Contact_Id', 'Created_Date', 'GUID')
   ORDER BY c.ORDINAL_POSITION;
END //

CREATE PROCEDURE SP_Web_ImportExcel_RowWise(IN Title VARCHAR(20), IN Name VARCHAR(200), IN Mobile VARCHAR(50),
  IN Email VARCHAR(200), IN GUID INT, IN Birth_Date DATE, IN Spouse_Name VARCHAR(200), IN Anniversary_Date DATE,
  IN Address VARCHAR(500), IN Location VARCHAR(100), IN City VARCHAR(100), IN Country VARCHAR(100),
  IN Budget VARCHAR(100), IN Income VARCHAR(100), IN Qualification VARCHAR(100), IN Occupation VARCHAR(100),
  IN Organization VARCHAR(200), IN Community VARCHAR(100), IN Category1 INT, IN Category2 INT, IN Category3 INT,
  IN Category4 INT, IN Category5 INT, IN Remark VARCHAR(500))
BEGIN
  INSERT INTO Contact (Title, Name, Mobile, Email, Birth_Date, Spouse_Name, Anniversary_Date, Address, Location,
    City, Country, Budget, Income, Qualification, Occupation, Organization, Community,
    Category1, Category2, Category3, Category4, Category5, Remark, GUID)
  VALUES (Title, Name, Mobile, Email, Birth_Date, Spouse_Name, Anniversary_Date, Address, Location,
    City, Country, Budget, Income, Qualification, Occupation, Organization, Community,
    COALESCE(Category1, 0), COALESCE(Category2, 0), COALESCE(Category3, 0), COALESCE(Category4, 0),
    COALESCE(Category5, 0), Remark, COALESCE(GUID, 0));
END //

-- The whole sheet as one document: each child of the root is a row whose children are named as
-- the columns of Contact (Title, Name, Mobile, Email, Location, City, Remark, GUID).
CREATE PROCEDURE SP_Web_ImportExcel(IN xmlImportExcel MEDIUMTEXT)
BEGIN
  DECLARE i INT DEFAULT 1;
  DECLARE total INT DEFAULT ExtractValue(xmlImportExcel, 'count(/*/*)');
  WHILE i <= total DO
    INSERT INTO Contact (Title, Name, Mobile, Email, Location, City, Remark, GUID)
    VALUES (ExtractValue(xmlImportExcel, CONCAT('/*/*[', i, ']/Title')),
            ExtractValue(xmlImportExcel, CONCAT('/*/*[', i, ']/Name')),
            ExtractValue(xmlImportExcel, CONCAT('/*/*[', i, ']/Mobile')),
            ExtractValue(xmlImportExcel, CONCAT('/*/*[', i, ']/Email')),
            ExtractValue(xmlImportExcel, CONCAT('/*/*[', i, ']/Location')),
            ExtractValue(xmlImportExcel, CONCAT('/*/*[', i, ']/City')),
            ExtractValue(xmlImportExcel, CONCAT('/*/*[', i, ']/Remark')),
            CAST(NULLIF(ExtractValue(xmlImportExcel, CONCAT('/*/*[', i, ']/GUID')), '') AS INT));
    SET i = i + 1;
  END WHILE;
END //

-- Keeps the first contact of each mobile number of the tenant and deletes the later ones.
CREATE PROCEDURE SP_Web_Delete_DuplicateMobileNo(IN GUID INT)
BEGIN
  DELETE c FROM Contact c
    JOIN Contact f ON f.GUID = c.GUID AND f.Mobile = c.Mobile AND f.Contact_Id < c.Contact_Id
   WHERE c.GUID = GUID AND c.Mobile <> '';
END //

-- The tenant of a tray that has an e-mail account; NULL for a tray without one, whose picks look
-- at every tenant and whose alerts take the tenant of the contact picked.
CREATE FUNCTION AlertTrayTenant(TrayId INT) RETURNS INT READS SQL DATA
BEGIN
  RETURN (SELECT t.GUID FROM AlertTray t WHERE t.TrayId = TrayId AND t.EmailAccountID <> 0);
END //

-- Whether a comma list is empty (no filter) or holds the value.
CREATE FUNCTION AlertListHas(list TEXT, value INT) RETURNS INT DETERMINISTIC
BEGIN
  RETURN list IS NULL OR TRIM(list) = '' OR FIND_IN_SET(value, REPLACE(list, ' ', '')) > 0;
END //

-- Fills the temporary table PickedContact with the contacts a checklist picks from the brokers,
-- employees, the contact database and the enquiries (all of them, or the booked ones as customers;
-- by project, source of enquiry, preferred location and enquiry date, a date before 1900 meaning
-- none), in a fixed order. A contact without the address the alert type needs (a mobile number
-- for SMS, type 1; an e-mail address otherwise) is left out.
CREATE PROCEDURE AlertPickContacts(IN Broker_id TEXT, IN IsEmployee INT, IN IsDatabase INT, IN IsBroker INT,
  IN LocationList TEXT, IN CotntactType INT, IN TenantGUID INT, IN prjno TEXT, IN fromdt DATETIME,
  IN todate DATETIME, IN SOEnquiryStatus TEXT, IN IsCustomer INT, IN IsEnquiries INT)
BEGIN
  DROP TEMPORARY TABLE IF EXISTS PickedContact;
  CREATE TEMPORARY TABLE PickedContact (Row_num INT, Source_Id INT, Name VARCHAR(200), Mobile VARCHAR(50), Email VARCHAR(200), GUID INT);
  INSERT INTO PickedContact
  SELECT ROW_NUMBER() OVER (ORDER BY p.Kind, p.Source_Id), p.Source_Id, p.Name, p.Mobile, p.Email, p.GUID FROM (
    SELECT 1 AS Kind, b.Broker_Id AS Source_Id, b.Broker_Name AS Name, COALESCE(b.Broker_PH, '') AS Mobile, COALESCE(b.Email, '') AS Email,
      b.GUID FROM Broker b WHERE IsBroker = 1 AND AlertListHas(Broker_id, b.Broker_Id) AND (TenantGUID IS NULL OR b.GUID = TenantGUID)
    UNION ALL
    SELECT 2, e.Employee_Id, e.Employee_Name, COALESCE(e.Employee_Mobile, ''), '', e.GUID
      FROM Employee e WHERE IsEmployee = 1 AND (TenantGUID IS NULL OR e.GUID = TenantGUID)
    UNION ALL
    SELECT 3, c.Contact_Id, c.Name, COALESCE(c.Mobile, ''), COALESCE(c.Email, ''), c.GUID
      FROM Contact c WHERE IsDatabase = 1 AND (TenantGUID IS NULL OR c.GUID = TenantGUID)
       AND (LocationList IS NULL OR TRIM(LocationList) = ''
            OR c.Location IN (SELECT l.Location FROM Location l WHERE AlertListHas(LocationList, l.Location_Id)))
    UNION ALL
    SELECT 4, q.Enquiry_Id, q.Name, COALESCE(q.Mobile, ''), COALESCE(q.Email, ''), q.GUID
      FROM Enquiry q WHERE (IsEnquiries = 1 OR (IsCustomer = 1 AND q.Booked = 'Y'))
       AND (TenantGUID IS NULL OR q.GUID = TenantGUID)
       AND (AlertListHas(prjno, q.Reffered_project1) OR AlertListHas(prjno, q.Reffered_project2))
       AND AlertListHas(SOEnquiryStatus, q.SOEnquiry_Id) AND AlertListHas(LocationList, q.Preffered_Location)
       AND (fromdt IS NULL OR YEAR(fromdt) < 1900 OR q.EDate >= fromdt)
       AND (todate IS NULL OR YEAR(todate) < 1900 OR q.EDate < todate + INTERVAL 1 DAY)
  ) p
  WHERE IF(CotntactType = 1, p.Mobile, p.Email) <> '';
END //

-- Fills PickedContact from the contact database by the five category (type) lists.
CREATE PROCEDURE AlertPickDatabaseContacts(IN CategoryList1 TEXT, IN CategoryList2 TEXT, IN CategoryList3 TEXT,
  IN CategoryList4 TEXT, IN CategoryList5 TEXT, IN CotntactType INT, IN TenantGUID INT)
BEGIN
  DROP TEMPORARY TABLE IF EXISTS PickedContact;
  CREATE TEMPORARY TABLE PickedContact (Row_num INT, Source_Id INT, Name VARCHAR(200), Mobile VARCHAR(50), Email VARCHAR(200), GUID INT);
  INSERT INTO PickedContact
  SELECT ROW_NUMBER() OVER (ORDER BY c.Contact_Id), c.Contact_Id, c.Name, COALESCE(c.Mobile, ''), COALESCE(c.Email, ''), c.GUID
    FROM Contact c
   WHERE (TenantGUID IS NULL OR c.GUID = TenantGUID)
     AND AlertListHas(CategoryList1, c.Category1) AND AlertListHas(CategoryList2, c.Category2)
     AND AlertListHas(CategoryList3, c.Category3) AND AlertListHas(CategoryList4, c.Category4)
     AND AlertListHas(CategoryList5, c.Category5)
     AND IF(CotntactType = 1, COALESCE(c.Mobile, ''), COALESCE(c.Email, '')) <> '';
END //

-- The count of the contacts a checklist picks, then the zero-based page of them. Contractors and
-- suppliers have no table, so their flags and the event pick nothing more.
CREATE PROCEDURE SP_Web_GetAlertListPageWise(IN prjno TEXT, IN fromdt DATETIME, IN todate DATETIME, IN event_ID TEXT,
  IN Broker_id TEXT, IN IsCustomer INT, IN IsContractor INT, IN IsEmployee INT, IN IsSupplier INT, IN IsEnquiries INT,
  IN IsDatabase INT, IN IsBroker INT, IN SOEnquiryStatus TEXT, IN PageIndex INT, IN PageSize INT, IN CotntactType INT,
  IN LocationList TEXT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  CALL AlertPickContacts(Broker_id, IsEmployee, IsDatabase, IsBroker, LocationList, CotntactType, NULL, prjno, fromdt,
    todate, SOEnquiryStatus, IsCustomer, IsEnquiries);
  SELECT COUNT(*) AS RecordCount FROM PickedContact;
  SELECT p.Row_num, p.Name, p.Mobile, p.Email, CAST(CotntactType AS CHAR) AS AlertType
    FROM PickedContact p ORDER BY p.Row_num LIMIT skipped, PageSize;
  DROP TEMPORARY TABLE PickedContact;
END //

CREATE PROCEDURE SP_Web_GetContactsFromDatabasePageWise(IN event_ID TEXT, IN CategoryList1 TEXT, IN CategoryList2 TEXT,
  IN CategoryList3 TEXT, IN CategoryList4 TEXT, IN CategoryList5 TEXT, IN IsDatabase INT, IN PageIndex INT,
  IN PageSize INT, IN CotntactType INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  CALL AlertPickDatabaseContacts(CategoryList1, CategoryList2, CategoryList3, CategoryList4, CategoryList5, CotntactType, GUID);
  SELECT COUNT(*) AS RecordCount FROM PickedContact;
  SELECT p.Row_num, p.Name, p.Mobile, p.Email, CAST(CotntactType AS CHAR) AS AlertType
    FROM PickedContact p ORDER BY p.Row_num LIMIT skipped, PageSize;
  DROP TEMPORARY TABLE PickedContact;
END //

-- Queues one alert for each picked contact of the page, into the given tray.
CREATE PROCEDURE AlertQueuePicked(IN skipped INT, IN PageSize INT, IN From_email VARCHAR(200), IN From_Mobile VARCHAR(50),
  IN SE_Type INT, IN SMS_msg TEXT, IN Submit_date DATETIME, IN Sent_Date DATETIME, IN Status INT,
  IN Submittedby VARCHAR(100), IN email_msg MEDIUMTEXT, IN Attach1 VARCHAR(500), IN Attach2 VARCHAR(500),
  IN emailsubject VARCHAR(500), IN RemarK VARCHAR(500), IN Alert_Type INT, IN Is_SMS INT, IN Is_Mail INT,
  IN Is_Popup INT, IN Close_Date DATETIME, IN Alert_to INT, IN Alert_From INT, IN Module_Name VARCHAR(100),
  IN Schedule_Date DATETIME, IN GroupBy VARCHAR(100), IN GroupOf VARCHAR(100), IN CC_Email VARCHAR(500),
  IN BCC_Email VARCHAR(500), IN SMSstatus INT, IN SMSRemark VARCHAR(500), IN SMSCount INT, IN TrayId INT,
  OUT Rowaffected INT)
BEGIN
  INSERT INTO Alert (From_email, To_email, From_Mobile, To_Mobile, SE_Type, SMS_msg, Submit_date, Sent_Date, Status,
    Submittedby, email_msg, Attach1, Attach2, emailsubject, Name, Remark, SETypeinfo_Id, Alert_Type, Is_SMS, Is_Mail,
    Is_Popup, Close_Date, Alert_to, Alert_From, Module_Name, Schedule_Date, GroupBy, GroupOf, CC_Email, BCC_Email,
    SMSStatus, SMSRemark, SMSCount, TrayId, GUID)
  SELECT From_email, p.Email, From_Mobile, p.Mobile, COALESCE(SE_Type, 0), SMS_msg, Submit_date, Sent_Date,
    COALESCE(Status, 0), Submittedby, email_msg, Attach1, Attach2, emailsubject, p.Name, RemarK, p.Source_Id,
    COALESCE(Alert_Type, 0), COALESCE(Is_SMS, 0), COALESCE(Is_Mail, 0), COALESCE(Is_Popup, 0), Close_Date,
    COALESCE(Alert_to, 0), COALESCE(Alert_From, 0), Module_Name, Schedule_Date, GroupBy, GroupOf, CC_Email, BCC_Email,
    COALESCE(SMSstatus, 0), SMSRemark, COALESCE(SMSCount, 0), COALESCE(TrayId, 0),
    COALESCE(AlertTrayTenant(TrayId), p.GUID)
    FROM PickedContact p WHERE p.Row_num > skipped ORDER BY p.Row_num LIMIT PageSize;
  SET Rowaffected = ROW_COUNT();
  DROP TEMPORARY TABLE PickedContact;
END //

-- Queues the page (batch) of the contacts a checklist picks, within the tenant of the tray (see
-- AlertTrayTenant).
CREATE PROCEDURE SP_Web_AlertSelectInsert(IN prjno TEXT, IN fromdt DATETIME, IN todate DATETIME, IN event_ID TEXT,
  IN Broker_id TEXT, IN IsCustomer INT, IN IsContractor INT, IN IsEmployee INT, IN IsSupplier INT, IN IsEnquiries INT,
  IN IsDatabase INT, IN IsBroker INT, IN SOEnquiryStatus TEXT, IN PageIndex INT, IN PageSize INT, IN CotntactType INT,
  IN LocationList TEXT, IN From_email VARCHAR(200), IN From_Mobile VARCHAR(50), IN SE_Type INT, IN SMS_msg TEXT,
  IN Submit_date DATETIME, IN Sent_Date DATETIME, IN Status INT, IN Submittedby VARCHAR(100), IN email_msg MEDIUMTEXT,
  IN Attach1 VARCHAR(500), IN Attach2 VARCHAR(500), IN emailsubject VARCHAR(500), IN RemarK VARCHAR(500),
  IN SETypeinfo_Id INT, IN Alert_Type INT, IN Is_SMS INT, IN Is_Mail INT, IN Is_Popup INT, IN Close_Date DATETIME,
  IN Alert_to INT, IN Alert_From INT, IN Module_Name VARCHAR(100), IN Schedule_Date DATETIME, IN GroupBy VARCHAR(100),
  IN GroupOf VARCHAR(100), IN CC_Email VARCHAR(500), IN BCC_Email VARCHAR(500), IN SMSstatus INT,
  IN SMSRemark VARCHAR(500), IN SMSCount INT, IN TrayId INT, INOUT Rowaffected INT)
BEGIN
  CALL AlertPickContacts(Broker_id, IsEmployee, IsDatabase, IsBroker, LocationList, CotntactType,
    AlertTrayTenant(TrayId), prjno, fromdt, todate, SOEnquiryStatus, IsCustomer,
    IsEnquiries);
  CALL AlertQueuePicked(PageIndex * PageSize, PageSize, From_email, From_Mobile, SE_Type, SMS_msg, Submit_date,
    Sent_Date, Status, Submittedby, email_msg, Attach1, Attach2, emailsubject, RemarK, Alert_Type, Is_SMS, Is_Mail,
    Is_Popup, Close_Date, Alert_to, Alert_From, Module_Name, Schedule_Date, GroupBy, GroupOf, CC_Email, BCC_Email,
    SMSstatus, SMSRemark, SMSCount, TrayId, Rowaffected);
END //

-- The same from the contact database by the category lists (the alert type decides the address).
CREATE PROCEDURE SP_Web_AlertsSelectInsertFromContacts(IN event_ID TEXT, IN IsDatabase INT, IN PageIndex INT,
  IN PageSize INT, IN From_email VARCHAR(200), IN From_Mobile VARCHAR(50), IN SE_Type INT, IN SMS_msg TEXT,
  IN Submit_date DATETIME, IN Sent_Date DATETIME, IN Status INT, IN Submittedby VARCHAR(100), IN email_msg MEDIUMTEXT,
  IN Attach1 VARCHAR(500), IN Attach2 VARCHAR(500), IN emailsubject VARCHAR(500), IN RemarK VARCHAR(500),
  IN SETypeinfo_Id INT, IN Alert_Type INT, IN Is_SMS INT, IN Is_Mail INT, IN Is_Popup INT, IN Close_Date DATETIME,
  IN Alert_to INT, IN Alert_From INT, IN Module_Name VARCHAR(100), IN Schedule_Date DATETIME, IN GroupBy VARCHAR(100),
  IN GroupOf VARCHAR(100), IN CC_Email VARCHAR(500), IN BCC_Email VARCHAR(500), IN SMSstatus INT,
  IN SMSRemark VARCHAR(500), IN SMSCount INT, IN TrayId INT, INOUT Rowaffected INT, IN CategoryList1 TEXT,
  IN CategoryList2 TEXT, IN CategoryList3 TEXT, IN CategoryList4 TEXT, IN CategoryList5 TEXT)
BEGIN
  CALL AlertPickDatabaseContacts(CategoryList1, CategoryList2, CategoryList3, CategoryList4, CategoryList5, Alert_Type,
    AlertTrayTenant(TrayId));
  CALL AlertQueuePicked(PageIndex * PageSize, PageSize, From_email, From_Mobile, SE_Type, SMS_msg, Submit_date,
    Sent_Date, Status, Submittedby, email_msg, Attach1, Attach2, emailsubject, RemarK, Alert_Type, Is_SMS, Is_Mail,
    Is_Popup, Close_Date, Alert_to, Alert_From, Module_Name, Schedule_Date, GroupBy, GroupOf, CC_Email, BCC_Email,
    SMSstatus, SMSRemark, SMSCount, TrayId, Rowaffected);
END //

-- ---------------------------------------------------------------- lookups while composing

-- The projects of the tenant.
CREATE PROCEDURE SP_Web_GetProjectListUserwise(IN UserNM VARCHAR(100), IN GUID INT)
BEGIN
  SELECT p.Project_Id AS Projno, p.Project AS ProjNm FROM Project p WHERE p.GUID = GUID ORDER BY p.Project;
END //

-- SP_Web_GetEventList (EventDL) is media.sql's.

-- EnquiryDL passes GUID; Broker1DL calls it without (all brokers).
CREATE PROCEDURE SP_Web_GetBrokerList(IN GUID INT)
BEGIN
  SELECT b.Broker_Id AS Broker_id, b.Broker_Name FROM Broker b WHERE GUID IS NULL OR b.GUID = GUID ORDER BY b.Broker_Name;
END //

CREATE PROCEDURE SP_Web_GetEnquierySourceList()
BEGIN
  CALL SP_Web_GetSourceofEnquiryList();
END //

-- EnquiryDL passes GUID; Location1DL calls it without (all locations).
CREATE PROCEDURE sp_Web_GetLocationList(IN GUID INT)
BEGIN
  SELECT l.Location_Id AS Location_id, l.Location FROM Location l WHERE GUID IS NULL OR l.GUID = GUID ORDER BY l.Location;
END //

-- ---------------------------------------------------------------- e-mail accounts

-- A new account (EmailAccountID 0) is saved unless the tenant has the address already; Id is the
-- account's id, or 0 when nothing was saved.
CREATE PROCEDURE SP_Web_EmailAccountMasterInsertUpdate(IN EmailAccountID INT, IN EMailID VARCHAR(200),
  IN EmailPassword VARCHAR(200), IN DisplayName VARCHAR(200), IN Subject VARCHAR(500), IN MyMailServer VARCHAR(200),
  IN MyMailServerPort VARCHAR(10), IN SSLEnable VARCHAR(10), IN DefaultCredinatial VARCHAR(10),
  IN SMTPDeliveryMethod VARCHAR(50), IN PickupDirectoryLocation VARCHAR(500), IN LoginId VARCHAR(100),
  IN AccessTo INT, IN UpdateFor VARCHAR(50), INOUT Id INT, IN GUID INT)
BEGIN
  IF EXISTS (SELECT 1 FROM EmailAccount a WHERE a.EMailID = EMailID AND a.GUID = GUID
              AND a.EmailAccountID <> COALESCE(EmailAccountID, 0)) THEN
    SET Id = 0;
  ELSEIF COALESCE(EmailAccountID, 0) = 0 THEN
    INSERT INTO EmailAccount (EMailID, EmailPassword, DisplayName, Subject, MyMailServer, MyMailServerPort, SSLEnable,
      DefaultCredinatial, SMTPDeliveryMethod, PickupDirectoryLocation, LoginId, AccessTo, GUID)
    VALUES (EMailID, EmailPassword, DisplayName, Subject, MyMailServer, MyMailServerPort, SSLEnable,
      DefaultCredinatial, SMTPDeliveryMethod, PickupDirectoryLocation, LoginId, COALESCE(AccessTo, 0), GUID);
    SET Id = LAST_INSERT_ID();
  ELSE
    UPDATE EmailAccount a SET a.EMailID = EMailID, a.EmailPassword = EmailPassword, a.DisplayName = DisplayName,
      a.Subject = Subject, a.MyMailServer = MyMailServer, a.MyMailServerPort = MyMailServerPort,
      a.SSLEnable = SSLEnable, a.DefaultCredinatial = DefaultCredinatial, a.SMTPDeliveryMethod = SMTPDeliveryMethod,
      a.PickupDirectoryLocation = PickupDirectoryLocation, a.LoginId = LoginId, a.AccessTo = COALESCE(AccessTo, 0)
     WHERE a.EmailAccountID = EmailAccountID;
    SET Id = EmailAccountID;
  END IF;
END //

-- The tenant's accounts of the login (all of them for an empty login); AccessToName is the name
-- of the employee the account is open to; a setting never given reads as empty text.
CREATE PROCEDURE SP_Web_GetEmailAccounts(IN LoginID VARCHAR(100), IN GUID INT)
BEGIN
  SELECT a.EmailAccountID, a.EMailID, COALESCE(a.EmailPassword, '') AS EmailPassword,
         COALESCE(a.DisplayName, '') AS DisplayName, COALESCE(a.Subject, '') AS Subject,
         COALESCE(a.MyMailServer, '') AS MyMailServer, COALESCE(a.MyMailServerPort, '') AS MyMailServerPort,
         COALESCE(a.SSLEnable, '') AS SSLEnable, COALESCE(a.DefaultCredinatial, '') AS DefaultCredinatial,
         COALESCE(a.SMTPDeliveryMethod, '') AS SMTPDeliveryMethod, COALESCE(a.LoginId, '') AS LoginId, a.AccessTo,
         e.Employee_Name AS AccessToName
    FROM EmailAccount a LEFT JOIN Employee e ON e.Employee_Id = a.AccessTo
   WHERE a.GUID = GUID AND (LoginID IS NULL OR LoginID = '' OR a.LoginId = LoginID)
   ORDER BY a.EMailID;
END //

CREATE PROCEDURE SP_Web_GetEmailAccountDetails(IN EmailAccountID INT)
BEGIN
  SELECT a.EmailAccountID, a.EMailID, a.EmailPassword, a.DisplayName, a.MyMailServer, a.MyMailServerPort,
         a.SSLEnable, a.DefaultCredinatial, a.SMTPDeliveryMethod, a.LoginId, a.AccessTo
    FROM EmailAccount a WHERE a.EmailAccountID = EmailAccountID;
END //

CREATE PROCEDURE SP_Web_GetEmailAccountID(IN TrayID INT)
BEGIN
  SELECT t.EmailAccountID FROM AlertTray t WHERE t.TrayId = TrayID;
END //

-- The logins an account can be given to.
CREATE PROCEDURE SP_Web_GetLoginIDs()
BEGIN
  SELECT l.Login_Id, l.LoginName FROM Login l ORDER BY l.LoginName;
END //

-- ---------------------------------------------------------------- alert trays

-- A new tray (TrayId 0) is booked and NewId is its id; an existing one is saved and
-- DiscardTrayRequested tells whether its discard has been asked for.
CREATE PROCEDURE SP_Web_InsertUpdateAlertTray(IN TrayId INT, IN TrayStatus INT, IN Total INT, IN SuccessInNos INT,
  IN FailureInNos INT, IN ProcessedBy VARCHAR(100), IN ScheduledOn DATETIME, IN StartedOn DATETIME,
  IN CompletedOn DATETIME, IN Remark TEXT, IN Pending INT, IN AlertType INT, IN EmailAccountID INT,
  IN HTMLFilePath VARCHAR(500), IN Prioroty VARCHAR(10), INOUT NewId INT, INOUT DiscardTrayRequested INT)
BEGIN
  IF COALESCE(TrayId, 0) = 0 THEN
    INSERT INTO AlertTray (TrayStatus, Total, SuccessInNos, FailureInNos, Pending, ProcessedBy, ScheduledOn, StartedOn,
      CompletedOn, Remark, Type, EmailAccountID, HTMLFilePath, Priority, GUID)
    VALUES (COALESCE(TrayStatus, 1), COALESCE(Total, 0), COALESCE(SuccessInNos, 0), COALESCE(FailureInNos, 0),
      COALESCE(Pending, 0), ProcessedBy, ScheduledOn, StartedOn, CompletedOn, Remark, COALESCE(AlertType, 0),
      COALESCE(EmailAccountID, 0), HTMLFilePath, Prioroty,
      COALESCE((SELECT a.GUID FROM EmailAccount a WHERE a.EmailAccountID = EmailAccountID), 0));
    SET NewId = LAST_INSERT_ID();
    SET DiscardTrayRequested = 0;
  ELSE
    UPDATE AlertTray t SET t.TrayStatus = TrayStatus, t.Total = Total, t.SuccessInNos = SuccessInNos,
      t.FailureInNos = FailureInNos, t.Pending = Pending, t.ProcessedBy = ProcessedBy, t.ScheduledOn = ScheduledOn,
      t.StartedOn = StartedOn, t.CompletedOn = CompletedOn, t.Remark = Remark, t.Type = AlertType,
      t.EmailAccountID = EmailAccountID, t.HTMLFilePath = HTMLFilePath, t.Priority = Prioroty
     WHERE t.TrayId = TrayId;
    SET NewId = TrayId;
    SET DiscardTrayRequested = COALESCE((SELECT t.DiscardTrayRequested FROM AlertTray t WHERE t.TrayId = TrayId), 0);
  END IF;
END //

-- Closes every open tray with the given status and remark; returns how many were closed.
CREATE PROCEDURE SP_Web_ClearAlertTray(IN TrayStatus INT, IN CompletedOn DATETIME, IN Remark TEXT)
BEGIN
  UPDATE AlertTray t SET t.TrayStatus = TrayStatus, t.CompletedOn = CompletedOn, t.Remark = Remark
   WHERE t.TrayStatus = 1;
  SELECT ROW_COUNT() AS Cleared;
END //

-- 1 when no tray is open (a new one may be booked), else 0.
CREATE PROCEDURE SP_Web_CheckTrayAvailability(INOUT `OUT` INT)
BEGIN
  SET `OUT` = NOT EXISTS (SELECT 1 FROM AlertTray t WHERE t.TrayStatus = 1);
END //

CREATE PROCEDURE sp_webGetAlertTrayReport(IN TrayId INT)
BEGIN
  SELECT t.TrayId, t.TrayStatus, t.Total, t.SuccessInNos, t.FailureInNos, COALESCE(t.ProcessedBy, '') AS ProcessedBy,
         t.StartedOn, t.CompletedOn, COALESCE(t.Remark, '') AS Remark, t.Pending, t.Type
    FROM AlertTray t WHERE t.TrayId = TrayId;
END //

-- The open tray to work on next: highest priority first, then the oldest.
CREATE PROCEDURE sp_WebGetAlertTray()
BEGIN
  SELECT t.TrayId, t.TrayStatus, t.Total, t.SuccessInNos, t.FailureInNos, COALESCE(t.ProcessedBy, '') AS ProcessedBy,
         t.StartedOn, t.CompletedOn, COALESCE(t.Remark, '') AS Remark, t.Pending, t.Type
    FROM AlertTray t WHERE t.TrayStatus = 1 ORDER BY t.Priority DESC, t.TrayId LIMIT 1;
END //

CREATE PROCEDURE SP_InsertUpdate_ErrorMessage(INOUT ErrorMessageID INT, IN ErrorMessageDescription TEXT,
  IN ProductName VARCHAR(100), IN ProductVersion VARCHAR(50), IN ModuleName VARCHAR(100), IN ModuleVersion VARCHAR(50),
  IN ErrorHostAddress VARCHAR(100), IN ErrorMessageDate DATETIME)
BEGIN
  IF COALESCE(ErrorMessageID, 0) = 0 THEN
    INSERT INTO ErrorMessage (ErrorMessageDescription, ProductName, ProductVersion, ModuleName, ModuleVersion,
      ErrorHostAddress, ErrorMessageDate)
    VALUES (ErrorMessageDescription, ProductName, ProductVersion, ModuleName, ModuleVersion, ErrorHostAddress,
      ErrorMessageDate);
    SET ErrorMessageID = LAST_INSERT_ID();
  ELSE
    UPDATE ErrorMessage m SET m.ErrorMessageDescription = ErrorMessageDescription, m.ProductName = ProductName,
      m.ProductVersion = ProductVersion, m.ModuleName = ModuleName, m.ModuleVersion = ModuleVersion,
      m.ErrorHostAddress = ErrorHostAddress, m.ErrorMessageDate = ErrorMessageDate
     WHERE m.ErrorMessageID = ErrorMessageID;
  END IF;
END //

CREATE PROCEDURE SP_Web_GetHTMLFilePath(IN TrayId INT)
BEGIN
  SELECT t.HTMLFilePath FROM AlertTray t WHERE t.TrayId = TrayId;
END //

-- Recounts the sent, failed and pending alerts of the trays of the type (1 SMS, any other the
-- e-mail trays) still open or released; given a TrayId, that tray alone, and given UpdateFor, only
-- its sent (1) or failed (2) alerts.
CREATE PROCEDURE sp_web_UpdateAlertTray(IN TrayId INT, IN UpdateFor INT, IN AlertType INT)
BEGIN
  UPDATE AlertTray t SET
    t.SuccessInNos = IF(UpdateFor = 2, t.SuccessInNos,
      (SELECT COUNT(*) FROM Alert a WHERE a.TrayId = t.TrayId AND IF(a.Alert_Type = 1, a.SMSStatus, a.Status) = 1)),
    t.FailureInNos = IF(UpdateFor = 1, t.FailureInNos, (SELECT COUNT(*) FROM Alert a WHERE a.TrayId = t.TrayId
                        AND IF(a.Alert_Type = 1, a.SMSStatus NOT IN (0, 1, 99), a.Status IN (2, 4)))),
    t.Pending = IF(UpdateFor IS NULL,
      (SELECT COUNT(*) FROM Alert a WHERE a.TrayId = t.TrayId AND IF(a.Alert_Type = 1, a.SMSStatus, a.Status) = 0), t.Pending)
   WHERE IF(TrayId IS NULL, IF(AlertType = 1, t.Type = 1, t.Type <> 1) AND t.TrayStatus IN (1, 2), t.TrayId = TrayId);
END //

CREATE PROCEDURE SP_Web_UpdatePendingAlerts(IN TrayId INT, IN Pending INT)
BEGIN
  UPDATE AlertTray t SET t.Pending = Pending WHERE t.TrayId = TrayId;
END //

CREATE PROCEDURE SP_Web_DiscardAlertTray(IN TrayId INT)
BEGIN
  UPDATE AlertTray t SET t.DiscardTrayRequested = 1 WHERE t.TrayId = TrayId;
END //

CREATE PROCEDURE Sp_Web_InsertEmbeddeImage(IN Path VARCHAR(500), IN Height INT, IN Width INT, IN URL VARCHAR(500),
  IN X1Coordinate INT, IN X2Coordinate INT, IN Y1Coordinate INT, IN Y2Coordinate INT, IN ContentType VARCHAR(100),
  IN TrayID INT)
BEGIN
  INSERT INTO EmbeddeImage (TrayId, Path, Height, Width, URL, X1Coordinate, X2Coordinate, Y1Coordinate, Y2Coordinate, ContentType)
  VALUES (TrayID, Path, Height, Width, URL, X1Coordinate, X2Coordinate, Y1Coordinate, Y2Coordinate, ContentType);
END //

CREATE PROCEDURE Sp_Web_GetEmbeddeImage(IN TrayId INT)
BEGIN
  SELECT i.Path, i.Height, i.Width, i.URL, i.X1Coordinate, i.Y1Coordinate, i.X2Coordinate, i.Y2Coordinate, i.ContentType
    FROM EmbeddeImage i WHERE i.TrayId = TrayId ORDER BY i.EmbeddeImage_Id;
END //

-- ---------------------------------------------------------------- queued alerts

CREATE PROCEDURE SP_Web_Alerts_Insert(IN From_email VARCHAR(200), IN To_email VARCHAR(200), IN From_Mobile VARCHAR(50),
  IN To_Mobile VARCHAR(50), IN SE_Type INT, IN SMS_msg TEXT, IN Submit_date DATETIME, IN Sent_Date DATETIME,
  IN Status INT, IN Submittedby VARCHAR(100), IN email_msg MEDIUMTEXT, IN Attach1 VARCHAR(500), IN Attach2 VARCHAR(500),
  IN emailsubject VARCHAR(500), IN Name VARCHAR(200), IN RemarK VARCHAR(500), IN SETypeinfo_Id INT, IN Alert_Type INT,
  IN Is_SMS INT, IN Is_Mail INT, IN Is_Popup INT, IN Close_Date DATETIME, IN Alert_to INT, IN Alert_From INT,
  IN Module_Name VARCHAR(100), IN Schedule_Date DATETIME, IN GroupBy VARCHAR(100), IN GroupOf VARCHAR(100),
  IN CC_Email VARCHAR(500), IN BCC_Email VARCHAR(500), IN SMSstatus INT, IN SMSRemark VARCHAR(500), IN SMSCount INT,
  IN TrayId INT)
BEGIN
  INSERT INTO Alert (From_email, To_email, From_Mobile, To_Mobile, SE_Type, SMS_msg, Submit_date, Sent_Date, Status,
    Submittedby, email_msg, Attach1, Attach2, emailsubject, Name, Remark, SETypeinfo_Id, Alert_Type, Is_SMS, Is_Mail,
    Is_Popup, Close_Date, Alert_to, Alert_From, Module_Name, Schedule_Date, GroupBy, GroupOf, CC_Email, BCC_Email,
    SMSStatus, SMSRemark, SMSCount, TrayId, GUID)
  VALUES (From_email, To_email, From_Mobile, To_Mobile, COALESCE(SE_Type, 0), SMS_msg, Submit_date, Sent_Date,
    COALESCE(Status, 0), Submittedby, email_msg, Attach1, Attach2, emailsubject, Name, RemarK, COALESCE(SETypeinfo_Id, 0),
    COALESCE(Alert_Type, 0), COALESCE(Is_SMS, 0), COALESCE(Is_Mail, 0), COALESCE(Is_Popup, 0), Close_Date,
    COALESCE(Alert_to, 0), COALESCE(Alert_From, 0), Module_Name, Schedule_Date, GroupBy, GroupOf, CC_Email, BCC_Email,
    COALESCE(SMSstatus, 0), SMSRemark, COALESCE(SMSCount, 0), COALESCE(TrayId, 0),
    COALESCE((SELECT t.GUID FROM AlertTray t WHERE t.TrayId = TrayId), 0));
END //

-- Deletes the marketing contact database.
CREATE PROCEDURE SP_Web_MarketingAlertDelete()
BEGIN
  DELETE FROM Contact;
END //

CREATE PROCEDURE SP_Web_AlertUpdate(IN SE_id INT, IN Status INT, IN SendDate DATETIME, IN Remark VARCHAR(500))
BEGIN
  UPDATE Alert a SET a.Status = Status, a.Sent_Date = SendDate, a.Remark = Remark WHERE a.SE_id = SE_id;
END //

CREATE PROCEDURE SP_Web_AlertUpdate_SmsStatus(IN SE_id INT, IN SmsStatus INT, IN SendDate DATETIME, IN SmsRemark VARCHAR(500))
BEGIN
  UPDATE Alert a SET a.SMSStatus = SmsStatus, a.Sent_Date = SendDate, a.SMSRemark = SmsRemark WHERE a.SE_id = SE_id;
END //

CREATE PROCEDURE SP_Web_EmailUnsubscriber_Insert(IN Unsubscriber_Id INT, IN UnsubscriberName VARCHAR(200),
  IN EmailID VARCHAR(200), IN Remark VARCHAR(500))
BEGIN
  INSERT INTO EmailUnsubscriber (UnsubscriberName, EmailID, Remark) VALUES (UnsubscriberName, EmailID, Remark);
END //

CREATE PROCEDURE SP_Web_DNDPhoneNumbers_Insert(IN DND_Id INT, IN Name VARCHAR(200), IN DND_MobileNo VARCHAR(50),
  IN Remark VARCHAR(500))
BEGIN
  INSERT INTO DNDPhoneNumbers (Name, DND_MobileNo, Remark) VALUES (Name, DND_MobileNo, Remark);
END //

-- Marks as the batch to send the queued alerts of the type (1 SMS, any other the mail flag) whose
-- schedule date has come.
CREATE PROCEDURE sp_web_CreateTempAlerts(IN AlertType INT)
BEGIN
  UPDATE Alert a SET a.InBatch = 1
   WHERE IF(AlertType = 1, a.Is_SMS = 1 AND a.SMSStatus = 0, a.Is_Mail = 1 AND a.Status = 0)
     AND (a.Schedule_Date IS NULL OR a.Schedule_Date <= NOW());
END //

-- Ends the batch: the trays' counts are saved, then its alerts leave the batch.
CREATE PROCEDURE sp_web_UpdateAlertBatch(IN AlertType INT)
BEGIN
  CALL sp_web_UpdateAlertTray(NULL, NULL, AlertType);
  UPDATE Alert a SET a.InBatch = 0 WHERE a.InBatch = 1 AND IF(AlertType = 1, a.Is_SMS = 1, a.Is_Mail = 1);
END //

-- The alerts of the batch still queued for the flagged channel, tray by tray.
CREATE PROCEDURE sp_Web_GetAlerts(IN Is_SMS INT, IN Is_Mail INT, IN Is_Popup INT)
BEGIN
  SELECT a.SE_id, COALESCE(a.From_email, '') AS From_email, COALESCE(a.To_email, '') AS To_email,
         COALESCE(a.From_Mobile, '') AS From_Mobile, COALESCE(a.To_Mobile, '') AS To_Mobile, a.SE_Type,
         COALESCE(a.SMS_msg, '') AS SMS_msg, COALESCE(a.Submit_date, NOW()) AS Submit_date,
         COALESCE(a.Sent_Date, '1900-01-01') AS Sent_Date, COALESCE(a.Submittedby, '') AS Submittedby,
         COALESCE(a.email_msg, '') AS email_msg, COALESCE(a.Attach1, '') AS Attach1, COALESCE(a.Attach2, '') AS Attach2,
         COALESCE(a.emailsubject, '') AS emailsubject, COALESCE(a.Name, '') AS Name, COALESCE(a.Remark, '') AS Remark,
         a.SETypeinfo_Id, a.Alert_Type, a.Is_SMS, a.Is_Mail, a.Is_Popup, COALESCE(a.Close_Date, '1900-01-01') AS Close_Date,
         a.Alert_to, a.Alert_From, COALESCE(a.Module_Name, '') AS Module_Name,
         COALESCE(a.Schedule_Date, NOW()) AS schedule_date, COALESCE(a.GroupBy, '') AS GroupBy,
         COALESCE(a.GroupOf, '') AS GroupOf, COALESCE(a.CC_Email, '') AS CC_Email,
         COALESCE(a.BCC_Email, '') AS BCC_Email, a.SMSStatus,
         COALESCE(a.SMSRemark, '') AS SMSRemark, a.SMSCount, a.TrayId
    FROM Alert a
   WHERE a.InBatch = 1
     AND ((Is_SMS = 1 AND a.Is_SMS = 1 AND a.SMSStatus = 0) OR (Is_Mail = 1 AND a.Is_Mail = 1 AND a.Status = 0)
          OR (Is_Popup = 1 AND a.Is_Popup = 1 AND a.Status = 0))
   ORDER BY a.TrayId, a.SE_id;
END //

CREATE PROCEDURE sp_Web_GetAlertsCount(IN Is_SMS INT, IN Is_Mail INT, IN Is_Popup INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM Alert a
   WHERE a.GUID = GUID
     AND ((Is_SMS = 1 AND a.Is_SMS = 1 AND a.SMSStatus = 0) OR (Is_Mail = 1 AND a.Is_Mail = 1 AND a.Status = 0)
          OR (Is_Popup = 1 AND a.Is_Popup = 1 AND a.Status = 0));
END //

CREATE PROCEDURE SP_Web_GetTrayDetails(IN GUID INT)
BEGIN
  SELECT t.TrayId, t.TrayStatus, t.Total, t.SuccessInNos, t.FailureInNos, t.Pending, t.ProcessedBy, t.ScheduledOn,
         t.StartedOn, t.CompletedOn, t.Remark, t.Type
    FROM AlertTray t WHERE t.GUID = GUID ORDER BY t.TrayId DESC;
END //

CREATE PROCEDURE SP_Web_GetAlertsFailure(IN TrayId INT)
BEGIN
  SELECT COUNT(*) FROM Alert a WHERE a.TrayId = TrayId
     AND IF(a.Alert_Type = 1, a.SMSStatus NOT IN (0, 1, 99), a.Status IN (2, 4));
END //

CREATE PROCEDURE SP_Web_GetAlertsInQueue(IN TrayId INT)
BEGIN
  SELECT COUNT(*) FROM Alert a WHERE a.TrayId = TrayId AND IF(a.Alert_Type = 1, a.SMSStatus, a.Status) = 0;
END //

CREATE PROCEDURE SP_Web_GetAlertsSuccess(IN TrayId INT)
BEGIN
  SELECT COUNT(*) FROM Alert a WHERE a.TrayId = TrayId AND IF(a.Alert_Type = 1, a.SMSStatus, a.Status) = 1;
END //

-- Cancels the queued alerts of the type (1 SMS, any other the mail flag).
CREATE PROCEDURE SP_Web_CancelAlerts(IN Alerttype INT)
BEGIN
  IF Alerttype = 1 THEN
    UPDATE Alert a SET a.SMSStatus = 99 WHERE a.Is_SMS = 1 AND a.SMSStatus = 0;
  ELSE
    UPDATE Alert a SET a.Status = 3 WHERE a.Is_Mail = 1 AND a.Status = 0;
  END IF;
END //

-- ---------------------------------------------------------------- outbox

CREATE PROCEDURE sp_webGetModuleNames()
BEGIN
  SELECT DISTINCT a.Module_Name AS Module_name FROM Alert a ORDER BY a.Module_Name;
END //

CREATE PROCEDURE sp_webGetSubmittedBy()
BEGIN
  SELECT DISTINCT a.Submittedby AS submittedby FROM Alert a ORDER BY a.Submittedby;
END //

CREATE PROCEDURE sp_webGetEmailStatusList()
BEGIN
  SELECT s.Status_Code, s.Description_Browse FROM EmailStatus s ORDER BY s.Status_Code;
END //

CREATE PROCEDURE sp_webGetSMSStatusList()
BEGIN
  SELECT s.Status_Code, s.Description_Browse FROM SmsStatus s ORDER BY s.Status_Code;
END //

-- The tenant's alerts (all tenants when GUID is not given) by the filters, each left out when
-- empty; dates as text (yyyy-MM-dd), the to-dates inclusive; MobileNo and Email match a part.
-- The page, newest submission first, then the count.
CREATE PROCEDURE SP_Web_GetAlertBrowseDetails(IN ScheduleFromDate VARCHAR(30), IN ScheduleToDate VARCHAR(30),
  IN SubmittedFromDate VARCHAR(30), IN SubmittedToDate VARCHAR(30), IN SentFromDate VARCHAR(30), IN SentToDate VARCHAR(30),
  IN Module_Name VARCHAR(100), IN SubmittedBy VARCHAR(100), IN EmailStatus VARCHAR(10), IN SMSStatus VARCHAR(10),
  IN IsSMS VARCHAR(10), IN IsEmail VARCHAR(10), IN MobileNo VARCHAR(50), IN Email VARCHAR(200),
  IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  DROP TEMPORARY TABLE IF EXISTS BrowsedAlert;
  CREATE TEMPORARY TABLE BrowsedAlert AS
  SELECT ROW_NUMBER() OVER (ORDER BY a.Submit_date DESC, a.SE_id DESC) AS Row_num, a.Module_Name AS event,
         a.Submittedby, a.Submit_date, a.Schedule_Date, a.Sent_Date, a.To_email, a.email_msg,
         es.Description_Browse AS status, a.To_Mobile, a.SMS_msg, ss.Description_Browse AS SMSStatus,
         a.Remark, a.SMSRemark, a.SMSCount
    FROM Alert a
    LEFT JOIN EmailStatus es ON es.Status_Code = a.Status
    LEFT JOIN SmsStatus ss ON ss.Status_Code = a.SMSStatus
   WHERE (GUID IS NULL OR a.GUID = GUID)
     AND (COALESCE(ScheduleFromDate, '') = '' OR a.Schedule_Date >= ScheduleFromDate)
     AND (COALESCE(ScheduleToDate, '') = '' OR a.Schedule_Date < DATE(ScheduleToDate) + INTERVAL 1 DAY)
     AND (COALESCE(SubmittedFromDate, '') = '' OR a.Submit_date >= SubmittedFromDate)
     AND (COALESCE(SubmittedToDate, '') = '' OR a.Submit_date < DATE(SubmittedToDate) + INTERVAL 1 DAY)
     AND (COALESCE(SentFromDate, '') = '' OR a.Sent_Date >= SentFromDate)
     AND (COALESCE(SentToDate, '') = '' OR a.Sent_Date < DATE(SentToDate) + INTERVAL 1 DAY)
     AND (COALESCE(Module_Name, '') = '' OR a.Module_Name = Module_Name)
     AND (COALESCE(SubmittedBy, '') = '' OR a.Submittedby = SubmittedBy)
     AND (COALESCE(EmailStatus, '') = '' OR a.Status = EmailStatus)
     AND (COALESCE(SMSStatus, '') = '' OR a.SMSStatus = SMSStatus)
     AND (COALESCE(IsSMS, '') = '' OR a.Is_SMS = IsSMS)
     AND (COALESCE(IsEmail, '') = '' OR a.Is_Mail = IsEmail)
     AND (COALESCE(MobileNo, '') = '' OR a.To_Mobile LIKE CONCAT('%', MobileNo, '%'))
     AND (COALESCE(Email, '') = '' OR a.To_email LIKE CONCAT('%', Email, '%'));
  SELECT * FROM BrowsedAlert b ORDER BY b.Row_num LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM BrowsedAlert;
  DROP TEMPORARY TABLE BrowsedAlert;
END //

-- ---------------------------------------------------------------- scheduler runs

-- A new run (ScheduleId 0) starts now; saving it again records its status and, once idle (0),
-- when it completed.
CREATE PROCEDURE SP_Web_InsertUpdateSchedulerLog(IN ScheduleId INT, IN ScheduleTypeId INT, IN StatusId INT, INOUT NewId INT)
BEGIN
  IF COALESCE(ScheduleId, 0) = 0 THEN
    INSERT INTO SchedulerLog (ScheduleTypeId, StatusId, StartedOn) VALUES (ScheduleTypeId, StatusId, NOW());
    SET NewId = LAST_INSERT_ID();
  ELSE
    UPDATE SchedulerLog s SET s.StatusId = StatusId, s.CompletedOn = IF(StatusId = 0, NOW(), NULL)
     WHERE s.ScheduleId = ScheduleId;
    SET NewId = ScheduleId;
  END IF;
END //

-- The runs of the type (0: all types) and status started between the dates (ToDate's day
-- included): the count, then the zero-based page, each run with the tenant's alerts of its
-- channel sent while it ran (SMS for type 1, e-mail for type 2).
CREATE PROCEDURE SP_Web_GetSchedulerListWithPaging(IN ScheduleTypeId INT, IN FromDate DATETIME, IN ToDate DATETIME,
  IN StatusId INT, IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT COUNT(*) AS RecordCount FROM SchedulerLog s
   WHERE (ScheduleTypeId = 0 OR s.ScheduleTypeId = ScheduleTypeId) AND s.StatusId = StatusId
     AND s.StartedOn >= FromDate AND s.StartedOn < DATE(ToDate) + INTERVAL 1 DAY;
  SELECT s.ScheduleId, s.ScheduleTypeId, s.StartedOn, COALESCE(s.CompletedOn, s.StartedOn) AS CompletedOn, s.StatusId,
         (SELECT COUNT(*) FROM Alert a WHERE a.GUID = GUID AND IF(s.ScheduleTypeId = 1, a.Is_SMS, a.Is_Mail) = 1
             AND a.Sent_Date BETWEEN s.StartedOn AND COALESCE(s.CompletedOn, NOW())) AS TotalAlerts,
         (SELECT COUNT(*) FROM Alert a WHERE a.GUID = GUID AND IF(s.ScheduleTypeId = 1, a.Is_SMS, a.Is_Mail) = 1
             AND a.Sent_Date BETWEEN s.StartedOn AND COALESCE(s.CompletedOn, NOW())
             AND IF(s.ScheduleTypeId = 1, a.SMSStatus, a.Status) = 1) AS SuccessfullAlerts
    FROM SchedulerLog s
   WHERE (ScheduleTypeId = 0 OR s.ScheduleTypeId = ScheduleTypeId) AND s.StatusId = StatusId
     AND s.StartedOn >= FromDate AND s.StartedOn < DATE(ToDate) + INTERVAL 1 DAY
   ORDER BY s.ScheduleId LIMIT skipped, PageSize;
END //

DELIMITER ;
