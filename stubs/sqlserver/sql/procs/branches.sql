-- All branches, and the branches of a city, nearest to the caller's position first.

-- PROCEDURE Branchlist_V17
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT BranchCode, BranchName, Address, City, State, Pincode, Phone FROM branches ORDER BY City, BranchName;

-- PROCEDURE branchlist_city_V17
-- IF EXISTS (SELECT 1 FROM branches WHERE City = @city)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT BranchCode, BranchName, Address, City, State, Pincode, Phone, Latitude, Longitude FROM branches WHERE City = @city
 ORDER BY (Latitude - @lat) * (Latitude - @lat) + (Longitude - @long) * (Longitude - @long);
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM branches WHERE City = @city)
SELECT 1 AS Error_Code, 'No branch found in this city' AS Error_Message;
-- END IF
