-- What the purchase, redemption and SIP operations share: the folio holder's profile
-- (KTrack_GetProfile_V17's second table also carries the cm_* names and Error_Message its callers
-- read), the SMS queue, the confirmation-link log, the folio's mail and the investor's token.

-- PROCEDURE KTRACK_Primarypancheck
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT UserID AS token FROM inv_users WHERE PAN = @pan;
