-- Instant redemption. Liquid (Debt) holdings are eligible up to 90% of their value, at most
-- 50000 a day, and at most the limit the investor saved for the folio.

-- PROCEDURE Validate_InstaRedemption
SELECT h.Scheme, h.Plan, h.Opt, s.SchemeName, h.Units, s.NAV, ROUND(h.Units * s.NAV, 2) AS BalAmount,
       CASE WHEN s.AssetClass = 'Debt' THEN MIN(ROUND(h.Units * s.NAV * 0.9, 2), 50000, IFNULL(l.RedLimit, 50000)) ELSE 0 END AS EligibleAmt,
       l.RedLimit AS InstaLimit, CASE WHEN s.AssetClass = 'Debt' THEN 'Y' ELSE 'N' END AS EligibleFlag
  FROM holdings h JOIN schemes s ON s.Fund = h.Fund AND s.Scheme = h.Scheme AND s.Plan = h.Plan AND s.Opt = h.Opt
  LEFT JOIN red_limits l ON l.Fund = h.Fund AND l.Acno = h.Acno
 WHERE h.Fund = @Fund AND h.Acno = @FolioNo ORDER BY EligibleFlag DESC, h.Scheme;

-- PROCEDURE ktrack_redemption_limit_save
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @acno AND PAN = @pan) AND CAST(@limt AS REAL) > 0
INSERT OR REPLACE INTO red_limits (Fund, Acno, RedLimit, PAN, UserId, SavedAt) VALUES (@fund, @acno, CAST(@limt AS REAL), @pan, @uid, datetime('now'));
SELECT 0 AS Error_Code, 'Redemption limit saved' AS Error_Message;
SELECT Fund, Acno, RedLimit, SavedAt FROM red_limits WHERE Fund = @fund AND Acno = @acno;
-- END IF
-- IF NOT (EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @acno AND PAN = @pan) AND CAST(@limt AS REAL) > 0)
SELECT 1 AS Error_Code, 'Folio not held by this PAN, or the limit is not a positive amount' AS Error_Message;
-- END IF
