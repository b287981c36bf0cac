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
