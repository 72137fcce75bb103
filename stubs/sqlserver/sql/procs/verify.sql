-- The e-mail verification mail (Ktrack_sentmail) stores its answer in the older response
-- log; a verification link marks its reference as verified.

-- PROCEDURE Ktrack_mobilevarification_V17
-- IF NOT EXISTS (SELECT 1 FROM contact_verification WHERE Refno = @Refid AND Fund = @fund)
SELECT 1 AS Error_Code, 'Invalid verification reference' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM contact_verification WHERE Refno = @Refid AND Fund = @fund)
UPDATE contact_verification SET Verified = 'Y', VerifiedOn = datetime('now') WHERE Refno = @Refid;
SELECT 0 AS Error_Code, 'Your mobile number has been verified' AS Error_Message, 'Y' AS EncryptionFlag;
SELECT Refno, Fund, Mobile, Email, Verified, VerifiedOn FROM contact_verification WHERE Refno = @Refid;
-- END IF
