-- The e-NACH pages (mandate review, confirmation, gateway request and response).

-- PROCEDURE ktrack_EnachBilldesk_get_taltevia
-- IF EXISTS (SELECT 1 FROM enach_mandates WHERE en_ihno = @ihno AND en_customfund = @customfund AND en_umrn IS NULL)
SELECT 0 AS Error_code, 'Success' AS Error_Message;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM enach_mandates WHERE en_ihno = @ihno AND en_customfund = @customfund AND en_umrn IS NULL)
SELECT 1 AS Error_code, 'URL expired.' AS Error_Message;
-- END IF
SELECT en_ihno, en_fund, en_customername, en_pan, en_contact, en_email, en_accountnumber, en_siamount, en_bankid, en_ifsccode,
       en_bankname AS Bankname, strftime('%d/%m/%Y', en_startdate) AS en_StartDate, strftime('%d/%m/%Y', en_enddate) AS en_EndDate, en_acno,
       '' AS en_euincode
  FROM enach_mandates WHERE en_ihno = @ihno;

-- PROCEDURE ktrack_EnachBilldesk_update
-- The dates come as MM/dd/yyyy.
-- IF substr(@enddate, 7, 4) || substr(@enddate, 1, 2) || substr(@enddate, 4, 2) < (substr(@startdate, 7, 4) + 1) || substr(@startdate, 1, 2) || substr(@startdate, 4, 2)
SELECT 0 AS Error_Code, 'Gap between start date and end date should be minimum one year' AS Error_Message;
-- END IF
-- IF substr(@enddate, 7, 4) || substr(@enddate, 1, 2) || substr(@enddate, 4, 2) >= (substr(@startdate, 7, 4) + 1) || substr(@startdate, 1, 2) || substr(@startdate, 4, 2)
UPDATE enach_mandates SET en_customername = @name, en_pan = @pan, en_contact = @contact, en_email = @email, en_bankname = @bankname,
    en_ifsccode = @ifsccode, en_txnamount = @txnamount, en_accountnumber = @Acno,
    en_startdate = substr(@startdate, 7, 4) || '-' || substr(@startdate, 1, 2) || '-' || substr(@startdate, 4, 2),
    en_enddate = substr(@enddate, 7, 4) || '-' || substr(@enddate, 1, 2) || '-' || substr(@enddate, 4, 2)
 WHERE en_ihno = @ihno;
SELECT 0 AS Error_Code, 'Mandate details saved' AS Error_Message;
SELECT en_ihno AS IHNO FROM enach_mandates WHERE en_ihno = @ihno;
-- END IF

-- PROCEDURE ktrack_get_enachbilldeskvalues
-- IF EXISTS (SELECT 1 FROM enach_mandates WHERE en_ihno = @refno)
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT *, 'Max' AS en_SIAmountType, 'N' AS en_authenticationmode FROM enach_mandates WHERE en_ihno = @refno;
-- END IF
-- IF NOT EXISTS (SELECT 1 FROM enach_mandates WHERE en_ihno = @refno)
SELECT 1 AS Error_Code, 'No eNACH registration with this number' AS Error_Message;
-- END IF

-- PROCEDURE ktrack_EnachBilldesk_umrn
UPDATE enach_mandates SET en_umrn = @umrn, en_status = 'Registered' WHERE en_ihno = @ihno;
SELECT 0 AS Error_Code, 'UMRN saved' AS Error_Message;

-- PROCEDURE ktrack_get_enachbilldeskvalues_response_taltevia
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT en_invdistflag AS Invdistflag, en_ihno AS en_initiated_ihno FROM enach_mandates WHERE en_ihno = @refno;

-- PROCEDURE ktrack_get_enachbilldeskvalues_response
SELECT 0 AS Error_Code, 'Success' AS Error_Message;
SELECT en_invdistflag AS Invdistflag, en_ihno AS en_initiated_ihno FROM enach_mandates WHERE en_ihno = @refno;

-- PROCEDURE Ktrack_Enachbilldesk_log
INSERT INTO enach_gateway_log (Fund, RequestString, ResponseString, UserId, Pan, Ihno, StatusCode)
VALUES (@Fund, @RequestString, @ResponseString, @UserId, @Pan, @Ihno, @statuscode);
