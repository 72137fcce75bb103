-- Additional purchase (unpaid until the investor pays through the link), redemption and
-- switch in an existing folio, each saved as transactions awaiting confirmation. A refusal also
-- answers an empty second table row: the callers read its ID / REFNO before the status.

-- PROCEDURE KTrack_ValidateDateTime_V17
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT CASE WHEN @timestamp < '1500' THEN date('now') ELSE date('now', '+1 day') END AS TranDate;

-- PROCEDURE KTrack_Mob_PurSaveTempTran_V17
-- IF NOT EXISTS (SELECT 1 FROM schemes WHERE Fund = @i_Fund AND Scheme = @i_Scheme AND Plan = @i_Plan AND Opt LIKE IFNULL(@i_Option, '') || '%' AND MinAddAmt <= CAST(@i_UntAmtValue AS REAL))
SELECT 1 AS Error_Code, 'Unknown scheme, or amount below the minimum additional purchase' AS Error_Message;
SELECT '' AS ID;
-- END IF
-- IF EXISTS (SELECT 1 FROM schemes WHERE Fund = @i_Fund AND Scheme = @i_Scheme AND Plan = @i_Plan AND Opt LIKE IFNULL(@i_Option, '') || '%' AND MinAddAmt <= CAST(@i_UntAmtValue AS REAL))
INSERT INTO transactions (Fund, Acno, Scheme, Plan, Opt, PAN, TrType, TrDate, Amount, Units, NAV, Status, RefNo, ARN, Mode)
SELECT Fund, @i_Acno, Scheme, Plan, Opt, @PanNo, 'Purchase', date('now'), CAST(@i_UntAmtValue AS REAL), NULL, NAV, 'Payment Pending', '', IFNULL(NULLIF(@ARNCode, ''), ''), 'Online'
  FROM schemes WHERE Fund = @i_Fund AND Scheme = @i_Scheme AND Plan = @i_Plan AND Opt LIKE IFNULL(@i_Option, '') || '%' LIMIT 1;
SELECT 0 AS Error_Code, 'Purchase saved; pay through the link to complete it' AS Error_Message;
SELECT t.Ihno AS ID, t.Ihno AS refno, 'ADD' AS trtype, t.Acno AS acno, t.Scheme, t.Plan AS Pln, t.Opt, s.SchemeName AS scheme_desc, t.Amount, t.Status
  FROM transactions t JOIN schemes s ON s.Fund = t.Fund AND s.Scheme = t.Scheme AND s.Plan = t.Plan AND s.Opt = t.Opt WHERE t.Ihno = last_insert_rowid();
-- END IF

-- PROCEDURE KTrack_RedSave_v1_V17
-- IF NOT EXISTS (SELECT 1 FROM holdings h JOIN schemes s ON s.Fund = h.Fund AND s.Scheme = h.Scheme AND s.Plan = h.Plan AND s.Opt = h.Opt WHERE h.Fund = @i_Fund AND h.Acno = @i_Acno AND h.Scheme = @i_Scheme AND h.Plan = @i_Plan AND (@i_RedFlg = 'F' OR CAST(@i_UntAmtValue AS REAL) BETWEEN 0.01 AND CASE WHEN @i_UntAmtFlg = 'U' THEN h.Units ELSE h.Units * s.NAV END))
SELECT 1 AS Error_Code, 'No such holding, or the redemption exceeds the balance' AS Error_Message, 'N' AS EncryptionFlag;
SELECT '' AS ID, '' AS REFNO;
-- END IF
-- IF EXISTS (SELECT 1 FROM holdings h JOIN schemes s ON s.Fund = h.Fund AND s.Scheme = h.Scheme AND s.Plan = h.Plan AND s.Opt = h.Opt WHERE h.Fund = @i_Fund AND h.Acno = @i_Acno AND h.Scheme = @i_Scheme AND h.Plan = @i_Plan AND (@i_RedFlg = 'F' OR CAST(@i_UntAmtValue AS REAL) BETWEEN 0.01 AND CASE WHEN @i_UntAmtFlg = 'U' THEN h.Units ELSE h.Units * s.NAV END))
INSERT INTO transactions (Fund, Acno, Scheme, Plan, Opt, PAN, TrType, TrDate, Amount, Units, NAV, Status, RefNo, ARN, Mode)
SELECT h.Fund, h.Acno, h.Scheme, h.Plan, h.Opt, f.PAN, 'Redemption', date('now'),
       ROUND(CASE WHEN @i_RedFlg = 'F' THEN h.Units * s.NAV WHEN @i_UntAmtFlg = 'U' THEN CAST(@i_UntAmtValue AS REAL) * s.NAV ELSE CAST(@i_UntAmtValue AS REAL) END, 2),
       ROUND(CASE WHEN @i_RedFlg = 'F' THEN h.Units WHEN @i_UntAmtFlg = 'U' THEN CAST(@i_UntAmtValue AS REAL) ELSE CAST(@i_UntAmtValue AS REAL) / s.NAV END, 4),
       s.NAV, 'Pending', '', IFNULL(NULLIF(@i_ARNCode, ''), f.ARN), 'Online'
  FROM holdings h JOIN schemes s ON s.Fund = h.Fund AND s.Scheme = h.Scheme AND s.Plan = h.Plan AND s.Opt = h.Opt JOIN folios f ON f.Fund = h.Fund AND f.Acno = h.Acno
 WHERE h.Fund = @i_Fund AND h.Acno = @i_Acno AND h.Scheme = @i_Scheme AND h.Plan = @i_Plan LIMIT 1;
SELECT 0 AS Error_Code, 'Redemption saved' AS Error_Message, 'N' AS EncryptionFlag;
SELECT t.Ihno AS ID, t.Ihno AS REFNO, 'REDEMPTION' AS trtype, CASE WHEN @i_RedFlg = 'F' THEN 'Full' ELSE 'Partial' END AS subtrtype,
       t.Acno AS acno, t.Scheme, t.Plan AS Pln, t.Opt, s.SchemeName AS scheme_desc, t.Amount, t.Units, IFNULL(@i_UntAmtFlg, 'A') AS AMOUNT_UNITS,
       f.InvName AS invname, t.PAN AS panno, t.Fund AS dd_fund, t.ARN AS arncode, IFNULL(d.Name, '') AS abm_name, IFNULL(d.Email, '') AS agentemail
  FROM transactions t JOIN schemes s ON s.Fund = t.Fund AND s.Scheme = t.Scheme AND s.Plan = t.Plan AND s.Opt = t.Opt
  JOIN folios f ON f.Fund = t.Fund AND f.Acno = t.Acno LEFT JOIN distributors d ON d.ARN = t.ARN WHERE t.Ihno = last_insert_rowid();
-- END IF

-- PROCEDURE KTrack_SwitchSave_v1_PK_V17
-- IF NOT (EXISTS (SELECT 1 FROM holdings h JOIN schemes s ON s.Fund = h.Fund AND s.Scheme = h.Scheme AND s.Plan = h.Plan AND s.Opt = h.Opt WHERE h.Fund = @i_Ffund AND h.Acno = @i_Facno AND h.Scheme = @i_Fscheme AND h.Plan = @i_Fplan AND (@i_RedFlg = 'F' OR CAST(@i_UntAmtValue AS REAL) BETWEEN 0.01 AND CASE WHEN @i_UntAmtFlg = 'U' THEN h.Units ELSE h.Units * s.NAV END)) AND EXISTS (SELECT 1 FROM schemes WHERE Fund = IFNULL(NULLIF(@i_Tfund, ''), @i_Ffund) AND Scheme = @i_Tscheme AND Plan = @i_Tplan))
SELECT 1 AS Error_Code, 'No such holding or target scheme, or the switch exceeds the balance' AS Error_Message;
SELECT '' AS ID, '' AS REFNO;
-- END IF
-- IF EXISTS (SELECT 1 FROM holdings h JOIN schemes s ON s.Fund = h.Fund AND s.Scheme = h.Scheme AND s.Plan = h.Plan AND s.Opt = h.Opt WHERE h.Fund = @i_Ffund AND h.Acno = @i_Facno AND h.Scheme = @i_Fscheme AND h.Plan = @i_Fplan AND (@i_RedFlg = 'F' OR CAST(@i_UntAmtValue AS REAL) BETWEEN 0.01 AND CASE WHEN @i_UntAmtFlg = 'U' THEN h.Units ELSE h.Units * s.NAV END)) AND EXISTS (SELECT 1 FROM schemes WHERE Fund = IFNULL(NULLIF(@i_Tfund, ''), @i_Ffund) AND Scheme = @i_Tscheme AND Plan = @i_Tplan)
INSERT INTO transactions (Fund, Acno, Scheme, Plan, Opt, PAN, TrType, TrDate, Amount, Units, NAV, Status, RefNo, ARN, Mode)
SELECT h.Fund, h.Acno, h.Scheme, h.Plan, h.Opt, f.PAN, 'Switch Out', date('now'),
       ROUND(CASE WHEN @i_RedFlg = 'F' THEN h.Units * s.NAV WHEN @i_UntAmtFlg = 'U' THEN CAST(@i_UntAmtValue AS REAL) * s.NAV ELSE CAST(@i_UntAmtValue AS REAL) END, 2),
       ROUND(CASE WHEN @i_RedFlg = 'F' THEN h.Units WHEN @i_UntAmtFlg = 'U' THEN CAST(@i_UntAmtValue AS REAL) ELSE CAST(@i_UntAmtValue AS REAL) / s.NAV END, 4),
       s.NAV, 'Pending', '', IFNULL(NULLIF(@i_Agent, ''), f.ARN), 'Online'
  FROM holdings h JOIN schemes s ON s.Fund = h.Fund AND s.Scheme = h.Scheme AND s.Plan = h.Plan AND s.Opt = h.Opt JOIN folios f ON f.Fund = h.Fund AND f.Acno = h.Acno
 WHERE h.Fund = @i_Ffund AND h.Acno = @i_Facno AND h.Scheme = @i_Fscheme AND h.Plan = @i_Fplan LIMIT 1;
INSERT INTO transactions (Fund, Acno, Scheme, Plan, Opt, PAN, TrType, TrDate, Amount, Units, NAV, Status, RefNo, ARN, Mode)
SELECT s.Fund, IFNULL(NULLIF(@i_Tacno, ''), o.Acno), s.Scheme, s.Plan, s.Opt, o.PAN, 'Switch In', o.TrDate, o.Amount, ROUND(o.Amount / s.NAV, 4), s.NAV, 'Pending', o.Ihno, o.ARN, 'Online'
  FROM transactions o, schemes s WHERE o.Ihno = last_insert_rowid() AND s.Fund = IFNULL(NULLIF(@i_Tfund, ''), @i_Ffund) AND s.Scheme = @i_Tscheme AND s.Plan = @i_Tplan LIMIT 1;
SELECT 0 AS Error_Code, 'Switch saved' AS Error_Message;
SELECT o.Ihno AS ID, o.Ihno AS REFNO, 'SWITCH' AS trtype, CASE WHEN @i_RedFlg = 'F' THEN 'Full' ELSE 'Partial' END AS subtrtype,
       o.Acno AS acno, o.Scheme, o.Plan AS Pln, o.Opt, fs.SchemeName AS scheme_desc, ts.SchemeName AS tscheme, i.Plan AS tpln, i.Opt AS topt,
       o.Amount, o.Units, IFNULL(@i_UntAmtFlg, 'A') AS AMOUNT_UNITS, f.InvName AS invname, o.PAN AS panno, o.Fund AS dd_fund,
       o.ARN AS arncode, IFNULL(d.Name, '') AS abm_name, IFNULL(d.Email, '') AS agentemail
  FROM transactions i JOIN transactions o ON o.Ihno = CAST(i.RefNo AS INTEGER)
  JOIN schemes fs ON fs.Fund = o.Fund AND fs.Scheme = o.Scheme AND fs.Plan = o.Plan AND fs.Opt = o.Opt
  JOIN schemes ts ON ts.Fund = i.Fund AND ts.Scheme = i.Scheme AND ts.Plan = i.Plan AND ts.Opt = i.Opt
  JOIN folios f ON f.Fund = o.Fund AND f.Acno = o.Acno LEFT JOIN distributors d ON d.ARN = o.ARN WHERE i.Ihno = last_insert_rowid();
-- END IF
