-- Spoken text → the app actions whose keyword it contains (investor I / distributor D) and
-- the schemes whose name contains it.

-- PROCEDURE ktrack_voice_search
-- IF COALESCE(@search_text, '') <> '' AND (EXISTS (SELECT 1 FROM voice_keywords WHERE InvDistFlag = @InvDistFlag AND instr(lower(@search_text), Keyword) > 0) OR EXISTS (SELECT 1 FROM schemes WHERE instr(lower(SchemeName), lower(@search_text)) > 0))
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT 'ACTION' AS ResultType, Action AS Code, Screen AS Description FROM voice_keywords
 WHERE InvDistFlag = @InvDistFlag AND instr(lower(@search_text), Keyword) > 0
UNION ALL
SELECT 'SCHEME', Fund || '-' || Scheme || Plan || Opt, SchemeName FROM schemes WHERE instr(lower(SchemeName), lower(@search_text)) > 0;
-- END IF
-- IF NOT (COALESCE(@search_text, '') <> '' AND (EXISTS (SELECT 1 FROM voice_keywords WHERE InvDistFlag = @InvDistFlag AND instr(lower(@search_text), Keyword) > 0) OR EXISTS (SELECT 1 FROM schemes WHERE instr(lower(SchemeName), lower(@search_text)) > 0)))
SELECT 1 AS Error_Code, 'Nothing found for what you said' AS Error_Message;
-- END IF
