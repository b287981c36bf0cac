-- City master (CityDL) and the locations that use a city.
CREATE TABLE City (
  City_Id INT AUTO_INCREMENT PRIMARY KEY,
  City VARCHAR(100) NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

CREATE TABLE Location (
  Location_Id INT AUTO_INCREMENT PRIMARY KEY,
  Location VARCHAR(100) NOT NULL,
  City_Id INT NOT NULL,
  GUID INT NOT NULL DEFAULT 0
);

DELIMITER //

CREATE PROCEDURE Sp_Web_City_InsertUpdate(IN city_id INT, IN city VARCHAR(100), IN GUID INT)
BEGIN
  IF city_id = 0 THEN
    INSERT INTO City (City, GUID) VALUES (city, GUID);
  ELSE
    UPDATE City c SET c.City = city WHERE c.City_Id = city_id;
  END IF;
END //

-- Zero-based page of the cities, then the total count (as SqlHelper.FilterDataPageWise gives).
CREATE PROCEDURE SP_Web_GetCityMaster(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT c.City_Id, c.City FROM City c WHERE c.GUID = GUID ORDER BY c.City LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM City c WHERE c.GUID = GUID;
END //

-- The records that still use the city: none means it may be deleted.
CREATE PROCEDURE Sp_Web_CityIsUsed(IN CityId INT, IN GUID INT)
BEGIN
  SELECT l.Location_Id, l.Location FROM Location l WHERE l.City_Id = CityId AND l.GUID = GUID;
END //

-- How many other cities already carry the name.
CREATE PROCEDURE SP_Web_City_Count(IN city VARCHAR(100), IN city_id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM City c WHERE c.City = city AND c.City_Id <> city_id AND c.GUID = GUID;
END //

CREATE PROCEDURE SP_City_Delete(IN id INT)
BEGIN
  DELETE FROM City WHERE City_Id = id;
END //

DELIMITER ;
