-- PAN / folio / bank-account checks, penny drop, bank branches by IFSC or MICR.

-- PROCEDURE ktrack_valid_pan
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @pan AND (IFNULL(@customfund, '') = '' OR Fund = @customfund))
SELECT 0 AS Error_Code, 'Valid PAN' AS Error_Message;
SELECT PAN, InvName, Fund, Acno FROM folios WHERE PAN = @pan AND (IFNULL(@customfund, '') = '' OR Fund = @customfund) ORDER BY Fund, Acno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @pan AND (IFNULL(@customfund, '') = '' OR Fund = @customfund))
SELECT 1 AS Error_Code, 'PAN is not registered with us' AS Error_Message;
-- END IF

-- The PAN of a folio (the caller answers only when two tables come back).
-- PROCEDURE WB99_RMFPOM_NEWNFO_PANValidNEW
SELECT CASE WHEN COUNT(*) > 0 THEN 0 ELSE 1 END AS Error_Code, CASE WHEN COUNT(*) > 0 THEN 'Success' ELSE 'Folio not found' END AS Error_Message
  FROM folios WHERE Acno = @i_Acno;
SELECT Fund, Acno, PAN, InvName FROM folios WHERE Acno = @i_Acno;

-- PROCEDURE wb99_RMFPOM_validateBankAccountNumber
SELECT CASE WHEN COUNT(*) > 0 THEN 0 ELSE 1 END AS Error_Code,
       CASE WHEN COUNT(*) > 0 THEN 'Bank account matches the folio' ELSE 'Bank account does not match the folio' END AS Error_Message
  FROM folios WHERE Acno = @i_Acno AND BankAcno = @bnkno;
SELECT Acno, BankName, BankAcno, IFSC FROM folios WHERE Acno = @i_Acno AND BankAcno = @bnkno;

-- PROCEDURE ktrack_valid_pan_folio_bank
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @pan AND Fund = @fund AND Acno = @folio AND BankAcno = @bank)
SELECT 0 AS Error_Code, 'Valid investor' AS Error_Message;
SELECT PAN, InvName, Fund, Acno, Email, Mobile, UserID FROM folios WHERE PAN = @pan AND Fund = @fund AND Acno = @folio;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @pan AND Fund = @fund AND Acno = @folio AND BankAcno = @bank)
SELECT 1 AS Error_Code, 'PAN, folio and bank account do not match' AS Error_Message;
-- END IF

-- A penny-drop attempt: statusCode 200 = call the bank; 201 = the account is already verified
-- (its holder's name comes back). NoofAttempts counts today's attempts on the account.
-- PROCEDURE Ktrack_PennyDropValidate
INSERT INTO penny_drops (IFSC, BankAccountNo, CustRefNo, Mobile, PAN) VALUES (UPPER(@IFSCCODE), @BankAccountNo, @Customerreferenceno, @Mobileno, UPPER(@PAN));
-- IF EXISTS (SELECT 1 FROM penny_drops WHERE IFSC = @IFSCCODE AND BankAccountNo = @BankAccountNo AND Status = 'Y')
SELECT '201' AS statusCode, BeneficaryName FROM penny_drops WHERE IFSC = @IFSCCODE AND BankAccountNo = @BankAccountNo AND Status = 'Y' ORDER BY Slno DESC LIMIT 1;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM penny_drops WHERE IFSC = @IFSCCODE AND BankAccountNo = @BankAccountNo AND Status = 'Y')
SELECT '200' AS statusCode, '' AS BeneficaryName;
-- END IF
SELECT COUNT(*) AS NoofAttempts FROM penny_drops WHERE IFSC = @IFSCCODE AND BankAccountNo = @BankAccountNo AND date(ReqDate) = date('now');

-- PROCEDURE Ktrack_PennyDropStatusUpdate
UPDATE penny_drops SET BeneficaryName = @Beneficaryname, Status = @status
 WHERE Slno = (SELECT MAX(Slno) FROM penny_drops WHERE IFSC = @IFSCCODE AND BankAccountNo = @BankAccountNo);
SELECT IFSC, BankAccountNo, BeneficaryName, Status FROM penny_drops
 WHERE Slno = (SELECT MAX(Slno) FROM penny_drops WHERE IFSC = @IFSCCODE AND BankAccountNo = @BankAccountNo);

-- PROCEDURE Ktrack_PennyDropDest
-- IF EXISTS (SELECT 1 FROM penny_drop_dest WHERE Fund = @i_Fund AND APPID = @i_APPID)
SELECT 'S' AS Status, UserID, Passwd FROM penny_drop_dest WHERE Fund = @i_Fund AND APPID = @i_APPID;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM penny_drop_dest WHERE Fund = @i_Fund AND APPID = @i_APPID)
SELECT 'F' AS Status, 1 AS Error_Code, 'No penny-drop account for this fund and application' AS Error_Message;
-- END IF

-- PROCEDURE Ktrack_PennyDropGenerateToken
INSERT OR REPLACE INTO penny_drop_sessions (PasswordKey, SecurityPassword) VALUES (@i_PasswordKey, @i_SecurityPassword);
SELECT '0' AS ErrorCode;

-- PROCEDURE Ktrack_PennyDropGetSessionId
-- IF EXISTS (SELECT 1 FROM penny_drop_sessions WHERE PasswordKey = @i_PasswordKey)
SELECT '0' AS ErrorCode, SecurityPassword AS SecurityKey FROM penny_drop_sessions WHERE PasswordKey = @i_PasswordKey;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM penny_drop_sessions WHERE PasswordKey = @i_PasswordKey)
SELECT '1' AS ErrorCode, '' AS SecurityKey;
-- END IF

-- PROCEDURE KTrack_GETBANKDetailsbyIFSC_V17
-- IF EXISTS (SELECT 1 FROM bank_branches WHERE IFSC = @IFSC)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT IFSC, MICR, BankName, Branch, Address, City, State FROM bank_branches WHERE IFSC = @IFSC;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM bank_branches WHERE IFSC = @IFSC)
SELECT 1 AS Error_Code, 'Invalid IFSC code' AS Error_Message;
-- END IF

-- PROCEDURE KTrack_getbankdetails_V17
-- IF EXISTS (SELECT 1 FROM bank_branches WHERE MICR = @i_micr)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT MICR, IFSC, BankName, Branch, Address, City, State FROM bank_branches WHERE MICR = @i_micr;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM bank_branches WHERE MICR = @i_micr)
SELECT 1 AS Error_Code, 'Invalid MICR code' AS Error_Message;
-- END IF

-- PROCEDURE wb99_Taltevia_getBankByIFSCorMICR
-- IF EXISTS (SELECT 1 FROM bank_branches WHERE IFSC = @IFSC OR MICR = @MICR)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT IFSC, MICR, BankName, Branch, Address, City, State FROM bank_branches WHERE IFSC = @IFSC OR MICR = @MICR;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM bank_branches WHERE IFSC = @IFSC OR MICR = @MICR)
SELECT 1 AS Error_Code, 'No bank branch for this IFSC or MICR' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_getbanknames_bypan
-- IF EXISTS (SELECT 1 FROM pan_bank_accounts WHERE PAN = @pan AND (Fund = @fund OR ifnull(@fund, '') = ''))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT DISTINCT b.BankName, a.BankAcno, a.BankAcType, a.IFSC, b.MICR, b.Branch AS BankBranch, a.DefaultFlag,
       b.BankName || '|' || substr(a.IFSC, 1, 4) || '|' || a.BankAcno || '|' || a.IFSC AS KeyVal
  FROM pan_bank_accounts a JOIN bank_branches b ON b.IFSC = a.IFSC WHERE a.PAN = @pan AND (a.Fund = @fund OR ifnull(@fund, '') = '')
 ORDER BY a.DefaultFlag DESC;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM pan_bank_accounts WHERE PAN = @pan AND (Fund = @fund OR ifnull(@fund, '') = ''))
SELECT 1 AS Error_Code, 'No bank accounts for this PAN in the fund' AS Error_Message;
-- END IF
