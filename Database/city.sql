-- City master (CityDL) and the locations that use a city (LocationDL).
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
-- Here and in Sp_Web_CityIsUsed a NULL GUID (MasterInformationDL, masters.sql) means every tenant.
CREATE PROCEDURE SP_Web_GetCityMaster(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT c.City_Id, c.City FROM City c WHERE (GUID IS NULL OR c.GUID = GUID) ORDER BY c.City LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM City c WHERE (GUID IS NULL OR c.GUID = GUID);
END //

-- The records that still use the city (locations, enquiries, brokers, agencies, prospect locations,
-- finance companies): none means it may be deleted.
CREATE PROCEDURE Sp_Web_CityIsUsed(IN CityId INT, IN GUID INT)
BEGIN
  SELECT l.Location_Id, l.Location FROM Location l WHERE l.City_Id = CityId AND (GUID IS NULL OR l.GUID = GUID)
  UNION ALL SELECT e.Enquiry_Id, e.Name FROM Enquiry e WHERE e.City_Id = CityId AND (GUID IS NULL OR e.GUID = GUID)
  UNION ALL SELECT b.Broker_Id, b.Broker_Name FROM Broker b WHERE b.City_Id = CityId AND (GUID IS NULL OR b.GUID = GUID)
  UNION ALL SELECT a.Agency_Id, a.Description FROM Agency a WHERE a.City_Id = CityId AND (GUID IS NULL OR a.GUID = GUID)
  UNION ALL SELECT p.ProspectLocation_Id, p.Prospect_Location FROM ProspectLocation p WHERE p.City_Id = CityId AND (GUID IS NULL OR p.GUID = GUID)
  UNION ALL SELECT f.Finance_Id, f.Finance FROM Finance f WHERE f.City_Id = CityId;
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

-- The cities of a tenant, for the finance company's city list (FinanceDL.FillDropdown).
CREATE PROCEDURE SP_Web_GetCity(IN GUID INT)
BEGIN
  SELECT c.City_Id, c.City FROM City c WHERE c.GUID = GUID ORDER BY c.City;
END //

-- Locations (LocationDL). Each belongs to a city.
CREATE PROCEDURE SP_Location_Insert(IN Location VARCHAR(100), IN City_ID INT, IN GUID INT)
BEGIN
  INSERT INTO Location (Location, City_Id, GUID) VALUES (Location, City_ID, GUID);
END //

CREATE PROCEDURE SP_location_Update(IN id INT, IN Location VARCHAR(100), IN City_ID INT, IN GUID INT)
BEGIN
  UPDATE Location l SET l.Location = Location, l.City_Id = City_ID WHERE l.Location_Id = id;
END //

CREATE PROCEDURE SP_location_Delete(IN id INT)
BEGIN
  DELETE FROM Location WHERE Location_Id = id;
END //

CREATE PROCEDURE SP_Web_GetLocation(IN PageIndex INT, IN PageSize INT, IN GUID INT)
BEGIN
  DECLARE skipped INT DEFAULT PageIndex * PageSize;
  SELECT l.Location_Id, l.Location, l.City_Id FROM Location l WHERE l.GUID = GUID ORDER BY l.Location LIMIT skipped, PageSize;
  SELECT COUNT(*) AS RecordCount FROM Location l WHERE l.GUID = GUID;
END //

-- The enquiries that prefer the location in any of their three choices.
CREATE PROCEDURE SP_Web_PrefferedLocationIsUsed(IN Preffered_Location INT, IN GUID INT)
BEGIN
  SELECT e.Enquiry_Id FROM Enquiry e
  WHERE Preffered_Location IN (e.Preffered_Location, e.Preffered_Location2, e.Preffered_Location3) AND e.GUID = GUID;
END //

-- How many other locations of the same city already carry the name.
CREATE PROCEDURE SP_Web_Location_Count(IN Location VARCHAR(100), IN Location_id INT, IN City_Id INT, IN GUID INT)
BEGIN
  SELECT COUNT(*) FROM Location l
  WHERE l.Location = Location AND l.Location_Id <> Location_id AND l.City_Id = City_Id AND l.GUID = GUID;
END //

DELIMITER ;
