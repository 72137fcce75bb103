-- Distributors' sign-up and users, dashboard and AUM, clients, reports, ARN / EUIN
-- look-ups, empanelment, transaction links and NFO mailers. A distributor's clients are the
-- folios that carry its ARN; AUM is units held times the scheme's latest NAV.

-- PROCEDURE ktrack_dist_signup
-- IF NOT EXISTS (SELECT 1 FROM distributors WHERE ARN = @arn)
SELECT 1 AS Error_Code, 'ARN is not registered with us' AS Error_Message, 'N' AS EncryptionFlag;
SELECT @arn AS ARN;
-- END IF
-- IF EXISTS (SELECT 1 FROM distributors WHERE ARN = @arn) AND EXISTS (SELECT 1 FROM dist_users WHERE UserName = @uid)
SELECT 2 AS Error_Code, 'This user id is already taken' AS Error_Message, 'N' AS EncryptionFlag;
SELECT @uid AS UserId;
-- END IF
-- IF EXISTS (SELECT 1 FROM distributors WHERE ARN = @arn) AND NOT EXISTS (SELECT 1 FROM dist_users WHERE UserName = @uid)
INSERT INTO dist_users (UserName, ARN, FullName, Email, IsPrimary) SELECT @uid, ARN, Name, Email, 'Y' FROM distributors WHERE ARN = @arn;
INSERT INTO sms_log (Fund, TrType, MobileNo, Msg) SELECT 'DIST', 'SIGNUP', Mobile, @otp_msg FROM distributors WHERE ARN = @arn;
SELECT 0 AS Error_Code, 'Sign-up successful' AS Error_Message, 'N' AS EncryptionFlag;
SELECT u.UserName AS UserId, d.ARN, d.Name, d.Email, d.Mobile FROM dist_users u JOIN distributors d ON d.ARN = u.ARN WHERE u.UserName = @uid;
-- END IF

-- PROCEDURE Ktrack_Distributor_adduser
-- IF NOT EXISTS (SELECT 1 FROM distributors WHERE ARN = @distCode) OR EXISTS (SELECT 1 FROM dist_users WHERE UserName = @UserName)
SELECT 1 AS Error_Code, 'Unknown distributor or the user name is taken' AS Error_Message, 'N' AS EncryptionFlag;
SELECT @UserName AS UserName;
-- END IF
-- IF EXISTS (SELECT 1 FROM distributors WHERE ARN = @distCode) AND NOT EXISTS (SELECT 1 FROM dist_users WHERE UserName = @UserName)
INSERT INTO dist_users (UserName, ARN, FullName, Add1, Add2, City, Email, Passwd, TPin, IsPrimary)
VALUES (@UserName, @distCode, @FullName, @Add1, @Add2, @City, @Emailid, @Password, @tpin, 'N');
SELECT 0 AS Error_Code, 'The user has been added' AS Error_Message, 'N' AS EncryptionFlag;
SELECT UserName, ARN, FullName, Email FROM dist_users WHERE UserName = @UserName;
-- END IF

-- PROCEDURE Ktrack_Distributor_adduserreg
-- IF NOT EXISTS (SELECT 1 FROM dist_users WHERE UserName = @UserName AND ARN = @distCode AND TPin = @tpin)
SELECT 1 AS Error_Code, 'User, distributor and TPIN do not match' AS Error_Message, 'N' AS EncryptionFlag;
SELECT @UserName AS UserName;
-- END IF
-- IF EXISTS (SELECT 1 FROM dist_users WHERE UserName = @UserName AND ARN = @distCode AND TPin = @tpin)
UPDATE dist_users SET Funds = @funds WHERE UserName = @UserName;
SELECT 0 AS Error_Code, 'The user''s funds have been registered' AS Error_Message, 'N' AS EncryptionFlag;
SELECT UserName, ARN, Funds FROM dist_users WHERE UserName = @UserName;
-- END IF

-- PROCEDURE Ktrack_Dist_Dashboard
-- IF EXISTS (SELECT 1 FROM distributors WHERE ARN = @agentcode)
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT d.ARN, d.Name,
       (SELECT count(DISTINCT PAN) FROM folios WHERE ARN = d.ARN) AS Clients,
       (SELECT round(ifnull(sum(h.Units * s.NAV), 0), 2) FROM holdings h JOIN folios f ON f.Fund = h.Fund AND f.Acno = h.Acno
          JOIN schemes s ON s.Fund = h.Fund AND s.Scheme = h.Scheme AND s.Plan = h.Plan AND s.Opt = h.Opt WHERE f.ARN = d.ARN) AS AUM,
       (SELECT count(*) FROM sips WHERE ARN = d.ARN AND Status = 'Active') AS ActiveSIPs,
       (SELECT ifnull(sum(Amount), 0) FROM sips WHERE ARN = d.ARN AND Status = 'Active') AS SIPBook
  FROM distributors d WHERE d.ARN = @agentcode;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM distributors WHERE ARN = @agentcode)
SELECT 1 AS Error_Code, 'Invalid ARN' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE Ktrack_Dist_Dashboard_KB
-- IF EXISTS (SELECT 1 FROM distributors WHERE ARN = @agentcode)
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT fu.Fund, fu.FundName, count(DISTINCT f.PAN) AS Clients, round(sum(h.Units * s.NAV), 2) AS AUM
  FROM folios f JOIN funds fu ON fu.Fund = f.Fund JOIN holdings h ON h.Fund = f.Fund AND h.Acno = f.Acno
  JOIN schemes s ON s.Fund = h.Fund AND s.Scheme = h.Scheme AND s.Plan = h.Plan AND s.Opt = h.Opt
 WHERE f.ARN = @agentcode AND (ifnull(@i_customfund, '') = '' OR f.Fund = @i_customfund) GROUP BY fu.Fund, fu.FundName;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM distributors WHERE ARN = @agentcode)
SELECT 1 AS Error_Code, 'Invalid ARN' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE KTRACK_DFW_LANDING_PAGE
-- IF EXISTS (SELECT 1 FROM distributors WHERE ARN = @agent)
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT ARN, Name, Email, Mobile, EUIN, City FROM distributors WHERE ARN = @agent;
SELECT f.Fund, round(sum(h.Units * s.NAV), 2) AS AUM FROM folios f JOIN holdings h ON h.Fund = f.Fund AND h.Acno = f.Acno
  JOIN schemes s ON s.Fund = h.Fund AND s.Scheme = h.Scheme AND s.Plan = h.Plan AND s.Opt = h.Opt WHERE f.ARN = @agent GROUP BY f.Fund;
SELECT s.AssetClass, round(sum(h.Units * s.NAV), 2) AS AUM FROM folios f JOIN holdings h ON h.Fund = f.Fund AND h.Acno = f.Acno
  JOIN schemes s ON s.Fund = h.Fund AND s.Scheme = h.Scheme AND s.Plan = h.Plan AND s.Opt = h.Opt WHERE f.ARN = @agent GROUP BY s.AssetClass;
SELECT p.Fund, p.Acno, s.SchemeName, p.Amount, p.Frequency, p.EndDate FROM sips p JOIN schemes s ON s.Fund = p.Fund AND s.Scheme = p.Scheme AND s.Plan = p.Plan AND s.Opt = p.Opt
 WHERE p.ARN = @agent AND p.Status = 'Active';
SELECT Ihno, Fund, Acno, TrType, TrDate, Amount FROM transactions WHERE ARN = @agent ORDER BY TrDate DESC LIMIT 10;
SELECT count(DISTINCT PAN) AS Clients, count(*) AS Folios FROM folios WHERE ARN = @agent;
SELECT f.InvName, f.PAN, round(sum(h.Units * s.NAV), 2) AS AUM FROM folios f JOIN holdings h ON h.Fund = f.Fund AND h.Acno = f.Acno
  JOIN schemes s ON s.Fund = h.Fund AND s.Scheme = h.Scheme AND s.Plan = h.Plan AND s.Opt = h.Opt WHERE f.ARN = @agent GROUP BY f.InvName, f.PAN ORDER BY AUM DESC;
SELECT Fund, SchemeName, CloseDate FROM nfo_schemes WHERE CloseDate >= date('now');
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM distributors WHERE ARN = @agent)
SELECT 1 AS Error_Code, 'Invalid ARN' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE ktrack_distributor_aum
-- IF EXISTS (SELECT 1 FROM folios WHERE ARN = @agentcode)
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT f.Fund, s.Scheme, s.SchemeName, round(sum(h.Units), 4) AS Units, s.NAV, round(sum(h.Units * s.NAV), 2) AS AUM
  FROM folios f JOIN holdings h ON h.Fund = f.Fund AND h.Acno = f.Acno
  JOIN schemes s ON s.Fund = h.Fund AND s.Scheme = h.Scheme AND s.Plan = h.Plan AND s.Opt = h.Opt
 WHERE f.ARN = @agentcode GROUP BY f.Fund, s.Scheme, s.SchemeName, s.NAV;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE ARN = @agentcode)
SELECT 1 AS Error_Code, 'No assets under this ARN' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE Ktrack_Dist_Aumsummery_V17
-- IF EXISTS (SELECT 1 FROM folios WHERE ARN = @agentCode)
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT s.AssetClass, round(sum(h.Units * n.NAV), 2) AS AUM, max(n.NAVDate) AS AsOn
  FROM folios f JOIN holdings h ON h.Fund = f.Fund AND h.Acno = f.Acno
  JOIN schemes s ON s.Fund = h.Fund AND s.Scheme = h.Scheme AND s.Plan = h.Plan AND s.Opt = h.Opt
  JOIN nav_history n ON n.Fund = h.Fund AND n.Scheme = h.Scheme AND n.Plan = h.Plan AND n.Opt = h.Opt
   AND n.NAVDate = (SELECT max(NAVDate) FROM nav_history x WHERE x.Fund = h.Fund AND x.Scheme = h.Scheme AND x.Plan = h.Plan AND x.Opt = h.Opt
                     AND (ifnull(@date, '') = '' OR x.NAVDate <= @date))
 WHERE f.ARN = @agentCode AND (ifnull(@customfund, '') = '' OR f.Fund = @customfund) GROUP BY s.AssetClass;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE ARN = @agentCode)
SELECT 1 AS Error_Code, 'No assets under this ARN' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE ktrack_get_sipaum
-- IF EXISTS (SELECT 1 FROM sips WHERE ARN = @agentcode AND Status = 'Active')
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT s.Fund, s.SchemeName, count(*) AS SIPs, sum(p.Amount) AS MonthlyAmount
  FROM sips p JOIN schemes s ON s.Fund = p.Fund AND s.Scheme = p.Scheme AND s.Plan = p.Plan AND s.Opt = p.Opt
 WHERE p.ARN = @agentcode AND p.Status = 'Active' AND (ifnull(@customfund, '') = '' OR p.Fund = @customfund) GROUP BY s.Fund, s.SchemeName;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM sips WHERE ARN = @agentcode AND Status = 'Active')
SELECT 1 AS Error_Code, 'No active SIPs under this ARN' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE Ktrack_Distributor_AllClientDetails
-- IF EXISTS (SELECT 1 FROM folios WHERE ARN = @ARN_Number)
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT f.PAN, f.InvName, f.Email, f.Mobile, count(*) AS Folios, CASE WHEN fav.PAN IS NULL THEN 'N' ELSE 'Y' END AS Favourite
  FROM folios f LEFT JOIN dist_favourites fav ON fav.ARN = f.ARN AND fav.PAN = f.PAN
 WHERE f.ARN = @ARN_Number AND (upper(ifnull(@AllFavFlag, 'A')) <> 'F' OR fav.PAN IS NOT NULL)
 GROUP BY f.PAN, f.InvName, f.Email, f.Mobile;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE ARN = @ARN_Number)
SELECT 1 AS Error_Code, 'No clients under this ARN' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE Ktrack_Dist_Favorite
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE ARN = @Agentcode AND PAN = @InvPan)
SELECT 1 AS Error_Code, 'This investor is not your client' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
-- IF EXISTS (SELECT 1 FROM folios WHERE ARN = @Agentcode AND PAN = @InvPan)
DELETE FROM dist_favourites WHERE ARN = @Agentcode AND PAN = @InvPan;
INSERT INTO dist_favourites SELECT @Agentcode, @InvPan, @InvName WHERE upper(@FavFlag) = 'Y';
SELECT 0 AS Error_Code, CASE WHEN upper(@FavFlag) = 'Y' THEN 'Marked as favourite' ELSE 'Removed from favourites' END AS Error_Message, 'N' AS EncryptionFlag;
SELECT @InvPan AS PAN, upper(@FavFlag) AS FavFlag;
-- END IF

-- PROCEDURE ktrack_agent_ind_nonind
SELECT CASE WHEN EXISTS (SELECT 1 FROM distributors WHERE ARN = @Rec1) THEN 'Y' ELSE 'N' END AS ifa_flag;

-- PROCEDURE ktrack_distributor_namesearch
-- PROCEDURE ktrack_distributor_namesearch_kboltgo
DROP TABLE IF EXISTS temp.found;
CREATE TEMP TABLE found AS SELECT Fund, Acno, InvName, PAN, Email, Mobile, City FROM folios
 WHERE ARN = @agent AND (ifnull(@fund, '') = '' OR Fund = @fund) AND (ifnull(@Name, '') = '' OR InvName LIKE '%' || @Name || '%')
   AND (ifnull(@Folio, '') = '' OR Acno = @Folio) AND (ifnull(@Pan, '') = '' OR PAN = @Pan) AND (ifnull(@Mobile, '') = '' OR Mobile = @Mobile)
   AND (ifnull(@Email, '') = '' OR Email = @Email);
-- IF EXISTS (SELECT 1 FROM temp.found)
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT * FROM temp.found;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM temp.found)
SELECT 1 AS Error_Code, 'No investor of yours matches' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE Ktrack_Dis_Inv_Folios
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @pan AND ARN = @agent AND (ifnull(@fund, '') = '' OR Fund = @fund))
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT Fund, Acno, InvName, PAN, HoldingMode, BankName, BankAcno FROM folios WHERE PAN = @pan AND ARN = @agent AND (ifnull(@fund, '') = '' OR Fund = @fund);
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @pan AND ARN = @agent AND (ifnull(@fund, '') = '' OR Fund = @fund))
SELECT 1 AS Error_Code, 'No folio of this PAN under your ARN' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE Ktrack_Dist_DetailedTransaction
-- PROCEDURE Ktrack_Dist_DetailedTransaction_KB
-- PROCEDURE Ktrack_Dist_DetailedTransaction1
DROP TABLE IF EXISTS temp.found;
CREATE TEMP TABLE found AS SELECT t.Ihno, t.Fund, t.Acno, f.InvName, s.SchemeName, t.TrType, t.TrDate, t.Amount, t.Units, t.NAV, t.Status
  FROM transactions t JOIN folios f ON f.Fund = t.Fund AND f.Acno = t.Acno
  LEFT JOIN schemes s ON s.Fund = t.Fund AND s.Scheme = t.Scheme AND s.Plan = t.Plan AND s.Opt = t.Opt
 WHERE t.ARN = @arn AND (ifnull(@fund, '') = '' OR t.Fund = @fund) AND (ifnull(@trtype, '') = '' OR t.TrType = @trtype)
   AND (ifnull(@invname, '') = '' OR f.InvName LIKE '%' || @invname || '%') ORDER BY t.TrDate DESC;
-- IF EXISTS (SELECT 1 FROM temp.found)
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT * FROM temp.found;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM temp.found)
SELECT 1 AS Error_Code, 'No transactions found' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE ktrack_mfsd248
-- Returns no rows: SOAMailBackReport answers its own status table.
INSERT INTO dist_report_requests (ReportNo, ReportType, Fund, FromDate, ToDate, ARN, PAN, Acno, UserId, Frequency)
VALUES ('MFSD248', @reptype, @fund, @stDt, @endDt, @arncode, @Pan, @acno, @uid, @freq);

-- PROCEDURE ValneTia_MobileRequestsVer13
-- IF ifnull(@iReportNo, '') = '' OR ifnull(@iAgent, '') = ''
SELECT 1 AS Error_Code, 'Report and agent are required' AS Error_Message;
-- END IF
-- IF ifnull(@iReportNo, '') <> '' AND ifnull(@iAgent, '') <> ''
INSERT INTO dist_report_requests (ReportNo, ReportType, Fund, FromDate, ToDate, ARN, Email, UserId)
VALUES (@iReportNo, @reptype, @iFund, @iFromDate, @iToDate, @iAgent, @iEmail, @iUserId);
SELECT last_insert_rowid() AS Refno;
-- END IF

-- PROCEDURE ValneTia_GetDistMailbackListV13
-- IF EXISTS (SELECT 1 FROM dist_mailback_reports WHERE CustomFund = ifnull(@customfund, ''))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT ReportNo, ReportName FROM dist_mailback_reports WHERE CustomFund = ifnull(@customfund, '') ORDER BY rowid;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM dist_mailback_reports WHERE CustomFund = ifnull(@customfund, ''))
SELECT 1 AS Error_Code, 'No mail-back reports for this fund' AS Error_Message;
-- END IF

-- PROCEDURE KTrack_Smartservice_BROKDetailsV14
-- IF EXISTS (SELECT 1 FROM transactions WHERE ARN = @i_Agent AND (ifnull(@i_Fund, '') = '' OR Fund = @i_Fund))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT t.Fund, s.SchemeName, count(*) AS Transactions, sum(t.Amount) AS Amount, round(sum(t.Amount) * 0.005, 2) AS Brokerage
  FROM transactions t JOIN schemes s ON s.Fund = t.Fund AND s.Scheme = t.Scheme AND s.Plan = t.Plan AND s.Opt = t.Opt
 WHERE t.ARN = @i_Agent AND (ifnull(@i_Fund, '') = '' OR t.Fund = @i_Fund) GROUP BY t.Fund, s.SchemeName;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM transactions WHERE ARN = @i_Agent AND (ifnull(@i_Fund, '') = '' OR Fund = @i_Fund))
SELECT 1 AS Error_Code, 'No brokerage for this agent' AS Error_Message;
-- END IF

-- PROCEDURE Ktrack_ARN_Search
-- IF EXISTS (SELECT 1 FROM distributors WHERE ifnull(@ARN, '') <> '' AND ARN LIKE '%' || @ARN || '%')
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT ARN, Name, EUIN, City, Email, Mobile FROM distributors WHERE ARN LIKE '%' || @ARN || '%';
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM distributors WHERE ifnull(@ARN, '') <> '' AND ARN LIKE '%' || @ARN || '%')
SELECT 1 AS Error_Code, 'No distributor found' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE KTrack_GetAgentNameV2_V17
-- PROCEDURE Ktrack_AgentName
-- PROCEDURE WB99_TALTEVIA_GetAgentName
-- IF EXISTS (SELECT 1 FROM distributors WHERE ARN = coalesce(@i_AgentCd, @Agentcode))
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT ARN AS AgentCode, Name AS AgentName, EUIN, Status FROM distributors WHERE ARN = coalesce(@i_AgentCd, @Agentcode);
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM distributors WHERE ARN = coalesce(@i_AgentCd, @Agentcode))
SELECT 1 AS Error_Code, 'Invalid broker code' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE KBOLT_EUINValidation
-- IF EXISTS (SELECT 1 FROM distributors WHERE ARN = @BrokerCode AND EUIN = @Euin)
SELECT 0 AS Error_Code, 'Valid EUIN' AS Error_Message, 'N' AS EncryptionFlag;
SELECT ARN, Name, EUIN FROM distributors WHERE ARN = @BrokerCode;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM distributors WHERE ARN = @BrokerCode AND EUIN = @Euin)
SELECT 1 AS Error_Code, 'The EUIN does not belong to this ARN' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE WB99_117_ARNbased_Empanelment_Validation
-- IF NOT EXISTS (SELECT 1 FROM distributors WHERE ARN = @ARN_CODE)
SELECT 1 AS Error_Code, 'ARN is not valid' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
-- IF EXISTS (SELECT 1 FROM distributors WHERE ARN = @ARN_CODE) AND EXISTS (SELECT 1 FROM empanelments WHERE ARN = @ARN_CODE AND Fund = @FUND AND Status = 'Registered')
SELECT 2 AS Error_Code, 'ARN is already empanelled' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
-- IF EXISTS (SELECT 1 FROM distributors WHERE ARN = @ARN_CODE) AND NOT EXISTS (SELECT 1 FROM empanelments WHERE ARN = @ARN_CODE AND Fund = @FUND AND Status = 'Registered')
SELECT 0 AS Error_Code, 'ARN can be empanelled' AS Error_Message, 'N' AS EncryptionFlag;
SELECT ARN, Name, PAN, Email, Mobile, EUIN FROM distributors WHERE ARN = @ARN_CODE;
-- END IF

-- PROCEDURE KTrack_agentmarkerVer14
-- IF EXISTS (SELECT 1 FROM distributors WHERE ARN = @agent)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT ARN, Name, PAN, Email, Mobile, EUIN, City, Status FROM distributors WHERE ARN = @agent;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM distributors WHERE ARN = @agent)
SELECT 1 AS Error_Code, 'Invalid ARN' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_getbrockerdetbypan
-- PROCEDURE ktrack_getbrockerdetbypan_kboltgo
-- IF EXISTS (SELECT 1 FROM folios f JOIN distributors d ON d.ARN = f.ARN WHERE f.PAN = @pan)
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT DISTINCT d.ARN, d.Name, d.Email, d.Mobile, d.EUIN, f.Fund, f.Acno FROM folios f JOIN distributors d ON d.ARN = f.ARN
 WHERE f.PAN = @pan AND (ifnull(@i_customfund, '') = '' OR f.Fund = @i_customfund);
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios f JOIN distributors d ON d.ARN = f.ARN WHERE f.PAN = @pan)
SELECT 1 AS Error_Code, 'No distributor on this PAN''s folios' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE WB99_117_ARNbased_Empanelment_Registration_checker
-- IF NOT EXISTS (SELECT 1 FROM distributors WHERE ARN = @ARN_Code) OR ifnull(@i_pan, '') = ''
SELECT 1 AS Error_Code, 1 AS Return_Code, 'ARN and PAN are required and the ARN must be valid' AS Error_Message, 'N' AS EncryptionFlag;
SELECT @ARN_Code AS ARN;
-- END IF
-- IF EXISTS (SELECT 1 FROM distributors WHERE ARN = @ARN_Code) AND ifnull(@i_pan, '') <> ''
INSERT INTO empanelments (Fund, ARN, Name, PAN, Email, Mobile, AgentPin, State, BankName, BankAcno, IFSC, EUIN, Status)
VALUES (@fund, @ARN_Code, @i_Name, @i_pan, @i_email, @i_mobilephone, @i_Pincode, @i_state, @BankName, @BNKAccNo, @IFSCCode, @i_euin, 'Registered');
SELECT 0 AS Error_Code, 0 AS Return_Code, 'Empanelment registered' AS Error_Message, 'N' AS EncryptionFlag, @i_Name AS Nom_Name;
SELECT Slno AS EmpanelmentNo, ARN, Name, Status FROM empanelments WHERE Slno = last_insert_rowid();
-- END IF

-- PROCEDURE WB99_117_DistributorEmpanelmentForm_Insert
-- IF ifnull(@i_RegNo, '') = '' OR ifnull(@i_EMailID, '') = ''
SELECT 1 AS Error_Code, 'ARN and e-mail are required' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
-- IF ifnull(@i_RegNo, '') <> '' AND ifnull(@i_EMailID, '') <> ''
INSERT INTO empanelments (Fund, ARN, Name, PAN, Email, Mobile, AgentPin, City, State, BankName, BankAcno, IFSC, EUIN, Status)
VALUES ('117', @i_RegNo, @i_Name, @i_IndividualPAN, @i_EMailID, @i_MobileNo, @i_AgentPin, @i_AgentCity, @i_AgentState, @i_BankName, @i_BankAccNo, @i_BankIFSC, @i_euin, 'Form');
SELECT 0 AS Error_Code, 'Empanelment form saved' AS Error_Message, 'N' AS EncryptionFlag;
SELECT Slno AS FormNo, ARN, Email, Mobile, Status FROM empanelments WHERE Slno = last_insert_rowid();
-- END IF

-- PROCEDURE WB99_117_InsertSMSFeed_EMPANEL
INSERT INTO sms_log (Fund, TrType, Folio, IHNo, MobileNo, Msg) VALUES (@i_Fund, @i_TrType, @i_Folio, @i_IHNo, @i_MobileNo, @i_Msg);
SELECT last_insert_rowid() AS SmsNo;

-- PROCEDURE WB99_117_INSERT_EmpanelOTP_LOG
UPDATE empanel_otps SET Active = 'N' WHERE ARN = @i_arncode;
INSERT INTO empanel_otps (ARN, OTP, Mobile, Email, Active, IPAddress) VALUES (@i_arncode, @i_otp, @i_mobile, @i_email, 'Y', @i_ipaddress);
SELECT 0 AS Error_Code, 'OTP sent' AS Error_Message, 'N' AS EncryptionFlag, @i_arncode AS ARN, @i_mobile AS Mobile;

-- PROCEDURE WB99_117_Validate_EmpanelOTP
-- IF NOT EXISTS (SELECT 1 FROM empanel_otps WHERE ARN = @i_arncode AND OTP = @i_OTP AND Active = 'Y')
SELECT 1 AS Error_Code, 'Invalid OTP' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
-- IF EXISTS (SELECT 1 FROM empanel_otps WHERE ARN = @i_arncode AND OTP = @i_OTP AND Active = 'Y')
UPDATE empanel_otps SET Active = 'N' WHERE ARN = @i_arncode;
SELECT 0 AS Error_Code, 'OTP verified' AS Error_Message, 'N' AS EncryptionFlag;
SELECT @i_arncode AS ARN;
-- END IF

-- PROCEDURE miraeonline_distributorlinks_generate
-- IF NOT EXISTS (SELECT 1 FROM distributors WHERE ARN = @dl_agentid)
SELECT 1 AS Error_Code, 'Invalid ARN' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
-- IF EXISTS (SELECT 1 FROM distributors WHERE ARN = @dl_agentid)
INSERT INTO dist_links (ARN, SubBroker, EUIN, Scheme, Plan, Opt, IPAddress) VALUES (@dl_agentid, @dl_subbroker, @dl_euin, @dl_scheme, @dl_plan, @dl_option, @dl_ipaddress);
SELECT 0 AS Error_Code, 'Link generated' AS Error_Message, 'N' AS EncryptionFlag;
SELECT LinkId, ARN, EUIN, Scheme, Plan, Opt, EntDate FROM dist_links WHERE LinkId = last_insert_rowid();
-- END IF

-- PROCEDURE ktrack_nfo_schemes
-- IF EXISTS (SELECT 1 FROM nfo_schemes WHERE (ifnull(@fund, '') = '' OR Fund = @fund) AND CloseDate >= date('now'))
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT Fund, Scheme, SchemeName, OpenDate, CloseDate, MinAmt FROM nfo_schemes WHERE (ifnull(@fund, '') = '' OR Fund = @fund) AND CloseDate >= date('now');
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM nfo_schemes WHERE (ifnull(@fund, '') = '' OR Fund = @fund) AND CloseDate >= date('now'))
SELECT 1 AS Error_Code, 'No NFO is open' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE KTrack_NFOLink
-- IF NOT EXISTS (SELECT 1 FROM nfo_schemes WHERE Fund = @fund AND Scheme = @scheme) OR NOT EXISTS (SELECT 1 FROM distributors WHERE ARN = @ARNCode)
SELECT 1 AS Error_Code, 'Unknown NFO scheme or ARN' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
-- IF EXISTS (SELECT 1 FROM nfo_schemes WHERE Fund = @fund AND Scheme = @scheme) AND EXISTS (SELECT 1 FROM distributors WHERE ARN = @ARNCode)
INSERT INTO nfo_links (Fund, Scheme, UserId, InvDistFlag, ARN, SubARN, SubBroker, EUINFlag, EUIN)
VALUES (@fund, @scheme, @i_Userid, @i_InvDistFlag, @ARNCode, @subarn, @Subbroker, @EUINFlag, @EuinCode);
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT ID, 'NFO' || ID AS refno FROM nfo_links WHERE ID = last_insert_rowid();
-- END IF

-- PROCEDURE ktrack_get_nfolink
UPDATE nfo_links SET NFOLink = @link WHERE ID = @id;
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag, d.Name AS agentname, d.Email AS agentemail
  FROM nfo_links n JOIN distributors d ON d.ARN = n.ARN WHERE n.ID = @id;
SELECT n.ID, 'NFO' || n.ID AS refno, n.NFOLink AS nfo_link, s.SchemeName FROM nfo_links n JOIN nfo_schemes s ON s.Fund = n.Fund AND s.Scheme = n.Scheme WHERE n.ID = @id;

-- PROCEDURE ktrack_iti_link_get
SELECT i.slno, i.growth, i.payout, i.reinvest, d.Name AS agentname, d.Email AS email, d.Mobile AS mobile
  FROM iti_links i JOIN distributors d ON d.ARN = i.ARN WHERE i.SentOn IS NULL;

-- PROCEDURE KTrack_get_NFOLink_iti
UPDATE iti_links SET SentOn = datetime('now') WHERE slno = @slno;

-- A purchase or SIP keyed in by a distributor waits in pending_txns for the investor's
-- confirmation; the four result sets are what the mails read (status, transaction, investor, distributor).
-- PROCEDURE WB99_117_Kbolt_NewPurSave
-- PROCEDURE WB99_117_Kbolt_NewPurSave_ISIP
-- IF ifnull(@i_pangno, '') = '' OR ifnull(CAST(@i_amount AS REAL), 0) <= 0
SELECT 1 AS Error_Code, 'PAN and a positive amount are required' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
-- IF ifnull(@i_pangno, '') <> '' AND ifnull(CAST(@i_amount AS REAL), 0) > 0
INSERT INTO pending_txns (RefNo, Fund, Acno, Scheme, Plan, Opt, TrType, Amount, NoOfInst, StartDate, EndDate, InvDistFlag, ARN, EUIN, Mode, Status, EntBy)
VALUES (@i_appno, @i_fund, @i_macno, @i_scheme, @i_plan, @i_option, CASE WHEN @i_noofinst IS NULL THEN @i_trtype ELSE 'ISIP' END, @i_amount,
        @i_noofinst, @i_sipstartdt, @i_sipenddt, 'M', @i_disitributorid, @i_EUINno, 'DIT', 'Awaiting confirmation', @i_entby);
SELECT 0 AS Error_Code, 'Transaction saved; awaiting the investor''s confirmation' AS Error_Message, 'N' AS EncryptionFlag;
SELECT Ihno AS ihno, TrType, RefNo AS appno, Amount, CASE WHEN TrType = 'ISIP' THEN Amount ELSE 0 END AS dd_sipamount, 'DIT' || Ihno AS URNNo,
       @i_lname AS dd_lname FROM pending_txns WHERE Ihno = last_insert_rowid();
SELECT @i_email AS Email, @i_pangno AS app_pangno, trim(ifnull(@i_fname, '') || ' ' || ifnull(@i_lname, '')) AS Investor_name,
       (SELECT SchemeName FROM schemes WHERE Fund = @i_fund AND Scheme = @i_scheme AND Plan = @i_plan LIMIT 1) AS schdesc;
SELECT Email AS Distributor_Email, Name AS Distributor_name FROM distributors WHERE ARN = @i_disitributorid;
-- END IF

-- PROCEDURE WB99_TALTEVIA_NewGetAddPurMinAmount
-- IF EXISTS (SELECT 1 FROM schemes WHERE Fund = @Fund AND Scheme = @Scheme AND Plan = @Plan)
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT Scheme, Plan, SchemeName, NAV, NAVDate, CASE WHEN upper(@Trtype) IN ('SIP', 'ISIP') THEN MinSIPAmt WHEN upper(@Trtype) = 'ADD' THEN MinAddAmt ELSE MinAmt END AS MinAmount
  FROM schemes WHERE Fund = @Fund AND Scheme = @Scheme AND Plan = @Plan;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM schemes WHERE Fund = @Fund AND Scheme = @Scheme AND Plan = @Plan)
SELECT 1 AS Error_Code, 'Scheme not found' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF
