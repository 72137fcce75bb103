-- The UI texts of a screen in a language.

-- PROCEDURE KTrack_Translationdata
-- IF EXISTS (SELECT 1 FROM translations WHERE Type = @type AND Lang = @Lang)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT TextKey, Text FROM translations WHERE Type = @type AND Lang = @Lang ORDER BY TextKey;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM translations WHERE Type = @type AND Lang = @Lang)
SELECT 1 AS Error_Code, 'No translation for this screen and language' AS Error_Message;
-- END IF
