-- Borrowed by issue 7 (projects) from issue 4 (masters): only the columns projects.sql uses.
CREATE TABLE IF NOT EXISTS Floor (
  Floor_Id INT AUTO_INCREMENT PRIMARY KEY,
  Floor VARCHAR(100) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);
