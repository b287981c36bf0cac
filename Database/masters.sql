-- The lookup masters (ActionTakenDL, BudgetDL, CustomerTypeDL, EnquiryTypeDL, FinalResultDL,
-- FinanceDL, FirstQuestionDL, FloorDL, NationalityDL, OccupationDL, OrganizationDL, PositionDL,
-- PublicationDL, RoomsDL, SalesPointDL) and the procedures MasterInformationDL calls for its
-- one-screen view of them. City and Location live in city.sql.
-- Enquiry (enquiries.sql), Unit (projects.sql) and Source (media.sql) are the tables that use a master: an
-- "IsUsed" procedure returns the rows that still point at it.
-- Procedures that MasterInformationDL calls without GUID, where another caller passes one, treat a
-- NULL GUID as "every tenant" when reading and as tenant 0 when inserting.

CREATE TABLE ActionTaken (
  ActionTaken_Id INT AUTO_INCREMENT PRIMARY KEY,
  ActionTaken VARCHAR(100) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE Budget (
  Budget_Id INT AUTO_INCREMENT PRIMARY KEY,
  Budget VARCHAR(100) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE CustomerType (
  CustomerType_Id INT AUTO_INCREMENT PRIMARY KEY,
  CustomerType VARCHAR(100) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE EnquiryType (
  EnquiryType_Id INT AUTO_INCREMENT PRIMARY KEY,
  EnquiryType VARCHAR(100) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE FinalResult (
  FinalResult_Id INT AUTO_INCREMENT PRIMARY KEY,
  FinalResult VARCHAR(100) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE Finance (
  Finance_Id INT AUTO_INCREMENT PRIMARY KEY,
  Finance VARCHAR(100) NOT NULL,
  Address VARCHAR(500),
  City_Id INT,
  Contact_Per VARCHAR(100),
  Phone VARCHAR(50),
  Fax VARCHAR(50),
  Email VARCHAR(100)
);

CREATE TABLE FirstQuestion (
  FirstQuestion_Id INT AUTO_INCREMENT PRIMARY KEY,
  FirstQuestion VARCHAR(200) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE Floor (
  Floor_Id INT AUTO_INCREMENT PRIMARY KEY,
  Floor VARCHAR(100) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE Nationality (
  Nationality_Id INT AUTO_INCREMENT PRIMARY KEY,
  Nationality VARCHAR(100) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE Occupation (
  Occupation_Id INT AUTO_INCREMENT PRIMARY KEY,
  Occupation VARCHAR(100) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE Organization (
  Organization_Id INT AUTO_INCREMENT PRIMARY KEY,
  OrgName VARCHAR(200) NOT NULL,
  Address VARCHAR(500),
  ContactPersonName1 VARCHAR(100),
  ContactNo1 VARCHAR(50),
  EmailId1 VARCHAR(100),
  ContactPersonName2 VARCHAR(100),
  ContactNo2 VARCHAR(50),
  EmailId2 VARCHAR(100),
  ContactPersonName3 VARCHAR(100),
  ContactNo3 VARCHAR(50),
  EmailId3 VARCHAR(100),
  Remark VARCHAR(500),
  Status VARCHAR(50),
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE Position (
  Position_Id INT AUTO_INCREMENT PRIMARY KEY,
  Position VARCHAR(100) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE Publication (
  Publication_Id INT AUTO_INCREMENT PRIMARY KEY,
  Publication VARCHAR(100) NOT NULL
);

CREATE TABLE Rooms (
  Rooms_Id INT AUTO_INCREMENT PRIMARY KEY,
  Rooms VARCHAR(100) NOT NULL,
  Noof_Rooms INT,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE SalesPoint (
  SalesPoint_Id INT AUTO_INCREMENT PRIMARY KEY,
  SalesPoint VARCHAR(100) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

DELIMITER //

-- ---------------------------------------------------------------------------------------------
-- MasterInformationDL.UpdateData sends each changed master as
--   <Masters><Budget Name="..." ID="..." Flag="..."/>...</Masters>  (Rooms adds ExtraCol="...").
-- Flag I inserts the row, U renames the row ID, D deletes the row ID; any other flag is skipped.
-- Masters_ReadXML puts the rows into the temporary table MastersXML for the procedure to apply.
-- ---------------------------------------------------------------------------------------------

CREATE FUNCTION Masters_XmlText(s TEXT) RETURNS TEXT DETERMINISTIC
BEGIN
  -- ExtractValue gives attribute values with their entities left in.
  RETURN REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(s, '&lt;', '<'), '&gt;', '>'), '&quot;', '"'), '&apos;', ''''), '&amp;', '&');
END //

CREATE PROCEDURE Masters_ReadXML(IN vXML TEXT)
BEGIN
  DECLARE i INT DEFAULT 1;
  DECLARE n INT DEFAULT ExtractValue(vXML, 'count(/Masters/*)');
  DROP TEMPORARY TABLE IF EXISTS MastersXML;
  CREATE TEMPORARY TABLE MastersXML (Seq INT, ID INT, Name VARCHAR(500), Flag VARCHAR(10), ExtraCol VARCHAR(500));
  WHILE i <= n DO
    INSERT INTO MastersXML VALUES (i,
      NULLIF(ExtractValue(vXML, '/Masters/*[$i]/@ID'), ''),
      Masters_XmlText(ExtractValue(vXML, '/Masters/*[$i]/@Name')),
      ExtractValue(vXML, '/Masters/*[$i]/@Flag'),
      NULLIF(Masters_XmlText(ExtractValue(vXML, '/Masters/*[$i]/@ExtraCol')), ''));
    SET i = i + 1;
  END WHILE;
END //

-- ---------------------------------------------------------------------------------------------
-- ActionTaken (ActionTakenDL; MasterInformationDL "ActionTaken")
-- ---------------------------------------------------------------------------------------------
CREATE PROCEDURE Sp_ActionTaken_InsertUpdate(IN Actiontaken_id INT, IN Action_taken VARCHAR(100), IN GUID INT)
BEGIN
  IF Actiontaken_id = 0 THEN
    INSERT INTO ActionTaken (ActionTaken, GUID) VALUES (Action_taken, IFNULL(GUID, 0));
  ELSE
    UPDATE ActionTaken a SET a.ActionTaken = Action_taken WHERE a.ActionTaken_Id = Actiontaken_id;
  END IF;
END //

CREATE PROCEDURE Sp_Actiontaken_Delete(IN Actiontaken_id INT)
BEGIN
  DELETE FROM ActionTaken WHERE ActionTaken.ActionTaken_Id = Actiontaken_id;
END //

CREATE PROCEDURE SP_Web_GetActionTaken(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT a.ActionTaken_Id, a.ActionTaken FROM ActionTaken a WHERE (GUID IS NULL OR a.GUID = GUID) ORDER BY a.ActionTaken LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM ActionTaken a WHERE (GUID IS NULL OR a.GUID = GUID);
END //

CREATE PROCEDURE SP_GetActionTaken(IN PageIndex INT, IN PageSize INT)
BEGIN
  CALL SP_Web_GetActionTaken(PageIndex, PageSize, NULL);
END //

CREATE PROCEDURE Sp_Web_ActionTakenIsUsed(IN actiontakenId INT, IN GUID INT)
BEGIN
  SELECT e.Enquiry_Id FROM Enquiry e WHERE e.ActionTaken_Id = actiontakenId AND (GUID IS NULL OR e.GUID = GUID);
END //

CREATE PROCEDURE Sp_ActionTakenIsUsed(IN actiontakenId INT)
BEGIN
  CALL Sp_Web_ActionTakenIsUsed(actiontakenId, NULL);
END //

-- How many other action taken rows already carry the name.
CREATE PROCEDURE SP_Web_Action_Taken_Update(IN Action_Taken VARCHAR(100), IN Actiontaken_id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM ActionTaken a WHERE a.ActionTaken = Action_Taken AND a.ActionTaken_Id <> Actiontaken_id AND a.GUID = GUID;
END //

CREATE PROCEDURE Sp_ActionTaken_InsertUpdateDelete(IN vXML TEXT)
BEGIN
  CALL Masters_ReadXML(vXML);
  INSERT INTO ActionTaken (ActionTaken) SELECT x.Name FROM MastersXML x WHERE x.Flag = 'I' ORDER BY x.Seq;
  UPDATE ActionTaken a JOIN MastersXML x ON x.ID = a.ActionTaken_Id AND x.Flag = 'U' SET a.ActionTaken = x.Name;
  DELETE a FROM ActionTaken a JOIN MastersXML x ON x.ID = a.ActionTaken_Id AND x.Flag = 'D';
END //

-- ---------------------------------------------------------------------------------------------
-- Budget (BudgetDL; MasterInformationDL "Budget")
-- ---------------------------------------------------------------------------------------------
CREATE PROCEDURE Sp_Budget_InsertUpdate(IN Id INT, IN Name VARCHAR(100), IN GUID INT)
BEGIN
  IF Id = 0 THEN
    INSERT INTO Budget (Budget, GUID) VALUES (Name, IFNULL(GUID, 0));
  ELSE
    UPDATE Budget b SET b.Budget = Name WHERE b.Budget_Id = Id;
  END IF;
END //

CREATE PROCEDURE Sp_Web_Budget_Delete(IN Budget_id INT)
BEGIN
  DELETE FROM Budget WHERE Budget.Budget_Id = Budget_id;
END //

CREATE PROCEDURE SP_Web_GetBudget(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT b.Budget_Id, b.Budget FROM Budget b WHERE (GUID IS NULL OR b.GUID = GUID) ORDER BY b.Budget LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM Budget b WHERE (GUID IS NULL OR b.GUID = GUID);
END //

CREATE PROCEDURE SP_GetBudget(IN PageIndex INT, IN PageSize INT)
BEGIN
  CALL SP_Web_GetBudget(PageIndex, PageSize, NULL);
END //

CREATE PROCEDURE Sp_Web_BudgetIsUsed(IN budgetId INT, IN GUID INT)
BEGIN
  SELECT e.Enquiry_Id FROM Enquiry e WHERE e.Budget_Id = budgetId AND (GUID IS NULL OR e.GUID = GUID);
END //

CREATE PROCEDURE Sp_BudgetIsUsed(IN budgetId INT)
BEGIN
  CALL Sp_Web_BudgetIsUsed(budgetId, NULL);
END //

CREATE PROCEDURE SP_Web_Budget_Count(IN budget VARCHAR(100), IN budget_id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM Budget b WHERE b.Budget = budget AND b.Budget_Id <> budget_id AND b.GUID = GUID;
END //

CREATE PROCEDURE Sp_Budget_InsertUpdateDelete(IN vXML TEXT)
BEGIN
  CALL Masters_ReadXML(vXML);
  INSERT INTO Budget (Budget) SELECT x.Name FROM MastersXML x WHERE x.Flag = 'I' ORDER BY x.Seq;
  UPDATE Budget b JOIN MastersXML x ON x.ID = b.Budget_Id AND x.Flag = 'U' SET b.Budget = x.Name;
  DELETE b FROM Budget b JOIN MastersXML x ON x.ID = b.Budget_Id AND x.Flag = 'D';
END //

-- ---------------------------------------------------------------------------------------------
-- CustomerType (CustomerTypeDL; MasterInformationDL "CustomerType")
-- ---------------------------------------------------------------------------------------------
CREATE PROCEDURE Sp_CustomerType_InsertUpdate(IN CustType_Id INT, IN CustomerType VARCHAR(100), IN GUID INT)
BEGIN
  IF CustType_Id = 0 THEN
    INSERT INTO CustomerType (CustomerType, GUID) VALUES (CustomerType, IFNULL(GUID, 0));
  ELSE
    UPDATE CustomerType c SET c.CustomerType = CustomerType WHERE c.CustomerType_Id = CustType_Id;
  END IF;
END //

CREATE PROCEDURE Sp_Web_CustomerType_Delete(IN CustType_Id INT)
BEGIN
  DELETE FROM CustomerType WHERE CustomerType_Id = CustType_Id;
END //

CREATE PROCEDURE SP_Web_GetCustomerType(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT c.CustomerType_Id, c.CustomerType FROM CustomerType c WHERE (GUID IS NULL OR c.GUID = GUID) ORDER BY c.CustomerType LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM CustomerType c WHERE (GUID IS NULL OR c.GUID = GUID);
END //

CREATE PROCEDURE SP_GetCustomerType(IN PageIndex INT, IN PageSize INT)
BEGIN
  CALL SP_Web_GetCustomerType(PageIndex, PageSize, NULL);
END //

CREATE PROCEDURE Sp_Web_CustomerTypeIsUsed(IN CustType_Id INT, IN GUID INT)
BEGIN
  SELECT e.Enquiry_Id FROM Enquiry e WHERE e.CustomerType_Id = CustType_Id AND (GUID IS NULL OR e.GUID = GUID);
END //

CREATE PROCEDURE Sp_CustomerTypeIsUsed(IN CustType_Id INT)
BEGIN
  CALL Sp_Web_CustomerTypeIsUsed(CustType_Id, NULL);
END //

CREATE PROCEDURE SP_Web_Customer_Count(IN CustomerType VARCHAR(100), IN CustType_Id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM CustomerType c WHERE c.CustomerType = CustomerType AND c.CustomerType_Id <> CustType_Id AND c.GUID = GUID;
END //

CREATE PROCEDURE Sp_CustomerType_InsertUpdateDelete(IN vXML TEXT)
BEGIN
  CALL Masters_ReadXML(vXML);
  INSERT INTO CustomerType (CustomerType) SELECT x.Name FROM MastersXML x WHERE x.Flag = 'I' ORDER BY x.Seq;
  UPDATE CustomerType c JOIN MastersXML x ON x.ID = c.CustomerType_Id AND x.Flag = 'U' SET c.CustomerType = x.Name;
  DELETE c FROM CustomerType c JOIN MastersXML x ON x.ID = c.CustomerType_Id AND x.Flag = 'D';
END //

-- ---------------------------------------------------------------------------------------------
-- EnquiryType (EnquiryTypeDL; MasterInformationDL "EnquiryType" and InsertRecord)
-- ---------------------------------------------------------------------------------------------
CREATE PROCEDURE Sp_EnquiryType_Insert(IN Enquirytype VARCHAR(100), IN GUID INT)
BEGIN
  INSERT INTO EnquiryType (EnquiryType, GUID) VALUES (Enquirytype, IFNULL(GUID, 0));
END //

CREATE PROCEDURE Sp_Enquirytype_Update(IN Enquirytype_id INT, IN Enquirytype VARCHAR(100), IN GUID INT)
BEGIN
  UPDATE EnquiryType t SET t.EnquiryType = Enquirytype WHERE t.EnquiryType_Id = Enquirytype_id;
END //

CREATE PROCEDURE Sp_Enquirytype_delete(IN Enquirytype_id INT)
BEGIN
  DELETE FROM EnquiryType WHERE EnquiryType.EnquiryType_Id = Enquirytype_id;
END //

CREATE PROCEDURE Sp_GetAllEnquiryType(IN GUID INT)
BEGIN
  SELECT t.EnquiryType_Id, t.EnquiryType FROM EnquiryType t WHERE GUID IS NULL OR t.GUID = GUID ORDER BY t.EnquiryType;
END //

CREATE PROCEDURE SP_Web_GetEnquirytype(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT t.EnquiryType_Id, t.EnquiryType FROM EnquiryType t WHERE (GUID IS NULL OR t.GUID = GUID) ORDER BY t.EnquiryType LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM EnquiryType t WHERE (GUID IS NULL OR t.GUID = GUID);
END //

CREATE PROCEDURE SP_GetEnquirytype(IN PageIndex INT, IN PageSize INT)
BEGIN
  CALL SP_Web_GetEnquirytype(PageIndex, PageSize, NULL);
END //

CREATE PROCEDURE Sp_Web_EnquiryTypeIsUsed(IN Enquirytype_id INT, IN GUID INT)
BEGIN
  SELECT e.Enquiry_Id FROM Enquiry e WHERE e.EnquiryType_Id = Enquirytype_id AND (GUID IS NULL OR e.GUID = GUID);
END //

CREATE PROCEDURE Sp_EnquiryTypeIsUsed(IN Enquirytype_id INT)
BEGIN
  CALL Sp_Web_EnquiryTypeIsUsed(Enquirytype_id, NULL);
END //

CREATE PROCEDURE SP_Web_Enquiry_Type_Count(IN EnquiryType VARCHAR(100), IN EnquiryType_Id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM EnquiryType t WHERE t.EnquiryType = EnquiryType AND t.EnquiryType_Id <> EnquiryType_Id AND t.GUID = GUID;
END //

CREATE PROCEDURE Sp_EnquiryType_InsertUpdateDelete(IN vXML TEXT)
BEGIN
  CALL Masters_ReadXML(vXML);
  INSERT INTO EnquiryType (EnquiryType) SELECT x.Name FROM MastersXML x WHERE x.Flag = 'I' ORDER BY x.Seq;
  UPDATE EnquiryType t JOIN MastersXML x ON x.ID = t.EnquiryType_Id AND x.Flag = 'U' SET t.EnquiryType = x.Name;
  DELETE t FROM EnquiryType t JOIN MastersXML x ON x.ID = t.EnquiryType_Id AND x.Flag = 'D';
END //

-- ---------------------------------------------------------------------------------------------
-- FinalResult (FinalResultDL)
-- ---------------------------------------------------------------------------------------------
CREATE PROCEDURE SP_FINALRESULT_Insert(IN result VARCHAR(100), IN GUID INT)
BEGIN
  INSERT INTO FinalResult (FinalResult, GUID) VALUES (result, GUID);
END //

CREATE PROCEDURE SP_FinalResult_Update(IN id INT, IN result VARCHAR(100), IN GUID INT)
BEGIN
  UPDATE FinalResult f SET f.FinalResult = result WHERE f.FinalResult_Id = id;
END //

CREATE PROCEDURE SP_FinalResult_Delete(IN id INT)
BEGIN
  DELETE FROM FinalResult WHERE FinalResult_Id = id;
END //

CREATE PROCEDURE SP_Web_GetFinalResult(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT f.FinalResult_Id, f.FinalResult FROM FinalResult f WHERE f.GUID = GUID ORDER BY f.FinalResult LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM FinalResult f WHERE f.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_FinalResultIsUsed(IN Final_Result INT, IN GUID INT)
BEGIN
  SELECT e.Enquiry_Id FROM Enquiry e WHERE e.Final_Result = Final_Result AND e.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_Final_Result_Count(IN Result VARCHAR(100), IN Result_id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM FinalResult f WHERE f.FinalResult = Result AND f.FinalResult_Id <> Result_id AND f.GUID = GUID;
END //

-- ---------------------------------------------------------------------------------------------
-- Finance (FinanceDL): finance companies, kept without a tenant.
-- ---------------------------------------------------------------------------------------------
CREATE PROCEDURE SP_Web_Finance_InsertUpadate(IN Finance_id INT, IN Finance VARCHAR(100), IN Address VARCHAR(500), IN city_id INT,
  IN contact_per VARCHAR(100), IN phone VARCHAR(50), IN fax VARCHAR(50), IN email VARCHAR(100))
BEGIN
  IF Finance_id = 0 THEN
    INSERT INTO Finance (Finance, Address, City_Id, Contact_Per, Phone, Fax, Email)
    VALUES (Finance, Address, city_id, contact_per, phone, fax, email);
  ELSE
    UPDATE Finance f SET f.Finance = Finance, f.Address = Address, f.City_Id = city_id, f.Contact_Per = contact_per,
      f.Phone = phone, f.Fax = fax, f.Email = email
    WHERE f.Finance_Id = Finance_id;
  END IF;
END //

CREATE PROCEDURE SP_finance_Delete(IN id INT)
BEGIN
  DELETE FROM Finance WHERE Finance_Id = id;
END //

-- Every finance company; a non-zero id or a non-empty name narrows the list to that id or to
-- the names that contain it.
CREATE PROCEDURE Sp_Web_GetAllFinance(IN Finance_id INT, IN Finance VARCHAR(100))
BEGIN
  SELECT f.Finance_Id, f.Finance, f.Address, f.City_Id, f.Contact_Per, f.Phone, f.Fax, f.Email
  FROM Finance f
  WHERE (IFNULL(Finance_id, 0) = 0 OR f.Finance_Id = Finance_id)
    AND (IFNULL(Finance, '') = '' OR f.Finance LIKE CONCAT('%', Finance, '%'))
  ORDER BY f.Finance;
END //

CREATE PROCEDURE Sp_Web_GetFinance(IN Finance_id INT)
BEGIN
  SELECT f.Finance_Id, f.Finance, f.Address, f.City_Id, f.Contact_Per, f.Phone, f.Fax, f.Email
  FROM Finance f WHERE f.Finance_Id = Finance_id;
END //

CREATE PROCEDURE Sp_Web_FinanceIsUsed(IN FinanceId INT)
BEGIN
  SELECT e.Enquiry_Id FROM Enquiry e WHERE e.Finance_Id = FinanceId;
END //

-- ---------------------------------------------------------------------------------------------
-- FirstQuestion (FirstQuestionDL; MasterInformationDL "FirstQuestion")
-- ---------------------------------------------------------------------------------------------
CREATE PROCEDURE Sp_FirstQuestion_InsertUpdate(IN FirstQuestion_Id INT, IN FirstQuestion VARCHAR(200), IN GUID INT)
BEGIN
  IF FirstQuestion_Id = 0 THEN
    INSERT INTO FirstQuestion (FirstQuestion, GUID) VALUES (FirstQuestion, IFNULL(GUID, 0));
  ELSE
    UPDATE FirstQuestion q SET q.FirstQuestion = FirstQuestion WHERE q.FirstQuestion_Id = FirstQuestion_Id;
  END IF;
END //

CREATE PROCEDURE SP_Web_FirstQuestion_Delete(IN firstquestion_id INT)
BEGIN
  DELETE FROM FirstQuestion WHERE FirstQuestion.FirstQuestion_Id = firstquestion_id;
END //

CREATE PROCEDURE SP_Web_GetFirstQuestion(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT q.FirstQuestion_Id, q.FirstQuestion FROM FirstQuestion q WHERE (GUID IS NULL OR q.GUID = GUID) ORDER BY q.FirstQuestion LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM FirstQuestion q WHERE (GUID IS NULL OR q.GUID = GUID);
END //

CREATE PROCEDURE SP_GetFirstQuestion(IN PageIndex INT, IN PageSize INT)
BEGIN
  CALL SP_Web_GetFirstQuestion(PageIndex, PageSize, NULL);
END //

CREATE PROCEDURE Sp_Web_FirstQuestionIsUsed(IN firstquestionId INT, IN GUID INT)
BEGIN
  SELECT e.Enquiry_Id FROM Enquiry e WHERE e.FirstQuestion_Id = firstquestionId AND (GUID IS NULL OR e.GUID = GUID);
END //

CREATE PROCEDURE Sp_FirstQuestionIsUsed(IN firstquestionId INT)
BEGIN
  CALL Sp_Web_FirstQuestionIsUsed(firstquestionId, NULL);
END //

CREATE PROCEDURE SP_Web_First_Question_Count(IN FirstQuestion VARCHAR(200), IN FirstQuestion_Id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM FirstQuestion q WHERE q.FirstQuestion = FirstQuestion AND q.FirstQuestion_Id <> FirstQuestion_Id AND q.GUID = GUID;
END //

CREATE PROCEDURE Sp_FirstQuestion_InsertUpdateDelete(IN vXML TEXT)
BEGIN
  CALL Masters_ReadXML(vXML);
  INSERT INTO FirstQuestion (FirstQuestion) SELECT x.Name FROM MastersXML x WHERE x.Flag = 'I' ORDER BY x.Seq;
  UPDATE FirstQuestion q JOIN MastersXML x ON x.ID = q.FirstQuestion_Id AND x.Flag = 'U' SET q.FirstQuestion = x.Name;
  DELETE q FROM FirstQuestion q JOIN MastersXML x ON x.ID = q.FirstQuestion_Id AND x.Flag = 'D';
END //

-- ---------------------------------------------------------------------------------------------
-- Floor (FloorDL; MasterInformationDL "Floor")
-- ---------------------------------------------------------------------------------------------
CREATE PROCEDURE Sp_Floor_InsertUpdate(IN Id INT, IN Name VARCHAR(100), IN GUID INT)
BEGIN
  IF Id = 0 THEN
    INSERT INTO Floor (Floor, GUID) VALUES (Name, IFNULL(GUID, 0));
  ELSE
    UPDATE Floor f SET f.Floor = Name WHERE f.Floor_Id = Id;
  END IF;
END //

CREATE PROCEDURE SP_Floor_Delete(IN FID INT)
BEGIN
  DELETE FROM Floor WHERE Floor_Id = FID;
END //

CREATE PROCEDURE SP_Web_GetFloor(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT f.Floor_Id, f.Floor FROM Floor f WHERE (GUID IS NULL OR f.GUID = GUID) ORDER BY f.Floor LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM Floor f WHERE (GUID IS NULL OR f.GUID = GUID);
END //

CREATE PROCEDURE SP_GetFloor(IN PageIndex INT, IN PageSize INT)
BEGIN
  CALL SP_Web_GetFloor(PageIndex, PageSize, NULL);
END //

CREATE PROCEDURE Sp_Web_FloorIsUsed(IN floorId INT, IN GUID INT)
BEGIN
  SELECT 'Enquiry' AS UsedBy, e.Enquiry_Id AS Id FROM Enquiry e WHERE e.Floor_Id = floorId AND (GUID IS NULL OR e.GUID = GUID)
  UNION ALL SELECT 'Unit', u.Unit_Id FROM Unit u WHERE u.Floor_Id = floorId;
END //

CREATE PROCEDURE Sp_FloorIsUsed(IN floorId INT)
BEGIN
  CALL Sp_Web_FloorIsUsed(floorId, NULL);
END //

CREATE PROCEDURE SP_Web_Floor_Count(IN Floor VARCHAR(100), IN Floor_Id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM Floor f WHERE f.Floor = Floor AND f.Floor_Id <> Floor_Id AND f.GUID = GUID;
END //

CREATE PROCEDURE Sp_Floor_InsertUpdateDelete(IN vXML TEXT)
BEGIN
  CALL Masters_ReadXML(vXML);
  INSERT INTO Floor (Floor) SELECT x.Name FROM MastersXML x WHERE x.Flag = 'I' ORDER BY x.Seq;
  UPDATE Floor f JOIN MastersXML x ON x.ID = f.Floor_Id AND x.Flag = 'U' SET f.Floor = x.Name;
  DELETE f FROM Floor f JOIN MastersXML x ON x.ID = f.Floor_Id AND x.Flag = 'D';
END //

-- ---------------------------------------------------------------------------------------------
-- Nationality (NationalityDL; MasterInformationDL "Nationality")
-- ---------------------------------------------------------------------------------------------
CREATE PROCEDURE Sp_Nationality_InsertUpdate(IN Nation_Id INT, IN Nation VARCHAR(100), IN GUID INT)
BEGIN
  IF Nation_Id = 0 THEN
    INSERT INTO Nationality (Nationality, GUID) VALUES (Nation, IFNULL(GUID, 0));
  ELSE
    UPDATE Nationality n SET n.Nationality = Nation WHERE n.Nationality_Id = Nation_Id;
  END IF;
END //

CREATE PROCEDURE SP_Web_Nationality_Delete(IN Nation_Id INT)
BEGIN
  DELETE FROM Nationality WHERE Nationality_Id = Nation_Id;
END //

CREATE PROCEDURE SP_Web_GetNationality(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT n.Nationality_Id, n.Nationality FROM Nationality n WHERE (GUID IS NULL OR n.GUID = GUID) ORDER BY n.Nationality LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM Nationality n WHERE (GUID IS NULL OR n.GUID = GUID);
END //

CREATE PROCEDURE SP_GetNationality(IN PageIndex INT, IN PageSize INT)
BEGIN
  CALL SP_Web_GetNationality(PageIndex, PageSize, NULL);
END //

CREATE PROCEDURE Sp_Web_NationalityIsUsed(IN nationalityId INT, IN GUID INT)
BEGIN
  SELECT e.Enquiry_Id FROM Enquiry e WHERE e.Nationality_Id = nationalityId AND (GUID IS NULL OR e.GUID = GUID);
END //

CREATE PROCEDURE Sp_NationalityIsUsed(IN nationalityId INT)
BEGIN
  CALL Sp_Web_NationalityIsUsed(nationalityId, NULL);
END //

CREATE PROCEDURE SP_Web_Nationality_Count(IN Nation VARCHAR(100), IN Nation_Id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM Nationality n WHERE n.Nationality = Nation AND n.Nationality_Id <> Nation_Id AND n.GUID = GUID;
END //

CREATE PROCEDURE Sp_Nationality_InsertUpdateDelete(IN vXML TEXT)
BEGIN
  CALL Masters_ReadXML(vXML);
  INSERT INTO Nationality (Nationality) SELECT x.Name FROM MastersXML x WHERE x.Flag = 'I' ORDER BY x.Seq;
  UPDATE Nationality n JOIN MastersXML x ON x.ID = n.Nationality_Id AND x.Flag = 'U' SET n.Nationality = x.Name;
  DELETE n FROM Nationality n JOIN MastersXML x ON x.ID = n.Nationality_Id AND x.Flag = 'D';
END //

-- ---------------------------------------------------------------------------------------------
-- Occupation (OccupationDL)
-- ---------------------------------------------------------------------------------------------
CREATE PROCEDURE SP_Occupation_Insert(IN Occupation VARCHAR(100), IN GUID INT)
BEGIN
  INSERT INTO Occupation (Occupation, GUID) VALUES (Occupation, GUID);
END //

CREATE PROCEDURE SP_Occupation_Update(IN id INT, IN Occupation VARCHAR(100), IN GUID INT)
BEGIN
  UPDATE Occupation o SET o.Occupation = Occupation WHERE o.Occupation_Id = id;
END //

CREATE PROCEDURE SP_Occupation_Delete(IN id INT)
BEGIN
  DELETE FROM Occupation WHERE Occupation_Id = id;
END //

CREATE PROCEDURE SP_Web_GetOccupation(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT o.Occupation_Id, o.Occupation FROM Occupation o WHERE o.GUID = GUID ORDER BY o.Occupation LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM Occupation o WHERE o.GUID = GUID;
END //

-- Here Occupation carries the occupation's id.
CREATE PROCEDURE SP_Web_OccupationIsUsed(IN Occupation INT, IN GUID INT)
BEGIN
  SELECT e.Enquiry_Id FROM Enquiry e WHERE e.Occupation_Id = Occupation AND e.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_Occupation_Count(IN Occupation VARCHAR(100), IN Occupation_id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM Occupation o WHERE o.Occupation = Occupation AND o.Occupation_Id <> Occupation_id AND o.GUID = GUID;
END //

-- ---------------------------------------------------------------------------------------------
-- Organization (OrganizationDL)
-- ---------------------------------------------------------------------------------------------
CREATE PROCEDURE SP_Web_GetOrganization_Details(IN GUID INT)
BEGIN
  SELECT o.Organization_Id, o.OrgName, o.Address, o.ContactPersonName1, o.ContactNo1, o.EmailId1,
    o.ContactPersonName2, o.ContactNo2, o.EmailId2, o.ContactPersonName3, o.ContactNo3, o.EmailId3, o.Remark, o.Status
  FROM Organization o WHERE o.GUID = GUID ORDER BY o.OrgName;
END //

CREATE PROCEDURE SP_RegOrgMaster_InsertUpdate(IN OrgId INT, IN OrgName VARCHAR(200), IN Address VARCHAR(500),
  IN ContactPersonName1 VARCHAR(100), IN ContactNo1 VARCHAR(50), IN EmailId1 VARCHAR(100),
  IN ContactPersonName2 VARCHAR(100), IN ContactNo2 VARCHAR(50), IN EmailId2 VARCHAR(100),
  IN ContactPersonName3 VARCHAR(100), IN ContactNo3 VARCHAR(50), IN EmailId3 VARCHAR(100),
  IN Remark VARCHAR(500), IN Status VARCHAR(50), IN GUID INT)
BEGIN
  IF OrgId = 0 THEN
    INSERT INTO Organization (OrgName, Address, ContactPersonName1, ContactNo1, EmailId1, ContactPersonName2, ContactNo2, EmailId2,
      ContactPersonName3, ContactNo3, EmailId3, Remark, Status, GUID)
    VALUES (OrgName, Address, ContactPersonName1, ContactNo1, EmailId1, ContactPersonName2, ContactNo2, EmailId2,
      ContactPersonName3, ContactNo3, EmailId3, Remark, Status, GUID);
  ELSE
    UPDATE Organization o SET o.OrgName = OrgName, o.Address = Address,
      o.ContactPersonName1 = ContactPersonName1, o.ContactNo1 = ContactNo1, o.EmailId1 = EmailId1,
      o.ContactPersonName2 = ContactPersonName2, o.ContactNo2 = ContactNo2, o.EmailId2 = EmailId2,
      o.ContactPersonName3 = ContactPersonName3, o.ContactNo3 = ContactNo3, o.EmailId3 = EmailId3,
      o.Remark = Remark, o.Status = Status
    WHERE o.Organization_Id = OrgId;
  END IF;
END //

CREATE PROCEDURE SP_RegOrgMaster_Delete(IN OrgId INT, IN Remark VARCHAR(500))
BEGIN
  DELETE FROM Organization WHERE Organization_Id = OrgId;
END //

-- ---------------------------------------------------------------------------------------------
-- Position (PositionDL; MasterInformationDL "Position"): advertisement positions, used by the
-- media transactions (Source).
-- ---------------------------------------------------------------------------------------------
CREATE PROCEDURE SP_Position_Insert(IN Position VARCHAR(100), IN GUID INT)
BEGIN
  INSERT INTO Position (Position, GUID) VALUES (Position, IFNULL(GUID, 0));
END //

CREATE PROCEDURE SP_Position_Update(IN Position_Id INT, IN Position VARCHAR(100), IN GUID INT)
BEGIN
  UPDATE Position p SET p.Position = Position WHERE p.Position_Id = Position_Id;
END //

CREATE PROCEDURE SP_Position_Delete(IN Position_Id INT)
BEGIN
  DELETE FROM Position WHERE Position.Position_Id = Position_Id;
END //

CREATE PROCEDURE SP_Web_GetPosition(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT p.Position_Id, p.Position FROM Position p WHERE (GUID IS NULL OR p.GUID = GUID) ORDER BY p.Position LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM Position p WHERE (GUID IS NULL OR p.GUID = GUID);
END //

CREATE PROCEDURE SP_GetPosition(IN PageIndex INT, IN PageSize INT)
BEGIN
  CALL SP_Web_GetPosition(PageIndex, PageSize, NULL);
END //

CREATE PROCEDURE Sp_Web_PositionIsUsed(IN PositionId INT, IN GUID INT)
BEGIN
  SELECT s.Source_Id FROM Source s WHERE s.Position_Id = PositionId AND (GUID IS NULL OR s.GUID = GUID);
END //

CREATE PROCEDURE Sp_PositionIsUsed(IN PositionId INT)
BEGIN
  CALL Sp_Web_PositionIsUsed(PositionId, NULL);
END //

CREATE PROCEDURE SP_Web_Position_Count(IN Position VARCHAR(100), IN Position_Id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM Position p WHERE p.Position = Position AND p.Position_Id <> Position_Id AND p.GUID = GUID;
END //

CREATE PROCEDURE Sp_Position_InsertUpdateDelete(IN vXML TEXT)
BEGIN
  CALL Masters_ReadXML(vXML);
  INSERT INTO Position (Position) SELECT x.Name FROM MastersXML x WHERE x.Flag = 'I' ORDER BY x.Seq;
  UPDATE Position p JOIN MastersXML x ON x.ID = p.Position_Id AND x.Flag = 'U' SET p.Position = x.Name;
  DELETE p FROM Position p JOIN MastersXML x ON x.ID = p.Position_Id AND x.Flag = 'D';
END //

-- ---------------------------------------------------------------------------------------------
-- Publication (PublicationDL; MasterInformationDL "Publication"): kept without a tenant, used by
-- the media transactions (Source).
-- ---------------------------------------------------------------------------------------------
CREATE PROCEDURE SP_Publication_Insert(IN Publication VARCHAR(100))
BEGIN
  INSERT INTO Publication (Publication) VALUES (Publication);
END //

CREATE PROCEDURE SP_Publication_Update(IN Publication_Id INT, IN Publication VARCHAR(100))
BEGIN
  UPDATE Publication p SET p.Publication = Publication WHERE p.Publication_Id = Publication_Id;
END //

CREATE PROCEDURE SP_Publication_Delete(IN Publication_Id INT)
BEGIN
  DELETE FROM Publication WHERE Publication.Publication_Id = Publication_Id;
END //

CREATE PROCEDURE SP_GetAllPublication()
BEGIN
  SELECT p.Publication_Id, p.Publication FROM Publication p ORDER BY p.Publication;
END //

CREATE PROCEDURE SP_GetPublication(IN PageIndex INT, IN PageSize INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT p.Publication_Id, p.Publication FROM Publication p ORDER BY p.Publication LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM Publication p;
END //

CREATE PROCEDURE Sp_PublicationIsUsed(IN PublicationId INT)
BEGIN
  SELECT s.Source_Id FROM Source s WHERE s.Publication_Id = PublicationId;
END //

CREATE PROCEDURE Sp_Publication_InsertUpdateDelete(IN vXML TEXT)
BEGIN
  CALL Masters_ReadXML(vXML);
  INSERT INTO Publication (Publication) SELECT x.Name FROM MastersXML x WHERE x.Flag = 'I' ORDER BY x.Seq;
  UPDATE Publication p JOIN MastersXML x ON x.ID = p.Publication_Id AND x.Flag = 'U' SET p.Publication = x.Name;
  DELETE p FROM Publication p JOIN MastersXML x ON x.ID = p.Publication_Id AND x.Flag = 'D';
END //

-- ---------------------------------------------------------------------------------------------
-- Rooms (RoomsDL; MasterInformationDL "Rooms"): the number of rooms comes as text.
-- ---------------------------------------------------------------------------------------------
CREATE PROCEDURE Sp_Rooms_InsertUpdate(IN Id INT, IN Name VARCHAR(100), IN noof_rooms VARCHAR(20), IN GUID INT)
BEGIN
  IF Id = 0 THEN
    INSERT INTO Rooms (Rooms, Noof_Rooms, GUID) VALUES (Name, CAST(NULLIF(noof_rooms, '') AS SIGNED), IFNULL(GUID, 0));
  ELSE
    UPDATE Rooms r SET r.Rooms = Name, r.Noof_Rooms = CAST(NULLIF(noof_rooms, '') AS SIGNED) WHERE r.Rooms_Id = Id;
  END IF;
END //

CREATE PROCEDURE SP_Rooms_Delete(IN Id INT)
BEGIN
  DELETE FROM Rooms WHERE Rooms_Id = Id;
END //

CREATE PROCEDURE SP_GetRooms(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT r.Rooms_Id, r.Rooms, r.Noof_Rooms FROM Rooms r WHERE GUID IS NULL OR r.GUID = GUID ORDER BY r.Rooms LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM Rooms r WHERE GUID IS NULL OR r.GUID = GUID;
END //

CREATE PROCEDURE Sp_RoomsIsUsed(IN roomsId INT, IN GUID INT)
BEGIN
  SELECT 'Enquiry' AS UsedBy, e.Enquiry_Id AS Id FROM Enquiry e WHERE e.Rooms_Id = roomsId AND (GUID IS NULL OR e.GUID = GUID)
  UNION ALL SELECT 'Unit', u.Unit_Id FROM Unit u WHERE u.Rooms_Id = roomsId;
END //

CREATE PROCEDURE SP_Web_Rooms_Count(IN Rooms VARCHAR(100), IN Rooms_Id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM Rooms r WHERE r.Rooms = Rooms AND r.Rooms_Id <> Rooms_Id AND r.GUID = GUID;
END //

CREATE PROCEDURE Sp_Rooms_InsertUpdateDelete(IN vXML TEXT)
BEGIN
  CALL Masters_ReadXML(vXML);
  INSERT INTO Rooms (Rooms, Noof_Rooms) SELECT x.Name, CAST(x.ExtraCol AS SIGNED) FROM MastersXML x WHERE x.Flag = 'I' ORDER BY x.Seq;
  UPDATE Rooms r JOIN MastersXML x ON x.ID = r.Rooms_Id AND x.Flag = 'U' SET r.Rooms = x.Name, r.Noof_Rooms = CAST(x.ExtraCol AS SIGNED);
  DELETE r FROM Rooms r JOIN MastersXML x ON x.ID = r.Rooms_Id AND x.Flag = 'D';
END //

-- ---------------------------------------------------------------------------------------------
-- SalesPoint (SalesPointDL; MasterInformationDL "SalesPoint")
-- ---------------------------------------------------------------------------------------------
CREATE PROCEDURE Sp_SalesPoints_InsertUpdate(IN SalesPoints_Id INT, IN SalesPoints VARCHAR(100), IN GUID INT)
BEGIN
  IF SalesPoints_Id = 0 THEN
    INSERT INTO SalesPoint (SalesPoint, GUID) VALUES (SalesPoints, IFNULL(GUID, 0));
  ELSE
    UPDATE SalesPoint s SET s.SalesPoint = SalesPoints WHERE s.SalesPoint_Id = SalesPoints_Id;
  END IF;
END //

CREATE PROCEDURE SP_SalesPoints_Delete(IN SalesPoints_Id INT)
BEGIN
  DELETE FROM SalesPoint WHERE SalesPoint_Id = SalesPoints_Id;
END //

CREATE PROCEDURE SP_GetSalesPoints(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT s.SalesPoint_Id, s.SalesPoint FROM SalesPoint s WHERE GUID IS NULL OR s.GUID = GUID ORDER BY s.SalesPoint LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM SalesPoint s WHERE GUID IS NULL OR s.GUID = GUID;
END //

CREATE PROCEDURE Sp_SalesPointIsUsed(IN salespointsId INT, IN GUID INT)
BEGIN
  SELECT e.Enquiry_Id FROM Enquiry e WHERE e.SalesPoint_Id = salespointsId AND (GUID IS NULL OR e.GUID = GUID);
END //

CREATE PROCEDURE SP_Web_SalesPoints_Count(IN SalesPoints VARCHAR(100), IN SalesPoints_Id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM SalesPoint s WHERE s.SalesPoint = SalesPoints AND s.SalesPoint_Id <> SalesPoints_Id AND s.GUID = GUID;
END //

CREATE PROCEDURE Sp_SalesPoints_InsertUpdateDelete(IN vXML TEXT)
BEGIN
  CALL Masters_ReadXML(vXML);
  INSERT INTO SalesPoint (SalesPoint) SELECT x.Name FROM MastersXML x WHERE x.Flag = 'I' ORDER BY x.Seq;
  UPDATE SalesPoint s JOIN MastersXML x ON x.ID = s.SalesPoint_Id AND x.Flag = 'U' SET s.SalesPoint = x.Name;
  DELETE s FROM SalesPoint s JOIN MastersXML x ON x.ID = s.SalesPoint_Id AND x.Flag = 'D';
END //

-- ---------------------------------------------------------------------------------------------
-- City through MasterInformationDL (the City table and CityDL's procedures are in city.sql)
-- ---------------------------------------------------------------------------------------------
CREATE PROCEDURE SP_GetCityMaster(IN PageIndex INT, IN PageSize INT)
BEGIN
  CALL SP_Web_GetCityMaster(PageIndex, PageSize, NULL);
END //

CREATE PROCEDURE Sp_CityIsUsed(IN CityId INT)
BEGIN
  CALL Sp_Web_CityIsUsed(CityId, NULL);
END //

CREATE PROCEDURE Sp_City_InsertUpdateDelete(IN vXML TEXT)
BEGIN
  CALL Masters_ReadXML(vXML);
  INSERT INTO City (City) SELECT x.Name FROM MastersXML x WHERE x.Flag = 'I' ORDER BY x.Seq;
  UPDATE City c JOIN MastersXML x ON x.ID = c.City_Id AND x.Flag = 'U' SET c.City = x.Name;
  DELETE c FROM City c JOIN MastersXML x ON x.ID = c.City_Id AND x.Flag = 'D';
END //

DELIMITER ;
