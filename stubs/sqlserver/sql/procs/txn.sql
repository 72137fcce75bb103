-- J27-J34: what the purchase, redemption and SIP operations share: the folio holder's profile
-- (KTrack_GetProfile_V17's second table also carries the cm_* names and Error_Message its callers
-- read), the SMS queue, the confirmation-link log, the folio's mail and the investor's token.

-- PROCEDURE KTrack_GetProfile_V17
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @Fund AND (@Acno = '0' OR Acno = @Acno) AND (IFNULL(@PAN, '') = '' OR PAN = @PAN))
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT 'Success' AS Error_Message, f.*, f.InvName AS cm_name, f.Email AS cm_email, f.Mobile AS cm_mobile, f.PAN AS cm_pangir
  FROM folios f WHERE f.Fund = @Fund AND (@Acno = '0' OR f.Acno = @Acno) AND (IFNULL(@PAN, '') = '' OR f.PAN = @PAN) ORDER BY f.Acno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @Fund AND (@Acno = '0' OR Acno = @Acno) AND (IFNULL(@PAN, '') = '' OR PAN = @PAN))
SELECT 1 AS Error_Code, 'No Profile Data' AS Error_Message, 'N' AS EncryptionFlag;
SELECT 'No Profile Data' AS Error_Message;
-- END IF

-- PROCEDURE KTrack_GetProfile
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @Fund AND Acno = @Acno)
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT f.* FROM folios f WHERE f.Fund = @Fund AND f.Acno = @Acno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @Fund AND Acno = @Acno)
SELECT 1 AS Error_Code, 'Invalid folio number' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE KTrack_Mob_InsertSMSLog_V17
INSERT INTO sms_log (Folio, Fund, TrNo, TrType, IHNo, MobileNo, OtpNo, Msg)
VALUES (@i_Folio, @i_Fund, @i_TrNo, @i_TrType, @i_IHNo, @i_MobileNo, @i_OtpNo, @i_Msg);
SELECT 0 AS Error_Code, 'SMS queued' AS Error_Message;

-- PROCEDURE KTrack_get_email_v17
SELECT Email FROM folios WHERE Acno = @Folio LIMIT 1;

-- PROCEDURE Ktrack_TransactionLinkLog
INSERT INTO link_log (RefNo, Appno, Fund, UserId, URL, TrType, Descr, LinkStatus, Email, ErrorDesc)
VALUES (@RefNo, @Appno, @Fund, @UserId, @URL, @trtype, @Desc, @LinkStuats, @Email, @ErrorDesc);

-- PROCEDURE KTRACK_Primarypancheck
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT UserID AS token FROM inv_users WHERE PAN = @pan;
