-- Tables and procedures of other areas that issue 9's procedures read, with only the columns used.
-- Each owner's own file comes first and wins; these come last and then do nothing.

-- issue 8 (enquiries.sql): the enquiries that name a broker or came from a source
CREATE TABLE IF NOT EXISTS Enquiry (
  Enquiry_Id INT AUTO_INCREMENT PRIMARY KEY,
  Broker_Id INT NULL,
  Information_Source INT NULL,
  GUID INT NOT NULL DEFAULT 0
);

-- issue 7 (projects.sql)
CREATE TABLE IF NOT EXISTS Project (
  Project_Id INT AUTO_INCREMENT PRIMARY KEY,
  Project VARCHAR(100) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

-- issue 4 (masters.sql)
CREATE TABLE IF NOT EXISTS Publication (
  Publication_Id INT AUTO_INCREMENT PRIMARY KEY,
  Publication VARCHAR(100) NOT NULL
);

CREATE TABLE IF NOT EXISTS Position (
  Position_Id INT AUTO_INCREMENT PRIMARY KEY,
  Position VARCHAR(100) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

-- issue 6 (users.sql)
CREATE TABLE IF NOT EXISTS Employee (
  Employee_Id INT AUTO_INCREMENT PRIMARY KEY,
  Employee_Name VARCHAR(200) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

DELIMITER //

-- Also called by VirtualNumberDL (issue 6); MediaTransactionDL offers it as the manager list.
CREATE PROCEDURE IF NOT EXISTS SP_Web_GetEmployeeList(IN GUID INT)
BEGIN
  SELECT e.Employee_Id, e.Employee_Name FROM Employee e WHERE e.GUID = GUID ORDER BY e.Employee_Name;
END //

-- Also called by MasterotherinfoDL and FinanceDL (City lives in city.sql).
CREATE PROCEDURE IF NOT EXISTS SP_Web_GetCity(IN GUID INT)
BEGIN
  SELECT c.City_Id, c.City FROM City c WHERE c.GUID = GUID ORDER BY c.City;
END //

DELIMITER ;
