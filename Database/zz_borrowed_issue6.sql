-- Tables of other issues that users.sql reads, with only the columns it uses (the owner's
-- table wins once its file is loaded).
-- issue 8 (enquiries): Sp_Web_EmployeeIsUsed counts the enquiries an employee handles.
CREATE TABLE IF NOT EXISTS Enquiry (
  Enquiry_Id INT AUTO_INCREMENT PRIMARY KEY,
  Employee_Id INT,
  GUID INT NOT NULL DEFAULT 0
);
