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

-- Transactions and SIPs (J27-J34): the confirmation links sent (Ktrack_TransactionLinkLog) and the
-- SMS queue (KTrack_Mob_InsertSMSLog_V17), as the e-mandate jobs keep them.
CREATE TABLE IF NOT EXISTS link_log (
    Slno INTEGER PRIMARY KEY AUTOINCREMENT, RefNo TEXT, Appno TEXT, Fund TEXT, UserId TEXT, URL TEXT, TrType TEXT,
    Descr TEXT, LinkStatus TEXT, Email TEXT, ErrorDesc TEXT, LogDate TEXT DEFAULT (datetime('now'))
);
CREATE TABLE IF NOT EXISTS sms_log (
    Slno INTEGER PRIMARY KEY AUTOINCREMENT, Folio TEXT, Fund TEXT, TrNo TEXT, TrType TEXT, IHNo TEXT, MobileNo TEXT,
    OtpNo TEXT, Msg TEXT, LogDate TEXT DEFAULT (datetime('now'))
);
-- The investor's own cap on instant redemption per folio (ktrack_redemption_limit_save).
CREATE TABLE IF NOT EXISTS red_limits (Fund TEXT, Acno TEXT, RedLimit REAL, PAN TEXT, UserId TEXT, SavedAt TEXT, PRIMARY KEY (Fund, Acno));
-- New-investor purchase applications, saved tab by tab until the folio is created.
CREATE TABLE IF NOT EXISTS newpur_apps (
    AppId INTEGER PRIMARY KEY AUTOINCREMENT, PAN TEXT, Fund TEXT, InvName TEXT, DOB TEXT, Mobile TEXT, Email TEXT, TaxStatus TEXT,
    IFSC TEXT, BankName TEXT, BankAcno TEXT, AcType TEXT, Scheme TEXT, Plan TEXT, Opt TEXT, Amount REAL, PayMode TEXT, ARN TEXT,
    Nominee TEXT, LastTab TEXT, Acno TEXT, Status TEXT
);
