-- Tables of the SQL Server stand-in, in SQLite's SQL: CREATE TABLE IF NOT EXISTS ...
-- Run once at each start on a fresh database, before seed.sql.

-- The service's request/response log (SmartService_InserLogRequest): a REQ row per call, a RES
-- row per answer pointing back at its REQ row.
CREATE TABLE IF NOT EXISTS smartservice_log (
    KMR_Slno INTEGER PRIMARY KEY AUTOINCREMENT,
    Fund TEXT, Request TEXT, Response TEXT, ReqSlno TEXT, ReqRes TEXT, Response_Flag TEXT,
    Appno TEXT, Refno TEXT, Remarks TEXT,
    LogDate TEXT DEFAULT (datetime('now'))
);

-- The error log (ktrack_InsertApiErrorLog).
CREATE TABLE IF NOT EXISTS api_error_log (
    Slno INTEGER PRIMARY KEY AUTOINCREMENT,
    ErrorRef TEXT, ErrorIn TEXT, ErrorDate TEXT, ErrorDesc TEXT, OtherInfo TEXT, ParameterInfo TEXT, ModuleName TEXT
);

-- Online accounts of investors. Passwd holds the password as the service sends it (after
-- GetConvertedLogin).
CREATE TABLE IF NOT EXISTS inv_users (
    UserID TEXT PRIMARY KEY COLLATE NOCASE,
    Passwd TEXT, InvName TEXT, PAN TEXT, Email TEXT COLLATE NOCASE, Mobile TEXT, CustomFund TEXT,
    LastLogin TEXT, LastIMEI TEXT, LastOS TEXT,
    ResetOTP TEXT, OnlinePIN TEXT, PdfPwd TEXT, Refno TEXT
);

-- Custom funds and the name their mails are signed with (GetCustomFundDesc).
CREATE TABLE IF NOT EXISTS custom_funds (CustomFund TEXT PRIMARY KEY, FundDesc TEXT);

-- Shared by many jobs: funds, schemes, folios, holdings, transactions, SIPs, distributors, NAVs,
-- bank branches. A job's own tables follow further down.
CREATE TABLE IF NOT EXISTS funds (Fund TEXT PRIMARY KEY, FundName TEXT);

CREATE TABLE IF NOT EXISTS schemes (
    Fund TEXT, Scheme TEXT, Plan TEXT, Opt TEXT, SchemeName TEXT, AssetClass TEXT, ISIN TEXT,
    NAV REAL, NAVDate TEXT, MinAmt REAL, MinAddAmt REAL, MinSIPAmt REAL, SIPAllowed TEXT, ExitLoad TEXT,
    PRIMARY KEY (Fund, Scheme, Plan, Opt)
);

-- A folio (account) in one fund, with its holder's contact and bank details.
CREATE TABLE IF NOT EXISTS folios (
    Fund TEXT, Acno TEXT, PAN TEXT COLLATE NOCASE, InvName TEXT, Email TEXT COLLATE NOCASE, Mobile TEXT,
    UserID TEXT COLLATE NOCASE, DOB TEXT, TaxStatus TEXT, HoldingMode TEXT,
    Address1 TEXT, City TEXT, State TEXT, Pincode TEXT,
    BankName TEXT, BankAcno TEXT, BankAcType TEXT, IFSC TEXT, MICR TEXT, BankBranch TEXT, ARN TEXT,
    PRIMARY KEY (Fund, Acno)
);

CREATE TABLE IF NOT EXISTS holdings (
    Fund TEXT, Acno TEXT, Scheme TEXT, Plan TEXT, Opt TEXT, Units REAL, Cost REAL,
    PRIMARY KEY (Fund, Acno, Scheme, Plan, Opt)
);

-- Transactions (Ihno is the registrar's transaction number).
CREATE TABLE IF NOT EXISTS transactions (
    Ihno INTEGER PRIMARY KEY AUTOINCREMENT,
    Fund TEXT, Acno TEXT, Scheme TEXT, Plan TEXT, Opt TEXT, PAN TEXT COLLATE NOCASE,
    TrType TEXT, TrDate TEXT, Amount REAL, Units REAL, NAV REAL, Status TEXT, RefNo TEXT, ARN TEXT, Mode TEXT
);

CREATE TABLE IF NOT EXISTS sips (
    SipId INTEGER PRIMARY KEY AUTOINCREMENT,
    Fund TEXT, Acno TEXT, Scheme TEXT, Plan TEXT, Opt TEXT, Amount REAL, Frequency TEXT,
    StartDate TEXT, EndDate TEXT, SipDay INTEGER, Status TEXT, ARN TEXT, PauseFrom TEXT, PauseTo TEXT
);

CREATE TABLE IF NOT EXISTS distributors (
    ARN TEXT PRIMARY KEY COLLATE NOCASE, Name TEXT, PAN TEXT, Email TEXT, Mobile TEXT, EUIN TEXT, City TEXT, Status TEXT
);

CREATE TABLE IF NOT EXISTS nav_history (Fund TEXT, Scheme TEXT, Plan TEXT, Opt TEXT, NAVDate TEXT, NAV REAL);

CREATE TABLE IF NOT EXISTS bank_branches (
    IFSC TEXT PRIMARY KEY COLLATE NOCASE, MICR TEXT, BankName TEXT, Branch TEXT, Address TEXT, City TEXT, State TEXT
);

-- J35–J42 (STP/SWP, payment record, re-initiation, scheduled transactions, pre-checks, exit load,
-- transact without login): transactions awaiting confirmation, payment or their scheduled date.
CREATE TABLE IF NOT EXISTS pending_txns (
    Ihno INTEGER PRIMARY KEY AUTOINCREMENT, RefNo TEXT, Fund TEXT, Acno TEXT, Scheme TEXT, Plan TEXT, Opt TEXT,
    TScheme TEXT, TPlan TEXT, TOpt TEXT, TrType TEXT, Amount REAL, Freq TEXT, CycleDay TEXT, StartDate TEXT,
    EndDate TEXT, NoOfInst INTEGER, PayMode TEXT, ScheduleDate TEXT, InvDistFlag TEXT, ARN TEXT, EUIN TEXT,
    Mode TEXT, Status TEXT, PaymentType TEXT, BankId TEXT, UpiOrderId TEXT, UMRN TEXT, BankRef TEXT, UTR TEXT,
    EntBy TEXT, EntDate TEXT DEFAULT (datetime('now'))
);
CREATE TABLE IF NOT EXISTS trigger_stps (
    TrgId INTEGER PRIMARY KEY AUTOINCREMENT, Fund TEXT, Acno TEXT, Scheme TEXT, Plan TEXT, Opt TEXT,
    TScheme TEXT, TPlan TEXT, TOpt TEXT, IndexType TEXT, Levels TEXT, FromDate TEXT, ToDate TEXT, ARN TEXT, EntBy TEXT
);
CREATE TABLE IF NOT EXISTS exit_loads (Fund TEXT, Scheme TEXT, Plan TEXT, Days INTEGER, LoadPct REAL, Caption TEXT);
CREATE TABLE IF NOT EXISTS guide_texts (Topic TEXT COLLATE NOCASE, Slno INTEGER, Line TEXT);
-- SMS rows queued for the SMS gateway (KTrack_Mob_InsertSMSLog_V17), confirmation links mailed and
-- the distributor's notifications.
CREATE TABLE IF NOT EXISTS sms_log (
    Slno INTEGER PRIMARY KEY AUTOINCREMENT,
    Fund TEXT, Folio TEXT, TrNo TEXT, TrType TEXT, IHNo TEXT, MobileNo TEXT, OtpNo TEXT, Msg TEXT, CustomFund TEXT,
    LogDate TEXT DEFAULT (datetime('now'))
);
CREATE TABLE IF NOT EXISTS txn_link_log (Slno INTEGER PRIMARY KEY AUTOINCREMENT, Fund TEXT, Ihno TEXT, InvDistFlag TEXT, Url TEXT, Email TEXT, EntBy TEXT, RefNo TEXT);
CREATE TABLE IF NOT EXISTS dist_notifications (Slno INTEGER PRIMARY KEY AUTOINCREMENT, Fund TEXT, NotifyDate TEXT, TrType TEXT, Header TEXT, Msg TEXT, UserId TEXT, Acno TEXT, RefNo TEXT, PAN TEXT, Url TEXT);
-- A pending transaction with the columns its confirmation page and mails read.
CREATE VIEW IF NOT EXISTS pending_txn_view AS
SELECT p.Ihno AS IHNO, p.RefNo AS refno, p.Fund AS dd_fund, p.Acno AS acno, p.TrType AS trtype, p.Scheme, p.Plan AS Pln, p.Opt,
       IFNULL(s.SchemeName, '') AS scheme_desc, p.TScheme AS tscheme, p.TPlan AS tpln, p.TOpt AS topt, IFNULL(t.SchemeName, '') AS tscheme_desc,
       p.Amount, p.Freq, p.CycleDay, p.StartDate, p.EndDate, p.NoOfInst, p.PayMode, p.ScheduleDate, p.Status, p.Mode,
       p.PaymentType, p.BankId, p.UpiOrderId, p.UMRN, p.BankRef, p.UTR, p.InvDistFlag, p.EntBy AS dd_entby, p.EntDate,
       f.InvName AS invname, f.PAN, f.Email AS email, f.Mobile AS dd_mobileno, f.UserID,
       IFNULL(p.ARN, '') AS arncode, IFNULL(p.EUIN, '') AS euincode, IFNULL(d.Name, '') AS agentname, IFNULL(d.Email, '') AS agentemail
FROM pending_txns p
JOIN folios f ON f.Fund = p.Fund AND f.Acno = p.Acno
LEFT JOIN schemes s ON s.Fund = p.Fund AND s.Scheme = p.Scheme AND s.Plan = p.Plan AND s.Opt = p.Opt
LEFT JOIN schemes t ON t.Fund = p.Fund AND t.Scheme = p.TScheme AND t.Plan = p.TPlan AND t.Opt = p.TOpt
LEFT JOIN distributors d ON d.ARN = p.ARN;
-- The same with the column names the payment confirmation (btnConfirmpayfn) reads.
CREATE VIEW IF NOT EXISTS pending_txn_pay AS
SELECT v.refno, v.trtype, v.Status, v.scheme_desc, v.invname, v.InvDistFlag AS i_InvDistFlag, v.dd_fund AS i_Fund,
       v.Scheme AS i_Scheme, v.Pln AS i_Plan, v.Opt AS i_Option, v.acno AS i_Acno, v.Amount AS i_UntAmtValue,
       v.arncode AS ARNCode, '' AS Subbroker, '' AS dd_macid, v.UserID AS USERID, v.IHNO AS ID, v.PAN AS PanNo,
       v.invname AS i_Fname, v.euincode AS EuinCode, CASE WHEN v.euincode = '' THEN 'N' ELSE 'Y' END AS EuinValid,
       'N' AS euindeclaration, '' AS SubbrokerArn, v.EntDate AS EntDt, IFNULL(v.PaymentType, '') AS Paymenttype,
       IFNULL(v.BankId, '') AS BANKID, IFNULL(v.UMRN, '') AS UMRN, '' AS nom1, '' AS nom2, '' AS nom3, '' AS nomper1, '' AS nomper2,
       '' AS nomper3, v.Freq AS sip_freq, v.StartDate AS sip_strtdate, v.EndDate AS sip_enddt, '' AS sip_amt
FROM pending_txn_view v;
