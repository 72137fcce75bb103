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
