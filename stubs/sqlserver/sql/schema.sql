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
    ResetOTP TEXT, OnlinePIN TEXT, PdfPwd TEXT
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

-- Change requests (NCT), NCT nominees, e-mandates, links sent, visually-impaired flags.
CREATE TABLE IF NOT EXISTS nct_requests (
    ReqNo INTEGER PRIMARY KEY AUTOINCREMENT, PAN TEXT COLLATE NOCASE, ReqType TEXT, NewValue TEXT, OldValue TEXT,
    EntBy TEXT, EntDate TEXT DEFAULT (datetime('now'))
);
CREATE TABLE IF NOT EXISTS nct_nominees (
    Slno INTEGER PRIMARY KEY AUTOINCREMENT, Fund TEXT, Acno TEXT, PAN TEXT COLLATE NOCASE, NomName TEXT, Relation TEXT,
    Address1 TEXT, Address2 TEXT, Address3 TEXT, City TEXT, State TEXT, Country TEXT, Pincode TEXT, DOB TEXT,
    GuardianPan TEXT, GuardianName TEXT, Percentage INTEGER, NomType TEXT, PrimaryFlag TEXT
);
CREATE TABLE IF NOT EXISTS enach_mandates (
    en_ihno INTEGER PRIMARY KEY AUTOINCREMENT, en_fund TEXT, en_customername TEXT, en_email TEXT, en_contact TEXT,
    en_bankid TEXT, en_accountnumber TEXT, en_accounttype TEXT, en_ifsccode TEXT, en_status TEXT, en_siamount TEXT,
    en_userid TEXT, en_pan TEXT COLLATE NOCASE, en_txnamount TEXT, en_startdate TEXT, en_enddate TEXT, en_frequency TEXT,
    en_arncode TEXT, en_branch TEXT, en_invdistflag TEXT, en_customfund TEXT, en_acno TEXT, en_bankname TEXT,
    en_entdt TEXT DEFAULT (datetime('now')), en_umrn TEXT
);
CREATE TABLE IF NOT EXISTS link_log (
    Slno INTEGER PRIMARY KEY AUTOINCREMENT, RefNo TEXT, Appno TEXT, Fund TEXT, UserId TEXT, URL TEXT, TrType TEXT,
    Descr TEXT, LinkStatus TEXT, Email TEXT, ErrorDesc TEXT, LogDate TEXT DEFAULT (datetime('now'))
);
CREATE TABLE IF NOT EXISTS visually_impaired (Fund TEXT, Acno TEXT, SavedOn TEXT DEFAULT (datetime('now')), PRIMARY KEY (Fund, Acno));

-- Investor profile: personal details beyond the folio, extra bank accounts, nominees,
-- FATCA declarations and minors under a guardian's PAN, all by the investor's PAN.
CREATE TABLE IF NOT EXISTS inv_profiles (
    PAN TEXT PRIMARY KEY COLLATE NOCASE, Gender TEXT, Aadhaar TEXT, PlaceOfBirth TEXT, Country TEXT,
    Occupation TEXT, GuardianName TEXT, GuardianPAN TEXT, Photo BLOB
);
CREATE TABLE IF NOT EXISTS inv_banks (
    Slno INTEGER PRIMARY KEY AUTOINCREMENT, PAN TEXT COLLATE NOCASE, IFSC TEXT, MICR TEXT, BankName TEXT,
    BankAcno TEXT, BranchName TEXT, AcType TEXT, BankAddress TEXT, Cheque TEXT, PennyDrop TEXT, ChequePath TEXT
);
CREATE TABLE IF NOT EXISTS inv_nominees (
    Slno INTEGER PRIMARY KEY AUTOINCREMENT, PAN TEXT COLLATE NOCASE, NomName TEXT, NomRelation TEXT, NomDOB TEXT,
    NomAddress1 TEXT, NomAddress2 TEXT, NomCity TEXT, NomState TEXT, NomCountry TEXT, NomPin TEXT,
    GuardianPAN TEXT, GuardianName TEXT
);
CREATE TABLE IF NOT EXISTS inv_fatca (
    PAN TEXT PRIMARY KEY COLLATE NOCASE, AddType TEXT, PlaceOfBirth TEXT, CountryOfBirth TEXT, Nationality TEXT,
    GrossIncome TEXT, Networth TEXT, NetworthDate TEXT, Occupation TEXT, PEP TEXT, SourceOfWealth TEXT,
    TaxResident TEXT, TaxResidentCountry TEXT, TIN TEXT, IdentificationType TEXT, CountryofTaxStatus TEXT,
    TaxId TEXT, Address TEXT, City TEXT, State TEXT, PIN TEXT, Country TEXT
);
CREATE TABLE IF NOT EXISTS inv_minors (
    Slno INTEGER PRIMARY KEY AUTOINCREMENT, PAN TEXT COLLATE NOCASE, MinorName TEXT, DOB TEXT,
    FolioCreationDate TEXT, Gender TEXT, Fund TEXT, Acno TEXT
);
-- Which parts of each investor's profile are filled in (profile completeness), 20 points each.
CREATE VIEW IF NOT EXISTS profile_parts AS
SELECT u.UserID, u.PAN,
       CASE WHEN IFNULL(p.Gender, '') <> '' THEN 'Y' ELSE 'N' END AS Personal,
       CASE WHEN IFNULL(u.Email, '') <> '' AND IFNULL(u.Mobile, '') <> '' THEN 'Y' ELSE 'N' END AS Contact,
       CASE WHEN EXISTS (SELECT 1 FROM folios f WHERE f.PAN = u.PAN AND IFNULL(f.BankAcno, '') <> '')
              OR EXISTS (SELECT 1 FROM inv_banks b WHERE b.PAN = u.PAN) THEN 'Y' ELSE 'N' END AS Bank,
       CASE WHEN EXISTS (SELECT 1 FROM inv_nominees n WHERE n.PAN = u.PAN) THEN 'Y' ELSE 'N' END AS Nominee,
       CASE WHEN EXISTS (SELECT 1 FROM inv_fatca x WHERE x.PAN = u.PAN) THEN 'Y' ELSE 'N' END AS FATCA
  FROM inv_users u LEFT JOIN inv_profiles p ON p.PAN = u.PAN;
-- The PANs a login may choose as its primary PAN: its own folios' and its minors' folios'.
CREATE VIEW IF NOT EXISTS user_pans AS
SELECT f.UserID, f.PAN, f.InvName FROM folios f WHERE f.UserID IS NOT NULL
UNION
SELECT g.UserID, f.PAN, f.InvName FROM inv_minors m JOIN folios g ON g.PAN = m.PAN AND g.UserID IS NOT NULL
  JOIN folios f ON f.Fund = m.Fund AND f.Acno = m.Acno;
-- Folio links, dividends and NAV alerts: folio-link requests (the reference number and OTP
-- the investor was sent), dividends paid on a folio's scheme, e-mails subscribed to NAV mails.
CREATE TABLE IF NOT EXISTS folio_link_requests (Refno INTEGER PRIMARY KEY, UserID TEXT COLLATE NOCASE, PAN TEXT COLLATE NOCASE, OTP TEXT);
CREATE TABLE IF NOT EXISTS dividends (Fund TEXT, Acno TEXT, Scheme TEXT, Plan TEXT, Opt TEXT, DivDate TEXT, Rate REAL, Units REAL, Amount REAL, Mode TEXT);
CREATE TABLE IF NOT EXISTS nav_subscriptions (Email TEXT PRIMARY KEY COLLATE NOCASE, SubscribedOn TEXT DEFAULT (datetime('now')));
-- KYC, bank checks and penny drop.
-- KRA status codes and texts (the REST service answers codes, the SOAP one texts); KYCBlock Y = no KYC.
CREATE TABLE IF NOT EXISTS kra_status (Code TEXT PRIMARY KEY, StatusText TEXT, Description TEXT, KYCBlock TEXT);
-- The last KRA status saved for a PAN (ktrack_pan_krastatus_save).
CREATE TABLE IF NOT EXISTS kra_pan_status (PAN TEXT PRIMARY KEY COLLATE NOCASE, KraStatus TEXT, UpdatedOn TEXT);
-- Bank accounts registered for a PAN in a fund (a folio's own and any added).
CREATE TABLE IF NOT EXISTS pan_bank_accounts (PAN TEXT COLLATE NOCASE, Fund TEXT, BankAcno TEXT, BankAcType TEXT, IFSC TEXT COLLATE NOCASE, DefaultFlag TEXT);
CREATE TABLE IF NOT EXISTS kyc_fund_codes (Fund TEXT, KycFundCode TEXT, AgencyCode TEXT, KycAgency TEXT);
CREATE TABLE IF NOT EXISTS ckyc_requests (ReqId INTEGER PRIMARY KEY AUTOINCREMENT, PAN TEXT COLLATE NOCASE, RequestedOn TEXT, Status TEXT);
-- Penny-drop attempts and their outcome; the token API's accounts and session passwords.
CREATE TABLE IF NOT EXISTS penny_drops (
    Slno INTEGER PRIMARY KEY AUTOINCREMENT, IFSC TEXT COLLATE NOCASE, BankAccountNo TEXT, CustRefNo TEXT, Mobile TEXT,
    PAN TEXT, ReqDate TEXT DEFAULT (datetime('now')), BeneficaryName TEXT, Status TEXT
);
CREATE TABLE IF NOT EXISTS penny_drop_dest (Fund TEXT, APPID TEXT, UserID TEXT, Passwd TEXT);
CREATE TABLE IF NOT EXISTS penny_drop_sessions (PasswordKey TEXT PRIMARY KEY, SecurityPassword TEXT);
-- Registration: a user's answer to the account migration.
CREATE TABLE IF NOT EXISTS user_migration (UserID TEXT PRIMARY KEY COLLATE NOCASE, AcceptFlag TEXT, SavedOn TEXT);

-- Verification links: references of e-mail / mobile verifications.
CREATE TABLE IF NOT EXISTS contact_verification (Refno TEXT PRIMARY KEY, Fund TEXT, Mobile TEXT, Email TEXT, Verified TEXT, VerifiedOn TEXT);

-- OTPs: the SMS queue (one row per SMS, no gateway) and e-mail OTPs for new addresses.
CREATE TABLE IF NOT EXISTS sms_log (
    Slno INTEGER PRIMARY KEY AUTOINCREMENT,
    Fund TEXT, Folio TEXT, TrNo TEXT, TrType TEXT, IHNo TEXT, MobileNo TEXT, OtpNo TEXT, Msg TEXT, CustomFund TEXT,
    LogDate TEXT DEFAULT (datetime('now'))
);
CREATE TABLE IF NOT EXISTS email_otp (Email TEXT PRIMARY KEY COLLATE NOCASE, Otp TEXT, CustomFund TEXT, CreatedOn TEXT);

-- Housekeeping, terms, ratings: push tokens, page views, terms and their acceptance,
-- app and transaction ratings (a transaction rating carries the rater's name and device).
CREATE TABLE IF NOT EXISTS device_tokens (UserID TEXT PRIMARY KEY COLLATE NOCASE, Token TEXT, UpdatedOn TEXT);
CREATE TABLE IF NOT EXISTS page_log (
    Slno INTEGER PRIMARY KEY AUTOINCREMENT, Fund TEXT, IMEI TEXT, OS TEXT, APKVer TEXT, UserID TEXT, PageName TEXT,
    LogDate TEXT DEFAULT (datetime('now'))
);
CREATE TABLE IF NOT EXISTS terms (Slno INTEGER PRIMARY KEY, Clause TEXT);
CREATE TABLE IF NOT EXISTS tc_acceptance (UserID TEXT COLLATE NOCASE, CustomFund TEXT, AcceptedOn TEXT, PRIMARY KEY (UserID, CustomFund));
CREATE TABLE IF NOT EXISTS app_ratings (
    Slno INTEGER PRIMARY KEY AUTOINCREMENT, UserID TEXT COLLATE NOCASE, Rating TEXT, Comment TEXT,
    Name TEXT, Mobile TEXT, IMEI TEXT, Version TEXT, OS TEXT, RedirectionFlag TEXT,
    RatedOn TEXT DEFAULT (datetime('now'))
);

-- Statements, capital gains, mail-backs, CAMS holdings.
-- Every statement or report a job queues or prints (Kind: SOA, ELSS, ACST, CAS, CAN, CG, GF, PV, TR).
CREATE TABLE IF NOT EXISTS statement_requests (
    ReqNo INTEGER PRIMARY KEY AUTOINCREMENT, RefNo TEXT, Kind TEXT, Fund TEXT, Folio TEXT, Scheme TEXT,
    PAN TEXT COLLATE NOCASE, Email TEXT COLLATE NOCASE, Pwd TEXT, FromDate TEXT, ToDate TEXT, ReqBy TEXT,
    UserID TEXT COLLATE NOCASE, Status TEXT DEFAULT 'Queued', ReqDate TEXT DEFAULT (datetime('now')), Remarks TEXT
);
-- Running reference numbers by type (WB99_GetNextRefno_Cons).
CREATE TABLE IF NOT EXISTS ref_counters (RefType TEXT PRIMARY KEY, LastNo INTEGER);
-- MFU Common Account Numbers (CAN) of investors.
CREATE TABLE IF NOT EXISTS mfu_cans (CAN TEXT PRIMARY KEY COLLATE NOCASE, PAN TEXT);
-- Holdings imported from CAMS (ktrack_cams_data).
CREATE TABLE IF NOT EXISTS cams_holdings (
    PAN TEXT COLLATE NOCASE, Email TEXT, AMC TEXT, Folio TEXT, Scheme TEXT, Units REAL, NAV REAL, PRIMARY KEY (PAN, Folio, Scheme)
);

-- Transactions and SIPs: the investor's own cap on instant redemption per folio
-- (ktrack_redemption_limit_save), new-investor purchase applications saved tab by tab until the
-- folio is created. Links sent and SMS rows go to link_log and sms_log above.
CREATE TABLE IF NOT EXISTS red_limits (Fund TEXT, Acno TEXT, RedLimit REAL, PAN TEXT, UserId TEXT, SavedAt TEXT, PRIMARY KEY (Fund, Acno));
CREATE TABLE IF NOT EXISTS newpur_apps (
    AppId INTEGER PRIMARY KEY AUTOINCREMENT, PAN TEXT, Fund TEXT, InvName TEXT, DOB TEXT, Mobile TEXT, Email TEXT, TaxStatus TEXT,
    IFSC TEXT, BankName TEXT, BankAcno TEXT, AcType TEXT, Scheme TEXT, Plan TEXT, Opt TEXT, Amount REAL, PayMode TEXT, ARN TEXT,
    Nominee TEXT, LastTab TEXT, Acno TEXT, Status TEXT
);

-- STP/SWP, payment record, re-initiation, scheduled transactions, pre-checks, exit load,
-- transact without login: transactions awaiting confirmation, payment or their scheduled date.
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
       '' AS nomper3, v.Freq AS sip_freq, v.StartDate AS sip_strtdate, v.EndDate AS sip_enddt, v.Amount AS sip_amt,
       v.email AS Email, v.dd_mobileno AS Mobile, v.refno AS TRefno, v.arncode AS i_Agent, '' AS subarn
FROM pending_txn_view v;


-- Notifications, SIP reminders, complaints, branches, WhatsApp opt-ins, free-text SMS,
-- UI translations, voice search. A notification's Recipient is an investor's UserID or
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

-- KTrack Go branch desk and the test operations. Passwd holds the password as
-- EncryptString_Ktrackgo turns it (each character + 127).
CREATE TABLE IF NOT EXISTS ktrackgo_users (
    UserID TEXT PRIMARY KEY COLLATE NOCASE, Fund TEXT, Branch TEXT, UserType TEXT, Passwd TEXT, TPin TEXT, UserName TEXT,
    SessionId TEXT, LastIP TEXT
);
CREATE TABLE IF NOT EXISTS dtr_objections (
    Ihno TEXT, Fund TEXT, Branch TEXT, TrDate TEXT, Acno TEXT, InvName TEXT, Amount REAL, Objection TEXT, InvStatus TEXT
);
CREATE TABLE IF NOT EXISTS ktrackgo_ncts (NctNo TEXT PRIMARY KEY, Fund TEXT, Acno TEXT, NctType TEXT, RecdDate TEXT, Status TEXT);
CREATE TABLE IF NOT EXISTS test_employees (id TEXT PRIMARY KEY, name TEXT, sal TEXT, doj TEXT);


-- Distributor users, favourite clients, report requests, empanelment, links and NFOs, address masters.
CREATE TABLE IF NOT EXISTS dist_users (
    UserName TEXT PRIMARY KEY COLLATE NOCASE, ARN TEXT COLLATE NOCASE, FullName TEXT, Add1 TEXT, Add2 TEXT, City TEXT,
    Email TEXT, Passwd TEXT, TPin TEXT, Funds TEXT, IsPrimary TEXT, CreatedOn TEXT DEFAULT (datetime('now'))
);
CREATE TABLE IF NOT EXISTS dist_favourites (ARN TEXT COLLATE NOCASE, PAN TEXT COLLATE NOCASE, InvName TEXT, PRIMARY KEY (ARN, PAN));
CREATE TABLE IF NOT EXISTS dist_report_requests (
    RefNo INTEGER PRIMARY KEY AUTOINCREMENT, ReportNo TEXT, ReportType TEXT, Fund TEXT, FromDate TEXT, ToDate TEXT, ARN TEXT,
    PAN TEXT, Acno TEXT, Email TEXT, UserId TEXT, Frequency TEXT, Status TEXT DEFAULT 'Queued', ReqDate TEXT DEFAULT (datetime('now'))
);
-- The mail-back reports a distributor can ask for, by custom fund ('' for the registrar's own list).
CREATE TABLE IF NOT EXISTS dist_mailback_reports (CustomFund TEXT, ReportNo TEXT, ReportName TEXT);
CREATE TABLE IF NOT EXISTS empanelments (
    Slno INTEGER PRIMARY KEY AUTOINCREMENT, Fund TEXT, ARN TEXT COLLATE NOCASE, Name TEXT, PAN TEXT, Email TEXT, Mobile TEXT,
    AgentPin TEXT, City TEXT, State TEXT, BankName TEXT, BankAcno TEXT, IFSC TEXT, EUIN TEXT, Status TEXT, EntDate TEXT DEFAULT (datetime('now'))
);
CREATE TABLE IF NOT EXISTS empanel_otps (ARN TEXT COLLATE NOCASE, OTP TEXT, Mobile TEXT, Email TEXT, Active TEXT, IPAddress TEXT, EntDate TEXT DEFAULT (datetime('now')));
CREATE TABLE IF NOT EXISTS dist_links (
    LinkId INTEGER PRIMARY KEY AUTOINCREMENT, ARN TEXT, SubBroker TEXT, EUIN TEXT, Scheme TEXT, Plan TEXT, Opt TEXT, IPAddress TEXT,
    EntDate TEXT DEFAULT (datetime('now'))
);
CREATE TABLE IF NOT EXISTS nfo_schemes (Fund TEXT, Scheme TEXT, SchemeName TEXT, OpenDate TEXT, CloseDate TEXT, MinAmt REAL);
CREATE TABLE IF NOT EXISTS nfo_links (
    ID INTEGER PRIMARY KEY AUTOINCREMENT, Fund TEXT, Scheme TEXT, UserId TEXT, InvDistFlag TEXT, ARN TEXT, SubARN TEXT, SubBroker TEXT,
    EUINFlag TEXT, EUIN TEXT, NFOLink TEXT, EntDate TEXT DEFAULT (datetime('now'))
);
CREATE TABLE IF NOT EXISTS countries (CountryCode TEXT PRIMARY KEY, CountryName TEXT);
CREATE TABLE IF NOT EXISTS cities (City TEXT, State TEXT, CountryCode TEXT);
CREATE TABLE IF NOT EXISTS iti_links (slno INTEGER PRIMARY KEY, ARN TEXT, growth TEXT, payout TEXT, reinvest TEXT, SentOn TEXT);

-- Other pages: the app version set by VersionUpdate.aspx, the FAQ.
CREATE TABLE IF NOT EXISTS app_version (Ver TEXT);
CREATE TABLE IF NOT EXISTS faqs (QNo INTEGER PRIMARY KEY, Question TEXT, Answer TEXT);

-- Purchase payment pages: the payment gateway's merchant per fund; each payment request,
-- gateway answer, confirmation and failure.
CREATE TABLE IF NOT EXISTS payment_merchants (Fund TEXT PRIMARY KEY, FundName TEXT, Mid TEXT, Mchksumid TEXT);
CREATE TABLE IF NOT EXISTS payment_log (
    Slno INTEGER PRIMARY KEY AUTOINCREMENT, Kind TEXT, Fund TEXT, RefNo TEXT, Ihno TEXT, Text TEXT, Status TEXT, Amount TEXT,
    Remark TEXT, SavedOn TEXT DEFAULT (datetime('now'))
);

-- e-NACH pages: the e-mandate gateway's requests and answers as the pages log them.
CREATE TABLE IF NOT EXISTS enach_gateway_log (
    Slno INTEGER PRIMARY KEY AUTOINCREMENT, Fund TEXT, RequestString TEXT, ResponseString TEXT, UserId TEXT, Pan TEXT, Ihno TEXT,
    StatusCode TEXT, LogDate TEXT DEFAULT (datetime('now'))
);
