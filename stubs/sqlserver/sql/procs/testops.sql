-- The test operations: TestSave's row (its request log and testmail's link log use the shared blocks).

-- PROCEDURE Testsave
-- IF COALESCE(@id, '') <> ''
INSERT OR REPLACE INTO test_employees VALUES (@id, @name, @sal, @doj);
SELECT 0 AS Error_Code, 'Saved' AS Error_Message, 'N' AS EncryptionFlag;
SELECT id, name, sal, doj FROM test_employees WHERE id = @id;
-- END IF
-- IF COALESCE(@id, '') = ''
SELECT 1 AS Error_Code, 'Id is required' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

