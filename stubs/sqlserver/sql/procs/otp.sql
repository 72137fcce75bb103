-- OTPs. The app makes the OTP; an SMS is the row written to sms_log (no gateway), an
-- e-mail OTP for a new address is kept in email_otp. Both hold the OTP as sent.

-- PROCEDURE KTrack_get_email_v17
SELECT Email FROM folios WHERE (Fund = @Fund OR NOT EXISTS (SELECT 1 FROM funds WHERE Fund = @Fund)) AND Acno = @Folio AND (IFNULL(@pan, '') = '' OR PAN = @pan);

-- PROCEDURE KTrack_Mob_InsertSMSLog_V17
-- IF IFNULL(@i_MobileNo, '') = '' OR (IFNULL(@i_Folio, '') NOT IN ('', '0') AND EXISTS (SELECT 1 FROM funds WHERE Fund = @i_Fund) AND NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @i_Fund AND Acno = @i_Folio))
SELECT 1 AS Error_Code, 'Mobile number is empty or the folio is unknown' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
-- IF IFNULL(@i_MobileNo, '') <> '' AND (IFNULL(@i_Folio, '') IN ('', '0') OR NOT EXISTS (SELECT 1 FROM funds WHERE Fund = @i_Fund) OR EXISTS (SELECT 1 FROM folios WHERE Fund = @i_Fund AND Acno = @i_Folio))
INSERT INTO sms_log (Fund, Folio, TrNo, TrType, IHNo, MobileNo, OtpNo, Msg, CustomFund)
VALUES (@i_Fund, @i_Folio, @i_TrNo, @i_TrType, @i_IHNo, @i_MobileNo, @i_OtpNo, @i_Msg, @i_customfund);
SELECT 0 AS Error_Code, 'OTP has been sent to your mobile number' AS Error_Message, 'Y' AS EncryptionFlag;
SELECT Slno AS SmsRefNo, MobileNo FROM sms_log WHERE Slno = last_insert_rowid();
-- END IF

-- PROCEDURE KTrack_Mob_InsertSMSLog_pan_V17
-- IF IFNULL(@i_MobileNo, '') = ''
SELECT 1 AS Error_Code, 'Mobile number is empty' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
-- IF IFNULL(@i_MobileNo, '') <> ''
INSERT INTO sms_log (Fund, Folio, TrNo, TrType, IHNo, MobileNo, OtpNo, Msg, CustomFund)
VALUES (@i_Fund, @i_Folio, @i_TrNo, @i_TrType, @i_IHNo, @i_MobileNo, @i_OtpNo, @i_Msg, @i_customfund);
SELECT 0 AS Error_Code, 'OTP has been sent to your mobile number' AS Error_Message, 'Y' AS EncryptionFlag;
SELECT Slno AS SmsRefNo, MobileNo FROM sms_log WHERE Slno = last_insert_rowid();
-- END IF

-- PROCEDURE KTrack_Mob_InsertSMSLog_v17_elvonex
-- IF @Validatepan = 'Y' AND NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @i_Pan)
SELECT 1 AS Error_code, 'PAN is not registered with the fund' AS Error_Message;
-- END IF
-- IF NOT (@Validatepan = 'Y' AND NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @i_Pan))
SELECT 0 AS Error_code, 'PAN checked' AS Error_Message;
-- END IF

-- PROCEDURE Ktrack_MultiRed_Otp
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @i_Fund AND instr(',' || @i_Folio || ',', ',' || Acno || ',') > 0)
SELECT 1 AS Error_Code, 'Unknown folio' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @i_Fund AND instr(',' || @i_Folio || ',', ',' || Acno || ',') > 0)
INSERT INTO sms_log (Fund, Folio, TrType, IHNo, MobileNo, OtpNo, Msg, CustomFund)
VALUES (@i_Fund, @i_Folio, @i_TrType, @i_IHNo, @i_MobileNo, @i_OtpNo,
        'Dear Investor, Your One Time Password (OTP) is ' || @i_OtpNo || ' for ' || @i_MsgTrType || ' of Rs.' || @i_amount || ' in folio ' || @i_Folio || '.', @i_customfund);
SELECT 0 AS Error_Code, 'OTP has been sent to your mobile number' AS Error_Message, 'Y' AS EncryptionFlag;
SELECT Slno AS SmsRefNo, MobileNo FROM sms_log WHERE Slno = last_insert_rowid();
-- END IF

-- PROCEDURE ktrack_checkemail_v17
-- IF NOT (@email LIKE '%_@_%._%')
SELECT 1 AS Error_Code, 'Invalid e-mail address' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
-- IF @email LIKE '%_@_%._%'
SELECT 0 AS Error_Code, 'OTP has been sent to your e-mail' AS Error_Message, 'Y' AS EncryptionFlag;
SELECT @email AS Email;
-- END IF

-- PROCEDURE ktrack_checkemail_email_V17
-- IF EXISTS (SELECT 1 FROM inv_users WHERE Email = @email)
SELECT 1 AS Error_code, 'Email ID is already registered' AS Error_Message;
SELECT 'N' AS Flg, @email AS Email;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM inv_users WHERE Email = @email)
INSERT OR REPLACE INTO email_otp (Email, Otp, CustomFund, CreatedOn) VALUES (@email, @i_otp, @i_customfund, datetime('now'));
SELECT 0 AS Error_code, 'OTP has been sent to your e-mail' AS Error_Message;
SELECT 'Y' AS Flg, Email FROM email_otp WHERE Email = @email;
-- END IF
