-- An investor logs in with user id and password (already passed through GetConvertedLogin).
-- A match answers Error_Code 0 and the investor's row; a mismatch only the status (Error_Code 1).

-- PROCEDURE ValneTia_AuthenticateUserVer14_V17
-- IF EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_UserID AND Passwd = @i_Password)
UPDATE inv_users SET LastLogin = datetime('now'), LastIMEI = @i_IMEI, LastOS = @i_OS WHERE UserID = @i_UserID;
SELECT 0 AS Error_Code, 'Login Successful' AS Error_Message;
SELECT UserID, InvName, PAN, Email AS Login_MailID, Mobile, CustomFund, LastLogin FROM inv_users WHERE UserID = @i_UserID;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_UserID AND Passwd = @i_Password)
SELECT 1 AS Error_Code, 'Invalid User ID or Password' AS Error_Message;
-- END IF

-- PROCEDURE ValneTia_AuthenticateUser_v17
-- IF EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_UserID AND Passwd = @i_Password AND (IFNULL(@i_customfund, '') = '' OR CustomFund = @i_customfund))
UPDATE inv_users SET LastLogin = datetime('now'), LastIMEI = @i_IMEI, LastOS = @i_OS WHERE UserID = @i_UserID;
SELECT 0 AS Error_Code, 'Login Successful' AS Error_Message;
SELECT UserID, InvName, PAN, Email AS Login_MailID, Mobile, CustomFund, LastLogin FROM inv_users WHERE UserID = @i_UserID;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_UserID AND Passwd = @i_Password AND (IFNULL(@i_customfund, '') = '' OR CustomFund = @i_customfund))
SELECT 1 AS Error_Code, 'Invalid User ID or Password' AS Error_Message;
-- END IF
