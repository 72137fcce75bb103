-- Fund and scheme masters for the transaction forms (new purchase, SIP, switch).

-- PROCEDURE ValneTia_GetActiveFunds
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT Fund, FundName FROM funds ORDER BY Fund;

-- PROCEDURE ktrack_new_purchase_registration_masters_V17
-- IF EXISTS (SELECT 1 FROM schemes WHERE Fund = @FUND AND IFNULL(@Asset_Scheme_Type, '') IN ('', AssetClass) AND IFNULL(@scheme, '') IN ('', Scheme) AND IFNULL(@plan, '') IN ('', Plan))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT s.Fund, s.Scheme, s.Plan, s.Opt, s.SchemeName, s.AssetClass, s.NAV, s.MinAmt, s.ExitLoad,
       IFNULL((SELECT Email FROM inv_users WHERE UserID = @uid), '') AS Login_MailID
  FROM schemes s WHERE s.Fund = @FUND AND IFNULL(@Asset_Scheme_Type, '') IN ('', s.AssetClass)
   AND IFNULL(@scheme, '') IN ('', s.Scheme) AND IFNULL(@plan, '') IN ('', s.Plan) ORDER BY s.Scheme;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM schemes WHERE Fund = @FUND AND IFNULL(@Asset_Scheme_Type, '') IN ('', AssetClass) AND IFNULL(@scheme, '') IN ('', Scheme) AND IFNULL(@plan, '') IN ('', Plan))
SELECT 1 AS Error_Code, 'No schemes found for the fund' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_SIP_registration_masters_V17
-- IF EXISTS (SELECT 1 FROM schemes WHERE Fund = @FUND AND SIPAllowed = 'Y' AND IFNULL(@Asset_Scheme_Type, '') IN ('', AssetClass))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT s.Fund, s.Scheme, s.Plan, s.Opt, s.SchemeName, s.MinSIPAmt, 'Monthly' AS Frequency, '5,10,15,25' AS SIPDates,
       IFNULL((SELECT Email FROM inv_users WHERE UserID = @uid), '') AS Login_MailID
  FROM schemes s WHERE s.Fund = @FUND AND s.SIPAllowed = 'Y' AND IFNULL(@Asset_Scheme_Type, '') IN ('', s.AssetClass) ORDER BY s.Scheme;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM schemes WHERE Fund = @FUND AND SIPAllowed = 'Y' AND IFNULL(@Asset_Scheme_Type, '') IN ('', AssetClass))
SELECT 1 AS Error_Code, 'No SIP schemes found for the fund' AS Error_Message;
-- END IF

-- PROCEDURE KTrack_PopulateSchemes_Switch_TranType_V17
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @acno)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT Scheme, Plan, Opt, SchemeName, NAV, MinAmt FROM schemes
 WHERE Fund = @fund AND NOT (Scheme = IFNULL(@scheme, '') AND Plan = IFNULL(@plan, '')) ORDER BY Scheme;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @acno)
SELECT 1 AS Error_Code, 'Folio not found' AS Error_Message;
-- END IF
