-- Seed rows of the SQL Server stand-in (small and made up): INSERT INTO ... VALUES ...
-- Run once at each start, after schema.sql.

-- Two investors. Their passwords are Ravi@2026 and Meena#77, stored as GetConvertedLogin turns them
-- (each character XOR 84 XOR 200).
INSERT INTO inv_users (UserID, Passwd, InvName, PAN, Email, Mobile, CustomFund) VALUES ('ravi.kumar', 'ÎýêõÜ®¬®ª', 'Ravi Kumar', 'ABCPK1234F', 'ravi.kumar@example.com', '9876500001', '');
INSERT INTO inv_users (UserID, Passwd, InvName, PAN, Email, Mobile, CustomFund) VALUES ('meena.iyer', 'Ñùùòý¿««', 'Meena Iyer', 'ABCPI5678K', 'meena.iyer@example.com', '9876500002', '117');

-- Their online PINs, and the PDF password of the PIN letter (the PAN), stored converted as above.
UPDATE inv_users SET OnlinePIN = '4821', PdfPwd = 'ÝÞßÌ×­®¯¨Ú' WHERE UserID = 'ravi.kumar';
UPDATE inv_users SET OnlinePIN = '7305', PdfPwd = 'ÝÞßÌÕ©ª«¤×' WHERE UserID = 'meena.iyer';

INSERT INTO custom_funds (CustomFund, FundDesc) VALUES ('117', 'Taltevia Asset Mutual Fund');

-- Two funds, their schemes and NAVs.
INSERT INTO funds VALUES ('117', 'Taltevia Asset Mutual Fund'), ('120', 'Ornavel Mutual Fund');
INSERT INTO schemes VALUES
 ('117', 'EQ', 'DR', 'GR', 'Taltevia Equity Fund - Direct Growth', 'Equity', 'INF000T01EQ1', 52.4810, '2026-12-11', 5000, 1000, 500, 'Y', '1% if redeemed within 365 days'),
 ('117', 'LF', 'DR', 'GR', 'Taltevia Liquid Fund - Direct Growth', 'Debt', 'INF000T01LF2', 2104.3300, '2026-12-11', 1000, 1000, 1000, 'Y', 'Nil'),
 ('117', 'TS', 'RG', 'GR', 'Taltevia Tax Saver Fund - Regular Growth', 'ELSS', 'INF000T01TS3', 88.1200, '2026-12-11', 500, 500, 500, 'Y', 'Nil (3-year lock-in)'),
 ('120', 'BF', 'DR', 'GR', 'Ornavel Balanced Advantage Fund - Direct Growth', 'Hybrid', 'INF000O01BF4', 31.0575, '2026-12-11', 5000, 1000, 1000, 'Y', '1% if redeemed within 180 days');
INSERT INTO nav_history VALUES
 ('117', 'EQ', 'DR', 'GR', '2026-12-09', 51.9020), ('117', 'EQ', 'DR', 'GR', '2026-12-10', 52.1033), ('117', 'EQ', 'DR', 'GR', '2026-12-11', 52.4810),
 ('117', 'LF', 'DR', 'GR', '2026-12-10', 2103.9100), ('117', 'LF', 'DR', 'GR', '2026-12-11', 2104.3300),
 ('117', 'TS', 'RG', 'GR', '2026-12-10', 87.6400), ('117', 'TS', 'RG', 'GR', '2026-12-11', 88.1200),
 ('120', 'BF', 'DR', 'GR', '2026-12-10', 30.9900), ('120', 'BF', 'DR', 'GR', '2026-12-11', 31.0575);

-- Folios of the two investors, what they hold, and their transactions.
INSERT INTO folios VALUES
 ('117', '1170001001', 'ABCPK1234F', 'Ravi Kumar', 'ravi.kumar@example.com', '9876500001', 'ravi.kumar', '1984-03-12', 'Individual', 'Single',
  '12 Lake View Road', 'Chennai', 'Tamil Nadu', '600041', 'Indus Coast Bank', '501100220033', 'SB', 'ICBK0000123', '600555002', 'Adyar', 'ARN-12345'),
 ('120', '1200002002', 'ABCPK1234F', 'Ravi Kumar', 'ravi.kumar@example.com', '9876500001', 'ravi.kumar', '1984-03-12', 'Individual', 'Single',
  '12 Lake View Road', 'Chennai', 'Tamil Nadu', '600041', 'Indus Coast Bank', '501100220033', 'SB', 'ICBK0000123', '600555002', 'Adyar', ''),
 ('117', '1170001002', 'ABCPI5678K', 'Meena Iyer', 'meena.iyer@example.com', '9876500002', 'meena.iyer', '1990-08-25', 'Individual', 'Single',
  '4 Temple Street', 'Bengaluru', 'Karnataka', '560004', 'Deccan Rural Bank', '33004455667', 'SB', 'DRBK0000456', '560444003', 'Basavanagudi', 'ARN-67890');
INSERT INTO holdings VALUES
 ('117', '1170001001', 'EQ', 'DR', 'GR', 190.5450, 9500.00),
 ('117', '1170001001', 'LF', 'DR', 'GR', 2.3765, 5000.00),
 ('120', '1200002002', 'BF', 'DR', 'GR', 322.0000, 9800.00),
 ('117', '1170001002', 'TS', 'RG', 'GR', 113.4800, 10000.00);
INSERT INTO transactions (Fund, Acno, Scheme, Plan, Opt, PAN, TrType, TrDate, Amount, Units, NAV, Status, RefNo, ARN, Mode) VALUES
 ('117', '1170001001', 'EQ', 'DR', 'GR', 'ABCPK1234F', 'Purchase', '2026-06-15', 5000.00, 100.2450, 49.8778, 'Processed', 'TXN1001', 'ARN-12345', 'Online'),
 ('117', '1170001001', 'EQ', 'DR', 'GR', 'ABCPK1234F', 'SIP', '2026-11-05', 4500.00, 90.3000, 49.8339, 'Processed', 'TXN1002', 'ARN-12345', 'Online'),
 ('117', '1170001001', 'LF', 'DR', 'GR', 'ABCPK1234F', 'Purchase', '2026-09-01', 5000.00, 2.3765, 2103.9500, 'Processed', 'TXN1003', '', 'Online'),
 ('120', '1200002002', 'BF', 'DR', 'GR', 'ABCPK1234F', 'Purchase', '2026-04-20', 9800.00, 322.0000, 30.4348, 'Processed', 'TXN1004', '', 'Online'),
 ('117', '1170001002', 'TS', 'RG', 'GR', 'ABCPI5678K', 'Purchase', '2026-03-28', 10000.00, 113.4800, 88.1213, 'Processed', 'TXN1005', 'ARN-67890', 'Physical');
INSERT INTO sips (Fund, Acno, Scheme, Plan, Opt, Amount, Frequency, StartDate, EndDate, SipDay, Status, ARN) VALUES
 ('117', '1170001001', 'EQ', 'DR', 'GR', 4500.00, 'Monthly', '2026-01-05', '2029-12-05', 5, 'Active', 'ARN-12345'),
 ('117', '1170001002', 'TS', 'RG', 'GR', 2000.00, 'Monthly', '2026-04-10', '2028-03-10', 10, 'Active', 'ARN-67890');

INSERT INTO distributors VALUES
 ('ARN-12345', 'Sunrise Investments', 'AAAFS1111Q', 'desk@sunrise-invest.example', '9800011111', 'E123456', 'Chennai', 'Active'),
 ('ARN-67890', 'Kaveri Wealth Partners', 'AAAFK2222R', 'care@kaveriwealth.example', '9800022222', 'E678901', 'Bengaluru', 'Active');

INSERT INTO bank_branches VALUES
 ('ICBK0000123', '600555002', 'Indus Coast Bank', 'Adyar', '21 LB Road, Adyar', 'Chennai', 'Tamil Nadu'),
 ('DRBK0000456', '560444003', 'Deccan Rural Bank', 'Basavanagudi', '9 Bull Temple Road', 'Bengaluru', 'Karnataka');

-- A nominee change request already on Ravi's folio.
INSERT INTO nct_nominees (Fund, Acno, PAN, NomName, Relation, Address1, City, State, Country, Pincode, DOB, Percentage, NomType, PrimaryFlag)
 VALUES ('117', '1170001001', 'ABCPK1234F', 'Lakshmi Kumar', 'Spouse', '12 Lake View Road', 'Chennai', 'Tamil Nadu', 'India', '600041', '1986-07-01', 100, 'N', 'Y');

-- A distributor's online user, NFOs open now, countries and cities.
INSERT INTO dist_users (UserName, ARN, FullName, Email, IsPrimary, Funds) VALUES ('sunrise.admin', 'ARN-12345', 'Sunrise Investments', 'desk@sunrise-invest.example', 'Y', '117,120');
INSERT INTO nfo_schemes VALUES ('117', 'MC', 'Taltevia Midcap Opportunities Fund', '2026-12-01', '2026-12-31', 5000), ('117', 'GB', 'Taltevia Gilt Bond Fund', '2026-12-10', '2027-01-09', 1000);
INSERT INTO countries VALUES ('IN', 'India'), ('AE', 'United Arab Emirates'), ('SG', 'Singapore'), ('US', 'United States');
INSERT INTO cities VALUES ('Chennai', 'Tamil Nadu', 'IN'), ('Coimbatore', 'Tamil Nadu', 'IN'), ('Bengaluru', 'Karnataka', 'IN'), ('Mysuru', 'Karnataka', 'IN'), ('Mumbai', 'Maharashtra', 'IN'), ('Pune', 'Maharashtra', 'IN');
INSERT INTO iti_links (slno, ARN, growth, payout, reinvest) VALUES (1, 'ARN-12345', '9101', '9102', '9103'), (2, 'ARN-67890', '9201', '9202', '9203');
INSERT INTO dist_mailback_reports VALUES
 ('', 'MFSD248', 'Client-wise SOA'), ('', 'MFSD201', 'Transaction report'), ('', 'MFSD211', 'AUM report'), ('', 'MFSD221', 'Brokerage report'),
 ('117', 'MFSD248', 'Client-wise SOA'), ('117', 'MFSD201', 'Transaction report'), ('117', 'MFSD231', 'SIP registrations');
-- Investor profile. Ravi: gender, an extra bank account, two nominees, a FATCA
-- declaration, and two minors, Aarav with his own folio 1170001003; Meena: gender only.
INSERT INTO folios VALUES
 ('117', '1170001003', 'AKMPK9012M', 'Aarav Kumar', NULL, NULL, NULL, '2015-06-01', 'Minor', 'Single',
  '12 Lake View Road', 'Chennai', 'Tamil Nadu', '600041', 'Indus Coast Bank', '501100220033', 'SB', 'ICBK0000123', '600555002', 'Adyar', '');
INSERT INTO inv_profiles (PAN, Gender, PlaceOfBirth, Country, Occupation) VALUES
 ('ABCPK1234F', 'M', 'Madurai', 'India', 'Service'), ('ABCPI5678K', 'F', 'Mysuru', 'India', 'Professional');
INSERT INTO inv_banks (PAN, IFSC, MICR, BankName, BankAcno, BranchName, AcType, BankAddress) VALUES
 ('ABCPK1234F', 'DRBK0000456', '560444003', 'Deccan Rural Bank', '33007788990', 'Basavanagudi', 'SB', '9 Bull Temple Road, Bengaluru');
INSERT INTO inv_nominees (PAN, NomName, NomRelation, NomDOB, NomAddress1, NomCity, NomState, NomCountry, NomPin) VALUES
 ('ABCPK1234F', 'Lakshmi Kumar', 'Spouse', '1986-09-20', '12 Lake View Road', 'Chennai', 'Tamil Nadu', 'India', '600041'),
 ('ABCPK1234F', 'Sarojini Kumar', 'Mother', '1958-01-14', '3 North Car Street', 'Madurai', 'Tamil Nadu', 'India', '625001');
INSERT INTO inv_fatca (PAN, PlaceOfBirth, CountryOfBirth, Nationality, GrossIncome, Occupation, PEP, SourceOfWealth, TaxResident) VALUES
 ('ABCPK1234F', 'Madurai', 'India', 'Indian', '10-25 Lacs', 'Service', 'N', 'Salary', 'N');
INSERT INTO inv_minors (PAN, MinorName, DOB, FolioCreationDate, Gender, Fund, Acno) VALUES
 ('ABCPK1234F', 'Aarav Kumar', '01/06/2015', '10/02/2024', 'M', '117', '1170001003'),
 ('ABCPK1234F', 'Diya Kumar', '18/11/2019', '', 'F', NULL, NULL);
-- Folio links, dividends and NAV alerts: Ravi's request 5001 (OTP 731904) links the folios
-- of his PAN; dividends paid on three folios; Meena is subscribed to NAV mails.
INSERT INTO folio_link_requests VALUES (5001, 'ravi.kumar', 'ABCPK1234F', '731904');
INSERT INTO dividends VALUES
 ('117', '1170001001', 'EQ', 'DR', 'GR', '2026-11-20', 1.50, 190.5450, 285.82, 'Payout'),
 ('120', '1200002002', 'BF', 'DR', 'GR', '2026-09-25', 0.80, 322.0000, 257.60, 'Reinvest'),
 ('117', '1170001002', 'TS', 'RG', 'GR', '2026-06-19', 2.00, 113.4800, 226.96, 'Payout');
INSERT INTO nav_subscriptions VALUES ('meena.iyer@example.com', '2026-11-02 09:15:00');
-- KYC, bank checks and penny drop.
INSERT INTO kra_status VALUES
 ('07', 'KYC REGISTERED', 'KYC registered with the KRA', 'N'),
 ('02', 'KYC VALIDATED', 'KYC validated by the KRA', 'N'),
 ('05', 'NOT REGISTERED', 'PAN is not registered with any KRA: complete the eKYC', 'Y');
INSERT INTO kyc_fund_codes VALUES ('117', 'TAL117', '2703', 'CVL'), ('117', 'TAL117E', '2704', 'NDML'), ('120', 'ORN120', '2703', 'CVL');
INSERT INTO penny_drop_dest VALUES ('117', 'KTRACK', 'pdtaltevia', 'Pd#2026');
INSERT INTO pan_bank_accounts VALUES
 ('ABCPK1234F', '117', '501100220033', 'SB', 'ICBK0000123', 'Y'), ('ABCPK1234F', '117', '33004400111', 'SB', 'DRBK0000456', 'N'),
 ('ABCPK1234F', '120', '501100220033', 'SB', 'ICBK0000123', 'Y'), ('ABCPI5678K', '117', '33004455667', 'SB', 'DRBK0000456', 'Y');
-- Passwords, registration, OTPs: two accounts the tests change. Passwords Arjun@2026 and
-- Kiran@2026 (converted as above); Kiran's is for custom fund 117's portal.
INSERT INTO inv_users (UserID, Passwd, InvName, PAN, Email, Mobile, CustomFund) VALUES ('arjun.nair', 'ÝîöéòÜ®¬®ª', 'Arjun Nair', 'ABCPN2468L', 'arjun.nair@example.com', '9876500003', '');
INSERT INTO inv_users (UserID, Passwd, InvName, PAN, Email, Mobile, CustomFund) VALUES ('kiran.rao', '×õîýòÜ®¬®ª', 'Kiran Rao', 'ABCPR1357M', 'kiran.rao@example.com', '9876500004', '117');
-- An investor with a folio and no online account yet (registration).
INSERT INTO folios VALUES
 ('120', '1200002003', 'ABCPM9753N', 'Suresh Menon', 'suresh.menon@example.com', '9876500005', '', '1979-11-02', 'Individual', 'Single',
  '7 Canal Road', 'Kochi', 'Kerala', '682011', 'Indus Coast Bank', '501100990077', 'SB', 'ICBK0000123', '600555002', 'Adyar', '');
-- Verification references waiting for their link to be followed.
INSERT INTO contact_verification (Refno, Fund, Mobile, Email, Verified) VALUES
 ('VR1001', '117', '9876500001', 'ravi.kumar@example.com', 'N'), ('VR1002', '117', '9876500002', 'meena.iyer@example.com', 'N');
-- Custom fund 176, whose OTPs check the PAN first.
INSERT INTO custom_funds (CustomFund, FundDesc) VALUES ('176', 'Elvonex Mutual Fund');
-- The terms an investor accepts, and an earlier app rating.
INSERT INTO terms VALUES (1, 'Transactions are processed at the applicable NAV of the day of receipt.'), (2, 'You keep your user ID, password and OTPs to yourself.');
INSERT INTO app_ratings (UserID, Rating, Comment, RatedOn) VALUES ('ravi.kumar', '4', 'Easy to use', '2026-11-20 10:00:00');
-- Statements, capital gains, mail-backs: Ravi's CAN and two earlier requests of his.
INSERT INTO mfu_cans VALUES ('15012345AB', 'ABCPK1234F');
INSERT INTO statement_requests (Kind, Fund, Folio, PAN, Email, FromDate, ToDate, ReqBy, UserID, Status, ReqDate) VALUES
 ('SOA', '117', '1170001001', 'ABCPK1234F', 'ravi.kumar@example.com', '01/04/2026', '30/09/2026', 'I', 'ravi.kumar', 'Mailed', '2026-10-02 10:15:00'),
 ('CG', '', '', 'ABCPK1234F', 'ravi.kumar@example.com', '01/04/2025', '31/03/2026', 'I', 'ravi.kumar', 'Mailed', '2026-04-08 18:40:00');
-- Transactions and SIPs: three more SIPs of Ravi (two due on today's day of the month, one
-- paused), one of Meena.
INSERT INTO sips (Fund, Acno, Scheme, Plan, Opt, Amount, Frequency, StartDate, EndDate, SipDay, Status, ARN, PauseFrom, PauseTo) VALUES
 ('117', '1170001001', 'TS', 'RG', 'GR', 500.00, 'Monthly', '2026-03-01', '2029-02-01', 1, 'Paused', 'ARN-12345', '2026-12-01', '2027-02-01');
INSERT INTO sips (Fund, Acno, Scheme, Plan, Opt, Amount, Frequency, StartDate, EndDate, SipDay, Status, ARN) VALUES
 ('120', '1200002002', 'BF', 'DR', 'GR', 3000.00, 'Monthly', date('now', '-3 months'), '2030-06-30', CAST(strftime('%d', 'now') AS INTEGER), 'Active', ''),
 ('117', '1170001001', 'LF', 'DR', 'GR', 1500.00, 'Monthly', date('now', '-2 months'), '2030-06-30', CAST(strftime('%d', 'now') AS INTEGER), 'Active', 'ARN-12345'),
 ('117', '1170001002', 'EQ', 'DR', 'GR', 1000.00, 'Monthly', '2026-02-20', '2029-01-20', 20, 'Active', 'ARN-67890');
INSERT INTO transactions (Fund, Acno, Scheme, Plan, Opt, PAN, TrType, TrDate, Amount, Units, NAV, Status, RefNo, ARN, Mode) VALUES
 ('117', '1170001001', 'EQ', 'DR', 'GR', 'ABCPK1234F', 'SIPC', '2025-12-20', 2000.00, 0, 0, 'Processed', 'SIPC0001', 'ARN-12345', 'Online');
-- Transactions awaiting payment (PUR), a distributor's purchase to re-initiate, scheduled
-- ones (SCH), purchases started without login (KOTM); exit loads and the redemption guide.
INSERT INTO pending_txns (RefNo, Fund, Acno, Scheme, Plan, Opt, TScheme, TPlan, TOpt, TrType, Amount, Freq, CycleDay, StartDate, EndDate, NoOfInst, PayMode, ScheduleDate, InvDistFlag, ARN, EUIN, Mode, Status, EntBy) VALUES
 ('PUR5001', '117', '1170001001', 'EQ', 'DR', 'GR', '', '', '', 'P', 10000, '', '', '', '', 0, 'NEFT', '', 'A', 'ARN-12345', 'E123456', 'Online', 'Awaiting payment', 'ARN-12345'),
 ('PUR5002', '117', '1170001002', 'TS', 'RG', 'GR', '', '', '', 'P', 3000, '', '', '', '', 0, 'UPI', '', 'M', 'ARN-67890', 'E678901', 'Online', 'Link expired', 'ARN-67890'),
 ('SCH6001', '117', '1170001001', 'EQ', 'DR', 'GR', '', '', '', 'ISIP', 2000, 'Monthly', '10', '2027-01-10', '2029-12-10', 36, 'OTM', '2027-01-10', 'I', '', '', 'Online', 'Scheduled', 'ravi.kumar'),
 ('SCH6002', '117', '1170001001', 'LF', 'DR', 'GR', 'EQ', 'DR', 'GR', 'STP', 1000, 'Monthly', '15', '2027-01-15', '2027-12-15', 12, '', '2027-01-15', 'I', '', '', 'Online', 'Scheduled', 'ravi.kumar'),
 ('KOTM7001', '117', '1170001001', 'EQ', 'DR', 'GR', '', '', '', 'P', 5000, '', '', '', '', 0, 'UPI', '', 'I', '', '', 'KOTM', 'Awaiting payment', 'ravi.kumar'),
 ('KOTM7002', '120', '1200002002', 'BF', 'DR', 'GR', '', '', '', 'P', 2500, '', '', '', '', 0, 'UPI', '', 'I', '', '', 'KOTM', 'Awaiting payment', 'ravi.kumar');
INSERT INTO exit_loads VALUES
 ('117', 'EQ', 'DR', 365, 1.0, 'Exit load 1% if redeemed within 365 days of allotment'),
 ('117', 'EQ', 'DR', 0, 0, 'Nil after 365 days of allotment'),
 ('120', 'BF', 'DR', 180, 1.0, 'Exit load 1% if redeemed within 180 days of allotment');
INSERT INTO guide_texts VALUES
 ('REDEMPTION', 1, 'Redemption proceeds are paid to the bank account registered in the folio.'),
 ('REDEMPTION', 2, 'Units held for less than the exit-load period are charged the exit load.');
-- Notifications, SIP reminders, complaints, branches, WhatsApp, SMS, translations, voice search.
-- Ihno points at the transaction a notification is about.
INSERT INTO notifications (Recipient, Fund, Ihno, Title, Message, NotifDate, ReadFlag) VALUES
 ('ravi.kumar', '117', '2', 'SIP processed', 'Your SIP of Rs 4500 in Taltevia Equity Fund is processed', '2026-11-05', 'N'),
 ('ravi.kumar', '120', '4', 'Purchase processed', 'Your purchase of Rs 9800 in Ornavel Balanced Advantage Fund is processed', '2026-04-20', 'Y'),
 ('meena.iyer', '117', '5', 'Purchase processed', 'Your purchase of Rs 10000 in Taltevia Tax Saver Fund is processed', '2026-03-28', 'N'),
 ('AAAFS1111Q', '117', '1', 'Client purchase', 'Ravi Kumar invested Rs 5000 in Taltevia Equity Fund', '2026-06-15', 'N'),
 ('AAAFS1111Q', '117', '2', 'Client SIP', 'SIP instalment of Rs 4500 from Ravi Kumar processed', '2026-11-05', 'N'),
 ('AAAFK2222R', '117', '5', 'Client purchase', 'Meena Iyer invested Rs 10000 in Taltevia Tax Saver Fund', '2026-03-28', 'N');
INSERT INTO sip_reminders VALUES ('1', '05', 'Y', 'Y', 'N', '09:00', 'ravi.kumar', 'ANDROID');
INSERT INTO branches VALUES
 ('CHN01', 'Chennai Adyar', '14 LB Road, Adyar', 'Chennai', 'Tamil Nadu', '600020', '044-40000001', 13.0067, 80.2570),
 ('CHN02', 'Chennai T Nagar', '52 Usman Road, T Nagar', 'Chennai', 'Tamil Nadu', '600017', '044-40000002', 13.0418, 80.2341),
 ('BLR01', 'Bengaluru MG Road', '3 MG Road', 'Bengaluru', 'Karnataka', '560001', '080-40000003', 12.9756, 77.6050);
INSERT INTO translations VALUES
 ('LOGIN', 'hi', 'lblUserId', 'उपयोगकर्ता आईडी'), ('LOGIN', 'hi', 'btnLogin', 'लॉग इन करें'),
 ('LOGIN', 'ta', 'lblUserId', 'பயனர் ஐடி'), ('LOGIN', 'ta', 'btnLogin', 'உள்நுழைக');
INSERT INTO voice_keywords VALUES
 ('sip', 'I', 'SIP', 'SipDetails'), ('portfolio', 'I', 'PORTFOLIO', 'Portfolio'), ('statement', 'I', 'ACST', 'AccountStatement'),
 ('client', 'D', 'CLIENTS', 'ClientList'), ('aum', 'D', 'AUM', 'AumSummary');

-- KTrack Go: two branch desk users (passwords Desk@117 and Blr#2026, TPINs 4417 and 5521),
-- DTR objections and pending NCTs of fund 117.
INSERT INTO ktrackgo_users (UserID, Fund, Branch, UserType, Passwd, TPin, UserName) VALUES
 ('chn01.desk', '117', 'CHN01', 'BR', 'Ãäòê¿°°¶', '4417', 'Chennai Adyar desk'),
 ('blr01.desk', '117', 'BLR01', 'BR', 'Áëñ¢±¯±µ', '5521', 'Bengaluru desk');
INSERT INTO dtr_objections VALUES
 ('1', '117', 'CHN01', '2026-06-15', '1170001001', 'Ravi Kumar', 5000, 'Signature mismatch', 'P'),
 ('2', '117', 'CHN01', '2026-11-05', '1170001001', 'Ravi Kumar', 4500, 'Cheque not signed', 'R'),
 ('5', '117', 'BLR01', '2026-03-28', '1170001002', 'Meena Iyer', 10000, 'PAN proof missing', 'P');
INSERT INTO ktrackgo_ncts VALUES
 ('NCT1001', '117', '1170001001', 'Change of address', '2026-12-01', 'Pending'),
 ('NCT1002', '117', '1170001002', 'Change of bank mandate', '2026-12-03', 'Pending'),
 ('NCT1003', '117', '1170001001', 'Nominee update', '2026-10-20', 'Completed'),
 ('NCT1004', '120', '1200002002', 'Change of e-mail', '2026-12-07', 'Pending');

-- Other pages: a SIP of Meena's for the cancellation page, the app version, the FAQ.
INSERT INTO sips (Fund, Acno, Scheme, Plan, Opt, Amount, Frequency, StartDate, EndDate, SipDay, Status, ARN) VALUES
 ('117', '1170001002', 'LF', 'DR', 'GR', 1200.00, 'Monthly', '2026-05-15', '2028-04-15', 15, 'Active', 'ARN-67890');
INSERT INTO app_version VALUES ('17.0');
INSERT INTO faqs VALUES
 (1, 'How do I cancel a SIP?', 'Choose the SIP under My SIPs, tap Cancel and confirm with the OTP sent to you.'),
 (2, 'When is the NAV applied?', 'Requests received before 3 pm get the same day''s NAV.');
-- Purchase payment pages: fund 166 (paid through the payment kit; not among the active funds), Lakshmi Rao's folio there
-- and her purchase PUR5166, awaiting payment by debit card.
INSERT INTO schemes VALUES
 ('166', 'GF', 'DR', 'GR', 'Pravelo Growth Fund - Direct Growth', 'Equity', 'INF000P01GF1', 41.2500, '2026-12-11', 1000, 500, 500, 'Y', 'Nil');
INSERT INTO folios VALUES
 ('166', '1660003001', 'ABCPR2468L', 'Lakshmi Rao', 'lakshmi.rao@example.com', '9876500007', '', '1990-01-15', 'Individual', 'Single',
  '4 Hill Street', 'Bengaluru', 'Karnataka', '560001', 'Indus Coast Bank', '501100330044', 'SB', 'ICBK0000123', '600555002', 'Adyar', '');
INSERT INTO payment_merchants VALUES ('117', 'Taltevia Asset Mutual Fund', 'TALTEVIAMF', 'tal-chk-117'), ('166', 'Pravelo Mutual Fund', 'PRAVELOMF', 'prv-chk-166');
INSERT INTO pending_txns (RefNo, Fund, Acno, Scheme, Plan, Opt, TrType, Amount, PayMode, InvDistFlag, ARN, EUIN, Mode, Status, PaymentType, BankId, EntBy) VALUES
 ('PUR5166', '166', '1660003001', 'GF', 'DR', 'GR', 'P', 5000, 'DCB', 'I', '', '', 'Online', 'Payment pending', 'DCB', 'ICBK~DC~501100330044', 'lakshmi.rao');
-- e-NACH pages: mandates awaiting the investor, opened by ShowEnachdata_Common.aspx (9001) and
-- ShowEnachData.aspx / ShowEnachData_New.aspx (9002, 9003) with qparam = the encoded number.
INSERT INTO enach_mandates (en_ihno, en_fund, en_customername, en_email, en_contact, en_bankid, en_accountnumber, en_accounttype, en_ifsccode,
    en_status, en_siamount, en_userid, en_pan, en_txnamount, en_startdate, en_enddate, en_frequency, en_arncode, en_branch, en_invdistflag,
    en_customfund, en_acno, en_bankname) VALUES
 (9001, '117', 'Ravi Kumar', 'ravi.kumar@example.com', '9876500001', 'DRBK', '33004400111', 'SB', 'DRBK0000456', 'Initiated', '10000',
  'ravi.kumar', 'ABCPK1234F', '10000', '2027-01-01', '2030-12-31', 'M', 'ARN-67890', 'KW99', 'M', '117', '1170001001', 'Deccan Rural Bank'),
 (9002, '120', 'Ravi Kumar', 'ravi.kumar@example.com', '9876500001', 'ICBK', '501100220033', 'SB', 'ICBK0000123', 'Initiated', '25000',
  'ravi.kumar', 'ABCPK1234F', '25000', '2027-02-01', '2031-01-31', 'M', 'ARN-12345', 'CHN01', 'I', '', '1200002002', 'Indus Coast Bank'),
 (9003, '120', 'Ravi Kumar', 'ravi.kumar@example.com', '9876500001', 'ICBK', '501100220033', 'SB', 'ICBK0000123', 'Initiated', '5000',
  'ravi.kumar', 'ABCPK1234F', '5000', '2027-03-01', '2029-02-28', 'M', 'ARN-12345', 'CHN01', 'I', '', '1200002002', 'Indus Coast Bank');

-- Capital gains: Ravi bought BF units in May 2025 and redeemed them in February 2026.
INSERT INTO transactions (Fund, Acno, Scheme, Plan, Opt, PAN, TrType, TrDate, Amount, Units, NAV, Status, RefNo, ARN, Mode) VALUES
 ('120', '1200002002', 'BF', 'DR', 'GR', 'ABCPK1234F', 'Purchase', '2025-05-12', 2800.00, 100.0000, 28.0000, 'Processed', 'TXN0901', '', 'Online'),
 ('120', '1200002002', 'BF', 'DR', 'GR', 'ABCPK1234F', 'Redemption', '2026-02-16', 3010.00, 100.0000, 30.1000, 'Processed', 'TXN0902', '', 'Online');
