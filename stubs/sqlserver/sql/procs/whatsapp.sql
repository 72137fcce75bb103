-- WhatsApp opt-in/out of a mobile number. The save runs twice: first with the app's choice
-- (answers the stored opt), then with the gateway's answer (@reason, @NetcoreOpt).

-- PROCEDURE ktrack_whatsapp_optinout_save
-- IF @reason IS NULL AND @opt IN ('Y', 'N')
INSERT INTO whatsapp_optins (Mobile, Opt, EntBy, CustomFund) VALUES (@mobile, @opt, @entby, @customfund)
  ON CONFLICT (Mobile) DO UPDATE SET Opt = excluded.Opt, EntBy = excluded.EntBy, CustomFund = excluded.CustomFund;
SELECT 0 AS Error_Code, 'WhatsApp preference saved' AS Error_Message;
SELECT Mobile, Opt AS opt FROM whatsapp_optins WHERE Mobile = @mobile;
-- END IF
-- IF @reason IS NULL AND COALESCE(@opt, '') NOT IN ('Y', 'N')
SELECT 1 AS Error_Code, 'Opt must be Y or N' AS Error_Message;
-- END IF
-- IF @reason IS NOT NULL
UPDATE whatsapp_optins SET NetcoreOpt = @NetcoreOpt, Reason = @reason WHERE Mobile = @mobile;
-- END IF

-- PROCEDURE Ktrack_WhatsappResponse
SELECT COALESCE(o.Opt, 'N') AS opt, COALESCE(o.NetcoreOpt, 'N') AS Netcoreopt
  FROM (SELECT @Mobile AS m) LEFT JOIN whatsapp_optins o ON o.Mobile = m;
