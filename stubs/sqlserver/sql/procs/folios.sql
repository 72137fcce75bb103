-- Link / unlink folios, look up folios, schemes and folio contacts, value a folio.

-- PROCEDURE ValneTia_AssociateFolio_new_V17
-- IF EXISTS (SELECT 1 FROM folio_link_requests WHERE Refno = @refno AND OTP = @otp)
UPDATE folios SET UserID = (SELECT UserID FROM folio_link_requests WHERE Refno = @refno)
 WHERE PAN = (SELECT PAN FROM folio_link_requests WHERE Refno = @refno) AND (IFNULL(@i_customfund, '') = '' OR Fund = @i_customfund);
SELECT 0 AS Error_Code, 'Folios associated successfully' AS Error_Message;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folio_link_requests WHERE Refno = @refno AND OTP = @otp)
SELECT 1 AS Error_Code, 'Invalid reference number or OTP' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_DeAssociateFolio_V17
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @acno AND IFNULL(UserID, '') <> '')
SELECT 1 AS Error_Code, 'Folio is not associated with any user' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @acno AND IFNULL(UserID, '') <> '')
SELECT 0 AS Error_Code, 'Folio de-associated successfully' AS Error_Message;
SELECT Fund, Acno, UserID AS DeAssociatedFrom FROM folios WHERE Fund = @fund AND Acno = @acno;
UPDATE folios SET UserID = NULL WHERE Fund = @fund AND Acno = @acno;
-- END IF

-- PROCEDURE Ktrack_Smartservice_foliowithmobile_v17
-- IF EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_Userid AND OnlinePIN = @i_pin)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT f.Fund, fu.FundName, f.Acno, f.InvName, f.PAN, CASE WHEN f.UserID = @i_Userid THEN 'Y' ELSE 'N' END AS Associated
  FROM folios f JOIN funds fu ON fu.Fund = f.Fund
 WHERE f.Mobile = @i_mobile AND (IFNULL(@customfund, '') = '' OR f.Fund = @customfund) ORDER BY f.Fund, f.Acno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM inv_users WHERE UserID = @i_Userid AND OnlinePIN = @i_pin)
SELECT 1 AS Error_Code, 'Invalid User ID or PIN' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_checkfoliowithpan_V17
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @pan)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT Fund, Acno, InvName, IFNULL(UserID, '') AS UserID FROM folios WHERE PAN = @pan ORDER BY Fund, Acno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @pan)
SELECT 1 AS Error_Code, 'No folios found for this PAN' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_getfolio
-- IF EXISTS (SELECT 1 FROM folios WHERE UserID = @userid AND (IFNULL(@fund, '') = '' OR Fund = @fund))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT f.Fund, fu.FundName, f.Acno, f.InvName, f.PAN FROM folios f JOIN funds fu ON fu.Fund = f.Fund
 WHERE f.UserID = @userid AND (IFNULL(@fund, '') = '' OR f.Fund = @fund) ORDER BY f.Fund, f.Acno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE UserID = @userid AND (IFNULL(@fund, '') = '' OR Fund = @fund))
SELECT 1 AS Error_Code, 'No folios associated with this User ID' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_getfoliosbyPAN
-- IF EXISTS (SELECT 1 FROM folios WHERE PAN = @pan AND (IFNULL(@fund, '') = '' OR Fund = @fund) AND (IFNULL(@customfund, '') = '' OR Fund = @customfund))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT f.Fund, fu.FundName, f.Acno, f.InvName, f.HoldingMode FROM folios f JOIN funds fu ON fu.Fund = f.Fund
 WHERE f.PAN = @pan AND (IFNULL(@fund, '') = '' OR f.Fund = @fund) AND (IFNULL(@customfund, '') = '' OR f.Fund = @customfund) ORDER BY f.Fund, f.Acno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE PAN = @pan AND (IFNULL(@fund, '') = '' OR Fund = @fund) AND (IFNULL(@customfund, '') = '' OR Fund = @customfund))
SELECT 1 AS Error_Code, 'No folios found for this PAN' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_getScheme_V17
-- IF EXISTS (SELECT 1 FROM holdings WHERE Fund = @fund AND Acno = @acno AND Units > 0)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT s.Scheme, s.Plan, s.Opt, s.SchemeName, h.Units, s.NAV, s.NAVDate, ROUND(h.Units * s.NAV, 2) AS CurrentValue, s.MinAddAmt
  FROM holdings h JOIN schemes s USING (Fund, Scheme, Plan, Opt)
 WHERE h.Fund = @fund AND h.Acno = @acno AND h.Units > 0 ORDER BY s.Scheme;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM holdings WHERE Fund = @fund AND Acno = @acno AND Units > 0)
SELECT 1 AS Error_Code, 'No schemes found in this folio' AS Error_Message;
-- END IF

-- PROCEDURE KTRACK_GetAssetClassVer22_V17
-- IF EXISTS (SELECT 1 FROM holdings WHERE Fund = @fund AND Acno = @folio)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT s.AssetClass, COUNT(*) AS Schemes, ROUND(SUM(h.Units * s.NAV), 2) AS CurrentValue
  FROM holdings h JOIN schemes s USING (Fund, Scheme, Plan, Opt)
 WHERE h.Fund = @fund AND h.Acno = @folio GROUP BY s.AssetClass ORDER BY s.AssetClass;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM holdings WHERE Fund = @fund AND Acno = @folio)
SELECT 1 AS Error_Code, 'Invalid folio' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_GetSchemeDetailsByFolio
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @acno)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT s.Scheme, s.Plan, s.Opt, s.SchemeName, s.AssetClass, s.NAV, s.MinAmt, s.MinAddAmt, IFNULL(h.Units, 0) AS Units
  FROM schemes s LEFT JOIN holdings h ON h.Fund = s.Fund AND h.Scheme = s.Scheme AND h.Plan = s.Plan AND h.Opt = s.Opt AND h.Acno = @acno
 WHERE s.Fund = @fund AND (IFNULL(@AssetClass, '') = '' OR s.AssetClass = @AssetClass)
   AND (IFNULL(@PlanMode, '') = '' OR s.Plan = @PlanMode) AND (IFNULL(@PlanDivType, '') = '' OR s.Opt = @PlanDivType)
 ORDER BY s.Scheme;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @acno)
SELECT 1 AS Error_Code, 'Invalid folio' AS Error_Message;
-- END IF

-- PROCEDURE Ktrack_Invdetailsbyfolio
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @acno)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT Fund, Acno, InvName, PAN, Email, Mobile, DOB, TaxStatus, HoldingMode, Address1, City, State, Pincode,
       BankName, BankAcno, IFSC, ARN FROM folios WHERE Fund = @fund AND Acno = @acno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @acno)
SELECT 1 AS Error_Code, 'Invalid folio' AS Error_Message;
-- END IF

-- Holdings of a folio (one scheme, or all when @scheme is empty) with gain, absolute return and
-- XIRR: the rate at which the holding's processed flows (money in negative, money out and the value at
-- the NAV date positive), each grown to the NAV date, sum to nothing; Newton's method from 10 %.
-- PROCEDURE ktrack_calculation_absolute_xirr_V17
-- IF EXISTS (SELECT 1 FROM holdings WHERE Fund = @fund AND Acno = @folio AND (IFNULL(@scheme, '') = '' OR (Scheme = @scheme AND Plan = @plan AND Opt = @opt)))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
WITH h AS (SELECT h.Fund, h.Acno, h.Scheme, h.Plan, h.Opt, s.SchemeName, h.Units, s.NAV, s.NAVDate, h.Cost, ROUND(h.Units * s.NAV, 2) AS Value
             FROM holdings h JOIN schemes s USING (Fund, Scheme, Plan, Opt)
            WHERE h.Fund = @fund AND h.Acno = @folio AND (IFNULL(@scheme, '') = '' OR (h.Scheme = @scheme AND h.Plan = @plan AND h.Opt = @opt))),
flows AS (SELECT h.Scheme, h.Plan, h.Opt, CASE WHEN t.TrType IN ('Redemption', 'Switch Out') THEN t.Amount ELSE -t.Amount END AS Amount,
                 (julianday(h.NAVDate) - julianday(t.TrDate)) / 365.0 AS Years
            FROM h JOIN transactions t ON t.Fund = h.Fund AND t.Acno = h.Acno AND t.Scheme = h.Scheme AND t.Plan = h.Plan AND t.Opt = h.Opt
           WHERE t.Status = 'Processed' AND t.TrType IN ('Purchase', 'SIP', 'Switch In', 'Redemption', 'Switch Out')
          UNION ALL SELECT Scheme, Plan, Opt, Value, 0 FROM h),
xirr(Scheme, Plan, Opt, n, r) AS (SELECT Scheme, Plan, Opt, 0, 0.1 FROM h
          UNION ALL SELECT x.Scheme, x.Plan, x.Opt, x.n + 1,
                 x.r - (SELECT SUM(Amount * pow(1 + x.r, Years)) FROM flows f WHERE f.Scheme = x.Scheme AND f.Plan = x.Plan AND f.Opt = x.Opt)
                     / (SELECT SUM(Amount * Years * pow(1 + x.r, Years - 1)) FROM flows f WHERE f.Scheme = x.Scheme AND f.Plan = x.Plan AND f.Opt = x.Opt)
            FROM xirr x WHERE x.n < 40)
SELECT h.Scheme, h.Plan, h.Opt, h.SchemeName, h.Units, h.NAV, h.Cost, h.Value AS CurrentValue, ROUND(h.Value - h.Cost, 2) AS Gain,
       ROUND((h.Value - h.Cost) * 100 / h.Cost, 2) AS AbsoluteReturn, ROUND(x.r * 100, 2) AS XIRR
  FROM h JOIN xirr x ON x.Scheme = h.Scheme AND x.Plan = h.Plan AND x.Opt = h.Opt AND x.n = 40
 ORDER BY h.Scheme;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM holdings WHERE Fund = @fund AND Acno = @folio AND (IFNULL(@scheme, '') = '' OR (Scheme = @scheme AND Plan = @plan AND Opt = @opt)))
SELECT 1 AS Error_Code, 'No holdings found for this folio' AS Error_Message;
-- END IF
