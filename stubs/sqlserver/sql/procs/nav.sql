-- NAVs and NAV graphs from nav_history, NAV mail subscriptions. A scheme code is the
-- scheme alone (EQ) or with plan and option (EQDRGR); empty means every scheme of the fund.

-- Navflag L: the latest NAV of each scheme; H: the last @i_NoDays NAVs between @i_Frmdt and @i_Todt (yyyy-MM-dd).
-- PROCEDURE KTrack_Smartservice_GetNav14_V17
-- IF EXISTS (SELECT 1 FROM nav_history WHERE Fund = @i_fundcode AND IFNULL(@i_Schemecode, '') IN ('', Scheme, Scheme || Plan || Opt) AND (UPPER(@i_navflag) = 'L' OR NAVDate BETWEEN @i_Frmdt AND @i_Todt))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT Scheme, Plan, Opt, SchemeName, NAVDate, NAV FROM (
  SELECT n.Scheme, n.Plan, n.Opt, s.SchemeName, n.NAVDate, n.NAV,
         ROW_NUMBER() OVER (PARTITION BY n.Scheme, n.Plan, n.Opt ORDER BY n.NAVDate DESC) AS Rn
    FROM nav_history n JOIN schemes s USING (Fund, Scheme, Plan, Opt)
   WHERE n.Fund = @i_fundcode AND IFNULL(@i_Schemecode, '') IN ('', n.Scheme, n.Scheme || n.Plan || n.Opt)
     AND (UPPER(@i_navflag) = 'L' OR n.NAVDate BETWEEN @i_Frmdt AND @i_Todt))
 WHERE Rn <= CASE WHEN UPPER(@i_navflag) = 'L' THEN 1 ELSE CAST(@i_NoDays AS INTEGER) END
 ORDER BY Scheme, Plan, Opt, NAVDate DESC;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM nav_history WHERE Fund = @i_fundcode AND IFNULL(@i_Schemecode, '') IN ('', Scheme, Scheme || Plan || Opt) AND (UPPER(@i_navflag) = 'L' OR NAVDate BETWEEN @i_Frmdt AND @i_Todt))
SELECT 1 AS Error_Code, 'No NAV found for the scheme' AS Error_Message;
-- END IF

-- The NAV series of a scheme (and plan, when given) over the period @flag names, counted back from
-- its latest NAV: W week, M month, Y year, with an optional count (3M, 1Y); any other flag: everything.
-- PROCEDURE ktrack_navgraph_V17
-- IF EXISTS (SELECT 1 FROM nav_history WHERE Fund = @fund AND Scheme = @scheme AND IFNULL(@plan, '') IN ('', Plan))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT NAVDate, NAV FROM nav_history n
 WHERE Fund = @fund AND Scheme = @scheme AND IFNULL(@plan, '') IN ('', Plan)
   AND NAVDate >= date((SELECT MAX(NAVDate) FROM nav_history WHERE Fund = n.Fund AND Scheme = n.Scheme AND Plan = n.Plan),
       '-' || (CASE SUBSTR(UPPER(@flag), -1) WHEN 'W' THEN 7 WHEN 'M' THEN 30 WHEN 'Y' THEN 365 ELSE 36500 END * MAX(1, CAST(@flag AS INTEGER))) || ' days')
 ORDER BY NAVDate;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM nav_history WHERE Fund = @fund AND Scheme = @scheme AND IFNULL(@plan, '') IN ('', Plan))
SELECT 1 AS Error_Code, 'No NAV found for the scheme' AS Error_Message;
-- END IF

-- PROCEDURE Karvymfs_InvNavSubsChkMailid
SELECT @mailid AS Emailid, CASE WHEN EXISTS (SELECT 1 FROM nav_subscriptions WHERE Email = @mailid) THEN 'Y' ELSE 'N' END AS Subscribed;

-- PROCEDURE Karvymfs_InvNavSubscribe
INSERT OR IGNORE INTO nav_subscriptions (Email) SELECT @emailid1 WHERE IFNULL(@emailid1, '') <> '';
SELECT Email AS Emailid, 'Y' AS Subscribed, SubscribedOn FROM nav_subscriptions WHERE Email = @emailid1;
