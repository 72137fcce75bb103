-- STP/SWP registration, trigger STP, confirmation and payment record, re-initiation,
-- scheduled transactions, pre-checks, exit load, transact without login (tables pending_txns,
-- trigger_stps, exit_loads, guide_texts, sms_log, txn_link_log, dist_notifications, views over pending_txns).

-- PROCEDURE KTRACK_STPDataInsertNew
-- IF NOT EXISTS (SELECT 1 FROM holdings WHERE Fund = @i_fund AND Acno = @i_acno AND Scheme = @i_scheme AND Plan = @i_plan) OR IFNULL(CAST(@i_amount AS REAL), 0) <= 0 OR NOT EXISTS (SELECT 1 FROM schemes WHERE Fund = @i_fund AND Scheme = @i_toscheme AND Plan = @i_toplan AND Opt = @i_tooption)
SELECT 1 AS Error_Code, CASE WHEN IFNULL(CAST(@i_amount AS REAL), 0) <= 0 THEN 'Enter the STP amount' WHEN EXISTS (SELECT 1 FROM holdings WHERE Fund = @i_fund AND Acno = @i_acno AND Scheme = @i_scheme AND Plan = @i_plan) THEN 'Invalid target scheme' ELSE 'The folio holds no units of this scheme' END AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM holdings WHERE Fund = @i_fund AND Acno = @i_acno AND Scheme = @i_scheme AND Plan = @i_plan) AND IFNULL(CAST(@i_amount AS REAL), 0) > 0 AND EXISTS (SELECT 1 FROM schemes WHERE Fund = @i_fund AND Scheme = @i_toscheme AND Plan = @i_toplan AND Opt = @i_tooption)
INSERT INTO pending_txns (Fund, Acno, Scheme, Plan, Opt, TScheme, TPlan, TOpt, TrType, Amount, Freq, CycleDay, StartDate, EndDate, NoOfInst, ScheduleDate, InvDistFlag, ARN, EUIN, Mode, Status, EntBy)
VALUES (@i_fund, @i_acno, @i_scheme, @i_plan, @i_option, @i_toscheme, @i_toplan, @i_tooption, 'STP', CAST(@i_amount AS REAL), @i_freq, @i_STP_Day, @i_stdt, @i_enddt, CAST(@i_NoofTransfer AS INTEGER),
        IFNULL(@Schedule_Date, ''), @InvDistFlag, @i_distributor, @i_euin, 'Online', CASE WHEN IFNULL(@Schedule_Date, '') = '' THEN 'Awaiting confirmation' ELSE 'Scheduled' END, @i_entby);
UPDATE pending_txns SET RefNo = 'STP' || Ihno WHERE Ihno = (SELECT MAX(Ihno) FROM pending_txns);
SELECT 0 AS Error_Code, 'STP registered' AS Error_Message;
SELECT * FROM pending_txn_view WHERE IHNO = (SELECT MAX(Ihno) FROM pending_txns);
-- END IF

-- PROCEDURE KTRACK_STPDataInsertNew_web
-- IF NOT EXISTS (SELECT 1 FROM holdings WHERE Fund = @i_fund AND Acno = @i_acno AND Scheme = @i_scheme AND Plan = @i_plan) OR IFNULL(CAST(@i_amount AS REAL), 0) <= 0 OR NOT EXISTS (SELECT 1 FROM schemes WHERE Fund = @i_fund AND Scheme = @i_toscheme AND Plan = @i_toplan AND Opt = @i_tooption)
SELECT 1 AS Error_Code, CASE WHEN IFNULL(CAST(@i_amount AS REAL), 0) <= 0 THEN 'Enter the STP amount' WHEN EXISTS (SELECT 1 FROM holdings WHERE Fund = @i_fund AND Acno = @i_acno AND Scheme = @i_scheme AND Plan = @i_plan) THEN 'Invalid target scheme' ELSE 'The folio holds no units of this scheme' END AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM holdings WHERE Fund = @i_fund AND Acno = @i_acno AND Scheme = @i_scheme AND Plan = @i_plan) AND IFNULL(CAST(@i_amount AS REAL), 0) > 0 AND EXISTS (SELECT 1 FROM schemes WHERE Fund = @i_fund AND Scheme = @i_toscheme AND Plan = @i_toplan AND Opt = @i_tooption)
INSERT INTO pending_txns (Fund, Acno, Scheme, Plan, Opt, TScheme, TPlan, TOpt, TrType, Amount, Freq, CycleDay, StartDate, EndDate, NoOfInst, ScheduleDate, InvDistFlag, ARN, EUIN, Mode, Status, EntBy)
VALUES (@i_fund, @i_acno, @i_scheme, @i_plan, @i_option, @i_toscheme, @i_toplan, @i_tooption, 'STP', CAST(@i_amount AS REAL), @i_freq, @i_STP_Day, @i_stdt, @i_enddt, CAST(@i_NoofTransfer AS INTEGER),
        IFNULL(@Schedule_Date, ''), @InvDistFlag, @i_distributor, @i_euin, 'Online', CASE WHEN IFNULL(@Schedule_Date, '') = '' THEN 'Awaiting confirmation' ELSE 'Scheduled' END, @i_entby);
UPDATE pending_txns SET RefNo = 'STP' || Ihno WHERE Ihno = (SELECT MAX(Ihno) FROM pending_txns);
SELECT 0 AS Error_Code, 'STP registered' AS Error_Message;
SELECT * FROM pending_txn_view WHERE IHNO = (SELECT MAX(Ihno) FROM pending_txns);
-- END IF

-- PROCEDURE KTRACK_SWPDataInsert_NET
-- IF NOT EXISTS (SELECT 1 FROM holdings WHERE Fund = @i_fund AND Acno = @i_acno AND Scheme = @i_scheme AND Plan = @i_plan) OR IFNULL(CAST(@i_amount AS REAL), 0) <= 0
SELECT 1 AS Error_Code, CASE WHEN IFNULL(CAST(@i_amount AS REAL), 0) <= 0 THEN 'Enter the SWP amount' ELSE 'The folio holds no units of this scheme' END AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM holdings WHERE Fund = @i_fund AND Acno = @i_acno AND Scheme = @i_scheme AND Plan = @i_plan) AND IFNULL(CAST(@i_amount AS REAL), 0) > 0
INSERT INTO pending_txns (Fund, Acno, Scheme, Plan, Opt, TrType, Amount, Freq, StartDate, EndDate, NoOfInst, PayMode, ScheduleDate, InvDistFlag, ARN, Mode, Status, EntBy)
VALUES (@i_fund, @i_acno, @i_scheme, @i_plan, @i_option, 'SWP', CAST(@i_amount AS REAL), @i_freq, @i_stdt, @i_enddt, CAST(@i_noofwithdrawals AS INTEGER), @i_withdrawaltype,
        IFNULL(@Schedule_Date, ''), @InvDistFlag, (SELECT ARN FROM folios WHERE Fund = @i_fund AND Acno = @i_acno), 'Online', CASE WHEN IFNULL(@Schedule_Date, '') = '' THEN 'Awaiting confirmation' ELSE 'Scheduled' END, @i_entby);
UPDATE pending_txns SET RefNo = 'SWP' || Ihno WHERE Ihno = (SELECT MAX(Ihno) FROM pending_txns);
SELECT 0 AS Error_Code, 'SWP registered' AS Error_Message;
SELECT * FROM pending_txn_view WHERE IHNO = (SELECT MAX(Ihno) FROM pending_txns);
-- END IF

-- PROCEDURE KTRACK_SWPDataInsert_NET_web
-- IF NOT EXISTS (SELECT 1 FROM holdings WHERE Fund = @i_fund AND Acno = @i_acno AND Scheme = @i_scheme AND Plan = @i_plan) OR IFNULL(CAST(@i_amount AS REAL), 0) <= 0
SELECT 1 AS Error_Code, CASE WHEN IFNULL(CAST(@i_amount AS REAL), 0) <= 0 THEN 'Enter the SWP amount' ELSE 'The folio holds no units of this scheme' END AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM holdings WHERE Fund = @i_fund AND Acno = @i_acno AND Scheme = @i_scheme AND Plan = @i_plan) AND IFNULL(CAST(@i_amount AS REAL), 0) > 0
INSERT INTO pending_txns (Fund, Acno, Scheme, Plan, Opt, TrType, Amount, Freq, StartDate, EndDate, NoOfInst, PayMode, ScheduleDate, InvDistFlag, ARN, Mode, Status, EntBy)
VALUES (@i_fund, @i_acno, @i_scheme, @i_plan, @i_option, 'SWP', CAST(@i_amount AS REAL), @i_freq, @i_stdt, @i_enddt, CAST(@i_noofwithdrawals AS INTEGER), @i_withdrawaltype,
        IFNULL(@Schedule_Date, ''), @InvDistFlag, (SELECT ARN FROM folios WHERE Fund = @i_fund AND Acno = @i_acno), 'Online', CASE WHEN IFNULL(@Schedule_Date, '') = '' THEN 'Awaiting confirmation' ELSE 'Scheduled' END, @i_entby);
UPDATE pending_txns SET RefNo = 'SWP' || Ihno WHERE Ihno = (SELECT MAX(Ihno) FROM pending_txns);
SELECT 0 AS Error_Code, 'SWP registered' AS Error_Message;
SELECT * FROM pending_txn_view WHERE IHNO = (SELECT MAX(Ihno) FROM pending_txns);
-- END IF

-- PROCEDURE ktrack_getstp_swp_web
-- IF EXISTS (SELECT 1 FROM pending_txn_view WHERE refno = @refno AND trtype IN ('STP', 'SWP'))
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT * FROM pending_txn_view WHERE refno = @refno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM pending_txn_view WHERE refno = @refno AND trtype IN ('STP', 'SWP'))
SELECT 1 AS Error_Code, 'No STP or SWP with this reference number' AS Error_Message;
-- END IF

-- Target schemes are the fund's schemes of another asset class than the source scheme's.
-- PROCEDURE ktrack_Triggertoschemes
-- IF EXISTS (SELECT 1 FROM schemes WHERE Fund = @fund AND AssetClass <> @AssetClass)
SELECT 0 AS Error_Code, 'Success' AS Error_Message, 'N' AS EncryptionFlag;
SELECT Scheme, Plan, Opt, SchemeName, AssetClass, NAV FROM schemes WHERE Fund = @fund AND AssetClass <> @AssetClass ORDER BY Scheme;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM schemes WHERE Fund = @fund AND AssetClass <> @AssetClass)
SELECT 1 AS Error_Code, 'No target schemes for this fund' AS Error_Message, 'N' AS EncryptionFlag;
-- END IF

-- PROCEDURE ktrack_triggerdetails_save_powerstp
-- IF NOT EXISTS (SELECT 1 FROM holdings WHERE Fund = @i_fund AND Acno = @i_facno AND Scheme = @i_fscheme AND Plan = @i_fplan) OR @i_indxfallper1 = '0'
SELECT 1 AS Error_Code, CASE WHEN @i_indxfallper1 = '0' THEN 'Enter the first index-fall level' ELSE 'The folio holds no units of this scheme' END AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM holdings WHERE Fund = @i_fund AND Acno = @i_facno AND Scheme = @i_fscheme AND Plan = @i_fplan) AND @i_indxfallper1 <> '0'
INSERT INTO trigger_stps (Fund, Acno, Scheme, Plan, Opt, TScheme, TPlan, TOpt, IndexType, Levels, FromDate, ToDate, ARN, EntBy)
SELECT @i_fund, @i_facno, @i_fscheme, @i_fplan, @i_foption, @i_tscheme, @i_tplan, @i_toption, @i_indextype,
       group_concat(column1 || '%: ' || column2, ', '), @i_Effromdt, @i_Eftodt, @i_agent, @i_entby
FROM (VALUES (@i_indxfallper1, @i_indxfallamt1), (@i_indxfallper2, @i_indxfallamt2), (@i_indxfallper3, @i_indxfallamt3), (@i_indxfallper4, @i_indxfallamt4),
             (@i_indxfallper5, @i_indxfallamt5), (@i_indxfallper6, @i_indxfallamt6), (@i_indxfallper7, @i_indxfallamt7), (@i_indxfallper8, @i_indxfallamt8),
             (@i_indxfallper9, @i_indxfallamt9), (@i_indxfallper10, @i_indxfallamt10)) WHERE column1 <> '0';
SELECT 0 AS Error_Code, 'Trigger STP registered' AS Error_Message;
SELECT * FROM trigger_stps WHERE TrgId = (SELECT MAX(TrgId) FROM trigger_stps);
-- END IF

-- A transaction's confirmation; with a payment type the payment details are recorded first.
-- PROCEDURE Ktrack_Txndata_v17
-- IF EXISTS (SELECT 1 FROM pending_txns WHERE RefNo = @i_refno AND TrType = @i_trtype) AND IFNULL(@Paymenttype, '') <> ''
UPDATE pending_txns SET PaymentType = @Paymenttype, BankId = @BANKID, UpiOrderId = @upi_orderid, UMRN = @umrn, Status = 'Confirmed' WHERE RefNo = @i_refno;
-- END IF
-- IF EXISTS (SELECT 1 FROM pending_txns WHERE RefNo = @i_refno AND TrType = @i_trtype)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT * FROM pending_txn_pay WHERE refno = @i_refno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM pending_txns WHERE RefNo = @i_refno AND TrType = @i_trtype)
SELECT 1 AS Error_Code, 'No pending transaction with this reference number' AS Error_Message;
-- END IF

-- PROCEDURE Ktrack_Txndata_v17_webile
-- IF EXISTS (SELECT 1 FROM pending_txns WHERE RefNo = @i_refno AND TrType = @i_trtype) AND IFNULL(@Paymenttype, '') <> ''
UPDATE pending_txns SET PaymentType = @Paymenttype, BankId = @BANKID, UpiOrderId = @upi_orderid, UMRN = @umrn, Status = 'Confirmed' WHERE RefNo = @i_refno;
-- END IF
-- IF EXISTS (SELECT 1 FROM pending_txns WHERE RefNo = @i_refno AND TrType = @i_trtype)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT * FROM pending_txn_pay WHERE refno = @i_refno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM pending_txns WHERE RefNo = @i_refno AND TrType = @i_trtype)
SELECT 1 AS Error_Code, 'No pending transaction with this reference number' AS Error_Message;
-- END IF

-- The confirmed purchase is saved awaiting its payment (it stays unpaid here).
-- PROCEDURE KTrack_AddPurSave_V17
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @i_Fund AND Acno = @i_Acno)
INSERT INTO pending_txns (Fund, Acno, Scheme, Plan, Opt, TrType, Amount, PayMode, InvDistFlag, ARN, EUIN, Mode, Status, PaymentType, BankId, UTR, EntBy)
VALUES (@i_Fund, @i_Acno, @i_Scheme, @i_Plan, @i_Option, 'P', CAST(@i_Amount AS REAL), @i_Chqtype, @InvDistFlag, @i_Agent, @i_EUINno, 'Purchase', 'Payment pending', @i_Chqtype, @i_Chqbank, @RTGS_NEFT_UTR_No, @i_Userid);
UPDATE pending_txns SET RefNo = 'PP' || Ihno WHERE Ihno = (SELECT MAX(Ihno) FROM pending_txns);
SELECT 0 AS Error_code, 'Purchase saved' AS Error_Message;
SELECT RefNo AS REFNO FROM pending_txns WHERE Ihno = (SELECT MAX(Ihno) FROM pending_txns);
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @i_Fund AND Acno = @i_Acno)
SELECT 1 AS Error_code, 'Invalid folio' AS Error_Message;
-- END IF

-- PROCEDURE Ktrack_GetPurPending_V17
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT * FROM pending_txn_view WHERE refno = @i_refno AND dd_fund = @i_fund;

-- The payment mode chosen for a scheduled transaction of the user.
-- PROCEDURE Ktrack_Txndata_schedule_v17
-- IF EXISTS (SELECT 1 FROM pending_txn_view WHERE refno = @i_refno AND trtype = @i_trtype AND UserID = @Uid AND dd_fund = @fund)
UPDATE pending_txns SET PaymentType = IFNULL(NULLIF(@Paymenttype, ''), PaymentType), BankId = IFNULL(NULLIF(@BANKID, ''), BankId), UpiOrderId = IFNULL(NULLIF(@upi_orderid, ''), UpiOrderId) WHERE RefNo = @i_refno;
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT * FROM pending_txn_view WHERE refno = @i_refno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM pending_txn_view WHERE refno = @i_refno AND trtype = @i_trtype AND UserID = @Uid AND dd_fund = @fund)
SELECT 1 AS Error_Code, 'No scheduled transaction with this reference number' AS Error_Message;
-- END IF

-- PROCEDURE Ktrack_Txndata_reinitiate
-- IF EXISTS (SELECT 1 FROM pending_txns WHERE Ihno = @i_ihno AND Fund = @i_fund)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT * FROM pending_txn_view WHERE IHNO = @i_ihno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM pending_txns WHERE Ihno = @i_ihno AND Fund = @i_fund)
SELECT 1 AS Error_Code, 'No transaction with this number' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_dist_reinitiatetransaction
-- IF EXISTS (SELECT 1 FROM pending_txns WHERE Ihno = @i_ihno AND Fund = @fund AND Status IN ('Link expired', 'Awaiting confirmation', 'Re-initiated'))
UPDATE pending_txns SET Status = 'Re-initiated', EntDate = datetime('now') WHERE Ihno = @i_ihno;
SELECT 0 AS Error_Code, 'The transaction has been re-initiated' AS Error_Message;
SELECT * FROM pending_txn_view WHERE IHNO = @i_ihno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM pending_txns WHERE Ihno = @i_ihno AND Fund = @fund AND Status IN ('Link expired', 'Awaiting confirmation', 'Re-initiated'))
SELECT 1 AS Error_Code, 'No transaction awaiting the investor with this number' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_Schedule_tran_list
-- IF EXISTS (SELECT 1 FROM pending_txn_view WHERE UserID = @uid AND Status = 'Scheduled')
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT IHNO, refno, dd_fund AS Fund, acno, trtype, scheme_desc, tscheme_desc, Amount, Freq, CycleDay, StartDate, EndDate, NoOfInst, PayMode, ScheduleDate
  FROM pending_txn_view WHERE UserID = @uid AND Status = 'Scheduled' ORDER BY ScheduleDate;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM pending_txn_view WHERE UserID = @uid AND Status = 'Scheduled')
SELECT 1 AS Error_Code, 'No scheduled transactions' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_Schedule_tran_modify
-- IF NOT EXISTS (SELECT 1 FROM pending_txn_view WHERE IHNO = @ihno AND dd_fund = @fund AND UserID = @uid AND Status = 'Scheduled') OR IFNULL(CAST(@amount AS REAL), 0) < (SELECT MinSIPAmt FROM schemes s JOIN pending_txns p ON s.Fund = p.Fund AND s.Scheme = p.Scheme AND s.Plan = p.Plan AND s.Opt = p.Opt WHERE p.Ihno = @ihno)
SELECT 1 AS Error_Code, IFNULL('The minimum amount is ' || (SELECT CAST(MinSIPAmt AS INTEGER) FROM schemes s JOIN pending_txn_view v ON s.Fund = v.dd_fund AND s.Scheme = v.Scheme AND s.Plan = v.Pln AND s.Opt = v.Opt
       WHERE v.IHNO = @ihno AND v.dd_fund = @fund AND v.UserID = @uid AND v.Status = 'Scheduled'), 'No scheduled transaction with this number') AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM pending_txn_view WHERE IHNO = @ihno AND dd_fund = @fund AND UserID = @uid AND Status = 'Scheduled') AND IFNULL(CAST(@amount AS REAL), 0) >= (SELECT MinSIPAmt FROM schemes s JOIN pending_txns p ON s.Fund = p.Fund AND s.Scheme = p.Scheme AND s.Plan = p.Plan AND s.Opt = p.Opt WHERE p.Ihno = @ihno)
UPDATE pending_txns SET Amount = CAST(@amount AS REAL), PayMode = IFNULL(NULLIF(@paymode, ''), PayMode), Freq = IFNULL(NULLIF(@frequency, ''), Freq),
       CycleDay = IFNULL(NULLIF(@cycleday, ''), CycleDay), StartDate = IFNULL(NULLIF(@Sipstartdate, ''), StartDate), ScheduleDate = IFNULL(NULLIF(@Sipstartdate, ''), ScheduleDate),
       EndDate = IFNULL(NULLIF(@Sipenddate, ''), EndDate), NoOfInst = IFNULL(NULLIF(@Noofinst, ''), NoOfInst) WHERE Ihno = @ihno;
SELECT 0 AS Error_Code, 'The scheduled transaction has been modified' AS Error_Message;
SELECT IHNO, refno, trtype, scheme_desc, Amount, Freq, CycleDay, StartDate, EndDate, NoOfInst, PayMode, ScheduleDate FROM pending_txn_view WHERE IHNO = @ihno;
-- END IF

-- The minimum is the scheme's SIP minimum with the SIP flag, the additional-purchase minimum
-- for ADD, else the new-purchase minimum.
-- PROCEDURE ktrack_TransactionValidation
-- IF NOT EXISTS (SELECT 1 FROM schemes WHERE Fund = @Fund AND Scheme = @Scheme)
SELECT 1 AS Error_Code, 'Invalid scheme' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM schemes WHERE Fund = @Fund AND Scheme = @Scheme)
WITH m AS (SELECT SchemeName, CASE WHEN @Sipflag = 'Y' THEN MinSIPAmt WHEN upper(@trtype) = 'ADD' THEN MinAddAmt ELSE MinAmt END AS MinAmount
             FROM schemes WHERE Fund = @Fund AND Scheme = @Scheme LIMIT 1)
SELECT CASE WHEN IFNULL(CAST(@Amount AS REAL), 0) < MinAmount OR (@Sipflag = 'Y' AND IFNULL(@sipenddt, '') <= IFNULL(@sipstartdt, '')) THEN 1 ELSE 0 END AS Error_Code,
       CASE WHEN IFNULL(CAST(@Amount AS REAL), 0) < MinAmount THEN 'The minimum amount is ' || CAST(MinAmount AS INTEGER)
            WHEN @Sipflag = 'Y' AND IFNULL(@sipenddt, '') <= IFNULL(@sipstartdt, '') THEN 'The SIP end date must be after its start date' ELSE 'Valid transaction' END AS Error_Message, 'N' AS EncryptionFlag
  FROM m;
SELECT @Scheme AS Scheme, SchemeName, CASE WHEN @Sipflag = 'Y' THEN MinSIPAmt WHEN upper(@trtype) = 'ADD' THEN MinAddAmt ELSE MinAmt END AS MinAmount, CAST(@Amount AS REAL) AS Amount
  FROM schemes WHERE Fund = @Fund AND Scheme = @Scheme LIMIT 1;
-- END IF

-- The purchases of a PAN in fund 117 may not pass 50000 with the new amount.
-- PROCEDURE ktrack_taltevia_EB_amt_validation
WITH t AS (SELECT IFNULL(SUM(Amount), 0) AS Invested FROM transactions WHERE PAN = @pan AND Fund = '117' AND TrType IN ('Purchase', 'SIP'))
SELECT CASE WHEN Invested + IFNULL(CAST(@amt AS REAL), 0) > 50000 THEN 1 ELSE 0 END AS Error_Code,
       CASE WHEN Invested + IFNULL(CAST(@amt AS REAL), 0) > 50000 THEN 'The amount exceeds the limit; at most ' || CAST(50000 - Invested AS INTEGER) || ' can be invested' ELSE 'Amount within the limit' END AS Error_Message FROM t;
WITH t AS (SELECT IFNULL(SUM(Amount), 0) AS Invested FROM transactions WHERE PAN = @pan AND Fund = '117' AND TrType IN ('Purchase', 'SIP'))
SELECT @pan AS PAN, Invested, CAST(@amt AS REAL) AS Amount, 50000 AS Limit_Amount, 50000 - Invested AS Balance FROM t;

-- Minimum amount and number of instalments: SIP by the scheme's SIP minimum, STP and SWP by its
-- additional-purchase minimum; at least 6 monthly, 4 quarterly or 12 weekly/daily instalments.
-- PROCEDURE ktrack_SIP_STP_SWD_min_amt
-- IF NOT EXISTS (SELECT 1 FROM schemes WHERE Fund = @fund AND Scheme = @scheme)
SELECT 1 AS Error_Code, 'Invalid scheme' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM schemes WHERE Fund = @fund AND Scheme = @scheme)
WITH m AS (SELECT CASE WHEN upper(@trtype) LIKE '%SIP%' THEN MinSIPAmt ELSE MinAddAmt END AS MinAmount,
                  CASE lower(@frequency) WHEN 'monthly' THEN 6 WHEN 'quarterly' THEN 4 ELSE 12 END AS MinInstallments FROM schemes WHERE Fund = @fund AND Scheme = @scheme LIMIT 1)
SELECT CASE WHEN CAST(@amt AS REAL) < MinAmount OR IFNULL(CAST(@inst AS INTEGER), 0) < MinInstallments THEN 1 ELSE 0 END AS Error_Code,
       CASE WHEN CAST(@amt AS REAL) < MinAmount THEN 'The minimum amount is ' || CAST(MinAmount AS INTEGER) WHEN IFNULL(CAST(@inst AS INTEGER), 0) < MinInstallments THEN 'At least ' || MinInstallments || ' instalments are needed' ELSE 'Valid' END AS Error_Message FROM m;
SELECT @scheme AS Scheme, upper(@trtype) AS Trtype, @frequency AS Frequency, CASE WHEN upper(@trtype) LIKE '%SIP%' THEN MinSIPAmt ELSE MinAddAmt END AS MinAmount,
       CASE lower(@frequency) WHEN 'monthly' THEN 6 WHEN 'quarterly' THEN 4 ELSE 12 END AS MinInstallments FROM schemes WHERE Fund = @fund AND Scheme = @scheme LIMIT 1;
-- END IF

-- PROCEDURE ktrack_red_bankdetails
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @acno)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT Acno, InvName, BankName, BankAcno, BankAcType, IFSC, MICR, BankBranch, @trtype AS Trtype FROM folios WHERE Fund = @fund AND Acno = @acno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @acno)
SELECT 1 AS Error_Code, 'Invalid folio' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_red_guide_load
SELECT CASE WHEN EXISTS (SELECT 1 FROM guide_texts WHERE Topic = @text) THEN 0 ELSE 1 END AS Error_Code,
       CASE WHEN EXISTS (SELECT 1 FROM guide_texts WHERE Topic = @text) THEN 'Success' ELSE 'No guide for this topic' END AS Error_Message, 'N' AS EncryptionFlag;
SELECT Slno, Line FROM guide_texts WHERE Topic = @text ORDER BY Slno;

-- Units are redeemed first in, those held at least the load period are free of the load;
-- with no units the amount is turned into units at the scheme's NAV. A folio without the scheme
-- answers no result set.
-- PROCEDURE ExitLoadCalculator
-- IF EXISTS (SELECT 1 FROM holdings WHERE Fund = @fund AND Acno = @acno AND Scheme = @scheme AND Plan = @plan)
WITH s AS (SELECT NAV FROM schemes WHERE Fund = @fund AND Scheme = @scheme AND Plan = @plan LIMIT 1),
     l AS (SELECT IFNULL(MAX(Days), 0) AS Days, IFNULL(MAX(LoadPct), 0) AS LoadPct FROM exit_loads WHERE Fund = @fund AND Scheme = @scheme AND Plan = @plan),
     r AS (SELECT CASE WHEN IFNULL(@units, 0) > 0 THEN @units ELSE @Amount / s.NAV END AS U, s.NAV, l.LoadPct,
                  (SELECT IFNULL(SUM(Units), 0) FROM transactions WHERE Fund = @fund AND Acno = @acno AND Scheme = @scheme AND Plan = @plan AND Status = 'Processed'
                     AND julianday(date(@trdt)) - julianday(TrDate) >= l.Days) AS FreeUnits FROM s, l)
SELECT round(U, 4) AS Units, NAV, round(U * NAV, 2) AS Amount, round(MAX(U - FreeUnits, 0), 4) AS LoadUnits, LoadPct,
       round(MAX(U - FreeUnits, 0) * NAV * LoadPct / 100, 2) AS LoadAmount, round(U * NAV - MAX(U - FreeUnits, 0) * NAV * LoadPct / 100, 2) AS NetAmount FROM r;
-- END IF

-- PROCEDURE ktrack_ExitLoadCalculator_v17
-- IF NOT EXISTS (SELECT 1 FROM holdings WHERE Fund = @fund AND Acno = @acno AND Scheme = @scheme AND Plan = @plan)
SELECT 1 AS Error_Code, 'The folio holds no units of this scheme' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM holdings WHERE Fund = @fund AND Acno = @acno AND Scheme = @scheme AND Plan = @plan)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
WITH s AS (SELECT NAV FROM schemes WHERE Fund = @fund AND Scheme = @scheme AND Plan = @plan LIMIT 1),
     l AS (SELECT IFNULL(MAX(Days), 0) AS Days, IFNULL(MAX(LoadPct), 0) AS LoadPct FROM exit_loads WHERE Fund = @fund AND Scheme = @scheme AND Plan = @plan),
     r AS (SELECT CASE WHEN IFNULL(CAST(@units AS REAL), 0) > 0 THEN CAST(@units AS REAL) ELSE CAST(@Amount AS REAL) / s.NAV END AS U, s.NAV, l.LoadPct,
                  (SELECT IFNULL(SUM(Units), 0) FROM transactions WHERE Fund = @fund AND Acno = @acno AND Scheme = @scheme AND Plan = @plan AND Status = 'Processed'
                     AND julianday(date(@trdt)) - julianday(TrDate) >= l.Days) AS FreeUnits FROM s, l)
SELECT round(U, 4) AS Units, NAV, round(U * NAV, 2) AS Amount, round(MAX(U - FreeUnits, 0), 4) AS LoadUnits, LoadPct,
       round(MAX(U - FreeUnits, 0) * NAV * LoadPct / 100, 2) AS LoadAmount, round(U * NAV - MAX(U - FreeUnits, 0) * NAV * LoadPct / 100, 2) AS NetAmount FROM r;
-- END IF

-- PROCEDURE ktrack_LoadCaptionMaster
SELECT CASE WHEN EXISTS (SELECT 1 FROM exit_loads WHERE Fund = @fund AND Scheme = @scheme AND Plan = @pln) THEN 0 ELSE 1 END AS Error_Code,
       CASE WHEN EXISTS (SELECT 1 FROM exit_loads WHERE Fund = @fund AND Scheme = @scheme AND Plan = @pln) THEN 'Success' ELSE 'No exit load details for this scheme' END AS Error_Message;
SELECT Caption, Days, LoadPct FROM exit_loads WHERE Fund = @fund AND Scheme = @scheme AND Plan = @pln ORDER BY Days DESC;

-- A PAN with its folio (KOTM) or with any folio in the fund (AOTM, folio "0"), and the holdings.
-- PROCEDURE ktrack_pancheckKotm_V17
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @acno AND PAN = @pan)
SELECT 0 AS Error_Code, 'PAN and folio verified' AS Error_Message;
SELECT f.Acno, f.InvName, h.Scheme, h.Plan, h.Opt, s.SchemeName, h.Units, s.NAV FROM folios f JOIN holdings h ON h.Fund = f.Fund AND h.Acno = f.Acno
  JOIN schemes s ON s.Fund = h.Fund AND s.Scheme = h.Scheme AND s.Plan = h.Plan AND s.Opt = h.Opt WHERE f.Fund = @fund AND f.Acno = @acno AND f.PAN = @pan ORDER BY h.Scheme;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @acno AND PAN = @pan)
SELECT 1 AS Error_Code, 'The PAN does not match the folio' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_pancheckaotm_v17
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND PAN = @pan AND (IFNULL(@acno, '0') = '0' OR Acno = @acno))
SELECT 0 AS Error_Code, 'PAN verified' AS Error_Message;
SELECT f.Acno, f.InvName, h.Scheme, h.Plan, h.Opt, s.SchemeName, h.Units, s.NAV FROM folios f JOIN holdings h ON h.Fund = f.Fund AND h.Acno = f.Acno
  JOIN schemes s ON s.Fund = h.Fund AND s.Scheme = h.Scheme AND s.Plan = h.Plan AND s.Opt = h.Opt
 WHERE f.Fund = @fund AND f.PAN = @pan AND (IFNULL(@acno, '0') = '0' OR f.Acno = @acno) ORDER BY f.Acno, h.Scheme;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND PAN = @pan AND (IFNULL(@acno, '0') = '0' OR Acno = @acno))
SELECT 1 AS Error_Code, 'No folio of this PAN in the fund' AS Error_Message;
-- END IF

-- PROCEDURE get_userinfo_nonlogin
-- IF EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @acno AND PAN = @pan)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT Acno, InvName, PAN, Email, Mobile, BankName, BankAcno, IFSC, ARN FROM folios WHERE Fund = @fund AND Acno = @acno AND PAN = @pan;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM folios WHERE Fund = @fund AND Acno = @acno AND PAN = @pan)
SELECT 1 AS Error_Code, 'No investor with this folio and PAN' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_KOTMstatusreportmobilewise
-- IF EXISTS (SELECT 1 FROM pending_txn_view WHERE Mode = 'KOTM' AND dd_mobileno = @i_MobileNo)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT refno AS Appno, dd_fund AS Fund, acno, scheme_desc, Amount, Status, UpiOrderId, BankRef, EntDate FROM pending_txn_view WHERE Mode = 'KOTM' AND dd_mobileno = @i_MobileNo ORDER BY refno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM pending_txn_view WHERE Mode = 'KOTM' AND dd_mobileno = @i_MobileNo)
SELECT 1 AS Error_Code, 'No transactions for this mobile number' AS Error_Message;
-- END IF

-- The UPI payment of a KOTM purchase is recorded as initiated; it stays unpaid.
-- PROCEDURE KTrack_AddPurConfirm_KOTM_v17
-- IF NOT EXISTS (SELECT 1 FROM pending_txns WHERE RefNo = @i_Appno AND Mode = 'KOTM' AND Status = 'Awaiting payment')
SELECT 1 AS Error_Code, 'No KOTM purchase awaiting payment with this application number' AS Error_Message;
-- END IF
-- IF EXISTS (SELECT 1 FROM pending_txns WHERE RefNo = @i_Appno AND Mode = 'KOTM' AND Status = 'Awaiting payment')
UPDATE pending_txns SET BankRef = @bank_refno, UpiOrderId = @upi_orderid, Status = 'Payment initiated' WHERE RefNo = @i_Appno;
SELECT 0 AS Error_Code, 'Purchase confirmed; awaiting the payment' AS Error_Message;
SELECT refno AS Appno, dd_fund AS Fund, acno, scheme_desc, Amount, Status, UpiOrderId, BankRef FROM pending_txn_view WHERE refno = @i_Appno;
-- END IF

-- Mails and SMS of these jobs: the investor's profile, the SMS queue, the link log, the PAN token.
-- PROCEDURE ktrack_DIT_txncnfmlink_log_save
INSERT INTO txn_link_log (Fund, Ihno, InvDistFlag, Url, Email, EntBy, RefNo) VALUES (@kdtl_fund, @kdtl_ihno, @kdtl_invdistflg, @kdtl_cnfm_url, @kdtl_email, @kdtl_entby, @kdtl_refno);
SELECT 0 AS Error_Code, 'Saved' AS Error_Message;

-- PROCEDURE ktrack_Notifications_Save
INSERT INTO dist_notifications (Fund, NotifyDate, TrType, Header, Msg, UserId, Acno, RefNo, PAN, Url) VALUES (@fund, @date, @trtype, @msgheader, @msg, @uid, @acno, @ihno, @pan, @url);
SELECT 0 AS Error_Code, 'Saved' AS Error_Message;
