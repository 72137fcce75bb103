-- Register an online account (an investor with folios, or one without), register a user
-- for a custom fund, record a user's answer to the account migration, attach an e-mail to a user.

-- The password is stored in the form login compares (GetConvertedLogin: each character XOR 156).
-- PROCEDURE ValneTia_InvRegisterV14_V17
-- IF EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_UserID)
SELECT 1 AS Error_Code, 'User ID already exists' AS Error_Message;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_UserID) AND NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @i_PAN)
SELECT 1 AS Error_Code, 'No folio is held under this PAN' AS Error_Message;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_UserID) AND EXISTS (SELECT 1 FROM folios WHERE PAN = @i_PAN)
WITH RECURSIVE x(i, s) AS (SELECT 0, '' UNION ALL SELECT i + 1, s || char((unicode(substr(upper(@i_PAN), i + 1, 1)) | 156) - (unicode(substr(upper(@i_PAN), i + 1, 1)) & 156)) FROM x WHERE i < length(@i_PAN)),
p(i, s) AS (SELECT 0, '' UNION ALL SELECT i + 1, s || char((unicode(substr(@i_passwd, i + 1, 1)) | 156) - (unicode(substr(@i_passwd, i + 1, 1)) & 156)) FROM p WHERE i < length(@i_passwd))
INSERT INTO inv_users (UserID, Passwd, InvName, PAN, Email, Mobile, CustomFund, OnlinePIN, PdfPwd)
SELECT @i_UserID, p.s, trim(@i_Fname || ' ' || @i_lname), upper(@i_PAN), @i_mailid, @i_mobile, '', printf('%04d', abs(random()) % 10000), x.s FROM x, p WHERE x.i = length(@i_PAN) AND p.i = length(@i_passwd);
SELECT 0 AS Error_Code, 'Registration successful' AS Error_Message;
SELECT UserID, InvName, PAN, OnlinePIN AS pwd, PdfPwd AS pdfpwd, Email AS FolioMailid FROM inv_users WHERE UserID = @i_UserID;
-- END IF

-- PROCEDURE Ktrack_Smartservice_InvRegister_NoInv_V17
-- IF EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_UserID)
SELECT 1 AS Error_Code, 'User ID already exists' AS Error_Message;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_UserID)
WITH RECURSIVE p(i, s) AS (SELECT 0, '' UNION ALL SELECT i + 1, s || char((unicode(substr(@i_passwd, i + 1, 1)) | 156) - (unicode(substr(@i_passwd, i + 1, 1)) & 156)) FROM p WHERE i < length(@i_passwd))
INSERT INTO inv_users (UserID, Passwd, InvName, PAN, Email, Mobile, CustomFund)
SELECT @i_UserID, s, trim(@i_Fname || ' ' || @i_lname), upper(@i_PAN), @i_mailid, @i_mobile, @i_customfund FROM p WHERE i = length(@i_passwd);
SELECT 0 AS Error_Code, 'Registration successful' AS Error_Message;
SELECT UserID, InvName, CustomFund, Email AS FolioMailid FROM inv_users WHERE UserID = @i_UserID;
-- END IF

-- PROCEDURE Ktrack_registration_Customfund
-- IF NOT EXISTS (SELECT 1 FROM inv_users WHERE UserID = @Uid) OR NOT EXISTS (SELECT 1 FROM custom_funds WHERE CustomFund = @Customfund)
SELECT 1 AS Error_Code, 'Unknown user ID or fund' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM inv_users WHERE UserID = @Uid) AND EXISTS (SELECT 1 FROM custom_funds WHERE CustomFund = @Customfund)
UPDATE inv_users SET CustomFund = @Customfund WHERE UserID = @Uid;
SELECT 0 AS Error_Code, 'Registered for ' || FundDesc AS Error_Message FROM custom_funds WHERE CustomFund = @Customfund;
SELECT UserID, InvName, CustomFund FROM inv_users WHERE UserID = @Uid;
-- END IF

-- PROCEDURE ktrack_user_migration_save
-- IF NOT EXISTS (SELECT 1 FROM inv_users WHERE UserID = @uid)
SELECT 1 AS Error_Code, 'User ID is not registered with us' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM inv_users WHERE UserID = @uid)
INSERT OR REPLACE INTO user_migration (UserID, AcceptFlag, SavedOn) VALUES (@uid, @uid_acceptance_flag, datetime('now'));
SELECT 0 AS Error_Code, 'Your choice has been saved' AS Error_Message;
SELECT UserID, AcceptFlag, SavedOn FROM user_migration WHERE UserID = @uid;
-- END IF

-- PROCEDURE KTRACK_user_migration_case3
-- IF NOT EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_UserID) OR EXISTS (SELECT 1 FROM inv_users WHERE Email = @i_mailid AND UserID <> @i_UserID)
SELECT 1 AS Error_Code, 'Unknown user ID, or the e-mail belongs to another user' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_UserID) AND NOT EXISTS (SELECT 1 FROM inv_users WHERE Email = @i_mailid AND UserID <> @i_UserID)
UPDATE inv_users SET Email = @i_mailid WHERE UserID = @i_UserID;
SELECT 0 AS Error_Code, 'The e-mail is now associated with your user ID' AS Error_Message;
SELECT UserID, Email FROM inv_users WHERE UserID = @i_UserID;
-- END IF
