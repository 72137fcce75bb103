-- Address and bank masters for the transaction forms.

-- PROCEDURE WB99_TALTEVIA_NEWPopulateCountryDetails
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT CountryCode, CountryName FROM countries ORDER BY CountryName;

-- PROCEDURE miraedit_sybcity
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT DISTINCT State FROM cities ORDER BY State;

-- PROCEDURE miraedit_GetCities
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT City, State FROM cities ORDER BY City;

-- PROCEDURE miraedit_GetCityByState
-- IF EXISTS (SELECT 1 FROM cities WHERE State = @state)
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT City FROM cities WHERE State = @state ORDER BY City;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM cities WHERE State = @state)
SELECT 1 AS Error_Code, 'No cities found for this state' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE miraedit_populategatewaybanks
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT DISTINCT substr(IFSC, 1, 4) AS BankCode, BankName FROM bank_branches ORDER BY BankName;
