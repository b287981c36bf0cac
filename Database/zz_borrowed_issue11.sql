-- Tables of other issues that the alert procedures read (issue 11). Only the columns used here;
-- the owner's own table (loaded earlier) wins when it exists.
CREATE TABLE IF NOT EXISTS Project (
  Projno INT AUTO_INCREMENT PRIMARY KEY,
  Projnm VARCHAR(200) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS Event (
  Event_Id INT AUTO_INCREMENT PRIMARY KEY,
  Event VARCHAR(200),
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS Broker (
  Broker_Id INT AUTO_INCREMENT PRIMARY KEY,
  Broker_Name VARCHAR(200) NOT NULL,
  Ph VARCHAR(50),
  Email VARCHAR(200),
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS EnquirySource (
  SOEnquiry_Id INT AUTO_INCREMENT PRIMARY KEY,
  SourceEnquiry VARCHAR(200) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS Employee (
  Employee_Id INT AUTO_INCREMENT PRIMARY KEY,
  Employee_Name VARCHAR(200) NOT NULL,
  Employee_Mobile VARCHAR(50),
  LoginWeb_Id VARCHAR(100),
  GUID INT NOT NULL DEFAULT 0
);
