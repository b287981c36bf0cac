-- Tables of issue 8 (Database/enquiries.sql) that the in-use checks of the other masters read; only
-- the columns used. The owner's tables win once its file is in (this file loads last).
CREATE TABLE IF NOT EXISTS Enquiry (
  Enquiry_Id INT AUTO_INCREMENT PRIMARY KEY,
  AreaRequirement_Id INT NOT NULL DEFAULT 0,
  SOFunding_Id INT NOT NULL DEFAULT 0,
  SOEnquiry_Id INT NOT NULL DEFAULT 0,
  Community_Id INT NOT NULL DEFAULT 0,
  ProspectLocation_Id INT NOT NULL DEFAULT 0,
  Parking_Id INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS Followup (
  Followup_Id INT AUTO_INCREMENT PRIMARY KEY,
  EnquiryStage_Id INT NOT NULL DEFAULT 0,
  ProspectGrade_Id INT NOT NULL DEFAULT 0,
  FollowupMode_Id INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL DEFAULT 0
);

DELIMITER //

-- The cities of the tenant (MasterotherinfoDL.GetAllCity). Also called by FinanceDL and
-- MediaTransactionDL; its home is city.sql (issue 4), so it is made here only when missing.
CREATE PROCEDURE IF NOT EXISTS SP_Web_GetCity(IN GUID INT)
BEGIN
  SELECT c.City_Id, c.City FROM City c WHERE c.GUID = GUID ORDER BY c.City;
END //

DELIMITER ;
