-- Recover the user id, a password (the app's OTP is mailed) or the online PIN. A match
-- answers Error_Code 0 and the row the mail is built from; no match only the status.

-- PROCEDURE ValneTia_ForgotUsernameVer13_V17
-- IF EXISTS (SELECT 1 FROM inv_users WHERE Email = @i_mailid)
SELECT 0 AS Error_Code, 'Your User ID has been sent to your registered email' AS Error_Message;
SELECT UserID AS [User ID], InvName, Email FROM inv_users WHERE Email = @i_mailid;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM inv_users WHERE Email = @i_mailid)
SELECT 1 AS Error_Code, 'Email ID is not registered with us' AS Error_Message;
-- END IF

-- PROCEDURE ValneTia_ForgotuiddetailsV13_V17
-- IF EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_Userid)
UPDATE inv_users SET ResetOTP = @i_otp WHERE UserID = @i_Userid;
SELECT 0 AS Error_Code, 'OTP has been sent to your registered email' AS Error_Message;
SELECT UserID AS [User ID], InvName, Email FROM inv_users WHERE UserID = @i_Userid;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_Userid)
SELECT 1 AS Error_Code, 'User ID is not registered with us' AS Error_Message;
-- END IF

-- A request to link the folios of a PAN (the user's own or a family member's, @i_relation) to the user:
-- its Refno and OTP go to that PAN's folio address, and AssociateFolio takes them back. The PIN letter's
-- PDF opens with the PAN, stored converted as the PAN of inv_users.PdfPwd.
-- PROCEDURE ValneTia_GetInvpin_new_V17
-- IF EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_Userid) AND EXISTS (SELECT 1 FROM folios WHERE PAN = @i_PAN)
INSERT INTO folio_link_requests (UserID, PAN, OTP) VALUES (@i_Userid, upper(@i_PAN), printf('%06d', abs(random()) % 1000000));
SELECT 0 AS Error_Code, 'The request has been mailed to the folio holder' AS Error_Message;
WITH RECURSIVE x(i, s) AS (SELECT 0, '' UNION ALL SELECT i + 1, s || char((unicode(substr(upper(@i_PAN), i + 1, 1)) | 156) - (unicode(substr(upper(@i_PAN), i + 1, 1)) & 156)) FROM x WHERE i < length(@i_PAN))
SELECT u.InvName AS Invname, r.PAN, r.OTP AS pwd, x.s AS pdfpwd, r.Refno, (SELECT Email FROM folios WHERE PAN = r.PAN ORDER BY Fund, Acno LIMIT 1) AS FolioMailid
  FROM folio_link_requests r JOIN inv_users u ON u.UserID = r.UserID, x WHERE r.Refno = last_insert_rowid() AND x.i = length(@i_PAN);
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_Userid) OR NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @i_PAN)
SELECT 1 AS Error_Code, 'User ID is not registered, or no folio is held under this PAN' AS Error_Message;
-- END IF

-- PROCEDURE GetCustomFundDesc
SELECT FundDesc FROM custom_funds WHERE CustomFund = @customfund;
