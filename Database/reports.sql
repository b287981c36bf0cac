-- Reports (ReportsDL, ReportDL) and the marketing dashboard (DashboardDL): the report lists, the
-- tables the report screens prepare, and the procedures that read the other areas' data.

-- Report groups of a module, one set per tab (OrganizationById 1 region, 2 area, 3 location).
CREATE TABLE ReportGroup (
  Group_Id INT AUTO_INCREMENT PRIMARY KEY,
  Group_Name VARCHAR(100) NOT NULL,
  Module_Id INT NOT NULL,
  OrganizationById VARCHAR(10) NOT NULL
);

-- The reports of a group.
CREATE TABLE Report_Master (
  Report_Master_Id INT AUTO_INCREMENT PRIMARY KEY,
  Report_Name VARCHAR(100) NOT NULL,
  Report_File VARCHAR(200) NULL,
  Group_Id INT NOT NULL
);

-- The advertisements of a project in a date range, prepared per computer and user.
CREATE TABLE MediaScheduleTemp (
  CompName VARCHAR(100) NOT NULL,
  UserName VARCHAR(100) NOT NULL,
  Project_Id INT NOT NULL,
  Source_Id INT NOT NULL,
  Source VARCHAR(200) NULL,
  Date DATETIME NULL,
  Day VARCHAR(20) NULL,
  Publication VARCHAR(100) NULL,
  Page_No VARCHAR(20) NULL,
  Colour VARCHAR(50) NULL,
  ExpectedCost DECIMAL(18,2) NULL
);

-- The follow-ups of a date range, prepared per computer and user.
CREATE TABLE FollowupTemp (
  CompName VARCHAR(100) NOT NULL,
  UserName VARCHAR(100) NOT NULL,
  GUID INT NOT NULL DEFAULT 0,
  Followup_Id INT NOT NULL,
  Enquiry_Id INT NOT NULL,
  EnquiryName VARCHAR(200) NULL,
  FollowUp_Date DATETIME NULL,
  Next_FollowUp DATETIME NULL,
  Remark1 VARCHAR(1000) NULL,
  Employee_Id INT NULL,
  Employee_Name VARCHAR(200) NULL,
  ProspectGrade_Id INT NULL,
  CustomerGrade VARCHAR(200) NULL,
  FollowupMode_Id INT NULL,
  FollowupMode VARCHAR(200) NULL
);

DELIMITER //

CREATE PROCEDURE SP_Web_Report_Master_Get(IN Group_Id INT)
BEGIN
  SELECT r.Report_Master_Id, r.Report_Name, r.Report_File, r.Group_Id
  FROM Report_Master r WHERE r.Group_Id = Group_Id ORDER BY r.Report_Name;
END //

CREATE PROCEDURE SP_Web_ReportGroup_Get(IN Module_Id INT, IN OrganizationById VARCHAR(10))
BEGIN
  SELECT g.Group_Id, g.Group_Name, g.Module_Id, g.OrganizationById
  FROM ReportGroup g
  WHERE g.Module_Id = Module_Id AND g.OrganizationById = OrganizationById
  ORDER BY g.Group_Name;
END //

-- Replaces this computer's and user's rows with the project's advertisements of the date range.
CREATE PROCEDURE SP_Web_PrepareDataForMediaSchedule(IN FromDate DATETIME, IN ToDate DATETIME, IN Project_Id INT,
  IN CompName VARCHAR(100), IN UserName VARCHAR(100))
BEGIN
  DELETE FROM MediaScheduleTemp WHERE MediaScheduleTemp.CompName = CompName AND MediaScheduleTemp.UserName = UserName;
  INSERT INTO MediaScheduleTemp (CompName, UserName, Project_Id, Source_Id, Source, Date, Day, Publication, Page_No, Colour, ExpectedCost)
  SELECT CompName, UserName, sp.Project_Id, s.Source_Id, s.Source, s.Date, s.Day, p.Publication, s.Page_No, s.Colour, s.ExpectedCost
  FROM Source s
  JOIN SourceProject sp ON sp.Source_Id = s.Source_Id
  LEFT JOIN Publication p ON p.Publication_Id = s.Publication_Id
  WHERE sp.Project_Id = Project_Id AND DATE(s.Date) BETWEEN DATE(FromDate) AND DATE(ToDate);
END //

-- Grades and their descriptions, for the note of the call-centre performance report.
CREATE PROCEDURE SP_Web_GetProspectGradeAndDescription(IN GUID INT)
BEGIN
  SELECT g.CustomerGrade, IFNULL(g.GradeDesc, '') AS GradeDesc FROM ProspectGrade g WHERE g.GUID = GUID ORDER BY g.CustomerGrade;
END //

-- Replaces this computer's and user's rows with the tenant's follow-ups of the date range.
CREATE PROCEDURE SP_Web_FillFollowupTemp(IN UserName VARCHAR(100), IN CompName VARCHAR(100), IN FromDate DATETIME,
  IN ToDate DATETIME, IN GUID INT)
BEGIN
  DELETE FROM FollowupTemp WHERE FollowupTemp.CompName = CompName AND FollowupTemp.UserName = UserName;
  INSERT INTO FollowupTemp (CompName, UserName, GUID, Followup_Id, Enquiry_Id, EnquiryName, FollowUp_Date, Next_FollowUp, Remark1,
    Employee_Id, Employee_Name, ProspectGrade_Id, CustomerGrade, FollowupMode_Id, FollowupMode)
  SELECT CompName, UserName, e.GUID, f.Followup_Id, f.Enquiry_Id, e.Name, f.FollowUp_Date, f.Next_FollowUp, f.Remark1,
    f.Employee_Id, emp.Employee_Name, f.ProspectGrade_Id, g.CustomerGrade, f.FollowupMode_Id, m.FollowupMode
  FROM Followup f
  JOIN Enquiry e ON e.Enquiry_Id = f.Enquiry_Id
  LEFT JOIN Employee emp ON emp.Employee_Id = f.Employee_Id
  LEFT JOIN ProspectGrade g ON g.ProspectGrade_Id = f.ProspectGrade_Id
  LEFT JOIN FollowupMode m ON m.FollowupMode_Id = f.FollowupMode_Id
  WHERE e.GUID = GUID AND DATE(f.FollowUp_Date) BETWEEN DATE(FromDate) AND DATE(ToDate);
END //

-- The lists the report screens filter on: projects, publications, employees, sources of enquiry.
CREATE PROCEDURE SP_Web_GetReportsFilterData(IN GUID INT)
BEGIN
  SELECT p.Project_Id, p.Project FROM Project p WHERE p.GUID = GUID ORDER BY p.Project;
  SELECT p.Publication_Id, p.Publication FROM Publication p ORDER BY p.Publication;
  SELECT e.Employee_Id, e.Employee_Name FROM Employee e WHERE e.GUID = GUID ORDER BY e.Employee_Name;
  SELECT s.SOEnquiry_Id, s.SourceEnquiry FROM EnquirySource s WHERE s.GUID = GUID ORDER BY s.SourceEnquiry;
END //

CREATE PROCEDURE SP_Web_GetBuildingsForProject(IN ProjNo INT, IN GUID INT)
BEGIN
  SELECT b.Building_Id, b.Building FROM Building b
  JOIN Project p ON p.Project_Id = b.Project_Id
  WHERE b.Project_Id = ProjNo AND p.GUID = GUID ORDER BY b.Building;
END //

-- Alert reports: ReportType 1 pages the DND numbers, 2 the e-mail unsubscribers; an empty or
-- NULL DNDNumber/EmailId lists all, otherwise those containing it. Then the total count. The two
-- lists carry no tenant (AlertDL records them without one), so GUID is taken but not used.
CREATE PROCEDURE SP_Web_GetReportList(IN ReportType INT, IN DNDNumber VARCHAR(50), IN EmailId VARCHAR(200),
  IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  IF ReportType = 1 THEN
    SELECT d.DND_Id, d.Name, d.DND_MobileNo, d.Remark FROM DNDPhoneNumbers d
    WHERE (IFNULL(DNDNumber, '') = '' OR d.DND_MobileNo LIKE CONCAT('%', DNDNumber, '%'))
    ORDER BY d.DND_MobileNo LIMIT skipped, PageSize;
    SELECT COUNT(*) AS RecordCount FROM DNDPhoneNumbers d
    WHERE (IFNULL(DNDNumber, '') = '' OR d.DND_MobileNo LIKE CONCAT('%', DNDNumber, '%'));
  ELSE
    SELECT u.Unsubscriber_Id, u.UnsubscriberName, u.EmailID, u.Remark FROM EmailUnsubscriber u
    WHERE (IFNULL(EmailId, '') = '' OR u.EmailID LIKE CONCAT('%', EmailId, '%'))
    ORDER BY u.EmailID LIMIT skipped, PageSize;
    SELECT COUNT(*) AS RecordCount FROM EmailUnsubscriber u
    WHERE (IFNULL(EmailId, '') = '' OR u.EmailID LIKE CONCAT('%', EmailId, '%'));
  END IF;
END //

-- Marketing summary of a date range (whole days): the enquiries per source of enquiry, then per
-- advertisement with enquiries or bills in the range its enquiries and its billed amount.
CREATE PROCEDURE SP_MarketingSummary(IN From_Date DATETIME, IN To_Date DATETIME, IN GUID INT)
BEGIN
  SELECT s.SourceEnquiry, COUNT(e.Enquiry_Id) AS Enquiries
  FROM EnquirySource s
  JOIN Enquiry e ON e.SOEnquiry_Id = s.SOEnquiry_Id AND e.GUID = GUID
    AND DATE(e.EDate) BETWEEN DATE(From_Date) AND DATE(To_Date)
  WHERE s.GUID = GUID
  GROUP BY s.SOEnquiry_Id, s.SourceEnquiry ORDER BY s.SourceEnquiry;
  SELECT a.Source,
    (SELECT COUNT(*) FROM Enquiry e WHERE e.Information_Source = a.Source_Id AND e.GUID = GUID
       AND DATE(e.EDate) BETWEEN DATE(From_Date) AND DATE(To_Date)) AS Enquiries,
    (SELECT IFNULL(SUM(b.Net_Amount), 0) FROM SourceBill b WHERE b.Source_Id = a.Source_Id
       AND DATE(b.Bill_Date) BETWEEN DATE(From_Date) AND DATE(To_Date)) AS Amount
  FROM Source a WHERE a.GUID = GUID
  HAVING Enquiries > 0 OR Amount > 0 ORDER BY a.Source;
END //

DELIMITER ;
