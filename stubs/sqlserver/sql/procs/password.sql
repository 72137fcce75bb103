-- Change, reset or first-set the online password. Passwords arrive as GetConvertedLogin
-- turns them, as the login compares them.

-- PROCEDURE ValneTia_getChangepasswordVer13_V17
-- IF NOT EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_Userid AND Passwd = @i_oldpassword)
SELECT 1 AS Error_Code, 'User ID or old password is incorrect' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_Userid AND Passwd = @i_oldpassword)
UPDATE inv_users SET Passwd = @i_newpassword WHERE UserID = @i_Userid;
SELECT 0 AS Error_Code, 'Your password has been changed' AS Error_Message;
SELECT UserID, InvName FROM inv_users WHERE UserID = @i_Userid;
-- END IF

-- PROCEDURE ValneTia_getresetpasswordVer13_V17
-- IF NOT EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_Userid)
SELECT 1 AS Error_Code, 'User ID is not registered with us' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_Userid)
UPDATE inv_users SET Passwd = @i_newpassword, ResetOTP = NULL WHERE UserID = @i_Userid;
SELECT 0 AS Error_Code, 'Your password has been reset' AS Error_Message;
SELECT UserID, InvName FROM inv_users WHERE UserID = @i_Userid;
-- END IF

-- PROCEDURE ktrack_customfund_first_passwd
-- IF NOT EXISTS (SELECT 1 FROM inv_users WHERE UserID = @userid AND CustomFund = @fund)
SELECT 1 AS Error_Code, 'User ID is not registered for this fund' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM inv_users WHERE UserID = @userid AND CustomFund = @fund)
UPDATE inv_users SET Passwd = @passwd WHERE UserID = @userid;
SELECT 0 AS Error_Code, 'Your password has been set' AS Error_Message;
SELECT UserID, InvName, CustomFund FROM inv_users WHERE UserID = @userid;
-- END IF
