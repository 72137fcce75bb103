-- KYC status of a PAN (KRA, CKYC), KYC address and the funds' KYC codes.

-- A PAN may be checked unless it is another online user's PAN (skipped with @Ignoreflag Y).
-- PROCEDURE ktrack_primarypancheck_V17
-- IF @Ignoreflag = 'Y' OR NOT EXISTS (SELECT 1 FROM inv_users WHERE PAN = @pan AND UserID <> IFNULL(@userid, ''))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT UPPER(@pan) AS PAN, @userid AS UserId, @customfund AS CustomFund;
-- END IF
-- IF IFNULL(@Ignoreflag, '') <> 'Y' AND EXISTS (SELECT 1 FROM inv_users WHERE PAN = @pan AND UserID <> IFNULL(@userid, ''))
SELECT 1 AS Error_Code, 'This PAN is registered with another user' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_pan_krastatus_save
INSERT OR REPLACE INTO kra_pan_status (PAN, KraStatus, UpdatedOn) VALUES (UPPER(@pan), @krastatus, datetime('now'));

-- @Status is the KRA's status code (REST service).
-- PROCEDURE KTRACK_getkrastatus_CVL_V17
SELECT CASE KYCBlock WHEN 'N' THEN 0 ELSE 1 END AS Error_Code, Description AS Error_Message FROM kra_status WHERE Code = @Status;
SELECT Code AS KRAStatus, StatusText, KYCBlock, @fund AS Fund FROM kra_status WHERE Code = @Status;

-- @Status is the KRA's status text (SOAP service); empty when no KRA holds the PAN.
-- PROCEDURE KTRACK_getkrastatus_V17
-- IF EXISTS (SELECT 1 FROM kra_status WHERE StatusText = @Status)
SELECT CASE KYCBlock WHEN 'N' THEN 0 ELSE 1 END AS Error_Code, Description AS Error_Message FROM kra_status WHERE StatusText = @Status;
SELECT Code AS KRAStatus, StatusText, KYCBlock FROM kra_status WHERE StatusText = @Status;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM kra_status WHERE StatusText = @Status)
SELECT 1 AS Error_Code, 'PAN is not registered with any KRA: complete the eKYC' AS Error_Message;
SELECT '05' AS KRAStatus, 'NOT REGISTERED' AS StatusText, 'Y' AS KYCBlock;
-- END IF

-- KraStatus holds the last saved value: the KYC block flag (N = KYC done).
-- PROCEDURE ktrack_ekyc_status
-- IF EXISTS (SELECT 1 FROM kra_pan_status WHERE PAN = @pan)
SELECT CASE KraStatus WHEN 'N' THEN 0 ELSE 1 END AS Error_Code,
       CASE KraStatus WHEN 'N' THEN 'KYC complete' ELSE 'KYC not complete: complete the eKYC' END AS Error_Message, 'N' AS EncryptionFlag
  FROM kra_pan_status WHERE PAN = @pan;
SELECT PAN, KraStatus, UpdatedOn FROM kra_pan_status WHERE PAN = @pan;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM kra_pan_status WHERE PAN = @pan)
SELECT 1 AS Error_Code, 'No KYC status checked for this PAN yet' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- A CKYC download request for an investor's PAN; the answer lists the PAN's requests.
-- PROCEDURE CKYC_ClientRequest_pan
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @pan)
INSERT INTO ckyc_requests (PAN, RequestedOn, Status) VALUES (UPPER(@pan), datetime('now'), 'Requested');
SELECT 0 AS Error_Code, 'CKYC request registered' AS Error_Message, 'N' AS EncryptionFlag;
SELECT ReqId, PAN, RequestedOn, Status FROM ckyc_requests WHERE PAN = @pan ORDER BY ReqId;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @pan)
SELECT 1 AS Error_Code, 'PAN not found' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- The same request for the service's test PANs, which hold no folio.
-- PROCEDURE ktrack_CKYC_ClientRequest_pan
INSERT INTO ckyc_requests (PAN, RequestedOn, Status) VALUES (UPPER(@pan), datetime('now'), 'Test');
SELECT 0 AS Error_Code, 'CKYC test request registered' AS Error_Message, 'N' AS EncryptionFlag;
SELECT ReqId, PAN, RequestedOn, Status FROM ckyc_requests WHERE PAN = @pan ORDER BY ReqId;

-- PROCEDURE Ktrack_taltevia_kycAddress
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @pan)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT PAN, InvName, Address1, City, State, Pincode FROM folios WHERE PAN = @pan ORDER BY Fund, Acno LIMIT 1;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @pan)
SELECT 1 AS Error_Code, 'No KYC address for this PAN' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_kyc_fundcode_V17
-- IF EXISTS (SELECT 1 FROM kyc_fund_codes WHERE Fund = @fundcode)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT Fund, KycFundCode, AgencyCode, KycAgency FROM kyc_fund_codes WHERE Fund = @fundcode;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM kyc_fund_codes WHERE Fund = @fundcode)
SELECT 1 AS Error_Code, 'No KYC codes for this fund' AS Error_Message;
-- END IF
