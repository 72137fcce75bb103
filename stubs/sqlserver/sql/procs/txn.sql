-- J27-J34: what the purchase, redemption and SIP operations share: the folio holder's profile,
-- the SMS queue, the confirmation-link log and the investor's token.

-- PROCEDURE KTrack_GetProfile_V17
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @Fund AND Acno = @Acno)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT 'Success' AS Error_Message, InvName AS cm_name, Email AS cm_email, Mobile AS cm_mobile, PAN AS cm_pangir, Fund, Acno, ARN FROM folios WHERE Fund = @Fund AND Acno = @Acno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @Fund AND Acno = @Acno)
SELECT 1 AS Error_Code, 'No Profile Data' AS Error_Message;
SELECT 'No Profile Data' AS Error_Message;
-- END IF

-- PROCEDURE KTrack_GetProfile
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @Fund AND Acno = @Acno)
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT InvName AS cm_name, Email AS cm_email, Mobile AS cm_mobile, PAN AS cm_pangir, Address1, City, Pincode, BankName, BankAcno, IFSC, ARN
  FROM folios WHERE Fund = @Fund AND Acno = @Acno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @Fund AND Acno = @Acno)
SELECT 1 AS Error_Code, 'No Profile Data' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE KTrack_Mob_InsertSMSLog_V17
INSERT INTO sms_queue (Fund, Folio, TrNo, TrType, MobileNo, OtpNo, Msg) VALUES (@i_Fund, @i_Folio, @i_TrNo, @i_TrType, @i_MobileNo, @i_OtpNo, @i_Msg);
SELECT 0 AS Error_Code, 'SMS queued' AS Error_Message;

-- PROCEDURE KTrack_get_email_v17
SELECT Email FROM folios WHERE Acno = @Folio LIMIT 1;

-- PROCEDURE Ktrack_TransactionLinkLog
INSERT INTO txn_link_log (RefNo, Appno, Fund, UserId, URL, TrType, LinkStatus, Email) VALUES (@RefNo, @Appno, @Fund, @UserId, @URL, @trtype, @LinkStuats, @Email);

-- PROCEDURE KTRACK_Primarypancheck
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT UserID AS token FROM inv_users WHERE PAN = @pan;
