-- Change requests (NCT) for e-mail / mobile, bank and nominees. A request is recorded in
-- nct_requests; an e-mail, mobile or bank change with the update flag "Y" (a bank change always)
-- is applied to the PAN's folios at once.

-- PROCEDURE ktrack_NCT_email_getmobile
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @Pan)
SELECT DISTINCT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag, PAN, InvName,
       CASE WHEN upper(@ParamType) LIKE 'M%' THEN Mobile ELSE Email END AS Value, Email, Mobile
  FROM folios WHERE PAN = @Pan;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @Pan)
SELECT 1 AS Error_Code, 'No folio is registered with this PAN' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE ktrack_NCT_email
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @Pan)
SELECT 1 AS Error_Code, 'No folio is registered with this PAN' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @Pan)
INSERT INTO nct_requests (PAN, ReqType, NewValue, OldValue, EntBy)
  VALUES (@Pan, CASE WHEN upper(@ParamType) LIKE 'M%' THEN 'MOBILE' ELSE 'EMAIL' END,
          CASE WHEN upper(@ParamType) LIKE 'M%' THEN @Mobile ELSE @Email END, @old_mobile, 'INVESTOR');
UPDATE folios SET Email = CASE WHEN upper(@ParamType) LIKE 'M%' THEN Email ELSE @Email END,
                  Mobile = CASE WHEN upper(@ParamType) LIKE 'M%' THEN @Mobile ELSE Mobile END
 WHERE PAN = @Pan AND upper(@updateflag) = 'Y';
SELECT 0 AS Error_Code, 'Your request has been registered' AS Error_Message, 'N' AS EncryptionFlag, last_insert_rowid() AS ReqNo;
-- END IF

-- PROCEDURE ktrack_bankdetails_search_v17
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @Pan AND (BankAcno = @BankAcnoifsccode OR IFSC = @BankAcnoifsccode))
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT Fund, Acno, InvName, Email, Mobile, BankName, BankAcno, IFSC FROM folios
 WHERE PAN = @Pan AND (BankAcno = @BankAcnoifsccode OR IFSC = @BankAcnoifsccode);
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @Pan AND (BankAcno = @BankAcnoifsccode OR IFSC = @BankAcnoifsccode))
SELECT 1 AS Error_Code, 'No bank account of this PAN matches' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE ktrack_nct_Savebankdetails
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @pan)
INSERT INTO nct_requests (PAN, ReqType, NewValue, EntBy) VALUES (@pan, 'BANK', @bnk, @InvDistFlag || ':' || @entby);
SELECT 0 AS Error_Code, 'Your bank correction request has been registered' AS Error_Message, 'N' AS EncryptionFlag;
SELECT ReqNo, PAN, NewValue AS Bank, EntDate FROM nct_requests WHERE ReqNo = last_insert_rowid();
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @pan)
SELECT 1 AS Error_Code, 'No folio is registered with this PAN' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE ktrack_nct_save_change_bankdetails
-- @params: <BankDetails><Pan/><Acno/><BankName/><BankAcno/><IFSC/></BankDetails>
CREATE TEMP TABLE IF NOT EXISTS change_bank (Pan TEXT, Acno TEXT, BankName TEXT, BankAcno TEXT, IFSC TEXT);
DELETE FROM change_bank;
INSERT INTO change_bank
SELECT substr(@params, instr(@params, '<Pan>') + 5, instr(@params, '</Pan>') - instr(@params, '<Pan>') - 5),
       substr(@params, instr(@params, '<Acno>') + 6, instr(@params, '</Acno>') - instr(@params, '<Acno>') - 6),
       substr(@params, instr(@params, '<BankName>') + 10, instr(@params, '</BankName>') - instr(@params, '<BankName>') - 10),
       substr(@params, instr(@params, '<BankAcno>') + 10, instr(@params, '</BankAcno>') - instr(@params, '<BankAcno>') - 10),
       substr(@params, instr(@params, '<IFSC>') + 6, instr(@params, '</IFSC>') - instr(@params, '<IFSC>') - 6);
-- IF EXISTS (SELECT 1 FROM folios f JOIN change_bank c ON f.PAN = c.Pan AND f.Acno = c.Acno)
UPDATE folios SET BankName = (SELECT BankName FROM change_bank), BankAcno = (SELECT BankAcno FROM change_bank), IFSC = (SELECT IFSC FROM change_bank)
 WHERE PAN = (SELECT Pan FROM change_bank) AND Acno = (SELECT Acno FROM change_bank);
INSERT INTO nct_requests (PAN, ReqType, NewValue, EntBy) SELECT Pan, 'BANKCHANGE', @params, 'INVESTOR' FROM change_bank;
SELECT 0 AS Error_Code, 'Your bank details have been changed' AS Error_Message, 'N' AS EncryptionFlag;
SELECT r.ReqNo, f.Fund, f.Acno, f.BankName, f.BankAcno, f.IFSC FROM folios f JOIN change_bank c ON f.PAN = c.Pan AND f.Acno = c.Acno
  JOIN nct_requests r ON r.ReqNo = last_insert_rowid();
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios f JOIN change_bank c ON f.PAN = c.Pan AND f.Acno = c.Acno)
SELECT 1 AS Error_Code, 'No folio matches the PAN and folio given' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE ktrack_Nct_NomineeDetails_Save_V17
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @Nct_fund AND Acno = @Nct_acno AND PAN = @Nct_Pan)
SELECT 1 AS Error_Code, 'The folio does not belong to this PAN' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @Nct_fund AND Acno = @Nct_acno AND PAN = @Nct_Pan) AND @Nct_NomPer + @Nct_Nom2Per + @Nct_Nom3Per <> 100
SELECT 1 AS Error_Code, 'The nominees'' shares must add up to 100' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @Nct_fund AND Acno = @Nct_acno AND PAN = @Nct_Pan) AND @Nct_NomPer + @Nct_Nom2Per + @Nct_Nom3Per = 100
DELETE FROM nct_nominees WHERE Fund = @Nct_fund AND Acno = @Nct_acno;
INSERT INTO nct_nominees (Fund, Acno, PAN, NomName, Relation, Address1, Address2, Address3, City, State, Country, Pincode, DOB, GuardianPan, GuardianName, Percentage, NomType, PrimaryFlag)
SELECT @Nct_fund, @Nct_acno, @Nct_Pan, @Nct_NomName, @Nct_NomRelation, @Nct_NomAdd1, @Nct_NomAdd2, @Nct_NomAdd3, @Nct_NomCity, @Nct_NomState, @Nct_NomCountry, @Nct_NomPin, @Nct_NomDOB, @Nct_GuardianPan, @Nct_GuardianName, @Nct_NomPer, @Nct_type, @Nct_PrimaryFlg
 WHERE ifnull(@Nct_NomName, '') <> ''
UNION ALL
SELECT @Nct_fund, @Nct_acno, @Nct_Pan, @Nct_Nom2Name, @Nct_Nom2Relation, @Nct_Nom2Add1, @Nct_Nom2Add2, @Nct_Nom2Add3, @Nct_Nom2City, @Nct_Nom2State, @Nct_Nom2Country, @Nct_Nom2Pin, @Nct_Nom2dob, @Nct_Nom2GuardianPan, @Nct_Nom2GuardianName, @Nct_Nom2Per, @Nct_type2, @Nct_PrimaryFlg2
 WHERE ifnull(@Nct_Nom2Name, '') <> ''
UNION ALL
SELECT @Nct_fund, @Nct_acno, @Nct_Pan, @Nct_Nom3Name, @Nct_Nom3Relation, @Nct_Nom3Add1, @Nct_Nom3Add2, @Nct_Nom3Add3, @Nct_Nom3City, @Nct_Nom3State, @Nct_Nom3Country, @Nct_Nom3Pin, @Nct_Nom3dob, @Nct_Nom3GuardianPan, @Nct_Nom3GuardianName, @Nct_Nom3Per, @Nct_type3, @Nct_PrimaryFlg3
 WHERE ifnull(@Nct_Nom3Name, '') <> '';
INSERT INTO nct_requests (PAN, ReqType, NewValue, EntBy) VALUES (@Nct_Pan, 'NOMINEE', @Nct_fund || '/' || @Nct_acno, 'INVESTOR');
SELECT 0 AS Error_Code, 'Your nominee details have been saved' AS Error_Message, 'N' AS EncryptionFlag;
SELECT Slno, Fund, Acno, NomName, Relation, Percentage FROM nct_nominees WHERE Fund = @Nct_fund AND Acno = @Nct_acno;
-- END IF

-- PROCEDURE ktrack_Nct_NomineeDetails_Delete_V17
-- IF NOT EXISTS (SELECT 1 FROM nct_nominees WHERE Fund = @Nct_fund AND Acno = @Nct_acno AND PAN = @Nct_Pan AND Slno = @Nct_slno)
SELECT 1 AS Error_Code, 'No such nominee on this folio' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
-- IF EXISTS (SELECT 1 FROM nct_nominees WHERE Fund = @Nct_fund AND Acno = @Nct_acno AND PAN = @Nct_Pan AND Slno = @Nct_slno)
DELETE FROM nct_nominees WHERE Fund = @Nct_fund AND Acno = @Nct_acno AND PAN = @Nct_Pan AND Slno = @Nct_slno;
SELECT 0 AS Error_Code, 'The nominee has been deleted' AS Error_Message, 'N' AS EncryptionFlag;
SELECT Slno, Fund, Acno, NomName, Relation, Percentage FROM nct_nominees WHERE Fund = @Nct_fund AND Acno = @Nct_acno;
-- END IF

-- PROCEDURE Ktrack_Nct_getNomineeDetails
-- IF EXISTS (SELECT 1 FROM nct_nominees WHERE PAN = @i_Pan)
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT Slno, Fund, Acno, NomName, Relation, Address1, Address2, Address3, City, State, Country, Pincode, DOB,
       GuardianPan, GuardianName, Percentage, NomType, PrimaryFlag FROM nct_nominees WHERE PAN = @i_Pan ORDER BY Fund, Acno, Slno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM nct_nominees WHERE PAN = @i_Pan)
SELECT 1 AS Error_Code, 'No nominees found for this PAN' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
