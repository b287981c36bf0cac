-- Tables of other areas that the reports read, with only the columns they use. Each owner's own
-- file creates the full table first; these come last and then do nothing.

-- issue 5 (othermasters.sql)
CREATE TABLE IF NOT EXISTS ProspectGrade (
  ProspectGrade_Id INT AUTO_INCREMENT PRIMARY KEY,
  CustomerGrade VARCHAR(200) NOT NULL,
  GradeDesc VARCHAR(500) NULL,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS FollowupMode (
  FollowupMode_Id INT AUTO_INCREMENT PRIMARY KEY,
  FollowupMode VARCHAR(100) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS EnquirySource (
  SOEnquiry_Id INT AUTO_INCREMENT PRIMARY KEY,
  SourceEnquiry VARCHAR(200) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

-- issue 4 (masters.sql)
CREATE TABLE IF NOT EXISTS Publication (
  Publication_Id INT AUTO_INCREMENT PRIMARY KEY,
  Publication VARCHAR(100) NOT NULL
);

-- issue 6 (users.sql)
CREATE TABLE IF NOT EXISTS Employee (
  Employee_Id INT AUTO_INCREMENT PRIMARY KEY,
  Employee_Name VARCHAR(100) NOT NULL,
  Created_Date DATETIME NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

-- issue 7 (projects.sql)
CREATE TABLE IF NOT EXISTS Project (
  Project_Id INT AUTO_INCREMENT PRIMARY KEY,
  Project VARCHAR(100) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS Building (
  Building_Id INT AUTO_INCREMENT PRIMARY KEY,
  Building VARCHAR(100) NOT NULL,
  Project_Id INT NOT NULL
);

-- issue 8 (enquiries.sql)
CREATE TABLE IF NOT EXISTS Enquiry (
  Enquiry_Id INT AUTO_INCREMENT PRIMARY KEY,
  Name VARCHAR(200) NOT NULL,
  EDate DATETIME NULL,
  Information_Source INT NOT NULL DEFAULT 0,
  SOEnquiry_Id INT NOT NULL DEFAULT 0,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS Followup (
  Followup_Id INT AUTO_INCREMENT PRIMARY KEY,
  Enquiry_Id INT NOT NULL,
  FollowUp_Date DATETIME NULL,
  Next_FollowUp DATETIME NULL,
  Remark1 VARCHAR(1000) NULL,
  Employee_Id INT NOT NULL DEFAULT 0,
  ProspectGrade_Id INT NOT NULL DEFAULT 0,
  FollowupMode_Id INT NOT NULL DEFAULT 0
);

-- issue 9 (media.sql): advertisements (media transactions), their projects, their bills
CREATE TABLE IF NOT EXISTS Source (
  Source_Id INT AUTO_INCREMENT PRIMARY KEY,
  Source VARCHAR(200) NOT NULL,
  Date DATETIME NULL,
  Day VARCHAR(20) NULL,
  Publication_Id INT NULL,
  Page_No VARCHAR(20) NULL,
  Colour VARCHAR(20) NULL,
  ExpectedCost DECIMAL(18,2) NULL,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS SourceProject (
  Source_Id INT NOT NULL,
  Project_Id INT NOT NULL
);

CREATE TABLE IF NOT EXISTS SourceBill (
  Bill_Id INT AUTO_INCREMENT PRIMARY KEY,
  Source_Id INT NOT NULL,
  Bill_Date DATETIME NULL,
  Net_Amount DECIMAL(18,2) NULL
);

-- issue 11 (alerts.sql): the DND numbers and e-mail unsubscribers AlertDL records
CREATE TABLE IF NOT EXISTS DNDPhoneNumbers (
  DND_Id INT AUTO_INCREMENT PRIMARY KEY,
  Name VARCHAR(200) NULL,
  DND_MobileNo VARCHAR(50) NULL,
  Remark VARCHAR(500) NULL
);

CREATE TABLE IF NOT EXISTS EmailUnsubscriber (
  Unsubscriber_Id INT AUTO_INCREMENT PRIMARY KEY,
  UnsubscriberName VARCHAR(200) NULL,
  EmailID VARCHAR(200) NULL,
  Remark VARCHAR(500) NULL
);
