-- Transaction history and status, dividends. A transaction type matches by its first
-- letters (P: Purchase, S: SIP ...); an empty filter matches all.

-- By investor PAN, or by distributor (ARN in @uid) when @i_invdstflg is D; @acno 0 = every folio.
-- PROCEDURE Ktrack_TrxnData_V17
-- IF EXISTS (SELECT 1 FROM transactions WHERE Fund = @fund AND (CASE WHEN @i_invdstflg = 'D' THEN ARN = @uid ELSE PAN = @invpan END) AND (@acno IN ('', '0') OR Acno = @acno))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT t.Ihno, t.Acno, s.SchemeName, t.TrType, t.TrDate, t.Amount, t.Units, t.NAV, t.Status
  FROM transactions t JOIN schemes s USING (Fund, Scheme, Plan, Opt)
 WHERE t.Fund = @fund AND (CASE WHEN @i_invdstflg = 'D' THEN t.ARN = @uid ELSE t.PAN = @invpan END) AND (@acno IN ('', '0') OR t.Acno = @acno)
 ORDER BY t.TrDate DESC;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM transactions WHERE Fund = @fund AND (CASE WHEN @i_invdstflg = 'D' THEN ARN = @uid ELSE PAN = @invpan END) AND (@acno IN ('', '0') OR Acno = @acno))
SELECT 1 AS Error_Code, 'No transactions found' AS Error_Message;
-- END IF

-- Transactions of a folio and PAN from a date (yyyy-MM-dd) on.
-- PROCEDURE KTrack_TransactionsStatus_V14_V17
-- IF EXISTS (SELECT 1 FROM transactions WHERE Acno = @i_Acno AND PAN = @i_PAN AND TrDate >= IFNULL(@i_Tran_Date, '') AND TrType LIKE IFNULL(@i_TrType, '') || '%')
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT t.Ihno, t.Fund, t.Acno, s.SchemeName, t.TrType, t.TrDate, t.Amount, t.Units, t.Status, t.RefNo
  FROM transactions t JOIN schemes s USING (Fund, Scheme, Plan, Opt)
 WHERE t.Acno = @i_Acno AND t.PAN = @i_PAN AND t.TrDate >= IFNULL(@i_Tran_Date, '') AND t.TrType LIKE IFNULL(@i_TrType, '') || '%'
 ORDER BY t.TrDate DESC;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM transactions WHERE Acno = @i_Acno AND PAN = @i_PAN AND TrDate >= IFNULL(@i_Tran_Date, '') AND TrType LIKE IFNULL(@i_TrType, '') || '%')
SELECT 1 AS Error_Code, 'No transactions found' AS Error_Message;
-- END IF

-- PROCEDURE Ktrack_TrxnData_funds_V17
-- IF EXISTS (SELECT 1 FROM transactions WHERE (CASE WHEN @i_invdstflg = 'D' THEN ARN = @uid ELSE PAN = @pan END) AND (IFNULL(@customfund, '') = '' OR Fund = @customfund))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT t.Fund, f.FundName, COUNT(*) AS Transactions FROM transactions t JOIN funds f ON f.Fund = t.Fund
 WHERE (CASE WHEN @i_invdstflg = 'D' THEN t.ARN = @uid ELSE t.PAN = @pan END) AND (IFNULL(@customfund, '') = '' OR t.Fund = @customfund)
 GROUP BY t.Fund, f.FundName ORDER BY t.Fund;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM transactions WHERE (CASE WHEN @i_invdstflg = 'D' THEN ARN = @uid ELSE PAN = @pan END) AND (IFNULL(@customfund, '') = '' OR Fund = @customfund))
SELECT 1 AS Error_Code, 'No transactions found' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_gettransactionstatus
-- IF EXISTS (SELECT 1 FROM transactions WHERE Ihno = @ihno)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT t.Ihno, t.Fund, t.Acno, s.SchemeName, t.TrType, t.TrDate, t.Amount, t.Units, t.Status
  FROM transactions t JOIN schemes s USING (Fund, Scheme, Plan, Opt) WHERE t.Ihno = @ihno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM transactions WHERE Ihno = @ihno)
SELECT 1 AS Error_Code, 'Invalid transaction number' AS Error_Message;
-- END IF

-- The stages a transaction went through.
-- PROCEDURE Ktrack_TrxnDataDetails_V17
-- IF EXISTS (SELECT 1 FROM transactions WHERE Fund = @fund AND Ihno = @ihno)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT 1 AS Step, 'Application received' AS Stage, TrDate AS StageDate, 'Done' AS StageStatus FROM transactions WHERE Fund = @fund AND Ihno = @ihno
UNION ALL SELECT 2, 'NAV applied: ' || NAV, TrDate, 'Done' FROM transactions WHERE Fund = @fund AND Ihno = @ihno
UNION ALL SELECT 3, printf('%.4f units allotted', Units), TrDate, CASE WHEN Status = 'Processed' THEN 'Done' ELSE 'Pending' END FROM transactions WHERE Fund = @fund AND Ihno = @ihno
 ORDER BY Step;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM transactions WHERE Fund = @fund AND Ihno = @ihno)
SELECT 1 AS Error_Code, 'Invalid transaction number' AS Error_Message;
-- END IF

-- By PAN, with application number (RefNo), folio and type as optional filters.
-- PROCEDURE Ktrack_Karvymfs_TransactionsStatus
-- IF EXISTS (SELECT 1 FROM transactions WHERE PAN = @i_PAN AND IFNULL(@i_Appno, '') IN ('', RefNo) AND IFNULL(@i_Acno, '') IN ('', Acno) AND TrType LIKE IFNULL(@i_TrType, '') || '%')
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT t.RefNo AS Appno, t.Ihno, t.Fund, t.Acno, s.SchemeName, t.TrType, t.TrDate, t.Amount, t.Status
  FROM transactions t JOIN schemes s USING (Fund, Scheme, Plan, Opt)
 WHERE t.PAN = @i_PAN AND IFNULL(@i_Appno, '') IN ('', t.RefNo) AND IFNULL(@i_Acno, '') IN ('', t.Acno) AND t.TrType LIKE IFNULL(@i_TrType, '') || '%'
 ORDER BY t.TrDate DESC;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM transactions WHERE PAN = @i_PAN AND IFNULL(@i_Appno, '') IN ('', RefNo) AND IFNULL(@i_Acno, '') IN ('', Acno) AND TrType LIKE IFNULL(@i_TrType, '') || '%')
SELECT 1 AS Error_Code, 'No transactions found' AS Error_Message;
-- END IF

-- The older form: rows only, @i_Acno a number (0 = every folio).
-- PROCEDURE Karvymfs_TransactionsStatus
SELECT t.RefNo AS Appno, t.Ihno, t.Fund, t.Acno, s.SchemeName, t.TrType, t.TrDate, t.Amount, t.Status
  FROM transactions t JOIN schemes s USING (Fund, Scheme, Plan, Opt)
 WHERE t.PAN = @i_PAN AND IFNULL(@i_Appno, '') IN ('', t.RefNo) AND (IFNULL(@i_Acno, 0) = 0 OR t.Acno = CAST(@i_Acno AS TEXT)) AND t.TrType LIKE IFNULL(@i_TrType, '') || '%'
 ORDER BY t.TrDate DESC;

-- PROCEDURE Ktrack_GetIhnoDetails
-- IF EXISTS (SELECT 1 FROM transactions WHERE Ihno = @ihno)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT t.Ihno, t.Fund, t.Acno, f.InvName, t.PAN, s.SchemeName, t.TrType, t.TrDate, t.Amount, t.Units, t.NAV, t.Status, t.RefNo, t.ARN, t.Mode
  FROM transactions t JOIN schemes s USING (Fund, Scheme, Plan, Opt) JOIN folios f ON f.Fund = t.Fund AND f.Acno = t.Acno
 WHERE t.Ihno = @ihno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM transactions WHERE Ihno = @ihno)
SELECT 1 AS Error_Code, 'Invalid transaction number' AS Error_Message;
-- END IF

-- Dividends on the folios of a PAN (or of the user id when no PAN is given).
-- PROCEDURE ktrack_dividend
-- IF EXISTS (SELECT 1 FROM dividends d JOIN folios f USING (Fund, Acno) WHERE (CASE WHEN IFNULL(@pan, '') = '' THEN f.UserID = @uid ELSE f.PAN = @pan END) AND (IFNULL(@i_customfund, '') = '' OR d.Fund = @i_customfund))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT d.Fund, d.Acno, s.SchemeName, d.DivDate, d.Rate, d.Units, d.Amount, d.Mode
  FROM dividends d JOIN folios f USING (Fund, Acno) JOIN schemes s USING (Fund, Scheme, Plan, Opt)
 WHERE (CASE WHEN IFNULL(@pan, '') = '' THEN f.UserID = @uid ELSE f.PAN = @pan END) AND (IFNULL(@i_customfund, '') = '' OR d.Fund = @i_customfund)
 ORDER BY d.DivDate DESC;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM dividends d JOIN folios f USING (Fund, Acno) WHERE (CASE WHEN IFNULL(@pan, '') = '' THEN f.UserID = @uid ELSE f.PAN = @pan END) AND (IFNULL(@i_customfund, '') = '' OR d.Fund = @i_customfund))
SELECT 1 AS Error_Code, 'No dividends found' AS Error_Message;
-- END IF

-- Dividends of a PAN between two dates (yyyy-MM-dd), summed per fund.
-- PROCEDURE Set_DividentSummary
-- IF EXISTS (SELECT 1 FROM dividends d JOIN folios f USING (Fund, Acno) WHERE f.PAN = @Pan AND d.DivDate BETWEEN @Fromdate AND @Todate)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT d.Fund, fu.FundName, COUNT(*) AS Dividends, ROUND(SUM(d.Amount), 2) AS TotalAmount
  FROM dividends d JOIN folios f USING (Fund, Acno) JOIN funds fu ON fu.Fund = d.Fund
 WHERE f.PAN = @Pan AND d.DivDate BETWEEN @Fromdate AND @Todate GROUP BY d.Fund, fu.FundName ORDER BY d.Fund;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM dividends d JOIN folios f USING (Fund, Acno) WHERE f.PAN = @Pan AND d.DivDate BETWEEN @Fromdate AND @Todate)
SELECT 1 AS Error_Code, 'No dividends in this period' AS Error_Message;
-- END IF
