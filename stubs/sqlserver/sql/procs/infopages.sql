-- Other pages: SIP cancellation confirmation (the OTP is the latest sms_log row of the
-- registration, see otp.sql), app version, FAQ (the ITI NFO links are in distributor.sql).

-- PROCEDURE ktrack_Sip_cancellation
-- IF EXISTS (SELECT 1 FROM transactions WHERE RefNo = 'SIP' || @Refno AND TrType = @Trtype AND Fund = @Fund AND Status = 'Awaiting investor confirmation')
SELECT 0 AS Error_code, 'Success' AS Error_Message, @Refno AS Refno, t.TrDate AS Transactiondate, IFNULL(d.Name, '') AS Agentname, t.ARN AS Agentcode, f.InvName AS Invname, t.Acno,
       t.TrType AS Trtype, t.Scheme, t.Plan, t.Opt AS Option, t.Amount AS Sipamount, s.StartDate AS Sipstartdate, s.EndDate AS Sipenddate,
       '' AS Urn, f.Email
  FROM transactions t JOIN folios f ON f.Fund = t.Fund AND f.Acno = t.Acno JOIN sips s ON 'SIP' || s.SipId = t.RefNo LEFT JOIN distributors d ON d.ARN = t.ARN
 WHERE t.RefNo = 'SIP' || @Refno AND t.TrType = @Trtype ORDER BY t.Ihno DESC LIMIT 1;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM transactions WHERE RefNo = 'SIP' || @Refno AND TrType = @Trtype AND Fund = @Fund AND Status = 'Awaiting investor confirmation')
SELECT 1 AS Error_code, 'No cancellation awaits confirmation' AS Error_Message;
-- END IF

-- PROCEDURE Ktrack_Validateotp
SELECT CASE WHEN @i_otp = (SELECT OtpNo FROM sms_log WHERE TrNo = @i_refno AND TrType = @i_trtype ORDER BY Slno DESC LIMIT 1) THEN 1 ELSE 0 END AS Valid;

-- PROCEDURE KTRACK_SysCancellation_NET_Dist
-- IF EXISTS (SELECT 1 FROM transactions WHERE RefNo = 'SIP' || @o_refno AND TrType = @i_trtype AND Fund = @i_fund AND Status = 'Awaiting investor confirmation')
UPDATE sips SET Status = 'Cancelled' WHERE SipId = CAST(@o_refno AS INTEGER);
UPDATE transactions SET Status = 'Pending', TrDate = date('now') WHERE RefNo = 'SIP' || @o_refno AND TrType = @i_trtype AND Status = 'Awaiting investor confirmation';
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT Ihno, RefNo, TrType, Status FROM transactions WHERE RefNo = 'SIP' || @o_refno AND TrType = @i_trtype ORDER BY Ihno DESC LIMIT 1;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM transactions WHERE RefNo = 'SIP' || @o_refno AND TrType = @i_trtype AND Fund = @i_fund AND Status = 'Awaiting investor confirmation')
SELECT 1 AS Error_Code, 'No cancellation awaits confirmation' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_updateapkver_pk
-- IF IFNULL(@ver, '') <> ''
UPDATE app_version SET Ver = @ver;
SELECT 'App version set to ' || Ver AS Errormsg, Ver FROM app_version;
-- END IF
-- IF IFNULL(@ver, '') = ''
SELECT '' AS Errormsg, Ver FROM app_version;
-- END IF

-- PROCEDURE ktrack_get_faq_questions
SELECT QNo AS qno, Question AS question FROM faqs ORDER BY QNo;

-- PROCEDURE ktrack_get_faq_answers
SELECT Answer AS answer FROM faqs WHERE QNo = @qno;

-- PROCEDURE ktrack_get_faq_ques_ans
SELECT QNo AS qno, Question AS question, Answer AS answer FROM faqs ORDER BY QNo;

