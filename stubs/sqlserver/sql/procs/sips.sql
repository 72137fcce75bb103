-- J31-J34: register, view, cancel and pause SIPs (table sips; a cancellation or pause is also a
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
