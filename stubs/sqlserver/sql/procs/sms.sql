-- A free-text SMS is queued as a row (no gateway is called).

-- PROCEDURE KTrack_Mob_InsertSMSLog_v17_karvymfs
-- IF length(COALESCE(@i_MobileNo, '')) = 10 AND @i_MobileNo NOT GLOB '*[^0-9]*'
INSERT INTO sms_messages (Fund, MobileNo, Msg) VALUES (@i_Fund, @i_MobileNo, @i_Msg);
SELECT 0 AS Error_Code, 'SMS queued' AS Error_Message, 'N' AS EncryptionFlag;
SELECT Slno, MobileNo, Msg FROM sms_messages WHERE Slno = last_insert_rowid();
-- END IF
-- IF NOT (length(COALESCE(@i_MobileNo, '')) = 10 AND @i_MobileNo NOT GLOB '*[^0-9]*')
SELECT 1 AS Error_Code, 'Invalid mobile number' AS Error_Message;
-- END IF
