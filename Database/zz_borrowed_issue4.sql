-- Tables that issue 4's in-use checks read and other issues own (Enquiry: issue 8; Unit: issue 7;
-- Source, the media transactions: issue 9). Only the columns used here; the owner's table wins
-- after merge.
CREATE TABLE IF NOT EXISTS Enquiry (
  Enquiry_Id INT AUTO_INCREMENT PRIMARY KEY,
  Name VARCHAR(200),
  ActionTaken_Id INT,
  Budget_Id INT,
  CustomerType_Id INT,
  EnquiryType_Id INT,
  Final_Result INT,
  Finance_Id INT,
  FirstQuestion_Id INT,
  Floor_Id INT,
  Nationality_Id INT,
  Occupation_Id INT,
  Preffered_Location INT,
  Preffered_Location2 INT,
  Preffered_Location3 INT,
  Rooms_Id INT,
  SalesPoint_Id INT,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS Unit (
  Unit_Id INT AUTO_INCREMENT PRIMARY KEY,
  Floor_Id INT,
  Rooms_Id INT
);

CREATE TABLE IF NOT EXISTS Source (
  Source_Id INT AUTO_INCREMENT PRIMARY KEY,
  Source VARCHAR(200),
  Publication_Id INT,
  Position_Id INT,
  GUID INT NOT NULL DEFAULT 0
);
