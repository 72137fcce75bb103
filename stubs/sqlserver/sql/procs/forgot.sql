-- J02: recover the user id, a password (the app's OTP is mailed) or the online PIN. A match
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

-- PROCEDURE ValneTia_GetInvpin_new_V17
-- IF EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_Userid AND PAN = @i_PAN)
SELECT 0 AS Error_Code, 'The PIN letter has been sent to your registered email' AS Error_Message;
SELECT InvName AS Invname, PAN, OnlinePIN AS pwd, PdfPwd AS pdfpwd, Refno, Email AS FolioMailid
  FROM inv_users WHERE UserID = @i_Userid AND PAN = @i_PAN;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_Userid AND PAN = @i_PAN)
SELECT 1 AS Error_Code, 'User ID and PAN do not match' AS Error_Message;
-- END IF

-- PROCEDURE GetCustomFundDesc
SELECT FundDesc FROM custom_funds WHERE CustomFund = @customfund;
