-- A device's push token, page views, the terms and their acceptance, ratings.

-- PROCEDURE ktrack_update_token
-- IF NOT EXISTS (SELECT 1 FROM inv_users WHERE UserID = @uid) OR IFNULL(@token, '') = ''
SELECT 1 AS Error_Code, 'Unknown user ID or empty token' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM inv_users WHERE UserID = @uid) AND IFNULL(@token, '') <> ''
INSERT OR REPLACE INTO device_tokens (UserID, Token, UpdatedOn) VALUES (@uid, @token, datetime('now'));
SELECT 0 AS Error_Code, 'Token updated' AS Error_Message;
SELECT UserID, Token, UpdatedOn FROM device_tokens WHERE UserID = @uid;
-- END IF

-- PROCEDURE Valnetia_Insertpagelog_V17_new
-- IF IFNULL(@PL_Pagename, '') = ''
SELECT 1 AS Error_Code, 'Page name is empty' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
-- IF IFNULL(@PL_Pagename, '') <> ''
INSERT INTO page_log (Fund, IMEI, OS, APKVer, UserID, PageName) VALUES (@PL_Fund, @PL_IMEI, @PL_OS, @PL_APKVER, @PL_Userid, @PL_Pagename);
SELECT 0 AS Error_Code, 'Page view logged' AS Error_Message, 'N' AS EncryptionFlag;
SELECT PageName, COUNT(*) AS Views FROM page_log WHERE UserID = @PL_Userid GROUP BY PageName ORDER BY PageName;
-- END IF

-- PROCEDURE Ktrack_TermsandConditions
SELECT 0 AS Error_Code, 'Terms and conditions' AS Error_Message, 'N' AS EncryptionFlag;
SELECT Slno, Clause FROM terms ORDER BY Slno;

-- PROCEDURE ktrack_tc_flg_confirm
-- IF NOT EXISTS (SELECT 1 FROM inv_users WHERE UserID = @uid)
SELECT 1 AS Error_Code, 'User ID is not registered with us' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
-- IF EXISTS (SELECT 1 FROM inv_users WHERE UserID = @uid)
INSERT OR REPLACE INTO tc_acceptance (UserID, CustomFund, AcceptedOn) VALUES (@uid, IFNULL(@customfund, ''), datetime('now'));
SELECT 0 AS Error_Code, 'Terms and conditions accepted' AS Error_Message, 'N' AS EncryptionFlag;
SELECT UserID, CustomFund, AcceptedOn FROM tc_acceptance WHERE UserID = @uid;
-- END IF

-- PROCEDURE InvestorAppRating
-- IF IFNULL(@Rating, '') NOT IN ('1', '2', '3', '4', '5')
SELECT 1 AS Error_Code, 'Rating must be 1 to 5' AS Error_Message;
-- END IF
-- IF @Rating IN ('1', '2', '3', '4', '5')
INSERT INTO app_ratings (UserID, Rating, Comment) VALUES (@uid, @Rating, @Comment);
SELECT 0 AS Error_Code, 'Thank you for rating the app' AS Error_Message;
SELECT UserID, Rating, Comment, RatedOn FROM app_ratings WHERE UserID = @uid ORDER BY Slno;
-- END IF

-- PROCEDURE ktrack_transaction_rating_save
-- IF IFNULL(@rating, '') NOT IN ('1', '2', '3', '4', '5')
SELECT 1 AS Error_Code, 'Rating must be 1 to 5' AS Error_Message;
-- END IF
-- IF @rating IN ('1', '2', '3', '4', '5')
INSERT INTO app_ratings (UserID, Rating, Comment, Name, Mobile, IMEI, Version, OS, RedirectionFlag)
VALUES (@uid, @rating, @comment, @name, @mobile, @imei, @version, @os, @redirectionflag);
SELECT 0 AS Error_Code, 'Thank you for your feedback' AS Error_Message;
SELECT UserID, Name, Rating, Comment, RedirectionFlag, RatedOn FROM app_ratings WHERE UserID = @uid AND Name IS NOT NULL ORDER BY Slno;
-- END IF
