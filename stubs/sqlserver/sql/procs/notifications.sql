-- Notifications of an investor (by user id) or a distributor (by PAN), the transaction a
-- notification is about, SIP reminder settings (by SIP id), and marking a notification read.

-- PROCEDURE KTRACK_getNotifications
-- IF EXISTS (SELECT 1 FROM notifications WHERE Recipient = @uid)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT SlNo, Fund, Ihno, Title, Message, NotifDate, ReadFlag FROM notifications WHERE Recipient = @uid ORDER BY NotifDate DESC;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM notifications WHERE Recipient = @uid)
SELECT 1 AS Error_Code, 'No notifications found' AS Error_Message;
-- END IF

-- PROCEDURE KTRACK_getNotifications_Destributor
-- IF EXISTS (SELECT 1 FROM notifications WHERE Recipient = @pan)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT SlNo, Fund, Ihno, Title, Message, NotifDate, ReadFlag FROM notifications WHERE Recipient = @pan ORDER BY NotifDate DESC;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM notifications WHERE Recipient = @pan)
SELECT 1 AS Error_Code, 'No notifications found' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_notificationflag_update_Distributor
-- IF EXISTS (SELECT 1 FROM notifications WHERE SlNo = @slno)
UPDATE notifications SET ReadFlag = @flag WHERE SlNo = @slno;
SELECT 0 AS Error_Code, 'Notification updated' AS Error_Message;
SELECT SlNo, Title, ReadFlag FROM notifications WHERE SlNo = @slno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM notifications WHERE SlNo = @slno)
SELECT 1 AS Error_Code, 'Notification not found' AS Error_Message;
-- END IF

-- PROCEDURE Ktrack_Notificationdata
-- IF EXISTS (SELECT 1 FROM transactions WHERE Fund = @fund AND Ihno = @ihno)
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT t.Ihno, t.Fund, t.Acno, s.SchemeName, t.TrType, t.TrDate, t.Amount, t.Units, t.NAV, t.Status
  FROM transactions t JOIN schemes s USING (Fund, Scheme, Plan, Opt) WHERE t.Fund = @fund AND t.Ihno = @ihno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM transactions WHERE Fund = @fund AND Ihno = @ihno)
SELECT 1 AS Error_Code, 'No transaction found for this notification' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE KTRACK_getSipNotifications
-- IF EXISTS (SELECT 1 FROM sips WHERE SipId = @id)
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT p.SipId, p.Acno, s.SchemeName, p.Amount, p.SipDay, COALESCE(r.DateNotification, '') AS DateNotification,
       COALESCE(r.NotificationFlag, 'N') AS NotificationFlag, COALESCE(r.OneDayFlag, 'N') AS onedayNotificationFlag,
       COALESCE(r.TwoDaysFlag, 'N') AS twodaysNotificationFlag, COALESCE(r.Timestamp, '') AS Timestamp
  FROM sips p JOIN schemes s USING (Fund, Scheme, Plan, Opt) LEFT JOIN sip_reminders r ON r.SipId = p.SipId
 WHERE p.SipId = @id;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM sips WHERE SipId = @id)
SELECT 1 AS Error_Code, 'No SIP found for this id' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE KTRACK_Notifications_Sipdetails
-- IF EXISTS (SELECT 1 FROM sips WHERE SipId = @id)
INSERT OR REPLACE INTO sip_reminders VALUES (@id, @DateNotification, @NotificationFlag, @onedayNotificationFlag, @twodaysNotificationFlag, @Timestamp, @UserId, @OS);
SELECT 0 AS Error_Code, 'SIP reminder saved' AS Error_Message, 'N' AS EncryptionFlag;
SELECT SipId, DateNotification, NotificationFlag, OneDayFlag AS onedayNotificationFlag, TwoDaysFlag AS twodaysNotificationFlag, Timestamp
  FROM sip_reminders WHERE SipId = @id;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM sips WHERE SipId = @id)
SELECT 1 AS Error_Code, 'No SIP found for this id' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
