-- Register, view, cancel and pause SIPs (table sips; a cancellation or pause is also a
-- transaction, TrType SIPC / PAUS, awaiting the investor's confirmation through the mailed link).
-- Dates in and out are yyyy-mm-dd, except CalcSIPEnddt's answer (dd/mm/yyyy, as the app shows it).

-- PROCEDURE ktrack_sip_registration_V17
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @folio)
SELECT 1 AS Error_Code, 'Invalid folio' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @folio) AND NOT EXISTS (SELECT 1 FROM schemes WHERE Fund = @fund AND @SchemeCode IN (Scheme, Scheme || Plan) AND Opt LIKE IFNULL(@Option, '') || '%' AND SIPAllowed = 'Y' AND MinSIPAmt <= CAST(@InstAmount AS REAL))
SELECT 2 AS Error_Code, 'Scheme not open for SIP or amount below the minimum SIP amount' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @folio) AND EXISTS (SELECT 1 FROM schemes WHERE Fund = @fund AND @SchemeCode IN (Scheme, Scheme || Plan) AND Opt LIKE IFNULL(@Option, '') || '%' AND SIPAllowed = 'Y' AND MinSIPAmt <= CAST(@InstAmount AS REAL))
INSERT INTO sips (Fund, Acno, Scheme, Plan, Opt, Amount, Frequency, StartDate, EndDate, SipDay, Status, ARN)
SELECT Fund, @folio, Scheme, Plan, Opt, CAST(@InstAmount AS REAL), @frequency, IFNULL(date(@SIPStartDate), date('now')),
       CASE WHEN @PerpetialSIP = 'Y' THEN '2099-12-31' WHEN @SIPEndDate IS NOT NULL THEN date(@SIPEndDate)
            ELSE date(IFNULL(date(@SIPStartDate), date('now')), '+' || (CAST(@NoofInstalment AS INTEGER) - 1) || ' months') END,
       CAST(@SIPday AS INTEGER), 'Pending', IFNULL(@brokercode, '')
  FROM schemes WHERE Fund = @fund AND @SchemeCode IN (Scheme, Scheme || Plan) AND Opt LIKE IFNULL(@Option, '') || '%' LIMIT 1;
SELECT 0 AS Error_Code, 'SIP registered; the investor confirms it through the link sent' AS Error_Message;
SELECT s.SipId AS ID, s.SipId AS refno, 'ISIP' AS trtype, f.PAN AS pan, f.PAN AS panno, s.Fund AS dd_fund, s.Acno AS acno,
       s.Scheme, s.Plan AS Pln, s.Opt, c.SchemeName AS scheme_desc, s.Amount, s.StartDate AS dd_sipstartdt, s.EndDate AS dd_sipenddt,
       f.InvName AS invname, f.Email AS email, s.ARN AS arncode, d.Name AS abm_name, d.Email AS agentemail
  FROM sips s JOIN folios f ON f.Fund = s.Fund AND f.Acno = s.Acno JOIN schemes c ON c.Fund = s.Fund AND c.Scheme = s.Scheme AND c.Plan = s.Plan AND c.Opt = s.Opt
  LEFT JOIN distributors d ON d.ARN = s.ARN WHERE s.SipId = last_insert_rowid();
-- END IF

-- PROCEDURE ktrack_ISIP_EndDate_V17
-- IF UPPER(@Frequency) IN ('MONTHLY', 'QUARTERLY', 'WEEKLY') AND @Installments >= 1
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT strftime('%d/%m/%Y', CASE UPPER(@Frequency) WHEN 'MONTHLY' THEN date(sd, '+' || (@Installments - 1) || ' months')
         WHEN 'QUARTERLY' THEN date(sd, '+' || ((@Installments - 1) * 3) || ' months') ELSE date(sd, '+' || ((@Installments - 1) * 7) || ' days') END) AS SIPEndDate
  FROM (SELECT printf('%04d-%02d-%02d', @StartDate / 10000, @StartDate / 100 % 100, @StartDate % 100) AS sd);
-- END IF
-- IF NOT (UPPER(@Frequency) IN ('MONTHLY', 'QUARTERLY', 'WEEKLY') AND @Installments >= 1)
SELECT 1 AS Error_Code, 'Invalid frequency or number of installments' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_get_sipfundsdetails_Yearflag
-- IF EXISTS (SELECT 1 FROM sips s JOIN folios f ON f.Fund = s.Fund AND f.Acno = s.Acno WHERE f.PAN = @pan AND IFNULL(@i_customfund, '') IN ('', s.Fund) AND (LENGTH(@Yearflag) <> 4 OR @Yearflag BETWEEN substr(s.StartDate, 1, 4) AND substr(s.EndDate, 1, 4)))
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT s.SipId AS Ihno, s.Fund, u.FundName, s.Acno, s.Scheme, s.Plan, s.Opt, c.SchemeName, s.Amount, s.Frequency, s.SipDay,
       s.StartDate, s.EndDate, s.Status, s.PauseFrom, s.PauseTo, s.ARN
  FROM sips s JOIN folios f ON f.Fund = s.Fund AND f.Acno = s.Acno JOIN funds u ON u.Fund = s.Fund
  JOIN schemes c ON c.Fund = s.Fund AND c.Scheme = s.Scheme AND c.Plan = s.Plan AND c.Opt = s.Opt
 WHERE f.PAN = @pan AND IFNULL(@i_customfund, '') IN ('', s.Fund) AND (LENGTH(@Yearflag) <> 4 OR @Yearflag BETWEEN substr(s.StartDate, 1, 4) AND substr(s.EndDate, 1, 4))
 ORDER BY s.SipId;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM sips s JOIN folios f ON f.Fund = s.Fund AND f.Acno = s.Acno WHERE f.PAN = @pan AND IFNULL(@i_customfund, '') IN ('', s.Fund) AND (LENGTH(@Yearflag) <> 4 OR @Yearflag BETWEEN substr(s.StartDate, 1, 4) AND substr(s.EndDate, 1, 4)))
SELECT 1 AS Error_Code, 'No SIPs found' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE ktrack_get_sipfundsdetailsfortoday
-- IF EXISTS (SELECT 1 FROM sips s JOIN folios f ON f.Fund = s.Fund AND f.Acno = s.Acno WHERE f.PAN = @pan AND s.Status = 'Active' AND s.SipDay = CAST(strftime('%d', 'now') AS INTEGER) AND date('now') BETWEEN s.StartDate AND s.EndDate)
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT s.SipId AS Ihno, s.Fund, s.Acno, s.Scheme, s.Plan, s.Opt, c.SchemeName, s.Amount, date('now') AS DueDate
  FROM sips s JOIN folios f ON f.Fund = s.Fund AND f.Acno = s.Acno JOIN schemes c ON c.Fund = s.Fund AND c.Scheme = s.Scheme AND c.Plan = s.Plan AND c.Opt = s.Opt
 WHERE f.PAN = @pan AND s.Status = 'Active' AND s.SipDay = CAST(strftime('%d', 'now') AS INTEGER) AND date('now') BETWEEN s.StartDate AND s.EndDate ORDER BY s.SipId;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM sips s JOIN folios f ON f.Fund = s.Fund AND f.Acno = s.Acno WHERE f.PAN = @pan AND s.Status = 'Active' AND s.SipDay = CAST(strftime('%d', 'now') AS INTEGER) AND date('now') BETWEEN s.StartDate AND s.EndDate)
SELECT 1 AS Error_Code, 'No SIP instalment falls due today' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE ktrack_getfoliosforsipcancilation
-- IF EXISTS (SELECT 1 FROM sips s JOIN folios f ON f.Fund = s.Fund AND f.Acno = s.Acno WHERE s.Fund = @fund AND f.PAN = @pan AND s.Status IN ('Active', 'Paused'))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT s.SipId AS Ihno, s.Acno, s.Scheme, s.Plan, s.Opt, c.SchemeName, s.Amount, s.Frequency, s.StartDate, s.EndDate, s.Status, s.ARN
  FROM sips s JOIN folios f ON f.Fund = s.Fund AND f.Acno = s.Acno JOIN schemes c ON c.Fund = s.Fund AND c.Scheme = s.Scheme AND c.Plan = s.Plan AND c.Opt = s.Opt
 WHERE s.Fund = @fund AND f.PAN = @pan AND s.Status IN ('Active', 'Paused') ORDER BY s.SipId;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM sips s JOIN folios f ON f.Fund = s.Fund AND f.Acno = s.Acno WHERE s.Fund = @fund AND f.PAN = @pan AND s.Status IN ('Active', 'Paused'))
SELECT 1 AS Error_Code, 'No SIPs to cancel for this PAN' AS Error_Message;
-- END IF

-- PROCEDURE KTRACK_SysCancellation_NET
-- IF NOT EXISTS (SELECT 1 FROM sips WHERE Fund = @i_fund AND Acno = @i_acno AND Scheme = @i_scheme AND Plan = @i_plan AND Status IN ('Active', 'Paused'))
SELECT 1 AS Error_Code, 'No active SIP found for the folio and scheme' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM sips WHERE Fund = @i_fund AND Acno = @i_acno AND Scheme = @i_scheme AND Plan = @i_plan AND Status IN ('Active', 'Paused'))
INSERT INTO transactions (Fund, Acno, Scheme, Plan, Opt, PAN, TrType, TrDate, Amount, Units, NAV, Status, RefNo, ARN, Mode)
SELECT s.Fund, s.Acno, s.Scheme, s.Plan, s.Opt, f.PAN, @i_trtype, date('now'), s.Amount, 0, 0, 'Pending', 'SIP' || s.SipId, s.ARN, 'Online'
  FROM sips s JOIN folios f ON f.Fund = s.Fund AND f.Acno = s.Acno
 WHERE s.Fund = @i_fund AND s.Acno = @i_acno AND s.Scheme = @i_scheme AND s.Plan = @i_plan AND s.Status IN ('Active', 'Paused') LIMIT 1;
UPDATE sips SET Status = 'Cancelled' WHERE Fund = @i_fund AND Acno = @i_acno AND Scheme = @i_scheme AND Plan = @i_plan AND Status IN ('Active', 'Paused');
SELECT 0 AS Error_Code, 'SIP cancellation registered' AS Error_Message;
SELECT t.Ihno AS appno, t.Ihno AS ihno, f.InvName AS lname, datetime('now') AS entdate, IFNULL(d.Name, '') AS Aname, t.ARN AS dd_agent, IFNULL(d.Email, '') AS Agentmail,
       t.Acno AS acno, t.TrType AS trtype, t.Scheme AS scheme, t.Plan AS pln, t.Opt AS opt, c.SchemeName AS scheme_desc, t.Amount AS amt, s.StartDate AS fromdt,
       date('now') AS todate, '' AS urnnumber, f.Email AS email, f.Mobile AS mobile, s.Frequency AS frequency, f.PAN
  FROM transactions t JOIN folios f ON f.Fund = t.Fund AND f.Acno = t.Acno JOIN sips s ON 'SIP' || s.SipId = t.RefNo
  JOIN schemes c ON c.Fund = t.Fund AND c.Scheme = t.Scheme AND c.Plan = t.Plan AND c.Opt = t.Opt LEFT JOIN distributors d ON d.ARN = t.ARN
 WHERE t.Ihno = (SELECT MAX(Ihno) FROM transactions);
-- END IF

-- PROCEDURE Ktrack_Dist_SipCancellation
-- IF NOT EXISTS (SELECT 1 FROM sips s JOIN folios f ON f.Fund = s.Fund AND f.Acno = s.Acno WHERE s.SipId = CAST(@Ihno AS INTEGER) AND s.Fund = @Fund AND f.PAN = @pan AND s.ARN = @Agent AND s.Status IN ('Active', 'Paused'))
SELECT 1 AS Error_Code, 'No active SIP of this investor through your ARN' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM sips s JOIN folios f ON f.Fund = s.Fund AND f.Acno = s.Acno WHERE s.SipId = CAST(@Ihno AS INTEGER) AND s.Fund = @Fund AND f.PAN = @pan AND s.ARN = @Agent AND s.Status IN ('Active', 'Paused'))
INSERT INTO transactions (Fund, Acno, Scheme, Plan, Opt, PAN, TrType, TrDate, Amount, Units, NAV, Status, RefNo, ARN, Mode)
SELECT Fund, Acno, Scheme, Plan, Opt, @pan, @Trtype, date('now'), Amount, 0, 0, 'Awaiting investor confirmation', 'SIP' || SipId, ARN, 'Distributor'
  FROM sips WHERE SipId = CAST(@Ihno AS INTEGER);
SELECT 0 AS Error_Code, 'SIP cancellation sent to the investor for confirmation' AS Error_Message;
SELECT t.Ihno AS appno, t.Ihno AS ihno, f.InvName AS lname, datetime('now') AS entdate, d.Name AS Aname, t.ARN AS dd_agent, d.Email AS Agentmail,
       t.Acno AS acno, t.TrType AS trtype, t.Scheme AS scheme, t.Plan AS pln, t.Opt AS opt, c.SchemeName AS scheme_desc, t.Amount AS amt, s.StartDate AS fromdt,
       s.EndDate AS todate, '' AS urnnumber, f.Email AS email, f.Mobile AS mobile, s.Frequency AS frequency
  FROM transactions t JOIN folios f ON f.Fund = t.Fund AND f.Acno = t.Acno JOIN sips s ON s.SipId = CAST(@Ihno AS INTEGER)
  JOIN schemes c ON c.Fund = t.Fund AND c.Scheme = t.Scheme AND c.Plan = t.Plan AND c.Opt = t.Opt JOIN distributors d ON d.ARN = t.ARN
 WHERE t.Ihno = (SELECT MAX(Ihno) FROM transactions);
-- END IF

-- PROCEDURE Ktrack_SIPCancellationReportingdet_Revised
-- IF EXISTS (SELECT 1 FROM transactions WHERE Fund = @fund AND Acno = @acno AND TrType = @trtype)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT Ihno, TrDate, Scheme, Plan, Opt, Amount, Status, RefNo, ARN FROM transactions WHERE Fund = @fund AND Acno = @acno AND TrType = @trtype ORDER BY Ihno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM transactions WHERE Fund = @fund AND Acno = @acno AND TrType = @trtype)
SELECT 1 AS Error_Code, 'No cancellations found for the folio' AS Error_Message;
-- END IF

-- PROCEDURE SIPCancellationReportingdet_Revised
-- IF EXISTS (SELECT 1 FROM sips WHERE Fund = @fund AND Acno = @acno AND Status = 'Paused')
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT s.SipId AS Ihno, s.Scheme, s.Plan, s.Opt, c.SchemeName, s.Amount, s.Status, s.PauseFrom, s.PauseTo, @trtype AS trtype
  FROM sips s JOIN schemes c ON c.Fund = s.Fund AND c.Scheme = s.Scheme AND c.Plan = s.Plan AND c.Opt = s.Opt
 WHERE s.Fund = @fund AND s.Acno = @acno AND s.Status = 'Paused' ORDER BY s.SipId;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM sips WHERE Fund = @fund AND Acno = @acno AND Status = 'Paused')
SELECT 1 AS Error_Code, 'No paused SIPs in the folio' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_PauseSIPValidations
-- IF NOT EXISTS (SELECT 1 FROM sips WHERE SipId = CAST(@SIPRegIhno AS INTEGER) AND Fund = @fund AND Acno = @Acno AND Status = 'Active')
SELECT 1 AS Error_Code, 'No active SIP found' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM sips WHERE SipId = CAST(@SIPRegIhno AS INTEGER) AND Fund = @fund AND Acno = @Acno AND Status = 'Active') AND NOT (date(@PauseSIPStartdt) > date('now') AND date(@PauseSIPEnddt) >= date(@PauseSIPStartdt) AND date(@PauseSIPEnddt) <= (SELECT EndDate FROM sips WHERE SipId = CAST(@SIPRegIhno AS INTEGER)))
SELECT 2 AS Error_Code, 'The pause must start after today and end within the SIP period' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM sips WHERE SipId = CAST(@SIPRegIhno AS INTEGER) AND Fund = @fund AND Acno = @Acno AND Status = 'Active') AND date(@PauseSIPStartdt) > date('now') AND date(@PauseSIPEnddt) >= date(@PauseSIPStartdt) AND date(@PauseSIPEnddt) <= (SELECT EndDate FROM sips WHERE SipId = CAST(@SIPRegIhno AS INTEGER))
SELECT 0 AS Error_Code, 'Pause dates are valid' AS Error_Message;
SELECT SipId AS Ihno, Scheme, Plan, date(@PauseSIPStartdt) AS PauseFrom, date(@PauseSIPEnddt) AS PauseTo FROM sips WHERE SipId = CAST(@SIPRegIhno AS INTEGER);
-- END IF

-- PROCEDURE ktrack_PauseSIPEnddateDecider
-- IF CAST(@CNT AS INTEGER) BETWEEN 1 AND 6 AND date(@Stardt) IS NOT NULL
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT date(@Stardt, '+' || (CAST(@CNT AS INTEGER) - 1) || ' months') AS PauseEndDate;
-- END IF
-- IF NOT (CAST(@CNT AS INTEGER) BETWEEN 1 AND 6 AND date(@Stardt) IS NOT NULL)
SELECT 1 AS Error_Code, 'A SIP can be paused for 1 to 6 instalments' AS Error_Message;
-- END IF

-- PROCEDURE Ktrack_sippausedate
-- IF EXISTS (SELECT 1 FROM sips WHERE SipId = CAST(@ihno AS INTEGER) AND Fund = @fund AND Status = 'Active')
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT date('now', 'start of month', '+' || n || ' months', '+' || (SipDay - 1) || ' days') AS PauseStartDate
  FROM sips, (SELECT 1 AS n UNION ALL SELECT 2 UNION ALL SELECT 3) WHERE SipId = CAST(@ihno AS INTEGER) ORDER BY n;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM sips WHERE SipId = CAST(@ihno AS INTEGER) AND Fund = @fund AND Status = 'Active')
SELECT 1 AS Error_Code, 'No active SIP found' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_Modifysip
-- IF NOT EXISTS (SELECT 1 FROM sips WHERE Fund = @i_fund AND Acno = @i_acno AND Scheme = @i_old_scheme AND Plan = @i_old_plan AND Status = 'Active')
SELECT 1 AS Error_Code, 'No active SIP found for the folio and scheme' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM sips WHERE Fund = @i_fund AND Acno = @i_acno AND Scheme = @i_old_scheme AND Plan = @i_old_plan AND Status = 'Active')
INSERT INTO transactions (Fund, Acno, Scheme, Plan, Opt, PAN, TrType, TrDate, Amount, Units, NAV, Status, RefNo, ARN, Mode)
SELECT s.Fund, s.Acno, s.Scheme, s.Plan, s.Opt, f.PAN, @i_trtype, date('now'), s.Amount, 0, 0, 'Pending', 'SIP' || s.SipId, s.ARN, 'Online'
  FROM sips s JOIN folios f ON f.Fund = s.Fund AND f.Acno = s.Acno
 WHERE s.Fund = @i_fund AND s.Acno = @i_acno AND s.Scheme = @i_old_scheme AND s.Plan = @i_old_plan AND s.Status = 'Active' LIMIT 1;
UPDATE sips SET Status = 'Paused', PauseFrom = date(@i_Sipstdt), PauseTo = date(@i_Sipenddt)
 WHERE Fund = @i_fund AND Acno = @i_acno AND Scheme = @i_old_scheme AND Plan = @i_old_plan AND Status = 'Active';
SELECT 0 AS Error_Code, 'SIP pause registered' AS Error_Message;
SELECT t.Ihno AS refno, t.TrType AS trtype, t.PAN AS Panno, t.Fund AS fund, t.Acno AS acno, f.InvName AS invname, t.Scheme, t.Plan AS Pln, t.Opt,
       c.SchemeName AS scheme_desc, t.Amount, t.ARN AS arncode, d.Name AS abm_name, d.Email AS agentmailid,
       date(@i_Sipstdt) AS sippausesrtdt, date(@i_Sipenddt) AS sippauseentdt, t.TrDate AS initiatedon
  FROM transactions t JOIN folios f ON f.Fund = t.Fund AND f.Acno = t.Acno JOIN schemes c ON c.Fund = t.Fund AND c.Scheme = t.Scheme AND c.Plan = t.Plan AND c.Opt = t.Opt
  LEFT JOIN distributors d ON d.ARN = t.ARN WHERE t.Ihno = (SELECT MAX(Ihno) FROM transactions);
-- END IF
