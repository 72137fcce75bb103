-- Statements, capital gains, valuation and transaction reports, mail-backs, CAMS holdings.
-- A request is a row of statement_requests (queued, or printed now by the statement service).

-- PROCEDURE valnetia_InsertSOArequestv13_V17
-- IF EXISTS (SELECT 1 FROM folios WHERE Email = @i_Emailid AND (TRIM(@i_soaflag) <> 'C' OR PAN = @i_pan) AND (TRIM(@i_soaflag) <> 'O' OR Acno = @i_folio))
INSERT INTO statement_requests (Kind, Fund, Folio, PAN, Email, Pwd, FromDate, ToDate, ReqBy, UserID)
VALUES ('SOA', @i_FUND, @i_folio, @i_pan, @i_Emailid, @i_soapwd, @i_Fromdate, @I_ToDate, @i_reqby, @i_Userid);
SELECT 0 AS Error_Code, 'Request ' || last_insert_rowid() || ' registered: the statement will be mailed to ' || @i_Emailid AS Error_Message;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Email = @i_Emailid AND (TRIM(@i_soaflag) <> 'C' OR PAN = @i_pan) AND (TRIM(@i_soaflag) <> 'O' OR Acno = @i_folio))
SELECT 1 AS Error_Code, 'No folio is registered with these details' AS Error_Message;
-- END IF

-- PROCEDURE mfstrack_InsertSOArequest_smartService
-- IF EXISTS (SELECT 1 FROM folios WHERE Email = @i_Emailid AND (IFNULL(@i_folio, 0) = 0 OR Acno = @i_folio))
INSERT INTO statement_requests (Kind, Folio, PAN, Email, Pwd, ReqBy, UserID, Remarks)
VALUES ('SOA', @i_folio, @i_pan, @i_Emailid, @i_soapwd, @reqBy, @i_Userid, @remarks);
SELECT 0 AS Error_Code, 'Your statement request is registered' AS Error_Message;
SELECT ReqNo, Email, Status FROM statement_requests WHERE ReqNo = last_insert_rowid();
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Email = @i_Emailid AND (IFNULL(@i_folio, 0) = 0 OR Acno = @i_folio))
SELECT 1 AS Error_Code, 'No folio is registered with these details' AS Error_Message;
SELECT NULL AS ReqNo;
-- END IF

-- PROCEDURE ktrack_ELSS
-- IF EXISTS (SELECT 1 FROM folios f JOIN holdings h ON h.Fund = f.Fund AND h.Acno = f.Acno JOIN schemes s ON s.Fund = h.Fund AND s.Scheme = h.Scheme AND s.Plan = h.Plan AND s.Opt = h.Opt WHERE s.AssetClass = 'ELSS' AND f.Email = @i_Emailid)
INSERT INTO statement_requests (Kind, Fund, Folio, PAN, Email, Pwd, FromDate, ToDate, ReqBy, UserID)
VALUES ('ELSS', @i_FUND, @i_folio, @i_pan, @i_Emailid, @i_soapwd, @i_Fromdate, @I_ToDate, @i_reqby, @i_Userid);
SELECT 0 AS Error_Code, 'Your ELSS statement request is registered' AS Error_Message, 'N' AS EncryptionFlag;
SELECT last_insert_rowid() AS ReqNo, f.Fund, f.Acno AS Folio, s.SchemeName, h.Units
  FROM folios f JOIN holdings h ON h.Fund = f.Fund AND h.Acno = f.Acno JOIN schemes s ON s.Fund = h.Fund AND s.Scheme = h.Scheme AND s.Plan = h.Plan AND s.Opt = h.Opt
 WHERE s.AssetClass = 'ELSS' AND f.Email = @i_Emailid;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios f JOIN holdings h ON h.Fund = f.Fund AND h.Acno = f.Acno JOIN schemes s ON s.Fund = h.Fund AND s.Scheme = h.Scheme AND s.Plan = h.Plan AND s.Opt = h.Opt WHERE s.AssetClass = 'ELSS' AND f.Email = @i_Emailid)
SELECT 1 AS Error_Code, 'No ELSS holdings found for ' || @i_Emailid AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE Mob_AcstMailbackReg
INSERT INTO statement_requests (Kind, Fund, Folio, Email, Pwd, FromDate, ToDate, ReqBy)
VALUES ('SOA', @fund, CAST(CAST(@acno AS INTEGER) AS TEXT), @emailid, @password, @fromdate, @todate, @arncode);
SELECT ReqNo, Fund, Folio, Email, Status FROM statement_requests WHERE ReqNo = last_insert_rowid();

-- PROCEDURE KBOLT_RetrieveSchemeDetails_V17
SELECT Acno, Scheme, Plan AS Pln, Opt, 'N' AS QcFlag, '' AS QcRemarks FROM holdings WHERE Fund = @fund AND Acno = @acno;

-- PROCEDURE AcstRefnoGeneration_V17
SELECT IFNULL(MAX(CAST(RefNo AS INTEGER)), 500000) + 1 AS RefNo FROM statement_requests;

-- PROCEDURE Ktrack_AcstRefnoGeneration
SELECT IFNULL(MAX(CAST(RefNo AS INTEGER)), 500000) + 1 AS RefNo FROM statement_requests;

-- PROCEDURE AcstRefnoGeneration
SELECT IFNULL(MAX(CAST(RefNo AS INTEGER)), 500000) + 1 AS Refno FROM statement_requests;

-- PROCEDURE KTRACK_InsertAcst_V17
INSERT INTO statement_requests (RefNo, Kind, Fund, Folio, Scheme, FromDate, ToDate, ReqBy, Status)
VALUES (@i_Refno, 'ACST', @i_Fund, @i_Acno, @i_Sch, @i_Fromdt, @i_Todt, @i_source, 'Printed');

-- PROCEDURE KTRACK_InsertAcst_kboltGo
INSERT INTO statement_requests (RefNo, Kind, Fund, Folio, Scheme, FromDate, ToDate, ReqBy, UserID, Status)
VALUES (@i_Refno, 'ACST', @i_Fund, @i_Acno, @i_Sch, @i_Fromdt, @i_Todt, @i_Source, @i_User, 'Printed');

-- PROCEDURE CAS_InsertRequest_prisavo
INSERT INTO statement_requests (Kind, PAN, Email, Pwd, FromDate, ToDate, ReqBy) VALUES ('CAS', @i_panno, @i_email, @i_password, @i_fromdate, @i_todate, @i_flag);

-- PROCEDURE CAS_InsertRequest_prisavoExcel
INSERT INTO statement_requests (Kind, PAN, Email, Pwd, FromDate, ToDate, ReqBy) VALUES ('CAS ' || @i_type, @i_panno, @i_email, @i_password, @i_fromdate, @i_todate, @i_flag);

-- PROCEDURE CAS_InsertRequest_new
INSERT INTO statement_requests (Kind, PAN, Email, Pwd, FromDate, ToDate, ReqBy) VALUES ('CAS', @i_panno, @i_email, @i_password, @i_fromdate, @i_todate, @i_queryflag);

-- PROCEDURE mailer_cannogetdata
-- IF EXISTS (SELECT 1 FROM mfu_cans WHERE CAN = @i_can)
INSERT INTO statement_requests (Kind, Folio, PAN, Email, Pwd, FromDate, ToDate)
SELECT 'CAN', c.CAN, c.PAN, (SELECT Email FROM folios WHERE PAN = c.PAN LIMIT 1), @i_password, @i_fromdate, @i_todate FROM mfu_cans c WHERE c.CAN = @i_can;
SELECT 'The statement of CAN ' || @i_can || ' will be mailed to ' || Email AS Error_message FROM statement_requests WHERE ReqNo = last_insert_rowid();
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM mfu_cans WHERE CAN = @i_can)
SELECT 'CAN ' || @i_can || ' is not registered with us' AS Error_message;
-- END IF

-- PROCEDURE Ktrack_mailer_cannogetdata
-- IF EXISTS (SELECT 1 FROM mfu_cans WHERE CAN = @i_can)
INSERT INTO statement_requests (Kind, Folio, PAN, Email, Pwd, FromDate, ToDate, ReqBy)
SELECT 'CAN', c.CAN, c.PAN, (SELECT Email FROM folios WHERE PAN = c.PAN LIMIT 1), @i_password, @i_fromdate, @i_todate, @i_source FROM mfu_cans c WHERE c.CAN = @i_can;
SELECT 0 AS Error_Code, 'Your CAN statement request is registered' AS Error_Message;
SELECT ReqNo, Folio AS CAN, Email, Status FROM statement_requests WHERE ReqNo = last_insert_rowid();
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM mfu_cans WHERE CAN = @i_can)
SELECT 1 AS Error_Code, 'CAN ' || @i_can || ' is not registered with us' AS Error_Message;
-- END IF

-- PROCEDURE WB99_GetNextRefno_Cons
INSERT OR IGNORE INTO ref_counters VALUES (@Ref_type, 1000);
UPDATE ref_counters SET LastNo = LastNo + 1 WHERE RefType = @Ref_type;
SELECT LastNo AS trno FROM ref_counters WHERE RefType = @Ref_type;

-- PROCEDURE Ktrack_WB99_GetNextRefno_Cons
INSERT OR IGNORE INTO ref_counters VALUES (@Ref_type, 1000);
UPDATE ref_counters SET LastNo = LastNo + 1 WHERE RefType = @Ref_type;
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT @Ref_type || LastNo AS Refno, LastNo AS trno FROM ref_counters WHERE RefType = @Ref_type;

-- PROCEDURE Karvymfs_247SplReports_Insert
-- IF EXISTS (SELECT 1 FROM folios WHERE Email = @Email OR PAN = @Email OR PAN = @PAN)
INSERT INTO statement_requests (RefNo, Kind, Fund, PAN, Email, Pwd, FromDate, ToDate, ReqBy)
VALUES (@refno, 'CG', @fund, @PAN, @Email, @zippwd, @stDt, @endDt, @trtype);
SELECT 0 AS Error_Code, 'Your capital gains statement request ' || @refno || ' is registered' AS Error_Message;
SELECT RefNo, Email, FromDate, ToDate, Status FROM statement_requests WHERE ReqNo = last_insert_rowid();
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Email = @Email OR PAN = @Email OR PAN = @PAN)
SELECT 1 AS Error_Code, 'Email id / PAN is not registered with us' AS Error_Message;
SELECT NULL AS RefNo;
-- END IF

-- PROCEDURE Ktrack_KARVYMFS_247SPLREPORTS_INSERT
-- IF EXISTS (SELECT 1 FROM folios WHERE Email = @EMAIL OR PAN = @PAN)
INSERT INTO statement_requests (RefNo, Kind, Fund, PAN, Email, FromDate, ToDate, ReqBy)
VALUES (@REFNO, 'CG', @FUND, @PAN, @EMAIL, @STDT, @ENDDT, @TRTYPE);
SELECT 0 AS Error_Code, 'Your capital gains statement request is registered' AS Error_Message;
SELECT ReqNo, RefNo, Email, Status FROM statement_requests WHERE ReqNo = last_insert_rowid();
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Email = @EMAIL OR PAN = @PAN)
SELECT 1 AS Error_Code, 'Email id / PAN is not registered with us' AS Error_Message;
-- END IF

-- PROCEDURE getEmailID
SELECT f.Acno, f.InvName, IFNULL(f.Email, '') AS email FROM (SELECT 1) LEFT JOIN folios f ON f.Acno = CAST(CAST(@acno AS INTEGER) AS TEXT);

-- PROCEDURE Karvymfs_RetrieveSchemeDetails
SELECT Scheme, Plan AS pln, Opt AS opt FROM holdings WHERE Fund = @fund AND Acno = @acno;

-- PROCEDURE InsertAcstcaptialgain
INSERT INTO statement_requests (RefNo, Kind, Fund, Folio, Scheme, FromDate, ToDate, Status)
VALUES (@i_Refno, 'CG', @i_Fund, CAST(CAST(@i_Acno AS INTEGER) AS TEXT), @i_Sch, @i_Fromdt, @i_Todt, 'Printed');

-- PROCEDURE kmfs_mailback_details
SELECT f.Acno AS [Folio numbers], f.InvName AS [Investor name], u.FundName AS [fund name]
  FROM folios f JOIN funds u ON u.Fund = f.Fund WHERE f.Fund = @fund AND f.Acno = @folio;

-- PROCEDURE ktrack_inv_capitalgainslog
UPDATE statement_requests SET Status = 'Mailed', Pwd = @pwd WHERE Kind = 'CG' AND Fund = @fundcode AND Folio = @folio AND Status = 'Printed';
SELECT 0 AS ErrorCode, 'The capital gains statement of folio ' || @folio || ' has been mailed to ' || Email AS Message
  FROM folios WHERE Fund = @fundcode AND Acno = @folio;

-- PROCEDURE kmfs_Grandfathered_Navstmt
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @PAN AND Email = @EmailId)
INSERT INTO statement_requests (Kind, PAN, Email, Pwd, ReqBy) VALUES ('GF', @PAN, @EmailId, @PWD, @ip);
SELECT 0 AS ErrorCode, 'The grandfathered NAV statement will be mailed to ' || @EmailId AS Message, last_insert_rowid() AS ReqNo;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @PAN AND Email = @EmailId)
SELECT 1 AS ErrorCode, 'PAN and email id do not match our records' AS Message;
-- END IF

-- PROCEDURE SET_Mailback_PortfolioDetails
-- IF EXISTS (SELECT 1 FROM folios WHERE Email = @Emailid AND (IFNULL(@PAN, '') = '' OR PAN = @PAN))
INSERT INTO statement_requests (Kind, Fund, PAN, Email, Pwd, ReqBy) VALUES ('PV', @Fund, @PAN, @Emailid, @Password, @PageType);
SELECT 0 AS Error_Code, 'Your portfolio valuation will be mailed to ' || @Emailid AS Error_Message, last_insert_rowid() AS ReqNo;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Email = @Emailid AND (IFNULL(@PAN, '') = '' OR PAN = @PAN))
SELECT 1 AS Error_Code, 'Email id / PAN is not registered with us' AS Error_Message;
-- END IF

-- PROCEDURE SET_Mailback_PortfolioDetailsnew
-- IF EXISTS (SELECT 1 FROM folios WHERE Email = @Emailid AND (IFNULL(@PAN, '') = '' OR PAN = @PAN))
INSERT INTO statement_requests (Kind, Fund, PAN, Email, Pwd, FromDate, ToDate, ReqBy) VALUES ('PV', @Fund, @PAN, @Emailid, @Password, @fromdate, @todate, @PageType);
SELECT 0 AS Error_Code, 'Your portfolio valuation will be mailed to ' || @Emailid AS Error_Message;
SELECT f.Fund, f.Acno AS Folio, s.SchemeName, h.Units, s.NAV, ROUND(h.Units * s.NAV, 2) AS CurrentValue
  FROM folios f JOIN holdings h ON h.Fund = f.Fund AND h.Acno = f.Acno JOIN schemes s ON s.Fund = h.Fund AND s.Scheme = h.Scheme AND s.Plan = h.Plan AND s.Opt = h.Opt
 WHERE f.Email = @Emailid AND (IFNULL(@PAN, '') = '' OR f.PAN = @PAN) ORDER BY f.Fund, s.SchemeName;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Email = @Emailid AND (IFNULL(@PAN, '') = '' OR PAN = @PAN))
SELECT 1 AS Error_Code, 'Email id / PAN is not registered with us' AS Error_Message;
-- END IF

-- PROCEDURE Karvymfs_invtransreport
INSERT INTO statement_requests (RefNo, Kind, Fund, Email, Pwd, FromDate, ToDate, ReqBy) VALUES (@refno, 'TR', @funds, @reqname, @pwd, @fdt, @tdt, @reqtype);
SELECT ReqNo, RefNo, Fund AS Funds, Email, FromDate, ToDate, Status FROM statement_requests WHERE ReqNo = last_insert_rowid();

-- PROCEDURE Karvymfs_emailpan_funds
SELECT DISTINCT f.Fund, u.FundName FROM folios f JOIN funds u ON u.Fund = f.Fund
 WHERE (@opt = 'E' AND f.Email = @email) OR (@opt <> 'E' AND f.PAN = @PAN) ORDER BY f.Fund;

-- PROCEDURE ValneTia__MobileRepLogVer13
-- IF EXISTS (SELECT 1 FROM statement_requests r JOIN inv_users u ON u.UserID = @Uid AND (r.UserID = u.UserID OR r.Email = u.Email))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT r.ReqNo, r.Kind AS ReportType, r.Fund, r.Folio, r.FromDate, r.ToDate, r.Status, r.ReqDate
  FROM statement_requests r JOIN inv_users u ON u.UserID = @Uid AND (r.UserID = u.UserID OR r.Email = u.Email)
 WHERE IFNULL(@iFromDate, '') = '' OR date(r.ReqDate) >= CASE WHEN @iFromDate LIKE '__/__/____' THEN substr(@iFromDate, 7, 4) || '-' || substr(@iFromDate, 4, 2) || '-' || substr(@iFromDate, 1, 2) ELSE @iFromDate END
 ORDER BY r.ReqNo DESC;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM statement_requests r JOIN inv_users u ON u.UserID = @Uid AND (r.UserID = u.UserID OR r.Email = u.Email))
SELECT 1 AS Error_Code, 'No mail-back requests found' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_frequent_mailback_request
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT r.Kind AS ReportType, COUNT(*) AS Requests, MAX(r.ReqDate) AS LastRequested
  FROM statement_requests r JOIN inv_users u ON u.UserID = @uid AND (r.UserID = u.UserID OR r.Email = u.Email)
 GROUP BY r.Kind ORDER BY COUNT(*) DESC, r.Kind;

-- PROCEDURE ktrack_get_email_bypan
SELECT CASE WHEN EXISTS (SELECT 1 FROM folios WHERE PAN = @pan) THEN 0 ELSE 1 END AS Error_Code,
       CASE WHEN EXISTS (SELECT 1 FROM folios WHERE PAN = @pan) THEN 'Success' ELSE 'PAN is not registered with us' END AS Error_Message;
SELECT DISTINCT Email AS email FROM folios WHERE PAN = @pan AND IFNULL(Email, '') <> '';

-- PROCEDURE ktrack_cams_data
-- The CAMS holdings come as <Holding PAN=".." .. /> elements; turned into JSON, one row each.
-- IF instr(@params, '<Holding ') > 0
INSERT OR REPLACE INTO cams_holdings (PAN, Email, AMC, Folio, Scheme, Units, NAV)
SELECT json_extract(value, '$.PAN'), json_extract(value, '$.Email'), json_extract(value, '$.AMC'), json_extract(value, '$.Folio'),
       json_extract(value, '$.Scheme'), json_extract(value, '$.Units'), json_extract(value, '$.NAV')
  FROM json_each('[{"' || replace(replace(replace(replace(replace(replace(
       substr(@params, instr(@params, '<Holding ') + 9), '</Statement>', ''), ' />', '/>'), '/><Holding ', '},{"'), '/>', '}'), '="', '":"'), '" ', '","') || ']');
-- END IF

-- PROCEDURE ktrack_consolidated_portfolio
SELECT CASE WHEN EXISTS (SELECT 1 FROM folios WHERE PAN = @pan) THEN 0 ELSE 1 END AS Error_Code,
       CASE WHEN EXISTS (SELECT 1 FROM folios WHERE PAN = @pan) THEN 'Success' ELSE 'PAN is not registered with us' END AS Error_Message, 'N' AS EncryptionFlag;
SELECT Source, COUNT(*) AS Schemes, ROUND(SUM(Value), 2) AS CurrentValue FROM (
  SELECT 'Registrar' AS Source, h.Units * s.NAV AS Value FROM folios f JOIN holdings h ON h.Fund = f.Fund AND h.Acno = f.Acno
    JOIN schemes s ON s.Fund = h.Fund AND s.Scheme = h.Scheme AND s.Plan = h.Plan AND s.Opt = h.Opt WHERE f.PAN = @pan
  UNION ALL SELECT 'CAMS', Units * NAV FROM cams_holdings WHERE PAN = @pan) GROUP BY Source ORDER BY Source DESC;
SELECT u.FundName AS AMC, f.Acno AS Folio, 'Registrar' AS Source FROM folios f JOIN funds u ON u.Fund = f.Fund WHERE f.PAN = @pan
UNION ALL SELECT DISTINCT AMC, Folio, 'CAMS' FROM cams_holdings WHERE PAN = @pan;
SELECT f.Acno AS Folio, s.SchemeName AS Scheme, h.Units, s.NAV, ROUND(h.Units * s.NAV, 2) AS CurrentValue FROM folios f JOIN holdings h ON h.Fund = f.Fund AND h.Acno = f.Acno
  JOIN schemes s ON s.Fund = h.Fund AND s.Scheme = h.Scheme AND s.Plan = h.Plan AND s.Opt = h.Opt WHERE f.PAN = @pan
UNION ALL SELECT Folio, Scheme, Units, NAV, ROUND(Units * NAV, 2) FROM cams_holdings WHERE PAN = @pan;
SELECT Acno AS Folio, TrType, TrDate, Amount, Units, NAV FROM transactions
 WHERE PAN = @pan AND (IFNULL(@Fromdate, '') = '' OR TrDate >= @Fromdate) AND (IFNULL(@Todate, '') = '' OR TrDate <= @Todate) ORDER BY TrDate;
