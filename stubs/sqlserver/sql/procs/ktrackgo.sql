-- KTrack Go branch desk: login (web, mobile with TPIN), password check and change,
-- folio look-ups within a fund, cost of acquisition, DTR objections, dashboards, pending NCTs.

-- PROCEDURE Ktrack_LoginValidate
-- IF EXISTS (SELECT 1 FROM ktrackgo_users WHERE UserID = @i_UserID AND Passwd = @i_Password AND Fund = @i_fund)
UPDATE ktrackgo_users SET SessionId = @i_sessionid, LastIP = @i_IPAddress WHERE UserID = @i_UserID;
SELECT 0 AS Error_Code, 'Login successful' AS Error_Message;
SELECT UserID, UserName, Branch, UserType, Fund FROM ktrackgo_users WHERE UserID = @i_UserID;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM ktrackgo_users WHERE UserID = @i_UserID AND Passwd = @i_Password AND Fund = @i_fund)
SELECT 1 AS Error_Code, 'Invalid user id or password' AS Error_Message;
-- END IF

-- PROCEDURE KTRACK_LoginValidate_mobile
-- IF EXISTS (SELECT 1 FROM ktrackgo_users WHERE UserID = @i_UserID AND Passwd = @i_Password AND TPin = @i_tpin AND Fund = @i_Fund)
UPDATE ktrackgo_users SET SessionId = @i_sessionid, LastIP = @i_IPAddress WHERE UserID = @i_UserID;
SELECT 0 AS Error_Code, 'Login successful' AS Error_Message;
SELECT UserID, UserName, Branch, UserType, Fund FROM ktrackgo_users WHERE UserID = @i_UserID;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM ktrackgo_users WHERE UserID = @i_UserID AND Passwd = @i_Password AND TPin = @i_tpin AND Fund = @i_Fund)
SELECT 1 AS Error_Code, 'Invalid user id, password or TPIN' AS Error_Message;
-- END IF

-- PROCEDURE Ktrack_IsPasswordmatch
-- IF EXISTS (SELECT 1 FROM ktrackgo_users WHERE Branch = @i_Branch AND Passwd = @i_Password AND Fund = @i_fund)
SELECT 0 AS Error_Code, 'Password matches' AS Error_Message;
SELECT UserID, Branch FROM ktrackgo_users WHERE Branch = @i_Branch AND Passwd = @i_Password;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM ktrackgo_users WHERE Branch = @i_Branch AND Passwd = @i_Password AND Fund = @i_fund)
SELECT 1 AS Error_Code, 'Password does not match' AS Error_Message;
-- END IF

-- PROCEDURE Ktrack_Password_UpdNew
-- IF NOT (EXISTS (SELECT 1 FROM ktrackgo_users WHERE UserID = @i_LoginRef AND Passwd = @i_OldPassword AND Fund = @i_fund) AND @i_NewPassword <> '')
SELECT 1 AS Error_Code, 'Old password does not match' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM ktrackgo_users WHERE UserID = @i_LoginRef AND Passwd = @i_OldPassword AND Fund = @i_fund) AND @i_NewPassword <> ''
UPDATE ktrackgo_users SET Passwd = @i_NewPassword, LastIP = @i_FromIP WHERE UserID = @i_LoginRef;
SELECT 0 AS Error_Code, 'Password updated' AS Error_Message;
SELECT UserID FROM ktrackgo_users WHERE UserID = @i_LoginRef;
-- END IF

-- PROCEDURE Ktrack_PanNoQry_Kboltgo
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND PAN = @pangno)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT Acno, InvName, PAN, Mobile, Email FROM folios WHERE Fund = @fund AND PAN = @pangno ORDER BY Acno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND PAN = @pangno)
SELECT 1 AS Error_Code, 'No folio found for this PAN' AS Error_Message;
-- END IF

-- PROCEDURE KTRACK_ValidAcnoCheck
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @acno)
SELECT 0 AS Error_Code, 'Valid folio' AS Error_Message;
SELECT Acno, InvName, PAN FROM folios WHERE Fund = @fund AND Acno = @acno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @acno)
SELECT 1 AS Error_Code, 'Invalid folio number' AS Error_Message;
-- END IF

-- PROCEDURE KTRACK_Getmobilenobyfolio
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @i_Fund AND Acno = @i_Acno)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT Acno, InvName, Mobile, Email FROM folios WHERE Fund = @i_Fund AND Acno = @i_Acno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @i_Fund AND Acno = @i_Acno)
SELECT 1 AS Error_Code, 'Invalid folio number' AS Error_Message;
-- END IF

-- PROCEDURE ktrackgo_PANFolio
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @acno AND (COALESCE(@pan, '') = '' OR PAN = @pan))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT h.Acno, h.Scheme, h.Plan, h.Opt, s.SchemeName, h.Units FROM holdings h JOIN schemes s USING (Fund, Scheme, Plan, Opt)
 WHERE h.Fund = @fund AND h.Acno = @acno ORDER BY h.Scheme;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @acno AND (COALESCE(@pan, '') = '' OR PAN = @pan))
SELECT 1 AS Error_Code, 'No such folio for this PAN' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_ComputeCost_Acl
-- IF EXISTS (SELECT 1 FROM transactions WHERE Fund = @i_Fund AND Acno = @i_Acno AND TrDate <= @i_Date AND TrType IN ('Purchase', 'SIP', 'Switch In'))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT t.Scheme, s.SchemeName, ROUND(SUM(t.Units), 4) AS Units, ROUND(SUM(t.Amount), 2) AS CostOfAcquisition
  FROM transactions t JOIN schemes s USING (Fund, Scheme, Plan, Opt)
 WHERE t.Fund = @i_Fund AND t.Acno = @i_Acno AND t.TrDate <= @i_Date AND t.TrType IN ('Purchase', 'SIP', 'Switch In') GROUP BY t.Scheme, s.SchemeName ORDER BY t.Scheme;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM transactions WHERE Fund = @i_Fund AND Acno = @i_Acno AND TrDate <= @i_Date AND TrType IN ('Purchase', 'SIP', 'Switch In'))
SELECT 1 AS Error_Code, 'No transactions in this folio up to this date' AS Error_Message;
-- END IF

-- PROCEDURE KTRACKGO_GetDTRObjection_NEWVER
-- IF EXISTS (SELECT 1 FROM dtr_objections WHERE Fund = @fund AND Branch = @UserBranch AND TrDate BETWEEN @trdate AND @todt AND (COALESCE(@InvStatus, '') = '' OR InvStatus = @InvStatus))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT Ihno, TrDate, Acno, InvName, Amount, Objection, InvStatus FROM dtr_objections
 WHERE Fund = @fund AND Branch = @UserBranch AND TrDate BETWEEN @trdate AND @todt AND (COALESCE(@InvStatus, '') = '' OR InvStatus = @InvStatus) ORDER BY TrDate;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM dtr_objections WHERE Fund = @fund AND Branch = @UserBranch AND TrDate BETWEEN @trdate AND @todt AND (COALESCE(@InvStatus, '') = '' OR InvStatus = @InvStatus))
SELECT 1 AS Error_Code, 'No objections in this period' AS Error_Message;
-- END IF

-- PROCEDURE Ktrack_Dashboard_KTRACKGO
-- IF EXISTS (SELECT 1 FROM ktrackgo_users WHERE UserID = @uid) AND @Frequency IN ('D', 'M', 'Y')
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT substr(TrDate, 1, CASE @Frequency WHEN 'D' THEN 10 WHEN 'M' THEN 7 ELSE 4 END) AS Period, TrType, COUNT(*) AS Transactions, SUM(Amount) AS Amount
  FROM transactions WHERE Fund = (SELECT Fund FROM ktrackgo_users WHERE UserID = @uid) GROUP BY Period, TrType ORDER BY Period DESC, TrType;
-- END IF
-- IF NOT (EXISTS (SELECT 1 FROM ktrackgo_users WHERE UserID = @uid) AND @Frequency IN ('D', 'M', 'Y'))
SELECT 1 AS Error_Code, 'Unknown user or frequency' AS Error_Message;
-- END IF

-- PROCEDURE Ktrack_Dist_Dashboard_Kboltgo
-- IF EXISTS (SELECT 1 FROM transactions WHERE Fund = @fund AND TrDate >= @trdate)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT ARN, TrType, COUNT(*) AS Transactions, SUM(Amount) AS Amount FROM transactions
 WHERE Fund = @fund AND TrDate >= @trdate GROUP BY ARN, TrType ORDER BY ARN, TrType;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM transactions WHERE Fund = @fund AND TrDate >= @trdate)
SELECT 1 AS Error_Code, 'No transactions since this date' AS Error_Message;
-- END IF

-- The pending NCTs of the fund whose database the call runs in (FUND117, FUND120: the funds' connection strings).
-- PROCEDURE KTRACK_NCTDetail
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT NctNo, Acno, NctType, RecdDate FROM ktrackgo_ncts WHERE Status = 'Pending' AND 'FUND' || Fund = DB_NAME() ORDER BY RecdDate;
