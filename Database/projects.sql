-- Projects and property (ProjectDL, BuildingDL, WingDL, SaleUnitDefinationDL, TaskDL, QuotationDL):
-- projects, buildings, wings, unit categories and units, tasks, price lists, payment schedule and
-- other charge templates, quotations. The procedures give the columns under the names the code
-- reads (Projno, Bldg_Id, Wing_no, Iunitno, ...).
CREATE TABLE Project (
  Project_Id INT AUTO_INCREMENT PRIMARY KEY,
  Project VARCHAR(100) NOT NULL,
  Company_No INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE BuildingType (
  BuildingType_Id INT AUTO_INCREMENT PRIMARY KEY,
  BuildingType VARCHAR(100) NOT NULL
);

CREATE TABLE Building (
  Building_Id INT AUTO_INCREMENT PRIMARY KEY,
  Building VARCHAR(100) NOT NULL,
  Project_Id INT NOT NULL,
  Land_Area DECIMAL(18,2),
  Builtup_Area DECIMAL(18,2),
  Govt_Rate DECIMAL(18,2),
  BuildingType_Id INT
);

CREATE TABLE Wing (
  Wing_Id INT AUTO_INCREMENT PRIMARY KEY,
  Wing VARCHAR(100) NOT NULL,
  Project_Id INT NOT NULL,
  Building_Id INT NOT NULL,
  Status TINYINT NOT NULL DEFAULT 1
);

CREATE TABLE UnitType (
  UnitType_Id INT AUTO_INCREMENT PRIMARY KEY,
  UnitType VARCHAR(100) NOT NULL
);

CREATE TABLE UnitCategory (
  UnitCategory_Id INT AUTO_INCREMENT PRIMARY KEY,
  UnitCategory VARCHAR(100) NOT NULL,
  Building_Id INT NOT NULL,
  Area_1 DOUBLE NOT NULL DEFAULT 0, Area_2 DOUBLE NOT NULL DEFAULT 0, Area_3 DOUBLE NOT NULL DEFAULT 0,
  Area_4 DOUBLE NOT NULL DEFAULT 0, Area_5 DOUBLE NOT NULL DEFAULT 0, Area_6 DOUBLE NOT NULL DEFAULT 0,
  Area_7 DOUBLE NOT NULL DEFAULT 0,
  Amenities VARCHAR(500),
  Remark VARCHAR(500),
  Status INT NOT NULL DEFAULT 0,
  Entry_Date DATETIME,
  User_Name VARCHAR(100),
  Comp_Name VARCHAR(100)
);

CREATE TABLE Unit (
  Unit_Id INT AUTO_INCREMENT PRIMARY KEY,
  Unit VARCHAR(100) NOT NULL,
  Project_Id INT NOT NULL,
  UnitType_Id INT NOT NULL DEFAULT 0,
  Building_Id INT NOT NULL,
  Floor_Id INT NOT NULL DEFAULT 0,
  Wing_Id INT NOT NULL DEFAULT 0,
  UnitCategory_Id INT NOT NULL DEFAULT 0,
  Rooms_Id INT NOT NULL DEFAULT 0,
  Area_1 DOUBLE NOT NULL DEFAULT 0, Area_2 DOUBLE NOT NULL DEFAULT 0, Area_3 DOUBLE NOT NULL DEFAULT 0,
  Area_4 DOUBLE NOT NULL DEFAULT 0, Area_5 DOUBLE NOT NULL DEFAULT 0, Area_6 DOUBLE NOT NULL DEFAULT 0,
  Area_7 DOUBLE NOT NULL DEFAULT 0,
  Rate_1 DOUBLE NOT NULL DEFAULT 0, Rate_2 DOUBLE NOT NULL DEFAULT 0, Rate_3 DOUBLE NOT NULL DEFAULT 0,
  Rate_4 DOUBLE NOT NULL DEFAULT 0,
  Carpet_Area DOUBLE NOT NULL DEFAULT 0,
  Amenities VARCHAR(500) NOT NULL DEFAULT '',
  Tag INT NOT NULL DEFAULT 0,
  DisplaySeqNo INT NOT NULL DEFAULT 0,
  Unit_Status INT NOT NULL DEFAULT 0,
  Sanction_Status INT NOT NULL DEFAULT 0
);

-- A unit as SaleUnitDefinationDL's CreateUnit reads it. No table here records sales, so the sale
-- and customer columns are empty (the code maps them to 0 or "").
CREATE VIEW UnitDetail AS
SELECT u.Unit_Id AS Iunitno, u.Unit AS Unitno, u.Project_Id AS projno, u.UnitType_Id AS Unittypeno,
  u.Building_Id AS Buildno, u.Floor_Id AS Floor, u.Area_1, u.Area_2, u.Area_3, u.Rate_1, u.Rate_2,
  u.Rate_3, u.Area_4, u.Area_5, u.Area_6, u.Area_7, u.Rate_4, u.Amenities, u.Tag, u.Rooms_Id,
  u.Carpet_Area, u.Wing_Id AS wingno, u.DisplaySeqNo AS DISPLAYSEQNO, u.UnitCategory_Id AS UnitCat_Id,
  u.Unit_Status, u.Sanction_Status, NULL AS saleStatus, NULL AS customerName, NULL AS saleID,
  NULL AS customer_ID, NULL AS CustType_id
FROM Unit u;

CREATE TABLE RemarkDetails (
  RemarkDetails_Id INT AUTO_INCREMENT PRIMARY KEY,
  Ref_Id INT NOT NULL,
  Remark VARCHAR(1000)
);

CREATE TABLE SMSTemplate (
  SMSTemplate_Id INT AUTO_INCREMENT PRIMARY KEY,
  SMSTemplate VARCHAR(1000) NOT NULL
);

CREATE TABLE Task (
  Task_Id INT AUTO_INCREMENT PRIMARY KEY,
  Task VARCHAR(200) NOT NULL,
  Project_Id INT NOT NULL,
  Parent_Id INT NOT NULL DEFAULT 0,
  Task_Type INT NOT NULL DEFAULT 0,
  VolOfWork DECIMAL(18,4),
  UnitOfWork VARCHAR(20),
  Is_Started VARCHAR(1) NOT NULL DEFAULT 'N',
  Is_Completed INT NOT NULL DEFAULT 0,
  Start_Date DATE,
  Finish_Date DATE,
  ActualStart_Date DATE,
  Completion_Date DATE
);

CREATE TABLE PayType (
  PayType_Id INT AUTO_INCREMENT PRIMARY KEY,
  PayType VARCHAR(100) NOT NULL
);

CREATE TABLE PriceList (
  PriceList_Id INT AUTO_INCREMENT PRIMARY KEY,
  PriceList VARCHAR(100) NOT NULL,
  UnitCategory_Id INT NOT NULL,
  Valid_From DATE,
  Valid_To DATE,
  Rate_1 DOUBLE NOT NULL DEFAULT 0, Rate_2 DOUBLE NOT NULL DEFAULT 0, Rate_3 DOUBLE NOT NULL DEFAULT 0,
  Rate_4 DOUBLE NOT NULL DEFAULT 0,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE PaymentScheduleTemplate (
  PaymentScheduleTemplate_Id INT AUTO_INCREMENT PRIMARY KEY,
  PaymentScheduleTemplate VARCHAR(100) NOT NULL,
  Building_Id INT NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE PaymentScheduleTemplateDetail (
  PaymentScheduleTemplateDetail_Id INT AUTO_INCREMENT PRIMARY KEY,
  PaymentScheduleTemplate_Id INT NOT NULL,
  Payment_Type INT NOT NULL DEFAULT 0,
  Task_Id INT NOT NULL DEFAULT 0,
  Percent DECIMAL(9,4) NOT NULL DEFAULT 0,
  Amount DECIMAL(18,2) NOT NULL DEFAULT 0,
  Expected_Delay INT NOT NULL DEFAULT 0,
  Remarks VARCHAR(500)
);

CREATE TABLE OtherChargeTemplate (
  OtherChargeTemplate_Id INT AUTO_INCREMENT PRIMARY KEY,
  OtherChargeTemplate VARCHAR(100) NOT NULL,
  Building_Id INT NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE OtherChargeTemplateDetail (
  OtherChargeTemplateDetail_Id INT AUTO_INCREMENT PRIMARY KEY,
  OtherChargeTemplate_Id INT NOT NULL,
  Description VARCHAR(200) NOT NULL,
  Amount DECIMAL(18,2) NOT NULL DEFAULT 0,
  Payment_Type INT NOT NULL DEFAULT 0,
  Task_Id INT NOT NULL DEFAULT 0,
  Expected_Delay INT NOT NULL DEFAULT 0
);

CREATE TABLE Quotation (
  Quotation_Id INT AUTO_INCREMENT PRIMARY KEY,
  Enquiry_Id INT NOT NULL,
  Unit_Id INT NOT NULL,
  Quotation_Date DATETIME,
  PriceList_Id INT,
  PaymentScheduleTemplate_Id INT,
  OtherChargeTemplate_Id INT,
  Area1 DECIMAL(18,2), Area2 DECIMAL(18,2), Area3 DECIMAL(18,2), Area4 DECIMAL(18,2),
  Area1_Applicable INT, Area2_Applicable INT, Area3_Applicable INT, Area4_Applicable INT,
  Rate1 DECIMAL(18,2), Rate2 DECIMAL(18,2), Rate3 DECIMAL(18,2), Rate4 DECIMAL(18,2),
  Discount1 DECIMAL(18,2), Discount2 DECIMAL(18,2), Discount3 DECIMAL(18,2), Discount4 DECIMAL(18,2),
  Agg_Value DECIMAL(18,2),
  Government_Rate DECIMAL(18,2),
  Government_Value DECIMAL(18,2),
  Remark VARCHAR(1000),
  Status VARCHAR(20),
  UserName VARCHAR(100),
  HostName VARCHAR(100)
);

-- Payment schedule rows of a quotation; Installment_Id and IsSchedule are the caller's.
CREATE TABLE QuotationPS (
  QuotationPS_Id INT AUTO_INCREMENT PRIMARY KEY,
  Quotation_Id INT NOT NULL,
  Installment_Id INT NOT NULL,
  IsSchedule INT NOT NULL DEFAULT 0,
  Payment_Type INT,
  Payment_Date DATETIME,
  Task_Id INT,
  Remarks VARCHAR(500),
  Amount DECIMAL(18,2)
);

DELIMITER //

-- ---------------------------------------------------------------- projects (ProjectDL)

-- GetProjectListNew calls it without GUID: then every project.
CREATE PROCEDURE Sp_Web_GetProjectList(IN GUID INT)
BEGIN
  SELECT p.Project_Id AS Projno, p.Project AS Projnm, p.Company_No FROM Project p
  WHERE GUID IS NULL OR p.GUID = GUID ORDER BY p.Project;
END //

-- The project, its buildings, their wings and their units.
CREATE PROCEDURE SP_TreeviewProjects(IN projno INT)
BEGIN
  SELECT p.Project_Id, p.Project FROM Project p WHERE p.Project_Id = projno;
  SELECT b.Building_Id, b.Building, b.Project_Id FROM Building b WHERE b.Project_Id = projno ORDER BY b.Building;
  SELECT w.Wing_Id, w.Wing, w.Building_Id FROM Wing w WHERE w.Project_Id = projno ORDER BY w.Wing;
  SELECT u.Unit_Id, u.Unit, u.Building_Id, u.Wing_Id FROM Unit u WHERE u.Project_Id = projno ORDER BY u.Unit;
END //

CREATE PROCEDURE Sp_Web_GetSMSTemplate()
BEGIN
  SELECT s.SMSTemplate_Id, s.SMSTemplate FROM SMSTemplate s ORDER BY s.SMSTemplate_Id;
END //

-- The floors that the project's units stand on.
CREATE PROCEDURE SP_Web_Get_FloorList(IN Projno INT)
BEGIN
  SELECT DISTINCT f.Floor_Id, f.Floor FROM Unit u JOIN Floor f ON f.Floor_Id = u.Floor_Id
  WHERE u.Project_Id = Projno ORDER BY f.Floor_Id;
END //

-- The towers (buildings) of the project.
CREATE PROCEDURE SP_Web_GetTowerList(IN ProjNo INT)
BEGIN
  SELECT b.Building_Id, b.Building FROM Building b WHERE b.Project_Id = ProjNo ORDER BY b.Building;
END //

-- RoleId carries the user name; no table here gives a user's projects, so the tenant's projects.
CREATE PROCEDURE SP_Web_GetProjectListforSales(IN RoleId VARCHAR(100), IN GUID INT)
BEGIN
  SELECT p.Project_Id AS Projno, p.Project AS Projnm, p.Company_No FROM Project p
  WHERE p.GUID = GUID ORDER BY p.Project;
END //

-- The unit types that the project's units have.
CREATE PROCEDURE SP_Web_Get_UnitTypeList(IN Projno INT)
BEGIN
  SELECT DISTINCT t.UnitType_Id, t.UnitType FROM Unit u JOIN UnitType t ON t.UnitType_Id = u.UnitType_Id
  WHERE u.Project_Id = Projno ORDER BY t.UnitType;
END //

CREATE PROCEDURE SP_Web_GetUnitInformation(IN ProjNo INT, IN Bldg_Id INT)
BEGIN
  SELECT d.* FROM UnitDetail d WHERE d.projno = ProjNo AND d.Buildno = Bldg_Id ORDER BY d.DISPLAYSEQNO, d.Unitno;
END //

-- ---------------------------------------------------------------- buildings (BuildingDL)

CREATE PROCEDURE SP_Web_GetBuildingListProjectwise(IN Projno INT, IN GUID INT)
BEGIN
  SELECT b.Building_Id AS Bldg_Id, b.Building AS Bldg, b.Project_Id AS ProjNo, b.Land_Area,
    b.Builtup_Area, b.Govt_Rate, b.BuildingType_Id AS Building_Type
  FROM Building b JOIN Project p ON p.Project_Id = b.Project_Id
  WHERE b.Project_Id = Projno AND p.GUID = GUID ORDER BY b.Building;
END //

CREATE PROCEDURE Sp_Building_InsertUpdateWeb(IN Id INT, IN Name VARCHAR(100), IN Projno INT,
  IN Land_Area DECIMAL(18,2), IN BuiltUp_Area DECIMAL(18,2), IN Govt_Rate DECIMAL(18,2),
  IN Building_Type INT, INOUT BuildingId INT)
BEGIN
  IF Id = 0 THEN
    INSERT INTO Building (Building, Project_Id, Land_Area, Builtup_Area, Govt_Rate, BuildingType_Id)
    VALUES (Name, Projno, Land_Area, BuiltUp_Area, Govt_Rate, Building_Type);
    SET BuildingId = LAST_INSERT_ID();
  ELSE
    UPDATE Building b SET b.Building = Name, b.Project_Id = Projno, b.Land_Area = Land_Area,
      b.Builtup_Area = BuiltUp_Area, b.Govt_Rate = Govt_Rate, b.BuildingType_Id = Building_Type
    WHERE b.Building_Id = Id;
    SET BuildingId = Id;
  END IF;
END //

CREATE PROCEDURE Sp_Building_Delete(IN build_no INT)
BEGIN
  DELETE FROM Building WHERE Building_Id = build_no;
END //

-- The wings and units that still use the building: none means it may be deleted.
CREATE PROCEDURE Sp_IsBuildingUsed(IN BuildNo INT)
BEGIN
  SELECT 'Wing' AS Used_In, w.Wing_Id AS Id, w.Wing AS Name FROM Wing w WHERE w.Building_Id = BuildNo
  UNION ALL
  SELECT 'Unit', u.Unit_Id, u.Unit FROM Unit u WHERE u.Building_Id = BuildNo;
END //

-- Other buildings of the project that already carry the name.
CREATE PROCEDURE Sp_IsBuildingPresent(IN BuildName VARCHAR(100), IN ProjectNo INT, IN Buildno INT)
BEGIN
  SELECT b.Building_Id, b.Building FROM Building b
  WHERE b.Building = BuildName AND b.Project_Id = ProjectNo AND b.Building_Id <> Buildno;
END //

CREATE PROCEDURE SP_GetBuildingType()
BEGIN
  SELECT t.BuildingType_Id, t.BuildingType FROM BuildingType t ORDER BY t.BuildingType;
END //

-- Zero-based page of the project's buildings (only BldgID's when it is not 0), then the count.
CREATE PROCEDURE SP_GetBuildingList(IN BldgID INT, IN ProjectNumber INT, IN PageIndex INT, IN PageSize INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT b.Building_Id, b.Building, b.Project_Id, b.Land_Area, b.Builtup_Area, b.Govt_Rate, b.BuildingType_Id
  FROM Building b WHERE b.Project_Id = ProjectNumber AND (BldgID = 0 OR b.Building_Id = BldgID)
  ORDER BY b.Building LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM Building b
  WHERE b.Project_Id = ProjectNumber AND (BldgID = 0 OR b.Building_Id = BldgID);
END //

-- ---------------------------------------------------------------- wings (WingDL)

CREATE PROCEDURE Sp_Wing_InsertUpdateweb(IN Id INT, IN Name VARCHAR(100), IN Projno INT, IN BldgNo INT, INOUT WingId INT)
BEGIN
  IF Id = 0 THEN
    INSERT INTO Wing (Wing, Project_Id, Building_Id) VALUES (Name, Projno, BldgNo);
    SET WingId = LAST_INSERT_ID();
  ELSE
    UPDATE Wing w SET w.Wing = Name, w.Project_Id = Projno, w.Building_Id = BldgNo WHERE w.Wing_Id = Id;
    SET WingId = Id;
  END IF;
END //

CREATE PROCEDURE SP_CheckWingExists()
BEGIN
  SELECT w.Wing_Id AS Wing_no, w.Wing, w.Project_Id AS Proj_no, w.Building_Id AS Bldg_No, w.Status FROM Wing w;
END //

-- Every wing; WingDL picks the project's.
CREATE PROCEDURE SP_GetWingListProjectwise()
BEGIN
  SELECT w.Wing_Id AS Wing_no, w.Wing, w.Project_Id AS Proj_no, w.Building_Id AS Bldg_No, w.Status
  FROM Wing w ORDER BY w.Wing;
END //

CREATE PROCEDURE SP_Web_GetWingBuidingwise(IN BldgNo INT)
BEGIN
  SELECT w.Wing_Id AS Wing_no, w.Wing, w.Project_Id AS Proj_no, w.Building_Id AS Bldg_No, w.Status
  FROM Wing w WHERE w.Building_Id = BldgNo ORDER BY w.Wing;
END //

-- Flag 1: deleted; 0: units still stand in the wing, so it stays.
CREATE PROCEDURE Sp_Wing_DeleteWeb(IN Id INT, INOUT Flag INT)
BEGIN
  IF EXISTS (SELECT 1 FROM Unit u WHERE u.Wing_Id = Id) THEN
    SET Flag = 0;
  ELSE
    DELETE FROM Wing WHERE Wing_Id = Id;
    SET Flag = 1;
  END IF;
END //

CREATE PROCEDURE SP_GetWingList(IN BldgNo INT, IN PageIndex INT, IN PageSize INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT w.Wing_Id, w.Wing, w.Project_Id, w.Building_Id, w.Status FROM Wing w
  WHERE w.Building_Id = BldgNo ORDER BY w.Wing LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM Wing w WHERE w.Building_Id = BldgNo;
END //

-- ---------------------------------------------------------------- units (SaleUnitDefinationDL)

-- A unit saved without amenities keeps '' (CreateUnit reads Amenities as text without a check).
CREATE PROCEDURE SP_Unit_Insertupdate(IN Iunitno INT, IN Projno INT, IN Unittypeno INT, IN Unitno VARCHAR(100),
  IN Buildno INT, IN Floor INT, IN Amenities VARCHAR(500), IN Tag INT, IN Rooms_Id INT, IN Carpet DOUBLE,
  IN wingNO INT, IN UnitCat_Id INT, IN Unit_Status INT, IN Sanction_Status INT,
  IN Area_1 DOUBLE, IN Rate_1 DOUBLE, IN Area_2 DOUBLE, IN Rate_2 DOUBLE, IN Area_3 DOUBLE, IN Rate_3 DOUBLE,
  IN Area_4 DOUBLE, IN Area_5 DOUBLE, IN Area_6 DOUBLE, IN Area_7 DOUBLE, IN Rate_4 DOUBLE)
BEGIN
  IF Iunitno = 0 THEN
    INSERT INTO Unit (Unit, Project_Id, UnitType_Id, Building_Id, Floor_Id, Wing_Id, UnitCategory_Id, Rooms_Id,
      Area_1, Area_2, Area_3, Area_4, Area_5, Area_6, Area_7, Rate_1, Rate_2, Rate_3, Rate_4, Carpet_Area,
      Amenities, Tag, Unit_Status, Sanction_Status)
    VALUES (Unitno, Projno, Unittypeno, Buildno, Floor, wingNO, UnitCat_Id, Rooms_Id,
      Area_1, Area_2, Area_3, Area_4, Area_5, Area_6, Area_7, Rate_1, Rate_2, Rate_3, Rate_4, Carpet,
      COALESCE(Amenities, ''), Tag, Unit_Status, Sanction_Status);
  ELSE
    UPDATE Unit u SET u.Unit = Unitno, u.Project_Id = Projno, u.UnitType_Id = Unittypeno, u.Building_Id = Buildno,
      u.Floor_Id = Floor, u.Wing_Id = wingNO, u.UnitCategory_Id = UnitCat_Id, u.Rooms_Id = Rooms_Id,
      u.Area_1 = Area_1, u.Area_2 = Area_2, u.Area_3 = Area_3, u.Area_4 = Area_4, u.Area_5 = Area_5,
      u.Area_6 = Area_6, u.Area_7 = Area_7, u.Rate_1 = Rate_1, u.Rate_2 = Rate_2, u.Rate_3 = Rate_3,
      u.Rate_4 = Rate_4, u.Carpet_Area = Carpet, u.Amenities = COALESCE(Amenities, ''), u.Tag = Tag,
      u.Unit_Status = Unit_Status, u.Sanction_Status = Sanction_Status
    WHERE u.Unit_Id = Iunitno;
  END IF;
END //

CREATE PROCEDURE Sp_UnitCategory_InsertUpdate(IN UnitCat_No INT, IN UnitCat_Name VARCHAR(100), IN Buildno INT,
  IN Area_1 DOUBLE, IN Area_2 DOUBLE, IN Area_3 DOUBLE, IN Area_4 DOUBLE, IN Area_5 DOUBLE, IN Area_6 DOUBLE,
  IN Area_7 DOUBLE, IN Amenities VARCHAR(500), IN Remark VARCHAR(500), IN Status INT, IN Entry_Date DATETIME,
  IN User_Name VARCHAR(100), IN Comp_Name VARCHAR(100))
BEGIN
  IF UnitCat_No = 0 THEN
    INSERT INTO UnitCategory (UnitCategory, Building_Id, Area_1, Area_2, Area_3, Area_4, Area_5, Area_6, Area_7,
      Amenities, Remark, Status, Entry_Date, User_Name, Comp_Name)
    VALUES (UnitCat_Name, Buildno, Area_1, Area_2, Area_3, Area_4, Area_5, Area_6, Area_7,
      Amenities, Remark, Status, Entry_Date, User_Name, Comp_Name);
  ELSE
    UPDATE UnitCategory c SET c.UnitCategory = UnitCat_Name, c.Building_Id = Buildno, c.Area_1 = Area_1,
      c.Area_2 = Area_2, c.Area_3 = Area_3, c.Area_4 = Area_4, c.Area_5 = Area_5, c.Area_6 = Area_6,
      c.Area_7 = Area_7, c.Amenities = Amenities, c.Remark = Remark, c.Status = Status,
      c.Entry_Date = Entry_Date, c.User_Name = User_Name, c.Comp_Name = Comp_Name
    WHERE c.UnitCategory_Id = UnitCat_No;
  END IF;
END //

CREATE PROCEDURE SP_RemarkDetails_InsertUpdate(IN REMARK_ID INT, IN REF_ID INT, IN REMARK VARCHAR(1000))
BEGIN
  IF REMARK_ID = 0 THEN
    INSERT INTO RemarkDetails (Ref_Id, Remark) VALUES (REF_ID, REMARK);
  ELSE
    UPDATE RemarkDetails r SET r.Ref_Id = REF_ID, r.Remark = REMARK WHERE r.RemarkDetails_Id = REMARK_ID;
  END IF;
END //

-- The remarks of the reference. Remarks are saved without a type, so Remark_Type is not compared.
CREATE PROCEDURE Sp_GetRemarkDetails(IN Remark_Type INT, IN Ref_Id INT)
BEGIN
  SELECT r.RemarkDetails_Id, r.Ref_Id, r.Remark FROM RemarkDetails r WHERE r.Ref_Id = Ref_Id ORDER BY r.RemarkDetails_Id;
END //

-- The building's unit categories (only unitCategory's when it is not 0).
CREATE PROCEDURE SP_GetUnitCategory(IN buildingNo INT, IN unitCategory INT)
BEGIN
  SELECT c.UnitCategory_Id, c.UnitCategory, c.Building_Id, c.Area_1, c.Area_2, c.Area_3, c.Area_4, c.Area_5,
    c.Area_6, c.Area_7, c.Amenities, c.Remark, c.Status
  FROM UnitCategory c WHERE c.Building_Id = buildingNo AND (unitCategory = 0 OR c.UnitCategory_Id = unitCategory)
  ORDER BY c.UnitCategory;
END //

CREATE PROCEDURE SP_Remark_Details_Delete(IN REF_ID INT)
BEGIN
  DELETE r FROM RemarkDetails r WHERE r.Ref_Id = REF_ID;
END //

CREATE PROCEDURE SP_Unit_Delete(IN Iunitno INT)
BEGIN
  DELETE FROM Unit WHERE Unit_Id = Iunitno;
END //

-- The quotations made for the unit: none means it may be deleted.
CREATE PROCEDURE Sp_IsUnitUsed(IN iunitNo INT)
BEGIN
  SELECT q.Quotation_Id, q.Enquiry_Id FROM Quotation q WHERE q.Unit_Id = iunitNo;
END //

CREATE PROCEDURE Sp_Web_GetUnitBuildingWise(IN BuildNo INT)
BEGIN
  SELECT d.* FROM UnitDetail d WHERE d.Buildno = BuildNo ORDER BY d.DISPLAYSEQNO, d.Unitno;
END //

CREATE PROCEDURE Sp_Web_GetUnitWingWise(IN WingNo INT, IN ProjectNo INT)
BEGIN
  SELECT d.* FROM UnitDetail d WHERE d.wingno = WingNo AND d.projno = ProjectNo ORDER BY d.DISPLAYSEQNO, d.Unitno;
END //

CREATE PROCEDURE Sp_GetUnitProjectWise(IN Projno INT)
BEGIN
  SELECT d.* FROM UnitDetail d WHERE d.projno = Projno ORDER BY d.DISPLAYSEQNO, d.Unitno;
END //

-- What a unit of the building is defined from: unit types, the building's wings, its unit categories.
CREATE PROCEDURE SP_GetMasterUnit(IN buildingNo INT)
BEGIN
  SELECT t.UnitType_Id, t.UnitType FROM UnitType t ORDER BY t.UnitType;
  SELECT w.Wing_Id, w.Wing FROM Wing w WHERE w.Building_Id = buildingNo ORDER BY w.Wing;
  SELECT c.UnitCategory_Id, c.UnitCategory FROM UnitCategory c WHERE c.Building_Id = buildingNo ORDER BY c.UnitCategory;
END //

CREATE PROCEDURE Sp_GetUnit(IN projNo INT, IN BuildNo INT, IN iUnitNo INT)
BEGIN
  SELECT d.* FROM UnitDetail d WHERE d.projno = projNo AND d.Buildno = BuildNo AND d.Iunitno = iUnitNo;
END //

-- flagArea 'Y' copies the category's areas onto its units. No table here records sales,
-- agreements or receipts, so saleId and the other flags change nothing.
CREATE PROCEDURE SP_updateSoldAndUnsoldUnit(IN unitCategory INT, IN saleId INT, IN flagArea VARCHAR(10),
  IN flagAgreement VARCHAR(10), IN flagReallocatePS VARCHAR(10), IN flagReallocateRec VARCHAR(10))
BEGIN
  IF flagArea = 'Y' THEN
    UPDATE Unit u JOIN UnitCategory c ON c.UnitCategory_Id = u.UnitCategory_Id
    SET u.Area_1 = c.Area_1, u.Area_2 = c.Area_2, u.Area_3 = c.Area_3, u.Area_4 = c.Area_4,
      u.Area_5 = c.Area_5, u.Area_6 = c.Area_6, u.Area_7 = c.Area_7
    WHERE u.UnitCategory_Id = unitCategory;
  END IF;
END //

CREATE PROCEDURE Sp_UnitCategory_Delete(IN UnitCat_No INT)
BEGIN
  DELETE FROM UnitCategory WHERE UnitCategory_Id = UnitCat_No;
END //

-- The units of the category: none means it may be deleted.
CREATE PROCEDURE SP_UnitCategoryIsUsed(IN unitCategory INT)
BEGIN
  SELECT u.Unit_Id, u.Unit FROM Unit u WHERE u.UnitCategory_Id = unitCategory;
END //

-- Other categories of the building that already carry the name.
CREATE PROCEDURE Sp_IsUnitCategoryPresent(IN UnitCatName VARCHAR(100), IN UnitcatNo INT, IN Buildno INT)
BEGIN
  SELECT c.UnitCategory_Id, c.UnitCategory FROM UnitCategory c
  WHERE c.UnitCategory = UnitCatName AND c.Building_Id = Buildno AND c.UnitCategory_Id <> UnitcatNo;
END //

-- ---------------------------------------------------------------- tasks (TaskDL)

-- CreateTask reads all four dates without a check: a date not yet set (a task not started or not
-- finished) comes back as 1900-01-01, SQL Server's zero date.
CREATE PROCEDURE SP_Web_HighriseSales_GetTaskDetails(IN TaskNo INT)
BEGIN
  SELECT t.Task_Id AS TaskNO, t.Task AS TaskNM, t.Is_Started AS is_Started, t.Is_Completed AS is_Completed,
    COALESCE(t.Start_Date, DATE '1900-01-01') AS StartDate, COALESCE(t.Finish_Date, DATE '1900-01-01') AS FinishDate,
    COALESCE(t.ActualStart_Date, DATE '1900-01-01') AS ActualStartDate, COALESCE(t.Completion_Date, DATE '1900-01-01') AS CompletionDate
  FROM Task t WHERE t.Task_Id = TaskNo;
END //

CREATE PROCEDURE SP_Web_HighriseSales_GetTasksForProject(IN ProjectNO INT)
BEGIN
  SELECT t.Task_Id AS TaskNO, t.Task AS TaskNM, t.Is_Started AS is_Started, t.Is_Completed AS is_Completed,
    COALESCE(t.Start_Date, DATE '1900-01-01') AS StartDate, COALESCE(t.Finish_Date, DATE '1900-01-01') AS FinishDate,
    COALESCE(t.ActualStart_Date, DATE '1900-01-01') AS ActualStartDate, COALESCE(t.Completion_Date, DATE '1900-01-01') AS CompletionDate
  FROM Task t WHERE t.Project_Id = ProjectNO ORDER BY t.Task_Id;
END //

CREATE PROCEDURE SP_GetFirstLevelTasks(IN projectNo INT)
BEGIN
  SELECT t.Task_Id AS taskno, t.Task AS tasknm, t.Task_Type, t.VolOfWork AS TASK_VolOfWork, t.UnitOfWork,
    t.Parent_Id AS parent
  FROM Task t WHERE t.Project_Id = projectNo AND t.Parent_Id = 0 ORDER BY t.Task_Id;
END //

CREATE PROCEDURE SP_GetChildTasks(IN projectNo INT, IN parentTaskNo INT)
BEGIN
  SELECT t.Task_Id AS taskno, t.Task AS tasknm, t.Task_Type, t.VolOfWork AS TASK_VolOfWork, t.UnitOfWork,
    t.Parent_Id AS parent
  FROM Task t WHERE t.Project_Id = projectNo AND t.Parent_Id = parentTaskNo ORDER BY t.Task_Id;
END //

-- ---------------------------------------------------------------- quotations (QuotationDL)

-- The unit, the price lists of its category, the payment schedule and other charge templates of
-- its building, the pay types, and the quotations the enquiry already has for the unit.
CREATE PROCEDURE SP_Web_GetQuotationMasterData(IN Enquiry_Id INT, IN Unit_No INT, IN GUID INT)
BEGIN
  DECLARE category INT;
  DECLARE building INT;
  SELECT u.UnitCategory_Id, u.Building_Id INTO category, building
  FROM Unit u JOIN Project p ON p.Project_Id = u.Project_Id WHERE u.Unit_Id = Unit_No AND p.GUID = GUID;
  SELECT d.* FROM UnitDetail d JOIN Project p ON p.Project_Id = d.projno WHERE d.Iunitno = Unit_No AND p.GUID = GUID;
  SELECT l.PriceList_Id, l.PriceList, l.Valid_From, l.Valid_To FROM PriceList l
  WHERE l.UnitCategory_Id = category AND l.GUID = GUID ORDER BY l.PriceList;
  SELECT t.PaymentScheduleTemplate_Id, t.PaymentScheduleTemplate FROM PaymentScheduleTemplate t
  WHERE t.Building_Id = building AND t.GUID = GUID ORDER BY t.PaymentScheduleTemplate;
  SELECT t.OtherChargeTemplate_Id, t.OtherChargeTemplate FROM OtherChargeTemplate t
  WHERE t.Building_Id = building AND t.GUID = GUID ORDER BY t.OtherChargeTemplate;
  SELECT t.PayType_Id, t.PayType FROM PayType t ORDER BY t.PayType_Id;
  SELECT q.Quotation_Id, q.Quotation_Date FROM Quotation q
  JOIN Unit u ON u.Unit_Id = q.Unit_Id JOIN Project p ON p.Project_Id = u.Project_Id
  WHERE q.Enquiry_Id = Enquiry_Id AND q.Unit_Id = Unit_No AND p.GUID = GUID ORDER BY q.Quotation_Id;
END //

CREATE PROCEDURE SP_Web_GetPriceListUnitCategoryWise(IN UnitCat_Id INT, IN GUID INT)
BEGIN
  SELECT l.PriceList_Id, l.PriceList, l.Valid_From, l.Valid_To FROM PriceList l
  WHERE l.UnitCategory_Id = UnitCat_Id AND l.GUID = GUID ORDER BY l.PriceList;
END //

CREATE PROCEDURE SP_Web_GetPriceListRateDetails(IN PLH_Id INT, IN GUID INT)
BEGIN
  SELECT l.PriceList_Id, l.Rate_1, l.Rate_2, l.Rate_3, l.Rate_4 FROM PriceList l
  WHERE l.PriceList_Id = PLH_Id AND l.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_GetPayTypes()
BEGIN
  SELECT t.PayType_Id, t.PayType FROM PayType t ORDER BY t.PayType_Id;
END //

CREATE PROCEDURE SP_Web_GetPSTDetailsForQuotation(IN PST_Id INT, IN GUID INT)
BEGIN
  SELECT d.PaymentScheduleTemplateDetail_Id, d.Payment_Type, d.Task_Id, d.Percent, d.Amount, d.Expected_Delay, d.Remarks
  FROM PaymentScheduleTemplateDetail d
  JOIN PaymentScheduleTemplate t ON t.PaymentScheduleTemplate_Id = d.PaymentScheduleTemplate_Id
  WHERE t.PaymentScheduleTemplate_Id = PST_Id AND t.GUID = GUID ORDER BY d.PaymentScheduleTemplateDetail_Id;
END //

CREATE PROCEDURE SP_Web_GetOtherChargeDetailsForQuotation(IN OCT_Id INT, IN GUID INT)
BEGIN
  SELECT d.OtherChargeTemplateDetail_Id, d.Description, d.Amount, d.Payment_Type, d.Task_Id, d.Expected_Delay
  FROM OtherChargeTemplateDetail d
  JOIN OtherChargeTemplate t ON t.OtherChargeTemplate_Id = d.OtherChargeTemplate_Id
  WHERE t.OtherChargeTemplate_Id = OCT_Id AND t.GUID = GUID ORDER BY d.OtherChargeTemplateDetail_Id;
END //

CREATE PROCEDURE SP_Web_Quotation_Insert(INOUT Quotation_Id INT, IN Enquiry_Id INT, IN Unit_Id INT,
  IN Quotation_Date DATETIME, IN Price_List_Id INT, IN PST_Id INT, IN OCT_Id INT,
  IN Area1 DECIMAL(18,2), IN Area2 DECIMAL(18,2), IN Area3 DECIMAL(18,2), IN Area4 DECIMAL(18,2),
  IN Area1_Applicable INT, IN Area2_Applicable INT, IN Area3_Applicable INT, IN Area4_Applicable INT,
  IN Rate1 DECIMAL(18,2), IN Rate2 DECIMAL(18,2), IN Rate3 DECIMAL(18,2), IN Rate4 DECIMAL(18,2),
  IN Discount1 DECIMAL(18,2), IN Discount2 DECIMAL(18,2), IN Discount3 DECIMAL(18,2), IN Discount4 DECIMAL(18,2),
  IN Agg_Value DECIMAL(18,2), IN Government_Rate DECIMAL(18,2), IN Government_Value DECIMAL(18,2),
  IN Remark VARCHAR(1000), IN Status VARCHAR(20), IN UserName VARCHAR(100), IN HostName VARCHAR(100))
BEGIN
  INSERT INTO Quotation (Enquiry_Id, Unit_Id, Quotation_Date, PriceList_Id, PaymentScheduleTemplate_Id,
    OtherChargeTemplate_Id, Area1, Area2, Area3, Area4, Area1_Applicable, Area2_Applicable, Area3_Applicable,
    Area4_Applicable, Rate1, Rate2, Rate3, Rate4, Discount1, Discount2, Discount3, Discount4, Agg_Value,
    Government_Rate, Government_Value, Remark, Status, UserName, HostName)
  VALUES (Enquiry_Id, Unit_Id, Quotation_Date, Price_List_Id, PST_Id, OCT_Id, Area1, Area2, Area3, Area4,
    Area1_Applicable, Area2_Applicable, Area3_Applicable, Area4_Applicable, Rate1, Rate2, Rate3, Rate4,
    Discount1, Discount2, Discount3, Discount4, Agg_Value, Government_Rate, Government_Value, Remark, Status,
    UserName, HostName);
  SET Quotation_Id = LAST_INSERT_ID();
END //

CREATE PROCEDURE SP_Web_QuotationPS_Insert(IN Quotation_Id INT, IN Installment_Id INT, IN IsSchedule INT,
  IN Payment_Type INT, IN Payment_Date DATETIME, IN Task_No INT, IN Remarks VARCHAR(500), IN Amount DECIMAL(18,2))
BEGIN
  INSERT INTO QuotationPS (Quotation_Id, Installment_Id, IsSchedule, Payment_Type, Payment_Date, Task_Id, Remarks, Amount)
  VALUES (Quotation_Id, Installment_Id, IsSchedule, Payment_Type, Payment_Date, Task_No, Remarks, Amount);
END //

CREATE PROCEDURE SP_Web_QuotationPS_Delete(IN Installment_Id INT, IN IsSchedule INT, IN Quotation_Id INT)
BEGIN
  DELETE s FROM QuotationPS s
  WHERE s.Installment_Id = Installment_Id AND s.IsSchedule = IsSchedule AND s.Quotation_Id = Quotation_Id;
END //

-- The quotation, then its payment schedule rows.
CREATE PROCEDURE SP_Web_GetQuotationDetails(IN Quotation_Id INT, IN GUID INT)
BEGIN
  SELECT q.* FROM Quotation q JOIN Unit u ON u.Unit_Id = q.Unit_Id JOIN Project p ON p.Project_Id = u.Project_Id
  WHERE q.Quotation_Id = Quotation_Id AND p.GUID = GUID;
  SELECT s.Installment_Id, s.IsSchedule, s.Payment_Type, s.Payment_Date, s.Task_Id, s.Remarks, s.Amount
  FROM QuotationPS s JOIN Quotation q ON q.Quotation_Id = s.Quotation_Id
  JOIN Unit u ON u.Unit_Id = q.Unit_Id JOIN Project p ON p.Project_Id = u.Project_Id
  WHERE s.Quotation_Id = Quotation_Id AND p.GUID = GUID ORDER BY s.IsSchedule, s.Installment_Id;
END //

CREATE PROCEDURE SP_Web_GetQuotationId(IN Enquiry_Id INT, IN GUID INT)
BEGIN
  SELECT q.Quotation_Id FROM Quotation q JOIN Unit u ON u.Unit_Id = q.Unit_Id JOIN Project p ON p.Project_Id = u.Project_Id
  WHERE q.Enquiry_Id = Enquiry_Id AND p.GUID = GUID ORDER BY q.Quotation_Id;
END //

DELIMITER ;
