-- A new investor's purchase: the application is saved tab by tab (@id empty starts one),
-- then NewpurFolioCreation opens the folio (KYC) with the purchase awaiting payment, or
-- registers the SIP of a folio already opened.

-- PROCEDURE ValneTia_InsertResplogv1
INSERT INTO smartservice_log (Fund, Request, ReqRes, Response_Flag) VALUES ('MFS', @i_reqparam, 'REQ', 'Y');
SELECT last_insert_rowid() AS KMR_Slno;

-- PROCEDURE ValneTia_UpdateResplogv1
UPDATE smartservice_log SET Response = @i_respparam WHERE KMR_Slno = CAST(@i_slno AS INTEGER);

-- PROCEDURE ktrack_new_purchase_registration_V17
-- IF NOT (@pan GLOB '[A-Z][A-Z][A-Z][A-Z][A-Z][0-9][0-9][0-9][0-9][A-Z]' AND (IFNULL(@id, '') IN ('', '0') OR EXISTS (SELECT 1 FROM newpur_apps WHERE AppId = CAST(@id AS INTEGER) AND Acno IS NULL)))
SELECT 1 AS Error_Code, 'Invalid PAN, or no open application with this id' AS Error_Message, 'Y' AS EncryptionFlag;
-- END IF
-- IF @pan GLOB '[A-Z][A-Z][A-Z][A-Z][A-Z][0-9][0-9][0-9][0-9][A-Z]' AND IFNULL(@id, '') IN ('', '0')
INSERT INTO newpur_apps (PAN, Status) VALUES (@pan, 'Saved');
-- END IF
-- IF @pan GLOB '[A-Z][A-Z][A-Z][A-Z][A-Z][0-9][0-9][0-9][0-9][A-Z]' AND (IFNULL(@id, '') IN ('', '0') OR EXISTS (SELECT 1 FROM newpur_apps WHERE AppId = CAST(@id AS INTEGER) AND Acno IS NULL))
UPDATE newpur_apps SET Fund = COALESCE(NULLIF(@fund, ''), Fund), InvName = COALESCE(NULLIF(@name, ''), InvName), DOB = COALESCE(date(@dob), DOB),
       Mobile = COALESCE(NULLIF(@mobile, ''), Mobile), Email = COALESCE(NULLIF(@email, ''), Email), TaxStatus = COALESCE(NULLIF(@taxstatus, ''), TaxStatus),
       IFSC = COALESCE(NULLIF(@ifsccode, ''), IFSC), BankName = COALESCE(NULLIF(@bankname, ''), BankName), BankAcno = COALESCE(NULLIF(@bankacno, ''), BankAcno),
       AcType = COALESCE(NULLIF(@accounttype, ''), AcType), Scheme = COALESCE(NULLIF(@Scheme, ''), Scheme), Plan = COALESCE(NULLIF(@plan, ''), Plan),
       Opt = COALESCE(NULLIF(@Option, ''), Opt), Amount = COALESCE(CAST(NULLIF(@amount, '') AS REAL), Amount), PayMode = COALESCE(NULLIF(@paymode, ''), PayMode),
       ARN = COALESCE(NULLIF(@brokercode, ''), ARN), Nominee = COALESCE(NULLIF(@Nom1Name, ''), Nominee), LastTab = @tab
 WHERE AppId = CASE WHEN IFNULL(@id, '') IN ('', '0') THEN (SELECT MAX(AppId) FROM newpur_apps) ELSE CAST(@id AS INTEGER) END;
SELECT 0 AS Error_Code, 'Application saved' AS Error_Message, 'Y' AS EncryptionFlag;
SELECT AppId AS ID, LastTab AS tab, PAN, InvName, Fund, Scheme, Plan, Opt, Amount, Status FROM newpur_apps
 WHERE AppId = CASE WHEN IFNULL(@id, '') IN ('', '0') THEN (SELECT MAX(AppId) FROM newpur_apps) ELSE CAST(@id AS INTEGER) END;
-- END IF

-- PROCEDURE KTrack_GetNewpurdata_17
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT AppId AS ID, Fund AS knr_fundcode, PAN, InvName, Acno FROM newpur_apps WHERE AppId = CAST(@id AS INTEGER);

-- PROCEDURE KTrack_KYC_Folio_V17
-- IF NOT EXISTS (SELECT 1 FROM newpur_apps WHERE AppId = CAST(@id AS INTEGER) AND Acno IS NULL AND Scheme IS NOT NULL AND Amount > 0)
SELECT 1 AS Error_Code, 'No complete application without a folio' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM newpur_apps WHERE AppId = CAST(@id AS INTEGER) AND Acno IS NULL AND Scheme IS NOT NULL AND Amount > 0)
UPDATE newpur_apps SET Acno = Fund || '9' || printf('%06d', AppId), Status = 'Folio created' WHERE AppId = CAST(@id AS INTEGER);
INSERT INTO folios (Fund, Acno, PAN, InvName, Email, Mobile, DOB, TaxStatus, HoldingMode, BankName, BankAcno, BankAcType, IFSC, ARN)
SELECT Fund, Acno, PAN, InvName, Email, Mobile, DOB, TaxStatus, 'Single', BankName, BankAcno, AcType, IFSC, IFNULL(ARN, '') FROM newpur_apps WHERE AppId = CAST(@id AS INTEGER);
INSERT INTO transactions (Fund, Acno, Scheme, Plan, Opt, PAN, TrType, TrDate, Amount, NAV, Status, RefNo, ARN, Mode)
SELECT a.Fund, a.Acno, s.Scheme, s.Plan, s.Opt, a.PAN, 'Purchase', date('now'), a.Amount, s.NAV, 'Payment Pending', 'NP' || a.AppId, IFNULL(a.ARN, ''), 'Online'
  FROM newpur_apps a JOIN schemes s ON s.Fund = a.Fund AND s.Scheme = a.Scheme AND s.Plan = a.Plan AND s.Opt LIKE IFNULL(a.Opt, '') || '%' WHERE a.AppId = CAST(@id AS INTEGER) LIMIT 1;
SELECT 0 AS Error_Code, 'Folio created; the purchase awaits payment' AS Error_Message;
SELECT a.AppId AS ID, a.Acno, a.Fund, a.InvName, a.PAN, a.Scheme, a.Plan, a.Amount, t.Ihno, t.Status
  FROM newpur_apps a LEFT JOIN transactions t ON t.RefNo = 'NP' || a.AppId WHERE a.AppId = CAST(@id AS INTEGER);
-- END IF

-- PROCEDURE KTrack_New_SIP_registration_save_V17
-- IF NOT EXISTS (SELECT 1 FROM newpur_apps WHERE AppId = CAST(@id AS INTEGER) AND Acno IS NOT NULL)
SELECT 1 AS Error_Code, 'The application has no folio yet' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM newpur_apps WHERE AppId = CAST(@id AS INTEGER) AND Acno IS NOT NULL)
INSERT INTO sips (Fund, Acno, Scheme, Plan, Opt, Amount, Frequency, StartDate, EndDate, SipDay, Status, ARN)
SELECT a.Fund, a.Acno, s.Scheme, s.Plan, s.Opt, a.Amount, 'Monthly', date('now', 'start of month', '+1 month', '+' || (CAST(strftime('%d', 'now') AS INTEGER) - 1) || ' days'),
       date('now', 'start of month', '+12 months', '+' || (CAST(strftime('%d', 'now') AS INTEGER) - 1) || ' days'), CAST(strftime('%d', 'now') AS INTEGER), 'Pending', IFNULL(a.ARN, '')
  FROM newpur_apps a JOIN schemes s ON s.Fund = a.Fund AND s.Scheme = a.Scheme AND s.Plan = a.Plan AND s.Opt LIKE IFNULL(a.Opt, '') || '%' WHERE a.AppId = CAST(@id AS INTEGER) LIMIT 1;
SELECT 0 AS Error_Code, 'SIP registered for the new folio' AS Error_Message;
SELECT SipId AS ID, @TranType AS TranType, Acno, Scheme, Plan, Amount, StartDate, EndDate, Status FROM sips WHERE SipId = last_insert_rowid();
-- END IF
