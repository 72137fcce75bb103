-- A query/complaint about a folio (GetComplaint) and a complaint mailed to support
-- (Ktrackcomplaint; the mail sender first looks the address up with ktrack_checkemail_v17).

-- PROCEDURE ValneTia_QryComplaintsV13
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @i_fund AND Acno = @i_acno)
INSERT INTO complaints (Fund, Acno, AppNo, ChqNo, InvName, Email, Subject, TrDate, Comments, Agent, ReqBy, QueryType)
VALUES (@i_fund, @i_acno, @i_applno, @i_chqno, @i_invname, @i_mailid, @i_query, @i_trdate, @i_commnets, @i_distUid, @i_reqby, @i_Selqry);
SELECT 0 AS Error_Code, 'Your query has been registered' AS Error_Message;
SELECT RefNo, Fund, Acno, Subject FROM complaints WHERE RefNo = last_insert_rowid();
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @i_fund AND Acno = @i_acno)
SELECT 1 AS Error_Code, 'Invalid folio number' AS Error_Message;
-- END IF

-- PROCEDURE Ktrack_Savecomplaint
-- IF COALESCE(@Email, '') <> '' AND COALESCE(@MailContent, '') <> ''
INSERT INTO complaints (Fund, InvName, Acno, Email, Mobile, Comments, PAN, QueryType)
VALUES (@Fund, @Name, @Folio, @Email, @Mobile, @MailContent, @pan, @query_type);
SELECT 0 AS Error_Code, 'Your complaint has been registered' AS Error_Message;
SELECT RefNo AS REFNO FROM complaints WHERE RefNo = last_insert_rowid();
-- END IF
-- IF COALESCE(@Email, '') = '' OR COALESCE(@MailContent, '') = ''
SELECT 1 AS Error_Code, 'Email and complaint text are required' AS Error_Message;
-- END IF

