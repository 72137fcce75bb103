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

-- Notifications, SIP reminders, complaints, branches, WhatsApp opt-ins, free-text SMS,
-- UI translations, voice search (J61–J68). A notification's Recipient is an investor's UserID or
-- a distributor's PAN.
CREATE TABLE IF NOT EXISTS notifications (
    SlNo INTEGER PRIMARY KEY AUTOINCREMENT,
    Recipient TEXT COLLATE NOCASE, Fund TEXT, Ihno TEXT, Title TEXT, Message TEXT, NotifDate TEXT, ReadFlag TEXT
);
CREATE TABLE IF NOT EXISTS sip_reminders (
    SipId TEXT PRIMARY KEY, DateNotification TEXT, NotificationFlag TEXT, OneDayFlag TEXT, TwoDaysFlag TEXT,
    Timestamp TEXT, UserId TEXT, OS TEXT
);
CREATE TABLE IF NOT EXISTS complaints (
    RefNo INTEGER PRIMARY KEY AUTOINCREMENT,
    Fund TEXT, Acno TEXT, AppNo TEXT, ChqNo TEXT, InvName TEXT, Email TEXT, Mobile TEXT, PAN TEXT, QueryType TEXT,
    Subject TEXT, TrDate TEXT, Comments TEXT, Agent TEXT, ReqBy TEXT, EntDate TEXT DEFAULT (datetime('now'))
);
CREATE TABLE IF NOT EXISTS branches (
    BranchCode TEXT PRIMARY KEY, BranchName TEXT, Address TEXT, City TEXT COLLATE NOCASE, State TEXT, Pincode TEXT,
    Phone TEXT, Latitude REAL, Longitude REAL
);
CREATE TABLE IF NOT EXISTS whatsapp_optins (
    Mobile TEXT PRIMARY KEY, Opt TEXT, NetcoreOpt TEXT, EntBy TEXT, CustomFund TEXT, Reason TEXT
);
CREATE TABLE IF NOT EXISTS sms_messages (
    Slno INTEGER PRIMARY KEY AUTOINCREMENT, Fund TEXT, MobileNo TEXT, Msg TEXT, EntDate TEXT DEFAULT (datetime('now'))
);
CREATE TABLE IF NOT EXISTS translations (Type TEXT COLLATE NOCASE, Lang TEXT COLLATE NOCASE, TextKey TEXT, Text TEXT);
CREATE TABLE IF NOT EXISTS voice_keywords (Keyword TEXT, InvDistFlag TEXT COLLATE NOCASE, Action TEXT, Screen TEXT);

-- KTrack Go branch desk (J78–J80) and the test operations (J82). Passwd holds the password as
-- EncryptString_Ktrackgo turns it (each character + 127).
CREATE TABLE IF NOT EXISTS ktrackgo_users (
    UserID TEXT PRIMARY KEY COLLATE NOCASE, Fund TEXT, Branch TEXT, UserType TEXT, Passwd TEXT, TPin TEXT, UserName TEXT,
    SessionId TEXT, LastIP TEXT
);
CREATE TABLE IF NOT EXISTS dtr_objections (
    Ihno TEXT, Fund TEXT, Branch TEXT, TrDate TEXT, Acno TEXT, InvName TEXT, Amount REAL, Objection TEXT, InvStatus TEXT
);
CREATE TABLE IF NOT EXISTS ktrackgo_ncts (NctNo TEXT PRIMARY KEY, Fund TEXT, Acno TEXT, NctType TEXT, RecdDate TEXT, Status TEXT);
CREATE TABLE IF NOT EXISTS transaction_link_log (
    Slno INTEGER PRIMARY KEY AUTOINCREMENT, RefNo TEXT, Appno TEXT, Fund TEXT, UserId TEXT, URL TEXT, TrType TEXT, Description TEXT,
    LinkStatus TEXT, Email TEXT, ErrorDesc TEXT, LogDate TEXT DEFAULT (datetime('now'))
);
CREATE TABLE IF NOT EXISTS test_employees (id TEXT PRIMARY KEY, name TEXT, sal TEXT, doj TEXT);
