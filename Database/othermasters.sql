-- The other masters (MasterotherinfoDL, EnquirySourceDL, EnquiryStageDL, SourceofEnquiryDL).
-- Sp_Master_InsertUpdate, Sp_Master_Delete and SP_Web_Master_Show pick the master by tag, numbered
-- in the order MasterotherinfoDL lists the types:
--   1 Area_Requirement  2 Funding_Source  3 Enquiry_Source  4 Enquiry_Stage  5 Community
--   6 Parking_Type      7 Prospect_Location  8 Prospect_Grade  9 Parking  10 Followup_Mode
-- Desc1 is the name, Desc2 the remark (the grade's description for prospect grades); Id2 is the
-- parking type of a parking, City_ID the city of a prospect location.
CREATE TABLE AreaRequirement (
  AreaRequirement_Id INT AUTO_INCREMENT PRIMARY KEY,
  Area_Requirement VARCHAR(200) NOT NULL,
  Remark VARCHAR(500),
  Created_By VARCHAR(100),
  Created_Date DATETIME,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE Funding (
  SOFunding_Id INT AUTO_INCREMENT PRIMARY KEY,
  SourceFunding VARCHAR(200) NOT NULL,
  Remark VARCHAR(500),
  Created_By VARCHAR(100),
  Created_Date DATETIME,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE EnquirySource (
  SOEnquiry_Id INT AUTO_INCREMENT PRIMARY KEY,
  SourceEnquiry VARCHAR(200) NOT NULL,
  Remark VARCHAR(500),
  Created_By VARCHAR(100),
  Created_Date DATETIME,
  Status INT NOT NULL DEFAULT 1,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE EnquiryStage (
  EnquiryStage_Id INT AUTO_INCREMENT PRIMARY KEY,
  EnquiryStage VARCHAR(200) NOT NULL,
  Remark VARCHAR(500),
  Created_By VARCHAR(100),
  Created_Date DATETIME,
  Status INT NOT NULL DEFAULT 1,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE Community (
  Community_Id INT AUTO_INCREMENT PRIMARY KEY,
  Community VARCHAR(200) NOT NULL,
  Remark VARCHAR(500),
  Created_By VARCHAR(100),
  Created_Date DATETIME,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE ParkingType (
  ParkingType_Id INT AUTO_INCREMENT PRIMARY KEY,
  Description VARCHAR(200) NOT NULL,
  Remark VARCHAR(500),
  Created_By VARCHAR(100),
  Created_Date DATETIME,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE ProspectLocation (
  ProspectLocation_Id INT AUTO_INCREMENT PRIMARY KEY,
  Prospect_Location VARCHAR(200) NOT NULL,
  City_Id INT NOT NULL DEFAULT 0,
  Remark VARCHAR(500),
  Created_By VARCHAR(100),
  Created_Date DATETIME,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE ProspectGrade (
  ProspectGrade_Id INT AUTO_INCREMENT PRIMARY KEY,
  CustomerGrade VARCHAR(200) NOT NULL,
  GradeDesc VARCHAR(500),
  Created_By VARCHAR(100),
  Created_Date DATETIME,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE Parking (
  Parking_Id INT AUTO_INCREMENT PRIMARY KEY,
  Parking VARCHAR(200) NOT NULL,
  ParkingType_Id INT NOT NULL DEFAULT 0,
  Remark VARCHAR(500),
  Created_By VARCHAR(100),
  Created_Date DATETIME,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE FollowupMode (
  FollowupMode_Id INT AUTO_INCREMENT PRIMARY KEY,
  FollowupMode VARCHAR(200) NOT NULL,
  Remark VARCHAR(500),
  Created_By VARCHAR(100),
  Created_Date DATETIME,
  GUID INT NOT NULL DEFAULT 0
);

DELIMITER //

-- Adds the record when Id1 is 0, else renames it, in the master that tag picks.
CREATE PROCEDURE Sp_Master_InsertUpdate(IN Id1 INT, IN Id2 INT, IN Desc1 VARCHAR(200), IN Desc2 VARCHAR(500),
  IN Desc3 VARCHAR(500), IN Desc4 VARCHAR(500), IN Desc5 VARCHAR(500), IN Desc6 VARCHAR(500),
  IN Created_By VARCHAR(100), IN Created_Date DATETIME, IN tag INT, IN City_ID INT, IN GUID INT)
BEGIN
  IF tag = 1 THEN
    IF Id1 = 0 THEN
      INSERT INTO AreaRequirement (Area_Requirement, Remark, Created_By, Created_Date, GUID) VALUES (Desc1, Desc2, Created_By, Created_Date, GUID);
    ELSE
      UPDATE AreaRequirement t SET t.Area_Requirement = Desc1, t.Remark = Desc2 WHERE t.AreaRequirement_Id = Id1;
    END IF;
  ELSEIF tag = 2 THEN
    IF Id1 = 0 THEN
      INSERT INTO Funding (SourceFunding, Remark, Created_By, Created_Date, GUID) VALUES (Desc1, Desc2, Created_By, Created_Date, GUID);
    ELSE
      UPDATE Funding t SET t.SourceFunding = Desc1, t.Remark = Desc2 WHERE t.SOFunding_Id = Id1;
    END IF;
  ELSEIF tag = 3 THEN
    IF Id1 = 0 THEN
      INSERT INTO EnquirySource (SourceEnquiry, Remark, Created_By, Created_Date, GUID) VALUES (Desc1, Desc2, Created_By, Created_Date, GUID);
    ELSE
      UPDATE EnquirySource t SET t.SourceEnquiry = Desc1, t.Remark = Desc2 WHERE t.SOEnquiry_Id = Id1;
    END IF;
  ELSEIF tag = 4 THEN
    IF Id1 = 0 THEN
      INSERT INTO EnquiryStage (EnquiryStage, Remark, Created_By, Created_Date, GUID) VALUES (Desc1, Desc2, Created_By, Created_Date, GUID);
    ELSE
      UPDATE EnquiryStage t SET t.EnquiryStage = Desc1, t.Remark = Desc2 WHERE t.EnquiryStage_Id = Id1;
    END IF;
  ELSEIF tag = 5 THEN
    IF Id1 = 0 THEN
      INSERT INTO Community (Community, Remark, Created_By, Created_Date, GUID) VALUES (Desc1, Desc2, Created_By, Created_Date, GUID);
    ELSE
      UPDATE Community t SET t.Community = Desc1, t.Remark = Desc2 WHERE t.Community_Id = Id1;
    END IF;
  ELSEIF tag = 6 THEN
    IF Id1 = 0 THEN
      INSERT INTO ParkingType (Description, Remark, Created_By, Created_Date, GUID) VALUES (Desc1, Desc2, Created_By, Created_Date, GUID);
    ELSE
      UPDATE ParkingType t SET t.Description = Desc1, t.Remark = Desc2 WHERE t.ParkingType_Id = Id1;
    END IF;
  ELSEIF tag = 7 THEN
    IF Id1 = 0 THEN
      INSERT INTO ProspectLocation (Prospect_Location, City_Id, Remark, Created_By, Created_Date, GUID) VALUES (Desc1, City_ID, Desc2, Created_By, Created_Date, GUID);
    ELSE
      UPDATE ProspectLocation t SET t.Prospect_Location = Desc1, t.City_Id = City_ID, t.Remark = Desc2 WHERE t.ProspectLocation_Id = Id1;
    END IF;
  ELSEIF tag = 8 THEN
    IF Id1 = 0 THEN
      INSERT INTO ProspectGrade (CustomerGrade, GradeDesc, Created_By, Created_Date, GUID) VALUES (Desc1, Desc2, Created_By, Created_Date, GUID);
    ELSE
      UPDATE ProspectGrade t SET t.CustomerGrade = Desc1, t.GradeDesc = Desc2 WHERE t.ProspectGrade_Id = Id1;
    END IF;
  ELSEIF tag = 9 THEN
    IF Id1 = 0 THEN
      INSERT INTO Parking (Parking, ParkingType_Id, Remark, Created_By, Created_Date, GUID) VALUES (Desc1, Id2, Desc2, Created_By, Created_Date, GUID);
    ELSE
      UPDATE Parking t SET t.Parking = Desc1, t.ParkingType_Id = Id2, t.Remark = Desc2 WHERE t.Parking_Id = Id1;
    END IF;
  ELSEIF tag = 10 THEN
    IF Id1 = 0 THEN
      INSERT INTO FollowupMode (FollowupMode, Remark, Created_By, Created_Date, GUID) VALUES (Desc1, Desc2, Created_By, Created_Date, GUID);
    ELSE
      UPDATE FollowupMode t SET t.FollowupMode = Desc1, t.Remark = Desc2 WHERE t.FollowupMode_Id = Id1;
    END IF;
  END IF;
END //

CREATE PROCEDURE Sp_Master_Delete(IN Id1 INT, IN tag INT)
BEGIN
  CASE tag
    WHEN 1 THEN DELETE FROM AreaRequirement WHERE AreaRequirement_Id = Id1;
    WHEN 2 THEN DELETE FROM Funding WHERE SOFunding_Id = Id1;
    WHEN 3 THEN DELETE FROM EnquirySource WHERE SOEnquiry_Id = Id1;
    WHEN 4 THEN DELETE FROM EnquiryStage WHERE EnquiryStage_Id = Id1;
    WHEN 5 THEN DELETE FROM Community WHERE Community_Id = Id1;
    WHEN 6 THEN DELETE FROM ParkingType WHERE ParkingType_Id = Id1;
    WHEN 7 THEN DELETE FROM ProspectLocation WHERE ProspectLocation_Id = Id1;
    WHEN 8 THEN DELETE FROM ProspectGrade WHERE ProspectGrade_Id = Id1;
    WHEN 9 THEN DELETE FROM Parking WHERE Parking_Id = Id1;
    WHEN 10 THEN DELETE FROM FollowupMode WHERE FollowupMode_Id = Id1;
    ELSE BEGIN END;
  END CASE;
END //

-- Every master of the tenant, one result set each, in tag order.
CREATE PROCEDURE SP_Web_Master_Show(IN GUID INT)
BEGIN
  SELECT t.AreaRequirement_Id, t.Area_Requirement, t.Remark FROM AreaRequirement t WHERE t.GUID = GUID ORDER BY t.Area_Requirement;
  SELECT t.SOFunding_Id, t.SourceFunding, t.Remark FROM Funding t WHERE t.GUID = GUID ORDER BY t.SourceFunding;
  SELECT t.SOEnquiry_Id, t.SourceEnquiry, t.Remark FROM EnquirySource t WHERE t.GUID = GUID ORDER BY t.SourceEnquiry;
  SELECT t.EnquiryStage_Id, t.EnquiryStage, t.Remark FROM EnquiryStage t WHERE t.GUID = GUID ORDER BY t.EnquiryStage;
  SELECT t.Community_Id, t.Community, t.Remark FROM Community t WHERE t.GUID = GUID ORDER BY t.Community;
  SELECT t.ParkingType_Id, t.Description, t.Remark FROM ParkingType t WHERE t.GUID = GUID ORDER BY t.Description;
  SELECT t.ProspectLocation_Id, t.Prospect_Location, t.City_Id, t.Remark FROM ProspectLocation t WHERE t.GUID = GUID ORDER BY t.Prospect_Location;
  SELECT t.ProspectGrade_Id, t.CustomerGrade, t.GradeDesc FROM ProspectGrade t WHERE t.GUID = GUID ORDER BY t.CustomerGrade;
  SELECT t.Parking_Id, t.Parking, t.ParkingType_Id, t.Remark FROM Parking t WHERE t.GUID = GUID ORDER BY t.Parking;
  SELECT t.FollowupMode_Id, t.FollowupMode, t.Remark FROM FollowupMode t WHERE t.GUID = GUID ORDER BY t.FollowupMode;
END //

-- Zero-based pages of each master, then the total count (GetAllMaster).
CREATE PROCEDURE SP_Web_GetAreaRequirement(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT t.AreaRequirement_Id, t.Area_Requirement, t.Remark FROM AreaRequirement t WHERE t.GUID = GUID ORDER BY t.Area_Requirement LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM AreaRequirement t WHERE t.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_GetSOFunding(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT t.SOFunding_Id, t.SourceFunding, t.Remark FROM Funding t WHERE t.GUID = GUID ORDER BY t.SourceFunding LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM Funding t WHERE t.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_GetSOEnquiry(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT t.SOEnquiry_Id, t.SourceEnquiry, t.Remark FROM EnquirySource t WHERE t.GUID = GUID ORDER BY t.SourceEnquiry LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM EnquirySource t WHERE t.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_GetEnquiryStage(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT t.EnquiryStage_Id, t.EnquiryStage, t.Remark FROM EnquiryStage t WHERE t.GUID = GUID ORDER BY t.EnquiryStage LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM EnquiryStage t WHERE t.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_GetCommunity(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT t.Community_Id, t.Community, t.Remark FROM Community t WHERE t.GUID = GUID ORDER BY t.Community LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM Community t WHERE t.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_GetParkingTypeData(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT t.ParkingType_Id, t.Description, t.Remark FROM ParkingType t WHERE t.GUID = GUID ORDER BY t.Description LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM ParkingType t WHERE t.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_GetProspectLocation(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT t.ProspectLocation_Id, t.Prospect_Location, t.City_Id, t.Remark FROM ProspectLocation t WHERE t.GUID = GUID ORDER BY t.Prospect_Location LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM ProspectLocation t WHERE t.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_GetProspectGrade(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT t.ProspectGrade_Id, t.CustomerGrade, t.GradeDesc FROM ProspectGrade t WHERE t.GUID = GUID ORDER BY t.CustomerGrade LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM ProspectGrade t WHERE t.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_GetParking(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT t.Parking_Id, t.Parking, t.ParkingType_Id, t.Remark FROM Parking t WHERE t.GUID = GUID ORDER BY t.Parking LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM Parking t WHERE t.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_GetFollowupMode(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT t.FollowupMode_Id, t.FollowupMode, t.Remark FROM FollowupMode t WHERE t.GUID = GUID ORDER BY t.FollowupMode LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM FollowupMode t WHERE t.GUID = GUID;
END //

-- The records that still use a master record (CheckDelete): none means it may be deleted.
CREATE PROCEDURE SP_Web_AreaRequirementIsUsed(IN AreaRequirement_Id INT, IN GUID INT)
BEGIN
  SELECT e.Enquiry_Id FROM Enquiry e WHERE e.AreaRequirement_Id = AreaRequirement_Id AND e.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_SOFundingIsUsed(IN SOFunding_Id INT, IN GUID INT)
BEGIN
  SELECT e.Enquiry_Id FROM Enquiry e WHERE e.SOFunding_Id = SOFunding_Id AND e.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_SOEnquiryIsUsed(IN SOEnquiry_Id INT, IN GUID INT)
BEGIN
  SELECT e.Enquiry_Id FROM Enquiry e WHERE e.SOEnquiry_Id = SOEnquiry_Id AND e.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_EnquiryStageIsUsed(IN EnquiryStage_Id INT)
BEGIN
  SELECT f.Followup_Id FROM Followup f WHERE f.EnquiryStage_Id = EnquiryStage_Id;
END //

CREATE PROCEDURE SP_Web_CommunityIsUsed(IN Community_Id INT, IN GUID INT)
BEGIN
  SELECT e.Enquiry_Id FROM Enquiry e WHERE e.Community_Id = Community_Id AND e.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_ParkingTypeIsUsed(IN Parking_Type INT, IN GUID INT)
BEGIN
  SELECT p.Parking_Id, p.Parking FROM Parking p WHERE p.ParkingType_Id = Parking_Type AND p.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_ProspectLocationIsUsed(IN ProspectLocation_Id INT, IN GUID INT)
BEGIN
  SELECT e.Enquiry_Id FROM Enquiry e WHERE e.ProspectLocation_Id = ProspectLocation_Id AND e.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_ProspectGradeIsUsed(IN ProspectGrade_Id INT)
BEGIN
  SELECT f.Followup_Id FROM Followup f WHERE f.ProspectGrade_Id = ProspectGrade_Id;
END //

CREATE PROCEDURE SP_Web_ParkingIsUsed(IN Parking_Id INT, IN GUID INT)
BEGIN
  SELECT e.Enquiry_Id FROM Enquiry e WHERE e.Parking_Id = Parking_Id AND e.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_FollowupModeIsUsed(IN FollowupMode_Id INT)
BEGIN
  SELECT f.Followup_Id FROM Followup f WHERE f.FollowupMode_Id = FollowupMode_Id;
END //

-- How many other records of the master already carry the name (the Get_..._Count checks).
CREATE PROCEDURE SP_Web_Area_Requirement_Count(IN Area_Requirement VARCHAR(200), IN AreaRequirement_Id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM AreaRequirement t WHERE t.Area_Requirement = Area_Requirement AND t.AreaRequirement_Id <> AreaRequirement_Id AND t.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_Community_Count(IN Community VARCHAR(200), IN Community_Id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM Community t WHERE t.Community = Community AND t.Community_Id <> Community_Id AND t.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_Enquiry_Source_Count(IN SourceEnquiry VARCHAR(200), IN SOEnquiry_Id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM EnquirySource t WHERE t.SourceEnquiry = SourceEnquiry AND t.SOEnquiry_Id <> SOEnquiry_Id AND t.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_Enquiry_Stage_Count(IN EnquiryStage VARCHAR(200), IN EnquiryStage_Id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM EnquiryStage t WHERE t.EnquiryStage = EnquiryStage AND t.EnquiryStage_Id <> EnquiryStage_Id AND t.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_Funding_Count(IN SourceFunding VARCHAR(200), IN SOFunding_Id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM Funding t WHERE t.SourceFunding = SourceFunding AND t.SOFunding_Id <> SOFunding_Id AND t.GUID = GUID;
END //

-- A parking name is counted within its parking type.
CREATE PROCEDURE SP_Web_Parking_Count(IN Parking VARCHAR(200), IN Parking_Id INT, IN Parking_Type INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM Parking t WHERE t.Parking = Parking AND t.Parking_Id <> Parking_Id AND t.ParkingType_Id = Parking_Type AND t.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_ParkingType_Count(IN Description VARCHAR(200), IN Parking_Type INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM ParkingType t WHERE t.Description = Description AND t.ParkingType_Id <> Parking_Type AND t.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_ProspectGrade_Count(IN CustomerGrade VARCHAR(200), IN CustomerGrade_Id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM ProspectGrade t WHERE t.CustomerGrade = CustomerGrade AND t.ProspectGrade_Id <> CustomerGrade_Id AND t.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_ProspectLocation_Count(IN Prospect_Location VARCHAR(200), IN ProspectLocation_Id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM ProspectLocation t WHERE t.Prospect_Location = Prospect_Location AND t.ProspectLocation_Id <> ProspectLocation_Id AND t.GUID = GUID;
END //

CREATE PROCEDURE SP_Web_FollowupMode_Count(IN FollowupMode VARCHAR(200), IN FollowupModeId INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM FollowupMode t WHERE t.FollowupMode = FollowupMode AND t.FollowupMode_Id <> FollowupModeId AND t.GUID = GUID;
END //

-- The enquiry sources of the tenant (EnquirySourceDL); EnquirySourceID, when given, picks one.
-- EnquirySourceBL reads Remark without a DBNull check, so an empty remark comes back as ''.
CREATE PROCEDURE SP_Web_Get_EnquirySources(IN GUID INT, IN EnquirySourceID INT)
BEGIN
  SELECT s.SOEnquiry_Id, s.SourceEnquiry, IFNULL(s.Remark, '') AS Remark, s.Created_By, s.Created_Date, s.Status
  FROM EnquirySource s
  WHERE s.GUID = GUID AND (EnquirySourceID IS NULL OR s.SOEnquiry_Id = EnquirySourceID)
  ORDER BY s.SourceEnquiry;
END //

-- The enquiry stages (EnquiryStageDL): of the tenant when GUID is given, one stage when
-- EnquiryStageID is given (GetEnquiryStage sends no GUID).
CREATE PROCEDURE SP_Web_Get_EnquiryStages(IN GUID INT, IN EnquiryStageID INT)
BEGIN
  SELECT s.EnquiryStage_Id, s.EnquiryStage, s.Remark, s.Created_By, s.Created_Date, s.Status
  FROM EnquiryStage s
  WHERE (GUID IS NULL OR s.GUID = GUID) AND (EnquiryStageID IS NULL OR s.EnquiryStage_Id = EnquiryStageID)
  ORDER BY s.EnquiryStage;
END //

-- The name SourceofEnquiryDL carries for its list of enquiry sources.
CREATE PROCEDURE SP_Web_GetSourceofEnquiryList()
BEGIN
  SELECT s.SOEnquiry_Id, s.SourceEnquiry FROM EnquirySource s ORDER BY s.SourceEnquiry;
END //

DELIMITER ;
