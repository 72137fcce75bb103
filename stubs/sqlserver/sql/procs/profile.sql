-- The investor profile by PAN (or folio, or login): personal and contact details on the
-- folios and inv_profiles, bank accounts (the folios' own plus inv_banks), nominees, FATCA, minors,
-- completeness (view profile_parts) and the login's primary PAN (view user_pans).
-- A PAN with no folio (in the fund or custom fund asked for, if any) answers Error_Code 1.

-- PROCEDURE ktrack_get_personaldetailsbypan_V17
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @PAN AND Fund = COALESCE(NULLIF(@fund, ''), NULLIF(@customfund, ''), Fund))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT f.PAN, f.InvName, f.DOB, f.TaxStatus, f.HoldingMode AS MOH, f.Email, f.Mobile, p.Gender, p.Aadhaar,
       p.PlaceOfBirth, p.Country, p.Occupation, p.GuardianName, p.GuardianPAN, CAST(p.Photo AS TEXT) AS ProfileImage
  FROM folios f LEFT JOIN inv_profiles p ON p.PAN = f.PAN
 WHERE f.PAN = @PAN AND f.Fund = COALESCE(NULLIF(@fund, ''), NULLIF(@customfund, ''), f.Fund) ORDER BY f.Fund, f.Acno LIMIT 1;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @PAN AND Fund = COALESCE(NULLIF(@fund, ''), NULLIF(@customfund, ''), Fund))
SELECT 1 AS Error_Code, 'No folio found for this PAN' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_get_bankdetailsbypan_V17
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @PAN AND Fund = COALESCE(NULLIF(@fund, ''), NULLIF(@customfund, ''), Fund))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT DISTINCT 0 AS Slno, BankName, BankAcno, BankAcType AS AccountType, IFSC, MICR, BankBranch AS BranchName, 'Y' AS Registered
  FROM folios WHERE PAN = @PAN AND Fund = COALESCE(NULLIF(@fund, ''), NULLIF(@customfund, ''), Fund)
UNION ALL
SELECT Slno, BankName, BankAcno, AcType, IFSC, MICR, BranchName, 'N' FROM inv_banks WHERE PAN = @PAN;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @PAN AND Fund = COALESCE(NULLIF(@fund, ''), NULLIF(@customfund, ''), Fund))
SELECT 1 AS Error_Code, 'No folio found for this PAN' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_get_nomdetailsbypan_V17
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @PAN AND Fund = COALESCE(NULLIF(@fund, ''), NULLIF(@customfund, ''), Fund))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT Slno, NomName, NomRelation, NomDOB, NomAddress1, NomAddress2, NomCity, NomState, NomCountry, NomPin, GuardianPAN, GuardianName
  FROM inv_nominees WHERE PAN = @PAN ORDER BY Slno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @PAN AND Fund = COALESCE(NULLIF(@fund, ''), NULLIF(@customfund, ''), Fund))
SELECT 1 AS Error_Code, 'No folio found for this PAN' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_get_incomefatca_detailsbypan_V17
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @PAN AND Fund = COALESCE(NULLIF(@fund, ''), NULLIF(@customfund, ''), Fund))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT * FROM inv_fatca WHERE PAN = @PAN;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @PAN AND Fund = COALESCE(NULLIF(@fund, ''), NULLIF(@customfund, ''), Fund))
SELECT 1 AS Error_Code, 'No folio found for this PAN' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_new_FindPAN_Fund_V17
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @PAN AND Fund = COALESCE(NULLIF(@fund, ''), Fund))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT f.Fund, d.FundName, f.Acno, f.InvName, f.PAN, f.HoldingMode, f.TaxStatus, f.Email, f.Mobile, f.BankName, f.BankAcno
  FROM folios f JOIN funds d ON d.Fund = f.Fund WHERE f.PAN = @PAN AND f.Fund = COALESCE(NULLIF(@fund, ''), f.Fund) ORDER BY f.Fund, f.Acno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @PAN AND Fund = COALESCE(NULLIF(@fund, ''), Fund))
SELECT 1 AS Error_Code, 'No folio found for this PAN' AS Error_Message;
-- END IF

-- PROCEDURE KTrack_GetProfile
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @Fund AND Acno = @Acno)
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT f.*, p.Gender, (SELECT COUNT(*) FROM inv_nominees n WHERE n.PAN = f.PAN) AS NomineeCount
  FROM folios f LEFT JOIN inv_profiles p ON p.PAN = f.PAN WHERE f.Fund = @Fund AND f.Acno = @Acno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @Fund AND Acno = @Acno)
SELECT 1 AS Error_Code, 'Invalid folio number' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE KTrack_GetProfile_V17
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @Fund AND (IFNULL(@Acno, '0') = '0' OR Acno = @Acno) AND (IFNULL(@PAN, '') = '' OR PAN = @PAN))
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT 'Success' AS Error_Message, f.*, f.InvName AS cm_name, f.Email AS cm_email, f.Mobile AS cm_mobile, f.PAN AS cm_pangir,
       p.Gender, (SELECT COUNT(*) FROM inv_nominees n WHERE n.PAN = f.PAN) AS NomineeCount
  FROM folios f LEFT JOIN inv_profiles p ON p.PAN = f.PAN
 WHERE f.Fund = @Fund AND (IFNULL(@Acno, '0') = '0' OR f.Acno = @Acno) AND (IFNULL(@PAN, '') = '' OR f.PAN = @PAN) ORDER BY f.Acno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @Fund AND (IFNULL(@Acno, '0') = '0' OR Acno = @Acno) AND (IFNULL(@PAN, '') = '' OR PAN = @PAN))
SELECT 1 AS Error_Code, 'No Profile Data' AS Error_Message, 'N' AS EncryptionFlag;
SELECT 'No Profile Data' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_getpersondet
-- IF EXISTS (SELECT 1 FROM inv_users WHERE UserID = @uid)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT u.UserID, u.InvName, u.PAN, u.Email, u.Mobile, p.Gender, p.Occupation, p.PlaceOfBirth, p.Country
  FROM inv_users u LEFT JOIN inv_profiles p ON p.PAN = u.PAN WHERE u.UserID = @uid;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM inv_users WHERE UserID = @uid)
SELECT 1 AS Error_Code, 'User ID is not registered with us' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_getcontactdet
-- IF IFNULL(@invname, '') <> '' AND EXISTS (SELECT 1 FROM folios WHERE InvName LIKE '%' || @invname || '%')
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT Fund, Acno, InvName, Email, Mobile, Address1, City, State, Pincode FROM folios WHERE InvName LIKE '%' || @invname || '%' ORDER BY Fund, Acno;
-- END IF
-- IF IFNULL(@invname, '') = '' OR NOT EXISTS (SELECT 1 FROM folios WHERE InvName LIKE '%' || @invname || '%')
SELECT 1 AS Error_Code, 'No investor found by this name' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_get_communicationdetails_bypan_V17
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @pan AND Fund = COALESCE(NULLIF(@customfund, ''), Fund))
SELECT PAN, InvName, Email, Mobile, Address1 AS Address, City, State, Pincode FROM folios
 WHERE PAN = @pan AND Fund = COALESCE(NULLIF(@customfund, ''), Fund) ORDER BY Fund, Acno LIMIT 1;
-- END IF

-- PROCEDURE get_userinfo_AIF
-- IF EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_UserId)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT UserID, InvName, PAN, Email, Mobile, CustomFund, (SELECT COUNT(*) FROM folios f WHERE f.UserID = u.UserID) AS Folios
  FROM inv_users u WHERE UserID = @i_UserId;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_UserId)
SELECT 1 AS Error_Code, 'User ID is not registered with us' AS Error_Message;
-- END IF

-- Both callers of the personal-details save pass only some of these; what one leaves empty keeps its value.
-- PROCEDURE ktrack_profile_personaldetails_save_V17
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @pan)
SELECT 1 AS Error_Code, 'No folio found for this PAN' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @pan)
UPDATE folios SET InvName = COALESCE(NULLIF(@invname, ''), InvName), DOB = COALESCE(NULLIF(replace(@dob, ' 00:00:00', ''), ''), DOB),
       Email = COALESCE(NULLIF(@Email_ID, ''), Email), Mobile = COALESCE(NULLIF(@Mobile, ''), Mobile),
       HoldingMode = COALESCE(NULLIF(@MOH, ''), HoldingMode) WHERE PAN = @pan;
INSERT OR IGNORE INTO inv_profiles (PAN) VALUES (@pan);
UPDATE inv_profiles SET Gender = COALESCE(NULLIF(@Gender, ''), Gender), Aadhaar = COALESCE(NULLIF(@aadharno, ''), Aadhaar),
       PlaceOfBirth = COALESCE(NULLIF(@place, ''), PlaceOfBirth), Country = COALESCE(NULLIF(@country, ''), Country),
       Occupation = COALESCE(NULLIF(@occupation, ''), Occupation), GuardianName = COALESCE(NULLIF(@guardian_name, ''), GuardianName),
       GuardianPAN = COALESCE(NULLIF(@gaurdian_pan, ''), GuardianPAN) WHERE PAN = @pan;
SELECT 0 AS Error_Code, 'Personal details saved' AS Error_Message;
SELECT f.PAN, f.InvName, f.DOB, f.Email, f.Mobile, f.HoldingMode AS MOH, p.Gender, p.Aadhaar, p.PlaceOfBirth, p.Country, p.Occupation
  FROM folios f JOIN inv_profiles p ON p.PAN = f.PAN WHERE f.PAN = @pan LIMIT 1;
-- END IF

-- PROCEDURE ktrack_communicationdetails_save
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @pan)
UPDATE folios SET Email = COALESCE(NULLIF(@email, ''), Email), Mobile = COALESCE(NULLIF(@phone, ''), Mobile),
       Address1 = COALESCE(NULLIF(@add, ''), Address1) WHERE PAN = @pan;
SELECT PAN, Email, Mobile, Address1 AS Address FROM folios WHERE PAN = @pan LIMIT 1;
-- END IF

-- PROCEDURE ktrack_image_save
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @pan)
INSERT OR IGNORE INTO inv_profiles (PAN) VALUES (@pan);
UPDATE inv_profiles SET Photo = @image WHERE PAN = @pan;
SELECT PAN, length(Photo) AS ImageSize FROM inv_profiles WHERE PAN = @pan;
-- END IF

-- A serial number of 0 or none adds an account, one of the PAN's own accounts is updated.
-- PROCEDURE ktrack_BankDetails_save_V17
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @pan) OR (IFNULL(@slno, '') NOT IN ('', '0') AND NOT EXISTS (SELECT 1 FROM inv_banks WHERE Slno = @slno AND PAN = @pan))
SELECT 1 AS Error_Code, 'Invalid PAN or bank account serial number' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @pan) AND IFNULL(@slno, '') IN ('', '0')
INSERT INTO inv_banks (PAN, IFSC, MICR, BankName, BankAcno, BranchName, AcType, BankAddress, Cheque, PennyDrop, ChequePath)
VALUES (@pan, @IFSCCode, @MICRCode, @BankName, @BankAcNo, @BranchName, @Accounttype, @Bankadd, @cheque, @pennydropstatus, @chequepath);
SELECT 0 AS Error_Code, 'Bank account added' AS Error_Message;
SELECT * FROM inv_banks WHERE Slno = last_insert_rowid();
-- END IF
-- IF EXISTS (SELECT 1 FROM inv_banks WHERE Slno = @slno AND PAN = @pan)
UPDATE inv_banks SET IFSC = @IFSCCode, MICR = @MICRCode, BankName = @BankName, BankAcno = @BankAcNo, BranchName = @BranchName,
       AcType = @Accounttype, BankAddress = @Bankadd, Cheque = @cheque, PennyDrop = @pennydropstatus, ChequePath = @chequepath
 WHERE Slno = @slno AND PAN = @pan;
SELECT 0 AS Error_Code, 'Bank account updated' AS Error_Message;
SELECT * FROM inv_banks WHERE Slno = @slno;
-- END IF

-- PROCEDURE ktrack_BankDetails_delete_V17
-- IF NOT EXISTS (SELECT 1 FROM inv_banks WHERE Slno = @slno AND PAN = @pan)
SELECT 1 AS Error_Code, 'No such bank account for this PAN' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM inv_banks WHERE Slno = @slno AND PAN = @pan)
DELETE FROM inv_banks WHERE Slno = @slno AND PAN = @pan;
SELECT 0 AS Error_Code, 'Bank account deleted' AS Error_Message;
SELECT Slno, BankName, BankAcno, IFSC FROM inv_banks WHERE PAN = @pan ORDER BY Slno;
-- END IF

-- As the bank accounts; the two callers name the address differently.
-- PROCEDURE ktrack_NomineeDetails_save_V17
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @pan) OR (IFNULL(@slno, '') NOT IN ('', '0') AND NOT EXISTS (SELECT 1 FROM inv_nominees WHERE Slno = @slno AND PAN = @pan))
SELECT 1 AS Error_Code, 'Invalid PAN or nominee serial number' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @pan) AND IFNULL(@slno, '') IN ('', '0')
INSERT INTO inv_nominees (PAN) VALUES (@pan);
-- END IF
-- IF EXISTS (SELECT 1 FROM inv_nominees WHERE PAN = @pan AND Slno = CASE WHEN IFNULL(@slno, '') IN ('', '0') THEN last_insert_rowid() ELSE @slno END)
UPDATE inv_nominees SET NomName = @NomName, NomRelation = @NomRelation, NomDOB = replace(@NomDOB, ' 00:00:00', ''),
       NomAddress1 = COALESCE(@NomAddress, @NomAddress1), NomAddress2 = @NomAddress2, NomCity = @NomCity, NomState = @NomState,
       NomCountry = @NomCountry, NomPin = @NomPin, GuardianPAN = @GuardianPan, GuardianName = @GuardianName
 WHERE Slno = CASE WHEN IFNULL(@slno, '') IN ('', '0') THEN last_insert_rowid() ELSE @slno END;
SELECT 0 AS Error_Code, 'Nominee details saved' AS Error_Message;
SELECT Slno, NomName, NomRelation, NomDOB, NomAddress1, NomCity FROM inv_nominees WHERE PAN = @pan ORDER BY Slno;
-- END IF

-- PROCEDURE ktrack_NomineeDetails_delete_V17
-- IF NOT EXISTS (SELECT 1 FROM inv_nominees WHERE Slno = @slno AND PAN = @pan)
SELECT 1 AS Error_Code, 'No such nominee for this PAN' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM inv_nominees WHERE Slno = @slno AND PAN = @pan)
DELETE FROM inv_nominees WHERE Slno = @slno AND PAN = @pan;
SELECT 0 AS Error_Code, 'Nominee deleted' AS Error_Message;
SELECT Slno, NomName, NomRelation FROM inv_nominees WHERE PAN = @pan ORDER BY Slno;
-- END IF

-- Before a nominee is added: the investor's address to start the nominee's from, and how many there are.
-- PROCEDURE ktrack_NomAdd
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @pan AND Fund = COALESCE(NULLIF(@i_customfund, ''), Fund))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT PAN, InvName, Address1 AS NomAddress, City AS NomCity, State AS NomState, 'India' AS NomCountry, Pincode AS NomPin,
       (SELECT COUNT(*) FROM inv_nominees n WHERE n.PAN = f.PAN) AS NomineeCount
  FROM folios f WHERE PAN = @pan AND Fund = COALESCE(NULLIF(@i_customfund, ''), Fund) ORDER BY Fund, Acno LIMIT 1;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @pan AND Fund = COALESCE(NULLIF(@i_customfund, ''), Fund))
SELECT 1 AS Error_Code, 'No folio found for this PAN' AS Error_Message;
-- END IF

-- One declaration per PAN; the two callers pass different fields, an empty one keeps its value.
-- PROCEDURE ktrack_income_fatca_details_save_V17
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @pan)
SELECT 1 AS Error_Code, 'No folio found for this PAN' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @pan)
INSERT OR IGNORE INTO inv_fatca (PAN) VALUES (@pan);
UPDATE inv_fatca SET AddType = COALESCE(NULLIF(@AddType, ''), AddType), PlaceOfBirth = COALESCE(NULLIF(@PlaceOfBirth, ''), PlaceOfBirth),
       CountryOfBirth = COALESCE(NULLIF(@CountryOfBirth, ''), CountryOfBirth), Nationality = COALESCE(NULLIF(@Nationality, ''), Nationality),
       GrossIncome = COALESCE(NULLIF(@GrossAnnIncome, ''), NULLIF(@GrossIncome, ''), GrossIncome),
       Networth = COALESCE(NULLIF(@Networth, ''), Networth), NetworthDate = COALESCE(NULLIF(replace(@NetworthDate, ' 00:00:00', ''), ''), NetworthDate),
       Occupation = COALESCE(NULLIF(@Occupation, ''), Occupation), PEP = COALESCE(NULLIF(@PEP, ''), PEP),
       SourceOfWealth = COALESCE(NULLIF(@SourceOfWealth, ''), SourceOfWealth), TaxResident = COALESCE(NULLIF(@TaxResidentofanyCountry, ''), TaxResident),
       TaxResidentCountry = COALESCE(NULLIF(@CountryofTaxResident, ''), NULLIF(@TaxResidentCountry, ''), TaxResidentCountry),
       TIN = COALESCE(NULLIF(@TaxPayerIdentificationNumber, ''), TIN), IdentificationType = COALESCE(NULLIF(@Identificationtype, ''), IdentificationType),
       CountryofTaxStatus = COALESCE(NULLIF(@CountryofTaxStatus, ''), CountryofTaxStatus), TaxId = COALESCE(NULLIF(@TaxId, ''), TaxId),
       Address = COALESCE(NULLIF(@Address, ''), Address), City = COALESCE(NULLIF(@City, ''), City), State = COALESCE(NULLIF(@State, ''), State),
       PIN = COALESCE(NULLIF(@PIN, ''), PIN), Country = COALESCE(NULLIF(@Country, ''), Country)
 WHERE PAN = @pan;
SELECT 0 AS Error_Code, 'FATCA details saved' AS Error_Message;
SELECT * FROM inv_fatca WHERE PAN = @pan;
-- END IF

-- Minors under a guardian's PAN.
-- PROCEDURE ktrack_minordetailssave
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @pan) OR IFNULL(@minorname, '') = '' OR (IFNULL(@slno, '') NOT IN ('', '0') AND NOT EXISTS (SELECT 1 FROM inv_minors WHERE Slno = @slno AND PAN = @pan))
SELECT 1 AS Error_Code, 'Invalid guardian PAN, minor name or serial number' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @pan) AND IFNULL(@minorname, '') <> '' AND IFNULL(@slno, '') IN ('', '0')
INSERT INTO inv_minors (PAN, MinorName, DOB, FolioCreationDate, Gender) VALUES (@pan, @minorname, @dob, @foliocreationdate, @gender);
SELECT 0 AS Error_Code, 'Minor details saved' AS Error_Message;
-- END IF
-- IF IFNULL(@minorname, '') <> '' AND EXISTS (SELECT 1 FROM inv_minors WHERE Slno = @slno AND PAN = @pan)
UPDATE inv_minors SET MinorName = @minorname, DOB = @dob, FolioCreationDate = @foliocreationdate, Gender = @gender WHERE Slno = @slno;
SELECT 0 AS Error_Code, 'Minor details saved' AS Error_Message;
-- END IF
SELECT Slno, MinorName, DOB, FolioCreationDate, Gender FROM inv_minors WHERE PAN = @pan ORDER BY Slno;

-- PROCEDURE ktrack_get_minordetailsbypan_V17
-- IF EXISTS (SELECT 1 FROM inv_minors WHERE PAN = @pan)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM inv_minors WHERE PAN = @pan)
SELECT 1 AS Error_Code, 'No minor details found for this PAN' AS Error_Message;
-- END IF
SELECT Slno, MinorName, DOB, FolioCreationDate, Gender, Fund, Acno FROM inv_minors WHERE PAN = @pan ORDER BY Slno;

-- PROCEDURE ktrack_Minordetails_delete
-- IF NOT EXISTS (SELECT 1 FROM inv_minors WHERE Slno = @slno AND PAN = @pan)
SELECT 1 AS Error_Code, 'No such minor for this PAN' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM inv_minors WHERE Slno = @slno AND PAN = @pan)
DELETE FROM inv_minors WHERE Slno = @slno AND PAN = @pan;
SELECT 0 AS Error_Code, 'Minor details deleted' AS Error_Message;
-- END IF
SELECT Slno, MinorName FROM inv_minors WHERE PAN = @pan ORDER BY Slno;

-- PROCEDURE ktrack_gaurdianPan
-- IF EXISTS (SELECT 1 FROM inv_minors WHERE Fund = @Fund AND Acno = @Acno)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT m.Fund, m.Acno, m.MinorName, m.PAN AS GuardianPan, (SELECT InvName FROM folios g WHERE g.PAN = m.PAN LIMIT 1) AS GuardianName
  FROM inv_minors m WHERE m.Fund = @Fund AND m.Acno = @Acno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM inv_minors WHERE Fund = @Fund AND Acno = @Acno)
SELECT 1 AS Error_Code, 'No guardian on this folio' AS Error_Message;
-- END IF

-- 20 points for each part of profile_parts that is filled in.
-- PROCEDURE ktrack_profile_percentage_V17
-- IF EXISTS (SELECT 1 FROM profile_parts WHERE UserID = @userid)
SELECT UserID, PAN, Personal, Contact, Bank, Nominee, FATCA,
       20 * ((Personal = 'Y') + (Contact = 'Y') + (Bank = 'Y') + (Nominee = 'Y') + (FATCA = 'Y')) AS Percentage
  FROM profile_parts WHERE UserID = @userid;
-- END IF

-- PROCEDURE ktrack_profile_completion_status
-- IF EXISTS (SELECT 1 FROM profile_parts WHERE PAN = @pan) AND (IFNULL(@profile_folio_flag, '') <> 'F' OR EXISTS (SELECT 1 FROM folios WHERE Acno = @acno AND PAN = @pan))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT PAN, Personal, Contact, Bank, Nominee, FATCA,
       CASE WHEN Personal || Contact || Bank || Nominee || FATCA = 'YYYYY' THEN 'Y' ELSE 'N' END AS ProfileComplete
  FROM profile_parts WHERE PAN = @pan LIMIT 1;
-- END IF
-- IF NOT (EXISTS (SELECT 1 FROM profile_parts WHERE PAN = @pan) AND (IFNULL(@profile_folio_flag, '') <> 'F' OR EXISTS (SELECT 1 FROM folios WHERE Acno = @acno AND PAN = @pan)))
SELECT 1 AS Error_Code, 'No online account for this PAN and folio' AS Error_Message;
-- END IF

-- The first set is one row (the caller adds the status columns to it), the second the parts.
-- PROCEDURE ktrack_profile_percentage_v17_kyc
-- IF EXISTS (SELECT 1 FROM profile_parts WHERE UserID = @userid AND PAN = COALESCE(NULLIF(@pan, ''), PAN))
SELECT 20 * ((Personal = 'Y') + (Contact = 'Y') + (Bank = 'Y') + (Nominee = 'Y') + (FATCA = 'Y')) AS Percentage
  FROM profile_parts WHERE UserID = @userid;
SELECT UserID, PAN, Personal, Contact, Bank, Nominee, FATCA FROM profile_parts WHERE UserID = @userid;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM profile_parts WHERE UserID = @userid AND PAN = COALESCE(NULLIF(@pan, ''), PAN))
SELECT 1 AS Error_Code, 'User ID and PAN do not match' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_profile_percentage_v17_customfund
-- IF EXISTS (SELECT 1 FROM profile_parts p JOIN inv_users u ON u.UserID = p.UserID WHERE p.UserID = @userid AND p.PAN = COALESCE(NULLIF(@pan, ''), p.PAN) AND u.CustomFund = @customfund)
SELECT 20 * ((Personal = 'Y') + (Contact = 'Y') + (Bank = 'Y') + (Nominee = 'Y') + (FATCA = 'Y')) AS Percentage
  FROM profile_parts WHERE UserID = @userid;
SELECT UserID, PAN, Personal, Contact, Bank, Nominee, FATCA FROM profile_parts WHERE UserID = @userid;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM profile_parts p JOIN inv_users u ON u.UserID = p.UserID WHERE p.UserID = @userid AND p.PAN = COALESCE(NULLIF(@pan, ''), p.PAN) AND u.CustomFund = @customfund)
SELECT 1 AS Error_Code, 'User ID and PAN do not match' AS Error_Message;
-- END IF

-- The PANs of a login (by user id or its primary PAN), and the choice of its primary PAN.
-- PROCEDURE ktrack_getprimarypan_v17
-- IF EXISTS (SELECT 1 FROM inv_users WHERE UserID = @uid OR PAN = @uid)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT p.UserID, p.PAN, p.InvName, CASE WHEN p.PAN = u.PAN THEN 'Y' ELSE 'N' END AS PrimaryFlag
  FROM inv_users u JOIN user_pans p ON p.UserID = u.UserID WHERE u.UserID = @uid OR u.PAN = @uid ORDER BY PrimaryFlag DESC, p.PAN;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM inv_users WHERE UserID = @uid OR PAN = @uid)
SELECT 1 AS Error_Code, 'User ID is not registered with us' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_PrimaryPAN_V17
-- IF EXISTS (SELECT 1 FROM user_pans WHERE UserID = @userid AND PAN = @pan)
UPDATE inv_users SET PAN = @pan WHERE UserID = @userid;
SELECT 0 AS Error_Code, 'Primary PAN updated' AS Error_Message;
SELECT UserID, PAN AS PrimaryPAN FROM inv_users WHERE UserID = @userid;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM user_pans WHERE UserID = @userid AND PAN = @pan)
SELECT 1 AS Error_Code, 'This PAN is not linked to the user ID' AS Error_Message;
-- END IF
