-- J82: the test operations: TestSave's row (and the request log it writes first), testmail's link log.

-- PROCEDURE ValneTia_InsertResplogv1
INSERT INTO smartservice_log (Request, ReqRes, Response_Flag) VALUES (@i_reqparam, 'REQ', 'Y');
SELECT last_insert_rowid() AS KMR_Slno;

-- PROCEDURE Testsave
-- IF COALESCE(@id, '') <> ''
INSERT OR REPLACE INTO test_employees VALUES (@id, @name, @sal, @doj);
SELECT 0 AS Error_Code, 'Saved' AS Error_Message, 'N' AS EncryptionFlag;
SELECT id, name, sal, doj FROM test_employees WHERE id = @id;
-- END IF
-- IF COALESCE(@id, '') = ''
SELECT 1 AS Error_Code, 'Id is required' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE Ktrack_TransactionLinkLog
INSERT INTO transaction_link_log (RefNo, Appno, Fund, UserId, URL, TrType, Description, LinkStatus, Email, ErrorDesc)
VALUES (@RefNo, @Appno, @Fund, @UserId, @URL, @trtype, @Desc, @LinkStuats, @Email, @ErrorDesc);
