-- Purchase payment pages: the payment page, the gateway's answer (confirmed or failed) and
-- the TechProcess save; the payment links' decryption.

-- The payment links carry their values encoded as EncodingDecoding.Encode does (Base64, zero-padded).
-- PROCEDURE StrDec
WITH RECURSIVE k(a) AS (SELECT 'ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/'),
d(i, o) AS (SELECT 1, '' UNION ALL
  SELECT i + 4, o || char(((instr(a, substr(@str, i, 1)) - 1) << 2) | ((instr(a, substr(@str, i + 1, 1)) - 1) >> 4),
                          (((instr(a, substr(@str, i + 1, 1)) - 1) & 15) << 4) | ((instr(a, substr(@str, i + 2, 1)) - 1) >> 2),
                          (((instr(a, substr(@str, i + 2, 1)) - 1) & 3) << 6) | (instr(a, substr(@str, i + 3, 1)) - 1))
  FROM d, k WHERE i <= length(@str))
SELECT substr(o, 1, length(o)) AS Value FROM d ORDER BY i DESC LIMIT 1;   -- length() stops at the padding's first NUL

-- PROCEDURE Ktrack_Txndata_woIHNO_v17
SELECT p.*, p.ID AS ihno FROM pending_txn_pay p WHERE p.refno = @i_refno AND p.trtype = @i_trtype;

-- PROCEDURE Ktrack_getMerchantDet_V17
SELECT Mid, Mchksumid FROM payment_merchants WHERE Fund = @Fund;

-- PROCEDURE Ktrack_billDesk_Transactions_Track_V17
INSERT INTO payment_log (Kind, Fund, RefNo, Ihno, Text, Remark) VALUES ('Request', @i_Fund, @i_AppRefNo, @i_IHNo, @i_BillDeskString, @i_Remarks);
SELECT 0 AS Error_Code, 'Saved' AS Error_Message;

-- PROCEDURE KTRACK_TechprocessTransactions_logsave
INSERT INTO payment_log (Kind, Fund, RefNo, Text, SavedOn) VALUES ('Response', @Fund, @AppRefNo, @SubmissionString, @SubmissionDateTime);
SELECT 0 AS Error_Code, 'Saved' AS Error_Message;
SELECT * FROM payment_log WHERE Slno = last_insert_rowid();

-- PROCEDURE Ktrack_GetPurPending
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT * FROM pending_txn_view WHERE refno = @i_refno AND dd_fund = @i_fund;

-- Paid: the purchase (by its transaction number) is marked paid.
-- PROCEDURE KTrack_AddPurConfirm_166
-- IF EXISTS (SELECT 1 FROM pending_txns WHERE Ihno = @i_Appno AND Fund = @i_Fundcode)
UPDATE pending_txns SET Status = 'Paid', BankRef = @i_BankMerchantID WHERE Ihno = @i_Appno;
INSERT INTO payment_log (Kind, Fund, RefNo, Ihno, Status, Amount, Remark)
SELECT 'Confirm', Fund, RefNo, Ihno, 'Paid', @i_TxnAmount, @i_ErrorDescription FROM pending_txns WHERE Ihno = @i_Appno;
SELECT 0 AS Error_Code, 'Purchase paid' AS Error_Message;
SELECT v.refno AS appno, v.scheme_desc AS scheme, m.FundName AS fund FROM pending_txn_view v JOIN payment_merchants m ON m.Fund = v.dd_fund WHERE v.IHNO = @i_Appno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM pending_txns WHERE Ihno = @i_Appno AND Fund = @i_Fundcode)
SELECT 1 AS Error_Code, 'No purchase awaiting payment with this reference' AS Error_Message;
SELECT @i_Appno AS appno, '' AS scheme, '' AS fund;
-- END IF

-- PROCEDURE WB99_KMFS_AddPurFail
INSERT INTO payment_log (Kind, RefNo, Status, Amount, Remark) VALUES ('Fail', @i_Appno, 'Failed', @i_TxnAmount, @i_Remark);
SELECT 0 AS Error_Code, 'Payment failure recorded' AS Error_Message;
SELECT * FROM payment_log WHERE Slno = last_insert_rowid();

-- ReqPurchOMGS: the purchase saved again before the TechProcess payment.
-- PROCEDURE KTrack_AddPurSave
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @i_Fund AND Acno = CAST(@i_Acno AS TEXT))
INSERT INTO pending_txns (RefNo, Fund, Acno, Scheme, Plan, Opt, TrType, Amount, PayMode, InvDistFlag, ARN, EUIN, Mode, Status, BankId, EntBy)
VALUES ('', @i_Fund, CAST(@i_Acno AS TEXT), @i_Scheme, @i_Plan, @i_Option, 'P', @i_Amount, @i_Chqtype, @InvDistFlag, @i_Agent, @i_EUINno, 'Purchase', 'Payment pending', @i_Bankacno, @i_Userid);
UPDATE pending_txns SET RefNo = 'PP' || Ihno WHERE Ihno = last_insert_rowid();
SELECT 0 AS Error_code, 'Purchase saved' AS Error_Message;
SELECT RefNo AS REFNO FROM pending_txns WHERE Ihno = last_insert_rowid();
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @i_Fund AND Acno = CAST(@i_Acno AS TEXT))
SELECT 1 AS Error_code, 'Invalid folio' AS Error_Message;
-- END IF
