-- Users and access: logins, login categories, user rights, menus and menu rights, user
-- agreements, employees and their groups, virtual and physical numbers (LoginDL, MenuDL,
-- MenuRightsDL, EmployeeDL, VirtualNumberDL).

-- A login of the web front end. The password is kept as the caller hands it over.
CREATE TABLE Login (
  Login_Id INT AUTO_INCREMENT PRIMARY KEY,
  LoginName VARCHAR(100) NOT NULL,
  Password VARCHAR(255),
  Cat_Id INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL DEFAULT 0
);

-- The category (role) a login belongs to; menu rights are given per category.
CREATE TABLE LoginCategory (
  Cat_Id INT AUTO_INCREMENT PRIMARY KEY,
  Cat_Name VARCHAR(100) NOT NULL
);

-- One right of a login on a master/transaction form (the Login entity).
CREATE TABLE UserRights (
  UserRights_Id INT AUTO_INCREMENT PRIMARY KEY,
  Login_Id INT NOT NULL,
  Right_Id INT NOT NULL,
  RightType INT NOT NULL DEFAULT 0,
  `Right` INT NOT NULL DEFAULT 0
);

CREATE TABLE Menu (
  Menu_Id INT AUTO_INCREMENT PRIMARY KEY,
  Menu_Name VARCHAR(100) NOT NULL,
  Parent_Id INT NOT NULL DEFAULT 0,
  Url VARCHAR(255),
  ValidFor VARCHAR(50),
  Sort_Order INT NOT NULL DEFAULT 0
);

CREATE TABLE MenuRights (
  MenuRights_Id INT AUTO_INCREMENT PRIMARY KEY,
  Cat_Id INT NOT NULL,
  Menu_Id INT NOT NULL,
  Permission INT NOT NULL DEFAULT 0
);

-- Acceptance of the terms and conditions by a login.
CREATE TABLE UserAgreement (
  UserAgreement_Id INT AUTO_INCREMENT PRIMARY KEY,
  Login_Id INT NOT NULL,
  AgreementDone TINYINT NOT NULL DEFAULT 0,
  AgreementDate DATETIME,
  IPAdress VARCHAR(50)
);

CREATE TABLE EmployeeGroup (
  Group_Id INT AUTO_INCREMENT PRIMARY KEY,
  Group_Name VARCHAR(100) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

-- Login_Id is the employee's web login (handed over and read back as LoginWeb_Id, '' for none); Parent_Id the employee above
-- in the sales tree, Tree_Id the employee's place in it.
CREATE TABLE Employee (
  Employee_Id INT AUTO_INCREMENT PRIMARY KEY,
  Employee_Name VARCHAR(100) NOT NULL,
  Employee_Ph VARCHAR(50),
  Employee_Address VARCHAR(255),
  Designation VARCHAR(100),
  Status TINYINT NOT NULL DEFAULT 1,
  Employee_Status VARCHAR(50),
  Employee_Mobile VARCHAR(50),
  CTC DECIMAL(18,2) NOT NULL DEFAULT 0,
  Login_Id INT,
  Tree_Id VARCHAR(100),
  Parent_Id INT,
  Created_By VARCHAR(100) NOT NULL DEFAULT '',
  Created_Date DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  Remark VARCHAR(255),
  Group_Id INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE VirtualNumberHeader (
  VirtualNumberHeader_Id INT AUTO_INCREMENT PRIMARY KEY,
  Virtual_Number VARCHAR(50) NOT NULL,
  Acquired_Date DATETIME,
  Surrender_Date DATETIME,
  isActive VARCHAR(10),
  SourceID INT,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE VirtualNumberDetail (
  VirtualNumberDetail_Id INT AUTO_INCREMENT PRIMARY KEY,
  Virtual_Number VARCHAR(50) NOT NULL,
  FromDate DATETIME,
  ToDate DATETIME,
  isTested VARCHAR(10),
  SourceID INT,
  IsActive INT NOT NULL DEFAULT 1,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE PhysicalNumberHeader (
  PhysicalNumberHeader_Id INT AUTO_INCREMENT PRIMARY KEY,
  PhysicalNumber VARCHAR(50) NOT NULL,
  FromDate DATETIME NOT NULL,
  ToDate DATETIME,
  isActive VARCHAR(10),
  Employee_Id INT,
  GUID INT NOT NULL DEFAULT 0
);

-- Which virtual number a physical number answered, and when.
CREATE TABLE PhysicalNumberDetails (
  PhysicalNumberDetails_Id INT AUTO_INCREMENT PRIMARY KEY,
  PhysicalNumber VARCHAR(50) NOT NULL,
  FromDate DATETIME NOT NULL,
  ToDate DATETIME NOT NULL,
  Virtual_Number VARCHAR(50),
  Status VARCHAR(10),
  GUID INT NOT NULL DEFAULT 0
);

-- Which employee held a physical number, and when.
CREATE TABLE PhysicalNo_Emp_Details (
  PhysicalNo_Emp_Details_Id INT AUTO_INCREMENT PRIMARY KEY,
  PhysicalNumber VARCHAR(50) NOT NULL,
  FromDate DATETIME NOT NULL,
  ToDate DATETIME,
  Employee_Id INT NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

DELIMITER //

-- ---------------------------------------------------------------- LoginDL

-- The login whose name and password both match; no row for a wrong password.
CREATE PROCEDURE Sp_Web_GetLoginDetails(IN UserName VARCHAR(100), IN Password VARCHAR(255))
BEGIN
  SELECT l.Login_Id, l.LoginName, l.Cat_Id, l.GUID
  FROM Login l WHERE l.LoginName = UserName AND l.Password = Password;
END //

-- A row when the login named PCUSer_Id holds the right.
CREATE PROCEDURE SP_Web_CheckUserRights(IN rightId INT, IN PCUSer_Id VARCHAR(100), IN rightType INT, IN `right` INT)
BEGIN
  SELECT u.Right_Id, u.RightType, u.`Right`
  FROM UserRights u JOIN Login l ON l.Login_Id = u.Login_Id
  WHERE l.LoginName = PCUSer_Id AND u.Right_Id = rightId AND u.RightType = rightType AND u.`Right` = `right`;
END //

-- The employee of a login (LoginDL passes Login_Id) or of a name (CustomerFollowupDL passes
-- EmpName); SQL Server knows SP_Web_GetEmployeeID and SP_Web_GetEmployeeId as one procedure.
CREATE PROCEDURE SP_Web_GetEmployeeID(IN Login_Id VARCHAR(100), IN EmpName VARCHAR(100), IN GUID INT)
BEGIN
  SELECT e.Employee_Id, e.Tree_Id FROM Employee e
  WHERE (e.Login_Id = Login_Id OR e.Employee_Name = EmpName) AND e.GUID = GUID
  ORDER BY e.Employee_Id;
END //

CREATE PROCEDURE SP_Web_GetLoginIDFromLoginName(IN LoginName VARCHAR(100))
BEGIN
  SELECT l.Login_Id FROM Login l WHERE l.LoginName = LoginName;
END //

CREATE PROCEDURE SP_Web_GetMasterMenuList()
BEGIN
  SELECT m.Menu_Id, m.Menu_Name, m.Parent_Id, m.Url, m.ValidFor, m.Sort_Order
  FROM Menu m ORDER BY m.Sort_Order, m.Menu_Id;
END //

-- The agreements the login has accepted: none means it has not yet.
CREATE PROCEDURE SP_Web_CheckIsAgreementDone(IN LoginName VARCHAR(100))
BEGIN
  SELECT a.AgreementDone, a.AgreementDate, a.IPAdress
  FROM UserAgreement a JOIN Login l ON l.Login_Id = a.Login_Id
  WHERE l.LoginName = LoginName AND a.AgreementDone = 1;
END //

CREATE PROCEDURE SP_Web_AgreementInsert(IN AgreementDone TINYINT, IN AgreementDate DATETIME, IN IPAdress VARCHAR(50), IN UserName VARCHAR(100))
BEGIN
  INSERT INTO UserAgreement (Login_Id, AgreementDone, AgreementDate, IPAdress)
  SELECT l.Login_Id, AgreementDone, AgreementDate, IPAdress FROM Login l WHERE l.LoginName = UserName;
END //

-- ---------------------------------------------------------------- MenuDL

CREATE PROCEDURE Sp_Web_GetMenu(IN ValidForType VARCHAR(50))
BEGIN
  SELECT m.Menu_Id, m.Menu_Name, m.Parent_Id, m.Url, m.ValidFor, m.Sort_Order
  FROM Menu m WHERE m.ValidFor = ValidForType ORDER BY m.Sort_Order, m.Menu_Id;
END //

-- ---------------------------------------------------------------- MenuRightsDL

CREATE PROCEDURE SP_GetMenuName()
BEGIN
  SELECT m.Menu_Id, m.Menu_Name FROM Menu m ORDER BY m.Sort_Order, m.Menu_Id;
END //

-- Every menu with the permissions of categories 1 to CatId on it (0 where none is set), one
-- column per category, the category's own named Permission, then the menu name: SaveMenuRecord
-- reads the menu from column 0 and the category's permission from column CatId.
CREATE PROCEDURE SP_GetMenuRights(IN CatId INT)
BEGIN
  DECLARE k INT DEFAULT 1;
  SET @cols = '';
  WHILE k < CatId DO
    SET @cols = CONCAT(@cols, 'COALESCE(MAX(CASE WHEN r.Cat_Id = ', k, ' THEN r.Permission END), 0) AS Cat_', k, ', ');
    SET k = k + 1;
  END WHILE;
  SET @sql = CONCAT('SELECT m.Menu_Id, ', @cols, 'COALESCE(MAX(CASE WHEN r.Cat_Id = ? THEN r.Permission END), 0) AS Permission, ',
    'm.Menu_Name FROM Menu m LEFT JOIN MenuRights r ON r.Menu_Id = m.Menu_Id ',
    'GROUP BY m.Menu_Id, m.Menu_Name, m.Sort_Order ORDER BY m.Sort_Order, m.Menu_Id');
  SET @CatId = CatId;
  PREPARE stmt FROM @sql;
  EXECUTE stmt USING @CatId;
  DEALLOCATE PREPARE stmt;
END //

CREATE PROCEDURE SP_ManagePermission_InsertUpdate(IN Cat_Id INT, IN Permission INT, IN Menu INT)
BEGIN
  IF EXISTS (SELECT 1 FROM MenuRights r WHERE r.Cat_Id = Cat_Id AND r.Menu_Id = Menu) THEN
    UPDATE MenuRights r SET r.Permission = Permission WHERE r.Cat_Id = Cat_Id AND r.Menu_Id = Menu;
  ELSE
    INSERT INTO MenuRights (Cat_Id, Menu_Id, Permission) VALUES (Cat_Id, Menu, Permission);
  END IF;
END //

-- The categories, then the logins with their category.
CREATE PROCEDURE SP_CategorywiseLogin()
BEGIN
  SELECT c.Cat_Id, c.Cat_Name FROM LoginCategory c ORDER BY c.Cat_Id;
  SELECT l.Login_Id, l.LoginName, l.Cat_Id FROM Login l ORDER BY l.Cat_Id, l.LoginName;
END //

-- The logins that already carry the name.
CREATE PROCEDURE SP_ValidateLogin(IN LoginName VARCHAR(100))
BEGIN
  SELECT l.Login_Id, l.LoginName, l.Cat_Id FROM Login l WHERE l.LoginName = LoginName;
END //

CREATE PROCEDURE Sp_Login_InsertUpdate(IN Login_Id INT, IN Cat_Id INT, IN LoginName VARCHAR(100))
BEGIN
  IF Login_Id = 0 THEN
    INSERT INTO Login (LoginName, Cat_Id) VALUES (LoginName, Cat_Id);
  ELSE
    UPDATE Login l SET l.LoginName = LoginName, l.Cat_Id = Cat_Id WHERE l.Login_Id = Login_Id;
  END IF;
END //

-- ---------------------------------------------------------------- EmployeeDL

CREATE PROCEDURE SP_WEB_Employee_Insert(IN Emp_id INT, IN EmpNm VARCHAR(100), IN EmpPH VARCHAR(50),
  IN EmpAdd VARCHAR(255), IN Desi VARCHAR(100), IN Employee_Mobile VARCHAR(50), IN CTC DECIMAL(18,2),
  IN LoginWeb_Id VARCHAR(100), IN Parent_Id INT, IN Created_By VARCHAR(100), IN Created_Date DATETIME,
  IN Group_Id INT, IN Tree_Id VARCHAR(100), IN GUID INT)
BEGIN
  IF Emp_id = 0 THEN
    INSERT INTO Employee (Employee_Name, Employee_Ph, Employee_Address, Designation, Employee_Mobile, CTC,
      Login_Id, Parent_Id, Created_By, Created_Date, Group_Id, Tree_Id, GUID)
    VALUES (EmpNm, EmpPH, EmpAdd, Desi, Employee_Mobile, COALESCE(CTC, 0), NULLIF(LoginWeb_Id, ''), Parent_Id,
      COALESCE(Created_By, ''), COALESCE(Created_Date, NOW()), COALESCE(Group_Id, 0), Tree_Id, GUID);
  ELSE
    UPDATE Employee e SET e.Employee_Name = EmpNm, e.Employee_Ph = EmpPH, e.Employee_Address = EmpAdd,
      e.Designation = Desi, e.Employee_Mobile = Employee_Mobile, e.CTC = COALESCE(CTC, 0),
      e.Login_Id = NULLIF(LoginWeb_Id, ''), e.Parent_Id = Parent_Id, e.Group_Id = COALESCE(Group_Id, 0), e.Tree_Id = Tree_Id
    WHERE e.Employee_Id = Emp_id;
  END IF;
END //

CREATE PROCEDURE SP_Employee_Delete(IN id INT)
BEGIN
  DELETE FROM Employee WHERE Employee_Id = id;
END //

-- The employee groups, then the logins, for the employee form.
CREATE PROCEDURE SP_Web_GetMasters(IN GUID INT)
BEGIN
  SELECT g.Group_Id, g.Group_Name FROM EmployeeGroup g WHERE g.GUID = GUID ORDER BY g.Group_Name;
  SELECT l.Login_Id, l.LoginName FROM Login l WHERE l.GUID = GUID ORDER BY l.LoginName;
END //

-- The employees of the tenant, narrowed to a login and an employee where those are given.
CREATE PROCEDURE Sp_Web_GetAllemployee(IN Login_Id VARCHAR(100), IN Employee_id INT, IN GUID INT)
BEGIN
  SELECT e.Employee_Id, e.Employee_Name, e.Employee_Ph, e.Employee_Address, e.Designation, e.Status,
    e.Employee_Status, e.Employee_Mobile, e.CTC, e.Login_Id AS LoginWeb_Id, e.Tree_Id, e.Parent_Id,
    e.Created_By, e.Created_Date, e.Remark, e.Group_Id
  FROM Employee e
  WHERE e.GUID = GUID
    AND (COALESCE(Login_Id, '') = '' OR e.Login_Id = Login_Id)
    AND (COALESCE(Employee_id, 0) = 0 OR e.Employee_Id = Employee_id)
  ORDER BY e.Employee_Name;
END //

-- The employees of the tenant in the columns the Employee class reads, or the one with EmployeeID.
CREATE PROCEDURE SP_Web_Get_Employees(IN EmployeeID INT, IN GUID INT)
BEGIN
  SELECT e.Employee_Id, e.Employee_Name, e.Employee_Ph, e.Employee_Address, e.Designation, e.Status,
    e.Employee_Status, e.Employee_Mobile, e.CTC, e.Login_Id AS LoginWeb_Id, e.Tree_Id, e.Parent_Id,
    e.Created_By, e.Created_Date, e.Remark, e.Group_Id
  FROM Employee e
  WHERE e.GUID = GUID AND (COALESCE(EmployeeID, 0) = 0 OR e.Employee_Id = EmployeeID)
  ORDER BY e.Employee_Name;
END //

-- AddEmployee's procedure: adds an employee and hands its new id back in Emp_id.
CREATE PROCEDURE SP_Employee_Insert(INOUT Emp_id INT, IN EmpNm VARCHAR(100), IN EmpPH VARCHAR(50),
  IN EmpAdd VARCHAR(255), IN Desi VARCHAR(100), IN Employee_Mobile VARCHAR(50), IN CTC DECIMAL(18,2),
  IN LoginWeb_Id VARCHAR(100), IN Parent_Id INT, IN Created_By VARCHAR(100), IN Created_Date DATETIME,
  IN Group_Id INT, IN Tree_Id VARCHAR(100), IN GUID INT)
BEGIN
  CALL SP_WEB_Employee_Insert(0, EmpNm, EmpPH, EmpAdd, Desi, Employee_Mobile, CTC, LoginWeb_Id, Parent_Id, Created_By,
    Created_Date, Group_Id, Tree_Id, COALESCE(GUID, 0));
  SET Emp_id = LAST_INSERT_ID();
END //

-- The records that still use the employee: employees under it, its physical numbers, its
-- enquiries and follow-ups. None means it may be deleted.
CREATE PROCEDURE Sp_Web_EmployeeIsUsed(IN EmployeeId INT, IN GUID INT)
BEGIN
  SELECT 'Employee' AS UsedIn, e.Employee_Id AS Id FROM Employee e WHERE e.Parent_Id = EmployeeId AND e.GUID = GUID
  UNION ALL
  SELECT 'PhysicalNumber', p.PhysicalNumberHeader_Id FROM PhysicalNumberHeader p WHERE p.Employee_Id = EmployeeId AND p.GUID = GUID
  UNION ALL
  SELECT 'Enquiry', q.Enquiry_Id FROM Enquiry q WHERE q.Employee_Id = EmployeeId AND q.GUID = GUID
  UNION ALL
  SELECT 'Followup', f.Followup_Id FROM Followup f WHERE f.Employee_Id = EmployeeId AND f.GUID = GUID;
END //

-- How many other employees under the same parent carry the name (the one at Tree_Id left out).
CREATE PROCEDURE SP_Web_Emp_Count(IN Tree_Id VARCHAR(100), IN Parent_Id INT, IN Employee_Name VARCHAR(100), IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM Employee e
  WHERE e.Employee_Name = Employee_Name AND COALESCE(e.Parent_Id, 0) = COALESCE(Parent_Id, 0)
    AND COALESCE(e.Tree_Id, '') <> COALESCE(Tree_Id, '') AND e.GUID = GUID;
END //

-- ---------------------------------------------------------------- VirtualNumberDL

CREATE PROCEDURE SP_VirtualNumberHeader_InsertUpdate(IN Id INT, IN Virtual_Number VARCHAR(50),
  IN Acquired_Date DATETIME, IN Surrender_Date DATETIME, IN isActive VARCHAR(10), IN SourceID INT, IN GUID INT)
BEGIN
  IF Id = 0 THEN
    INSERT INTO VirtualNumberHeader (Virtual_Number, Acquired_Date, Surrender_Date, isActive, SourceID, GUID)
    VALUES (Virtual_Number, Acquired_Date, Surrender_Date, isActive, SourceID, GUID);
  ELSE
    UPDATE VirtualNumberHeader h SET h.Virtual_Number = Virtual_Number, h.Acquired_Date = Acquired_Date,
      h.Surrender_Date = Surrender_Date, h.isActive = isActive, h.SourceID = SourceID
    WHERE h.VirtualNumberHeader_Id = Id;
  END IF;
END //

CREATE PROCEDURE SP_VirtualNumberDetail_InsertUpdate(IN Id INT, IN Virtual_Number VARCHAR(50),
  IN FromDate DATETIME, IN ToDate DATETIME, IN isTested VARCHAR(10), IN SourceID INT, IN GUID INT)
BEGIN
  IF Id = 0 THEN
    INSERT INTO VirtualNumberDetail (Virtual_Number, FromDate, ToDate, isTested, SourceID, GUID)
    VALUES (Virtual_Number, FromDate, ToDate, isTested, SourceID, GUID);
  ELSE
    UPDATE VirtualNumberDetail d SET d.Virtual_Number = Virtual_Number, d.FromDate = FromDate,
      d.ToDate = ToDate, d.isTested = isTested, d.SourceID = SourceID
    WHERE d.VirtualNumberDetail_Id = Id;
  END IF;
END //

-- A new history row of the number.
CREATE PROCEDURE SP_VirtualNumberDetail_Insert(IN Id INT, IN Virtual_Number VARCHAR(50),
  IN FromDate DATETIME, IN ToDate DATETIME, IN isTested VARCHAR(10), IN SourceID INT, IN GUID INT)
BEGIN
  INSERT INTO VirtualNumberDetail (Virtual_Number, FromDate, ToDate, isTested, SourceID, GUID)
  VALUES (Virtual_Number, FromDate, ToDate, isTested, SourceID, GUID);
END //

CREATE PROCEDURE SP_VirtualNumberDetail_Update(IN Id INT, IN Virtual_Number VARCHAR(50),
  IN FromDate DATETIME, IN ToDate DATETIME, IN isTested VARCHAR(10), IN SourceID INT, IN IsActive INT, IN GUID INT)
BEGIN
  UPDATE VirtualNumberDetail d SET d.Virtual_Number = Virtual_Number, d.FromDate = FromDate,
    d.ToDate = ToDate, d.isTested = isTested, d.SourceID = SourceID, d.IsActive = IsActive
  WHERE d.VirtualNumberDetail_Id = Id;
END //

CREATE PROCEDURE SP_Web_GetVirtualNumberList(IN GUID INT)
BEGIN
  SELECT h.VirtualNumberHeader_Id, h.Virtual_Number, h.Acquired_Date, h.Surrender_Date, h.isActive, h.SourceID
  FROM VirtualNumberHeader h WHERE h.GUID = GUID ORDER BY h.Virtual_Number;
END //

-- The employees of the tenant (VirtualNumberDL.GetEmployeeList, MediaTransactionDL.GetManagerList).
CREATE PROCEDURE SP_Web_GetEmployeeList(IN GUID INT)
BEGIN
  SELECT e.Employee_Id, e.Employee_Name FROM Employee e WHERE e.GUID = GUID ORDER BY e.Employee_Name;
END //

CREATE PROCEDURE SP_Web_GetVirtualNumberDetails(IN Virtual_Number VARCHAR(50), IN GUID INT)
BEGIN
  SELECT d.VirtualNumberDetail_Id, d.Virtual_Number, d.FromDate, d.ToDate, d.isTested, d.SourceID, d.IsActive
  FROM VirtualNumberDetail d WHERE d.Virtual_Number = Virtual_Number AND d.GUID = GUID
  ORDER BY d.FromDate, d.VirtualNumberDetail_Id;
END //

CREATE PROCEDURE SP_PhysicalNumberHeader_InsertUpdate(IN Id INT, IN PhysicalNumber VARCHAR(50),
  IN FromDate DATETIME, IN ToDate DATETIME, IN isActive VARCHAR(10), IN EmpID INT, IN GUID INT)
BEGIN
  IF Id = 0 THEN
    INSERT INTO PhysicalNumberHeader (PhysicalNumber, FromDate, ToDate, isActive, Employee_Id, GUID)
    VALUES (PhysicalNumber, FromDate, ToDate, isActive, EmpID, GUID);
  ELSE
    UPDATE PhysicalNumberHeader h SET h.PhysicalNumber = PhysicalNumber, h.FromDate = FromDate,
      h.ToDate = ToDate, h.isActive = isActive, h.Employee_Id = EmpID
    WHERE h.PhysicalNumberHeader_Id = Id;
  END IF;
END //

CREATE PROCEDURE SP_PhysicalNumberDetails_InsertUpdate(IN Id INT, IN PhysicalNo VARCHAR(50),
  IN FromDate DATETIME, IN ToDate DATETIME, IN VirtualNo VARCHAR(50), IN Status VARCHAR(10), IN GUID INT)
BEGIN
  IF Id = 0 THEN
    INSERT INTO PhysicalNumberDetails (PhysicalNumber, FromDate, ToDate, Virtual_Number, Status, GUID)
    VALUES (PhysicalNo, FromDate, ToDate, VirtualNo, Status, GUID);
  ELSE
    UPDATE PhysicalNumberDetails d SET d.PhysicalNumber = PhysicalNo, d.FromDate = FromDate,
      d.ToDate = ToDate, d.Virtual_Number = VirtualNo, d.Status = Status
    WHERE d.PhysicalNumberDetails_Id = Id;
  END IF;
END //

CREATE PROCEDURE SP_PhysicalNo_Emp_Details_InsertUpdate(IN Id INT, IN PhysicalNo VARCHAR(50),
  IN FromDate DATETIME, IN ToDate DATETIME, IN EmpID INT, IN GUID INT)
BEGIN
  IF Id = 0 THEN
    INSERT INTO PhysicalNo_Emp_Details (PhysicalNumber, FromDate, ToDate, Employee_Id, GUID)
    VALUES (PhysicalNo, FromDate, ToDate, EmpID, GUID);
  ELSE
    UPDATE PhysicalNo_Emp_Details d SET d.PhysicalNumber = PhysicalNo, d.FromDate = FromDate,
      d.ToDate = ToDate, d.Employee_Id = EmpID
    WHERE d.PhysicalNo_Emp_Details_Id = Id;
  END IF;
END //

-- Zero-based page of the physical numbers, then the total count.
CREATE PROCEDURE SP_Web_GetPhysicalNumberList(IN Page INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT Page * PageSize;
  SELECT h.PhysicalNumberHeader_Id, h.PhysicalNumber, h.FromDate, h.ToDate, h.isActive, h.Employee_Id
  FROM PhysicalNumberHeader h WHERE h.GUID = GUID ORDER BY h.PhysicalNumber LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM PhysicalNumberHeader h WHERE h.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_GetPhysicalNumberDetails(IN PhysicalNumber VARCHAR(50), IN GUID INT)
BEGIN
  SELECT d.PhysicalNumberDetails_Id, d.PhysicalNumber, d.FromDate, d.ToDate, d.Virtual_Number, d.Status
  FROM PhysicalNumberDetails d WHERE d.PhysicalNumber = PhysicalNumber AND d.GUID = GUID
  ORDER BY d.FromDate, d.PhysicalNumberDetails_Id;
END //

CREATE PROCEDURE SP_Web_GetPhysicalNumberEmpHistory(IN GUID INT)
BEGIN
  SELECT d.PhysicalNo_Emp_Details_Id, d.PhysicalNumber, d.FromDate, d.ToDate, d.Employee_Id
  FROM PhysicalNo_Emp_Details d WHERE d.GUID = GUID
  ORDER BY d.PhysicalNumber, d.FromDate, d.PhysicalNo_Emp_Details_Id;
END //

DELIMITER ;
