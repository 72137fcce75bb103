-- E-mandate (e-NACH) registration, its masters and the link sent to the investor; the
-- visually-impaired flag of a folio.

-- PROCEDURE ktrack_EnachBilldesk
-- IF ifnull(@en_Pan, '') = '' OR ifnull(@en_Email, '') = ''
SELECT 1 AS Error_code, 'PAN and e-mail are required' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
-- IF ifnull(@en_Pan, '') <> '' AND ifnull(@en_Email, '') <> ''
INSERT INTO enach_mandates (en_fund, en_customername, en_email, en_contact, en_bankid, en_accountnumber, en_accounttype, en_ifsccode,
    en_status, en_siamount, en_userid, en_pan, en_txnamount, en_startdate, en_enddate, en_frequency, en_arncode, en_branch,
    en_invdistflag, en_customfund, en_acno, en_bankname)
VALUES (@en_Fund, @en_CustomerName, @en_Email, @en_Contact, @en_BankId, @en_Accountnumber, @en_AccountType, @en_IFSCCode,
    @en_Status, @en_SIAmount, @en_UserId, @en_Pan, @en_TxnAmount, @en_StartDate, @en_EndDate, @en_Frequency, @arncode, @branch,
    @InvDistFlag, @customfund, @en_acno, @bankname);
SELECT 0 AS Error_code, 'eNACH registration initiated' AS Error_Message, 'N' AS EncryptionFlag;
SELECT m.en_ihno, m.en_customername, m.en_email, m.en_contact, m.en_pan, m.en_acno, m.en_entdt, m.en_StartDate, m.en_EndDate,
       m.en_TxnAmount, m.en_bankname, m.en_arncode, '' AS en_euincode, d.Name AS agent_name, d.Email AS agentemail, '' AS rmname
  FROM enach_mandates m LEFT JOIN distributors d ON d.ARN = m.en_arncode WHERE m.en_ihno = last_insert_rowid();
-- END IF

-- PROCEDURE ktrack_EnachBilldesk_get
-- IF EXISTS (SELECT 1 FROM enach_mandates WHERE en_ihno = @ihno)
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT m.*, f.FundName, m.en_branch AS branch, d.Name AS agent_name, d.Name AS agentname, d.Email AS agentemail
  FROM enach_mandates m LEFT JOIN funds f ON f.Fund = m.en_fund LEFT JOIN distributors d ON d.ARN = m.en_arncode WHERE m.en_ihno = @ihno;
SELECT FundName AS fund_desc FROM funds ORDER BY Fund;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM enach_mandates WHERE en_ihno = @ihno)
SELECT 1 AS Error_Code, 'No eNACH registration with this number' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE ktrack_enach_frequency_get
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT 'M' AS FrequencyCode, 'Monthly' AS Frequency UNION ALL SELECT 'Q', 'Quarterly' UNION ALL SELECT 'A', 'As and when presented';

-- PROCEDURE Ktrack_GetBankManadate
-- IF EXISTS (SELECT 1 FROM enach_mandates WHERE en_pan = @Pan AND (ifnull(@BankAcno, '') = '' OR en_accountnumber = @BankAcno) AND (ifnull(@Fund, '') = '' OR en_fund = @Fund))
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT m.en_fund AS Fund, f.FundName, m.en_ihno AS MandateRefNo, m.en_bankname AS BankName, m.en_accountnumber AS BankAcno,
       m.en_TxnAmount AS MaxAmount, m.en_status AS Status FROM enach_mandates m LEFT JOIN funds f ON f.Fund = m.en_fund
 WHERE m.en_pan = @Pan AND (ifnull(@BankAcno, '') = '' OR m.en_accountnumber = @BankAcno) AND (ifnull(@Fund, '') = '' OR m.en_fund = @Fund);
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM enach_mandates WHERE en_pan = @Pan AND (ifnull(@BankAcno, '') = '' OR en_accountnumber = @BankAcno) AND (ifnull(@Fund, '') = '' OR en_fund = @Fund))
SELECT 1 AS Error_Code, 'No bank mandate registered' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE ktrack_enach_bank_valid
-- IF EXISTS (SELECT 1 FROM bank_branches WHERE IFSC = @ifsc)
SELECT 0 AS Error_Code, 'The bank supports eNACH' AS Error_Message, 'N' AS EncryptionFlag;
SELECT IFSC, BankName, Branch, City FROM bank_branches WHERE IFSC = @ifsc;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM bank_branches WHERE IFSC = @ifsc)
SELECT 1 AS Error_Code, 'This bank does not support eNACH' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE Ktrack_TransactionLinkLog
INSERT INTO link_log (RefNo, Appno, Fund, UserId, URL, TrType, Descr, LinkStatus, Email, ErrorDesc)
VALUES (@RefNo, @Appno, @Fund, @UserId, @URL, @trtype, @Desc, @LinkStuats, @Email, @ErrorDesc);

-- PROCEDURE KMFS_visualimpaire
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @folio)
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT f.Fund, f.Acno, f.InvName, f.PAN, f.Email, f.Mobile,
       CASE WHEN v.Acno IS NULL THEN 'N' ELSE 'Y' END AS VisuallyImpaired
  FROM folios f LEFT JOIN visually_impaired v ON v.Fund = f.Fund AND v.Acno = f.Acno WHERE f.Fund = @fund AND f.Acno = @folio;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @folio)
SELECT 1 AS Error_Code, 'Invalid folio number' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE KMFS_visualimpaire_save
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @folio)
SELECT 1 AS Error_Code, 'Invalid folio number' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @folio)
INSERT OR REPLACE INTO visually_impaired (Fund, Acno) VALUES (@fund, @folio);
SELECT 0 AS Error_Code, 'The folio is marked as held by a visually impaired investor' AS Error_Message, 'N' AS EncryptionFlag;
SELECT Fund, Acno, SavedOn FROM visually_impaired WHERE Fund = @fund AND Acno = @folio;
-- END IF
