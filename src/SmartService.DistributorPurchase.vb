' Receives a purchase request as a long list of string arguments, logs it, checks the caller's
' credentials and device, saves it, and answers with JSON built from DataSets. The steps run in a
' fixed order. First a log string is built from the raw arguments and a REQ row is inserted. Its
' KMR_Slno ties the save and every later log entry together. Checkvalidadmin_imei then validates
' the request, and obj.SavePurchaseDetails_Taltevia receives each field after it passes through
' obj1.Decode. When the save returns more than one table, an investor mail with a proceed link and
' a distributor mail are prepared before the response is chosen. Working state such as methodname,
' responsestring, dsreq, encDataset, response and respDataset lives in class-level members rather
' than locals.
Imports System.IO.Compression
Imports System.Xml.Serialization
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.ServiceModel
Imports System.ServiceModel.Activation
Imports System.Configuration

Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Web.Script.Serialization
Imports System.Web
Imports System.Math

Partial Public Class SmartService
   Implements ISmartService


   ''' <summary>
   ''' Service operation behind ISmartService.SavePurchaseDetails_Taltevia; every argument arrives
   ''' as a string and the result is a JSON string on each path that reaches a Return. If
   ''' responsestring comes back empty, no branch under the If runs and no Return is reached, so the
   ''' function ends with the String default, Nothing. Adminusername, Adminpassword, IMEI, OS and
   ''' APKVer are used only for logging and validation; they are not passed to the save call. OS is
   ''' also passed to the investor mail.
   ''' </summary>
   Public Function SavePurchaseDetails_Taltevia(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_fund As String, ByVal i_scheme As String, ByVal i_plan As String, ByVal i_option As String, ByVal i_appno As String, ByVal i_navdate As String, ByVal i_trtype As String, ByVal i_amount As String, ByVal i_macno As String, ByVal i_fname As String, ByVal i_mname As String, ByVal i_lname As String, ByVal i_email As String, ByVal i_mobileno As String, ByVal i_category As String, ByVal i_chqno As String, ByVal chqdt As String, ByVal chqbank As String, ByVal chqbranch As String, ByVal chqtype As String, ByVal i_chqcode As String, ByVal i_branch As String, ByVal i_depositdt As String, ByVal i_depslipno As String, ByVal i_depbankcode As String, ByVal i_depbankname As String, ByVal i_deposittype As String, ByVal i_remarks As String, ByVal i_coaflag As String, ByVal i_disitributorid As String, ByVal i_cuttime As String, ByVal i_entby As String, ByVal i_subBrokerCode As String, ByVal i_MOcode As String, ByVal i_ctdtr As String, ByVal o_ihno As String, ByVal o_refno As String, ByVal o_batchno As String, ByVal i_marketstatus As String, ByVal i_appldt As String, ByVal i_hvtoday As String, ByVal i_ddcharges As String, ByVal i_pangno As String, ByVal i_rcpno As String, ByVal i_multichqval As String, ByVal i_bnkacno As String, ByVal i_bnkacname As String, ByVal i_form6061 As String, ByVal i_mapin As String, ByVal i_pangno2 As String, ByVal i_pangno3 As String, ByVal i_panverify As String, ByVal i_bnkacctype As String, ByVal i_bnkadd1 As String, ByVal i_bnkadd2 As String, ByVal i_bnkadd3 As String, ByVal i_bnkcity As String, ByVal i_bnkpin As String, ByVal i_proxybrn As String, ByVal i_macid As String, ByVal i_options As String, ByVal i_salutation As String, ByVal i_dob As String, ByVal i_invgender As String, ByVal i_invadd1 As String, ByVal i_invadd2 As String, ByVal i_invadd3 As String, ByVal i_invcity As String, ByVal i_invstate As String, ByVal i_invcountry As String, ByVal i_invpin As String, ByVal i_invphone1 As String, ByVal i_invphone2 As String, ByVal i_invfax As String, ByVal i_jholder1 As String, ByVal i_jholder2 As String, ByVal i_jh1dob As String, ByVal i_jh2dob As String, ByVal i_jh1circle As String, ByVal i_jh2circle As String, ByVal i_divoption As String, ByVal i_paymode As String, ByVal i_redmode As String, ByVal i_genoccpn As String, ByVal i_genstatus As String, ByVal i_gencntctperson As String, ByVal i_genMOH As String, ByVal i_genguardian As String, ByVal i_genguardianDOB As String, ByVal i_pan2Form6061 As String, ByVal i_gencircle As String, ByVal i_pan3Form6061 As String, ByVal i_pan2Mapin As String, ByVal i_pan3Mapin As String, ByVal i_Nominee As String, ByVal i_NomRelation As String, ByVal i_NomDOB As String, ByVal i_nomadd1 As String, ByVal i_nomadd2 As String, ByVal i_nomadd3 As String, ByVal i_nomcity As String, ByVal i_nomstate As String, ByVal i_nompin As String, ByVal i_nriadd1 As String, ByVal i_nriadd2 As String, ByVal i_nriadd3 As String, ByVal i_nricity As String, ByVal i_nristate As String, ByVal i_nricountry As String, ByVal i_nripin As String, ByVal i_Donor As String, ByVal i_DonorCircle As String, ByVal i_DonorDob As String, ByVal i_Donoradd1 As String, ByVal i_Donoradd2 As String, ByVal i_Donoradd3 As String, ByVal i_Donorcity As String, ByVal i_Donorstate As String, ByVal i_Donorcountry As String, ByVal i_Donorpin As String, ByVal i_DonorEmail As String, ByVal i_DonorMobile As String, ByVal i_Donorphone1 As String, ByVal i_Donorphone2 As String, ByVal i_Donorfax As String, ByVal i_Assignee As String, ByVal i_AssigneeDob As String, ByVal i_Assigneeadd1 As String, ByVal i_Assigneeadd2 As String, ByVal i_Assigneeadd3 As String, ByVal i_Assigneecity As String, ByVal i_Assigneestate As String, ByVal i_Assigneepin As String, ByVal i_Altchild As String, ByVal i_Altcadd1 As String, ByVal i_Altcadd2 As String, ByVal i_Altcadd3 As String, ByVal i_Altccity As String, ByVal i_sipflag As String, ByVal i_sipstartdt As String, ByVal i_sipenddt As String, ByVal i_micrcode As String, ByVal i_ifsccode As String, ByVal i_guardianpan As String, ByVal i_nominee2 As String, ByVal i_NomRelation2 As String, ByVal i_NomDOB2 As String, ByVal i_nomadd21 As String, ByVal i_nomadd22 As String, ByVal i_nomadd23 As String, ByVal i_nomcity2 As String, ByVal i_nomstate2 As String, ByVal i_nompin2 As String, ByVal i_nominee3 As String, ByVal i_NomRelation3 As String, ByVal i_NomDOB3 As String, ByVal i_nomadd31 As String, ByVal i_nomadd32 As String, ByVal i_nomadd33 As String, ByVal i_nomcity3 As String, ByVal i_nomstate3 As String, ByVal i_nompin3 As String, ByVal i_Nominee1percentage As String, ByVal i_Nominee2percentage As String, ByVal i_Nominee3percentage As String, ByVal i_EUINno As String, ByVal i_EUINflag As String, ByVal i_EUINopt As String, ByVal i_EUINsubarncode As String, ByVal i_DPName As String, ByVal i_DPId As String, ByVal i_DPAcNo As String, ByVal i_DPOption As String, ByVal i_income As String, ByVal i_Occpn As String, ByVal FCountryofBirth As String, ByVal FNationality As String, ByVal FTaxResident As String, ByVal FForeignTaxId As String, ByVal SAnnualIncome As String, ByVal i_SOccpn As String, ByVal SCountryofBirth As String, ByVal SNationality As String, ByVal STaxResident As String, ByVal SForeignTaxId As String, ByVal TAnnualIncome As String, ByVal i_TOccpn As String, ByVal TCountryofBirth As String, ByVal TNationality As String, ByVal TTaxResident As String, ByVal TForeignTaxId As String, ByVal i_clientid As String, ByVal GAnnualIncome As String, ByVal GCountryofBirth As String, ByVal GNationality As String, ByVal GTaxResident As String, ByVal GForeignTaxId As String, ByVal FPEP As String, ByVal FRPEP As String, ByVal SPEP As String, ByVal SRPEP As String, ByVal TPEP As String, ByVal TRPEP As String, ByVal GPEP As String, ByVal GRPEP As String, ByVal i_nomGaurdian As String, ByVal i_nom2Gaurdian As String, ByVal i_nom3Gaurdian As String, ByVal i_invaadhaaruid As String, ByVal i_invPmistatus As String, ByVal i_Ckyc1 As String, ByVal i_Ckyc2 As String, ByVal i_Ckyc3 As String, ByVal i_gckyc As String, ByVal i_nomcountry As String, ByVal i_nom2country As String, ByVal i_nom3country As String, ByVal i_GoalAmount As String, ByVal i_Goalsip As String, ByVal o_errno As String, ByVal Invdistflag As String, ByVal CustomFund As String) As String Implements ISmartService.SavePurchaseDetails_Taltevia
       ' Any exception from logging, validation, decoding, the save, the mail calls or
       ' serialization ends in the Catch below and becomes a Code0115 error response instead of a
       ' fault.
       Try

           ' The values stay exactly as received, still not passed through obj1.Decode. This array
           ' is matched position by position against the names in _ReqParam, so a new argument
           ' must go into the same slot here, in the name list and in the save call's argument
           ' order.
           Dim _ReqArr() As String = {Adminusername, Adminpassword, IMEI, OS, APKVer, i_fund, i_scheme, i_plan, i_option, i_appno, i_navdate, i_trtype, i_amount, i_macno, i_fname, i_mname, i_lname, i_email, i_mobileno, i_category, i_chqno, chqdt, chqbank, chqbranch, chqtype, i_chqcode, i_branch, i_depositdt, i_depslipno, i_depbankcode, i_depbankname, i_deposittype, i_remarks, i_coaflag, i_disitributorid, i_cuttime, i_entby, i_subBrokerCode, i_MOcode, i_ctdtr, o_ihno, o_refno, o_batchno, i_marketstatus, i_appldt, i_hvtoday, i_ddcharges, i_pangno, i_rcpno, i_multichqval, i_bnkacno, i_bnkacname, i_form6061, i_mapin, i_pangno2, i_pangno3, i_panverify, i_bnkacctype, i_bnkadd1, i_bnkadd2, i_bnkadd3, i_bnkcity, i_bnkpin, i_proxybrn, i_macid, i_options, i_salutation, i_dob, i_invgender, i_invadd1, i_invadd2, i_invadd3, i_invcity, i_invstate, i_invcountry, i_invpin, i_invphone1, i_invphone2, i_invfax, i_jholder1, i_jholder2, i_jh1dob, i_jh2dob, i_jh1circle, i_jh2circle, i_divoption, i_paymode, i_redmode, i_genoccpn, i_genstatus, i_gencntctperson, i_genMOH, i_genguardian, i_genguardianDOB, i_pan2Form6061, i_gencircle, i_pan3Form6061, i_pan2Mapin, i_pan3Mapin, i_Nominee, i_NomRelation, i_NomDOB, i_nomadd1, i_nomadd2, i_nomadd3, i_nomcity, i_nomstate, i_nompin, i_nriadd1, i_nriadd2, i_nriadd3, i_nricity, i_nristate, i_nricountry, i_nripin, i_Donor, i_DonorCircle, i_DonorDob, i_Donoradd1, i_Donoradd2, i_Donoradd3, i_Donorcity, i_Donorstate, i_Donorcountry, i_Donorpin, i_DonorEmail, i_DonorMobile, i_Donorphone1, i_Donorphone2, i_Donorfax, i_Assignee, i_AssigneeDob, i_Assigneeadd1, i_Assigneeadd2, i_Assigneeadd3, i_Assigneecity, i_Assigneestate, i_Assigneepin, i_Altchild, i_Altcadd1, i_Altcadd2, i_Altcadd3, i_Altccity, i_sipflag, i_sipstartdt, i_sipenddt, i_micrcode, i_ifsccode, i_guardianpan, i_nominee2, i_NomRelation2, i_NomDOB2, i_nomadd21, i_nomadd22, i_nomadd23, i_nomcity2, i_nomstate2, i_nompin2, i_nominee3, i_NomRelation3, i_NomDOB3, i_nomadd31, i_nomadd32, i_nomadd33, i_nomcity3, i_nomstate3, i_nompin3, i_Nominee1percentage, i_Nominee2percentage, i_Nominee3percentage, i_EUINno, i_EUINflag, i_EUINopt, i_EUINsubarncode, i_DPName, i_DPId, i_DPAcNo, i_DPOption, i_income, i_Occpn, FCountryofBirth, FNationality, FTaxResident, FForeignTaxId, SAnnualIncome, i_SOccpn, SCountryofBirth, SNationality, STaxResident, SForeignTaxId, TAnnualIncome, i_TOccpn, TCountryofBirth, TNationality, TTaxResident, TForeignTaxId, i_clientid, GAnnualIncome, GCountryofBirth, GNationality, GTaxResident, GForeignTaxId, FPEP, FRPEP, SPEP, SRPEP, TPEP, TRPEP, GPEP, GRPEP, i_nomGaurdian, i_nom2Gaurdian, i_nom3Gaurdian, i_invaadhaaruid, i_invPmistatus, i_Ckyc1, i_Ckyc2, i_Ckyc3, i_gckyc, i_nomcountry, i_nom2country, i_nom3country, i_GoalAmount, i_Goalsip, o_errno, Invdistflag, CustomFund}

           ' Comma-separated names in the same order as _ReqArr; Preparereqrespstring and
           ' Checkvalidadmin_imei both receive the pair, so a name out of step with the array
           ' would attach a value to the wrong field.
           Dim _ReqParam As String = "Adminusername, Adminpassword, IMEI, OS, APKVer,i_fund,i_scheme,i_plan,i_option,i_appno,i_navdate,i_trtype,i_amount,i_macno,i_fname,i_mname,i_lname,i_email,i_mobileno,i_category, i_chqno, chqdt, chqbank, chqbranch, chqtype, i_chqcode, i_branch, i_depositdt, i_depslipno, i_depbankcode, i_depbankname, i_deposittype, i_remarks, i_coaflag, i_disitributorid, i_cuttime, i_entby, i_subBrokerCode, i_MOcode, i_ctdtr, o_ihno, o_refno, o_batchno, i_marketstatus, i_appldt, i_hvtoday, i_ddcharges,i_pangno, i_rcpno, i_multichqval, i_bnkacno, i_bnkacname, i_form6061, i_mapin, i_pangno2, i_pangno3, i_panverify, i_bnkacctype, i_bnkadd1, i_bnkadd2, i_bnkadd3, i_bnkcity, i_bnkpin, i_proxybrn, i_macid, i_options, i_salutation, i_dob, i_invgender, i_invadd1, i_invadd2, i_invadd3, i_invcity, i_invstate, i_invcountry, i_invpin, i_invphone1, i_invphone2, i_invfax, i_jholder1, i_jholder2, i_jh1dob, i_jh2dob, i_jh1circle, i_jh2circle, i_divoption, i_paymode, i_redmode, i_genoccpn, i_genstatus, i_gencntctperson, i_genMOH, i_genguardian, i_genguardianDOB, i_pan2Form6061, i_gencircle, i_pan3Form6061, i_pan2Mapin, i_pan3Mapin, i_Nominee, i_NomRelation, i_NomDOB, i_nomadd1, i_nomadd2, i_nomadd3, i_nomcity, i_nomstate, i_nompin, i_nriadd1, i_nriadd2, i_nriadd3, i_nricity, i_nristate, i_nricountry, i_nripin, i_Donor, i_DonorCircle, i_DonorDob, i_Donoradd1, i_Donoradd2, i_Donoradd3, i_Donorcity, i_Donorstate, i_Donorcountry, i_Donorpin, i_DonorEmail, i_DonorMobile, i_Donorphone1, i_Donorphone2, i_Donorfax,i_Assignee,i_AssigneeDob,i_Assigneeadd1,i_Assigneeadd2,i_Assigneeadd3,i_Assigneecity,i_Assigneestate,i_Assigneepin,i_Altchild,i_Altcadd1,i_Altcadd2,i_Altcadd3,i_Altccity,i_sipflag,i_sipstartdt,i_sipenddt,i_micrcode,i_ifsccode,i_guardianpan,i_nominee2,i_NomRelation2,i_NomDOB2,i_nomadd21,i_nomadd22,i_nomadd23,i_nomcity2,i_nomstate2,i_nompin2,i_nominee3,i_NomRelation3,i_NomDOB3,i_nomadd31,i_nomadd32,i_nomadd33,i_nomcity3,i_nomstate3,i_nompin3,i_Nominee1percentage,i_Nominee2percentage,i_Nominee3percentage,i_EUINno,i_EUINflag,i_EUINopt,i_EUINsubarncode,i_DPName,i_DPId,i_DPAcNo,i_DPOption,i_income,i_Occpn,FCountryofBirth,FNationality,FTaxResident,FForeignTaxId,SAnnualIncome,i_SOccpn,SCountryofBirth,SNationality,STaxResident,SForeignTaxId,TAnnualIncome,i_TOccpn,TCountryofBirth,TNationality,TTaxResident,TForeignTaxId,i_clientid,GAnnualIncome,GCountryofBirth,GNationality,GTaxResident,GForeignTaxId,FPEP,FRPEP,SPEP,SRPEP,TPEP,TRPEP,GPEP,GRPEP,i_nomGaurdian,i_nom2Gaurdian,i_nom3Gaurdian,i_invaadhaaruid,i_invPmistatus,i_Ckyc1,i_Ckyc2,i_Ckyc3,i_gckyc,i_nomcountry,i_nom2country,i_nom3country,i_GoalAmount,i_Goalsip,o_errno,Invdistflag,CustomFund"

           ' methodname is a class-level member that WriteLog receives on each failure path below,
           ' so it must be set before any of them runs.
           methodname = "SavePurchaseDetails_Taltevia"

           ' The string built here does two jobs: it is the REQ log payload, and it is the gate at
           ' the If below. Only a non-empty result lets validation and the save run.
           responsestring = Preparereqrespstring(methodname, _ReqArr, _ReqParam)
           ' The request is logged before validation, so even a rejected or failing call has a REQ
           ' row. The KMR_Slno in its first row is later passed to the save and to each RES log
           ' entry.
           dsreq = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), responsestring, "", "", "REQ", "Y")
           ' When responsestring is empty, nothing is validated, saved, mailed or logged as a
           ' response.
           If responsestring <> "" Then
               ' Validation works on the same raw array and name list that were logged; its
               ' DataSet is returned to the caller unchanged when the check fails.
               Dim dschkvalid As DataSet = Checkvalidadmin_imei(_ReqArr, _ReqParam)

               ' Success is recognised only by Error_Code "500" together with Error_Message
               ' "Sucess", compared as text with the spelling kept exactly. Both tests are
               ' evaluated because And does not short-circuit. Any other pair, including a
               ' differently spelled message, goes to the rejection branch.
               If (dschkvalid.Tables(0).Rows(0).Item("Error_Code").ToString() = "500" And dschkvalid.Tables(0).Rows(0).Item("Error_Message").ToString() = "Sucess") Then
                   ' The first argument is the request's KMR_Slno from the REQ log row, not a
                   ' caller value. Every argument from i_fund onward follows in _ReqArr order,
                   ' each passed through obj1.Decode. Table 0 of the result carries Error_Code;
                   ' table 1, when present, may carry ihno and TrType.
                   encDataset = obj.SavePurchaseDetails_Taltevia(dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, obj1.Decode(i_fund), obj1.Decode(i_scheme), obj1.Decode(i_plan), obj1.Decode(i_option), obj1.Decode(i_appno), obj1.Decode(i_navdate), obj1.Decode(i_trtype), obj1.Decode(i_amount), obj1.Decode(i_macno), obj1.Decode(i_fname), obj1.Decode(i_mname), obj1.Decode(i_lname), obj1.Decode(i_email), obj1.Decode(i_mobileno), obj1.Decode(i_category), obj1.Decode(i_chqno), obj1.Decode(chqdt), obj1.Decode(chqbank), obj1.Decode(chqbranch), obj1.Decode(chqtype), obj1.Decode(i_chqcode), obj1.Decode(i_branch), obj1.Decode(i_depositdt), obj1.Decode(i_depslipno), obj1.Decode(i_depbankcode), obj1.Decode(i_depbankname), obj1.Decode(i_deposittype), obj1.Decode(i_remarks), obj1.Decode(i_coaflag), obj1.Decode(i_disitributorid), obj1.Decode(i_cuttime), obj1.Decode(i_entby), obj1.Decode(i_subBrokerCode), obj1.Decode(i_MOcode), obj1.Decode(i_ctdtr), obj1.Decode(o_ihno), obj1.Decode(o_refno), obj1.Decode(o_batchno), obj1.Decode(i_marketstatus), obj1.Decode(i_appldt), obj1.Decode(i_hvtoday), obj1.Decode(i_ddcharges), obj1.Decode(i_pangno), obj1.Decode(i_rcpno), obj1.Decode(i_multichqval), obj1.Decode(i_bnkacno), obj1.Decode(i_bnkacname), obj1.Decode(i_form6061), obj1.Decode(i_mapin), obj1.Decode(i_pangno2), obj1.Decode(i_pangno3), obj1.Decode(i_panverify), obj1.Decode(i_bnkacctype), obj1.Decode(i_bnkadd1), obj1.Decode(i_bnkadd2), obj1.Decode(i_bnkadd3), obj1.Decode(i_bnkcity), obj1.Decode(i_bnkpin), obj1.Decode(i_proxybrn), obj1.Decode(i_macid), obj1.Decode(i_options), obj1.Decode(i_salutation), obj1.Decode(i_dob), obj1.Decode(i_invgender), obj1.Decode(i_invadd1), obj1.Decode(i_invadd2), obj1.Decode(i_invadd3), obj1.Decode(i_invcity), obj1.Decode(i_invstate), obj1.Decode(i_invcountry), obj1.Decode(i_invpin), obj1.Decode(i_invphone1), obj1.Decode(i_invphone2), obj1.Decode(i_invfax), obj1.Decode(i_jholder1), obj1.Decode(i_jholder2), obj1.Decode(i_jh1dob), obj1.Decode(i_jh2dob), obj1.Decode(i_jh1circle), obj1.Decode(i_jh2circle), obj1.Decode(i_divoption), obj1.Decode(i_paymode), obj1.Decode(i_redmode), obj1.Decode(i_genoccpn), obj1.Decode(i_genstatus), obj1.Decode(i_gencntctperson), obj1.Decode(i_genMOH), obj1.Decode(i_genguardian), obj1.Decode(i_genguardianDOB), obj1.Decode(i_pan2Form6061), obj1.Decode(i_gencircle), obj1.Decode(i_pan3Form6061), obj1.Decode(i_pan2Mapin), obj1.Decode(i_pan3Mapin), obj1.Decode(i_Nominee), obj1.Decode(i_NomRelation), obj1.Decode(i_NomDOB), obj1.Decode(i_nomadd1), obj1.Decode(i_nomadd2), obj1.Decode(i_nomadd3), obj1.Decode(i_nomcity), obj1.Decode(i_nomstate), obj1.Decode(i_nompin), obj1.Decode(i_nriadd1), obj1.Decode(i_nriadd2), obj1.Decode(i_nriadd3), obj1.Decode(i_nricity), obj1.Decode(i_nristate), obj1.Decode(i_nricountry), obj1.Decode(i_nripin), obj1.Decode(i_Donor), obj1.Decode(i_DonorCircle), obj1.Decode(i_DonorDob), obj1.Decode(i_Donoradd1), obj1.Decode(i_Donoradd2), obj1.Decode(i_Donoradd3), obj1.Decode(i_Donorcity), obj1.Decode(i_Donorstate), obj1.Decode(i_Donorcountry), obj1.Decode(i_Donorpin), obj1.Decode(i_DonorEmail), obj1.Decode(i_DonorMobile), obj1.Decode(i_Donorphone1), obj1.Decode(i_Donorphone2), obj1.Decode(i_Donorfax), obj1.Decode(i_Assignee), obj1.Decode(i_AssigneeDob), obj1.Decode(i_Assigneeadd1), obj1.Decode(i_Assigneeadd2), obj1.Decode(i_Assigneeadd3), obj1.Decode(i_Assigneecity), obj1.Decode(i_Assigneestate), obj1.Decode(i_Assigneepin), obj1.Decode(i_Altchild), obj1.Decode(i_Altcadd1), obj1.Decode(i_Altcadd2), obj1.Decode(i_Altcadd3), obj1.Decode(i_Altccity), obj1.Decode(i_sipflag), obj1.Decode(i_sipstartdt), obj1.Decode(i_sipenddt), obj1.Decode(i_micrcode), obj1.Decode(i_ifsccode), obj1.Decode(i_guardianpan), obj1.Decode(i_nominee2), obj1.Decode(i_NomRelation2), obj1.Decode(i_NomDOB2), obj1.Decode(i_nomadd21), obj1.Decode(i_nomadd22), obj1.Decode(i_nomadd23), obj1.Decode(i_nomcity2), obj1.Decode(i_nomstate2), obj1.Decode(i_nompin2), obj1.Decode(i_nominee3), obj1.Decode(i_NomRelation3), obj1.Decode(i_NomDOB3), obj1.Decode(i_nomadd31), obj1.Decode(i_nomadd32), obj1.Decode(i_nomadd33), obj1.Decode(i_nomcity3), obj1.Decode(i_nomstate3), obj1.Decode(i_nompin3), obj1.Decode(i_Nominee1percentage), obj1.Decode(i_Nominee2percentage), obj1.Decode(i_Nominee3percentage), obj1.Decode(i_EUINno), obj1.Decode(i_EUINflag), obj1.Decode(i_EUINopt), obj1.Decode(i_EUINsubarncode), obj1.Decode(i_DPName), obj1.Decode(i_DPId), obj1.Decode(i_DPAcNo), obj1.Decode(i_DPOption), obj1.Decode(i_income), obj1.Decode(i_Occpn), obj1.Decode(FCountryofBirth), obj1.Decode(FNationality), obj1.Decode(FTaxResident), obj1.Decode(FForeignTaxId), obj1.Decode(SAnnualIncome), obj1.Decode(i_SOccpn), obj1.Decode(SCountryofBirth), obj1.Decode(SNationality), obj1.Decode(STaxResident), obj1.Decode(SForeignTaxId), obj1.Decode(TAnnualIncome), obj1.Decode(i_TOccpn), obj1.Decode(TCountryofBirth), obj1.Decode(TNationality), obj1.Decode(TTaxResident), obj1.Decode(TForeignTaxId), obj1.Decode(i_clientid), obj1.Decode(GAnnualIncome), obj1.Decode(GCountryofBirth), obj1.Decode(GNationality), obj1.Decode(GTaxResident), obj1.Decode(GForeignTaxId), obj1.Decode(FPEP), obj1.Decode(FRPEP), obj1.Decode(SPEP), obj1.Decode(SRPEP), obj1.Decode(TPEP), obj1.Decode(TRPEP), obj1.Decode(GPEP), obj1.Decode(GRPEP), obj1.Decode(i_nomGaurdian), obj1.Decode(i_nom2Gaurdian), obj1.Decode(i_nom3Gaurdian), obj1.Decode(i_invaadhaaruid), obj1.Decode(i_invPmistatus), obj1.Decode(i_Ckyc1), obj1.Decode(i_Ckyc2), obj1.Decode(i_Ckyc3), obj1.Decode(i_gckyc), obj1.Decode(i_nomcountry), obj1.Decode(i_nom2country), obj1.Decode(i_nom3country), obj1.Decode(i_GoalAmount), obj1.Decode(i_Goalsip), obj1.Decode(o_errno), obj1.Decode(Invdistflag), obj1.Decode(CustomFund))
                   ' o_ihno and i_trtype now hold decoded values. Unless the save's table 1
                   ' overrides them below, these decoded inputs go into the proceed link.
                   o_ihno = obj1.Decode(o_ihno)
                   ' Decoding here keeps the fallback i_trtype consistent with the value the save
                   ' received, since the link encodes it again with obj1.Encode.
                   i_trtype = obj1.Decode(i_trtype)
                   ' Both Tables.Count and the column are checked, so a single-table result or a
                   ' table 1 without ihno keeps the decoded o_ihno. A table 1 that has the column
                   ' but no rows would throw here and fall into the Catch.
                   If encDataset.Tables.Count > 1 AndAlso encDataset.Tables(1).Columns.Contains("ihno") Then
                       ' The first row's ihno replaces the caller's value. For example, a caller
                       ' sending an empty o_ihno still gets a link carrying the number the save
                       ' produced.
                       o_ihno = encDataset.Tables(1).Rows(0).Item("ihno")
                   End If
                   ' If TrType is not returned, i_trtype keeps the decoded value as received,
                   ' and that value goes into the link below.
                   If encDataset.Tables.Count > 1 AndAlso encDataset.Tables(1).Columns.Contains("TrType") Then
                       ' The same guard as for ihno applies; only the first row of table 1 is
                       ' read.
                       i_trtype = encDataset.Tables(1).Rows(0).Item("TrType")
                   End If
                   Dim resultDataset As New DataSet
                   ' Mails are prepared only when the save returned at least two tables, and
                   ' before table 0's Error_Code is inspected. A multi-table result therefore
                   ' triggers both mails whether Error_Code is "0" or not.
                   If encDataset.Tables.Count > 1 Then
                       ' The link is built as ProceedUrl_Onboarding + "?Mob=" +
                       ' Encode(trtype) + "&qparam=" + Encode(ihno) + "&InvDistFlag=" +
                       ' Encode("M"). Mob carries the transaction type, and InvDistFlag is
                       ' always "M" on this path. ihno comes from o_ihno, which holds
                       ' table 1's value when it is returned.
                       Dim strUrl = ConfigurationManager.AppSettings("ProceedUrl_Onboarding") + "?Mob=" + obj1.Encode(i_trtype) + "&qparam=" + obj1.Encode(Convert.ToString(o_ihno)) + "&InvDistFlag=" + obj1.Encode("M")

                       ' The investor mail receives the whole encDataset, the proceed link built
                       ' above and the caller's OS; the second and remaining string arguments are
                       ' passed empty.
                       obj.PrepareMail_TalteviaDIT_Inv_New(encDataset,
                                       "",
                                       "pk12354",
                                       strUrl, "", OS, "", "")

                       ' The distributor mail receives the same encDataset and the same literal as
                       ' the investor mail, but no proceed link. It runs after the investor mail,
                       ' so an exception in the first call means this one never runs.
                       obj.PrepareMail_TalteviaDIT_Dist_New(encDataset,
                                       "",
                                       "pk12354", "", "", "")
                   End If

                   ' This repeats the table-count test from the mail block, so the responses split
                   ' the same way: with two or more tables, Error_Code decides the log flag; with
                   ' fewer, the result is always treated as a failure.
                   If encDataset.Tables.Count > 1 Then

                       ' Error_Code is compared as text, so only the exact string "0" counts as
                       ' success; "00" or an empty value goes to the failure branch.
                       If encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() = "0" Then
                           ' A new serializer is created on each branch and assigned to the shared
                           ' serialize member.
                           serialize = New JavaScriptSerializer()

                           ' The whole encDataset goes through ToDictionary, so the caller
                           ' receives the save's own tables, not a message assembled here.
                           response = serialize.Serialize(ToDictionary(encDataset))


                           ' The request's KMR_Slno links this RES row to the REQ row inserted at
                           ' the start. "Y" is passed only on this branch; every other path passes
                           ' "N".
                           respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "Y")
                           ' The success path returns without calling WriteLog; only the RES log
                           ' row records it.
                           Return response
                       ElseIf encDataset.Tables(0).Rows(0).Item("Error_Code").ToString() <> "0" Then

                           serialize = New JavaScriptSerializer()

                           ' The serialized encDataset still carries the save's nonzero
                           ' Error_Code, so the caller sees the save's own error details.
                           response = serialize.Serialize(ToDictionary(encDataset))

                           ' Logged with flag "N" against the request's KMR_Slno, like every other
                           ' failure path.
                           respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
                           ' WriteLog is keyed by the KMR_Slno of the RES row just inserted, not
                           ' the request's. It receives the JSON response, the current time as
                           ' text, the method name and the request string.
                           WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                           Return response

                       End If

                   Else

                       ' With fewer than two tables no mails were prepared, and the result is
                       ' returned as a failure whatever table 0 contains.
                       serialize = New JavaScriptSerializer()

                       ' Only table 0 exists here, so neither ihno nor TrType reaches the caller.
                       response = serialize.Serialize(ToDictionary(encDataset))
                       ' Flag "N" is passed even if table 0's Error_Code is "0", because the flag
                       ' is chosen by table count on this path.
                       respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")

                       ' The same WriteLog pattern as the other failure paths, keyed by the new
                       ' RES row's KMR_Slno.
                       WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                       Return response

                   End If
               Else


                   ' Validation rejected the request, so nothing was saved and no mail was
                   ' prepared.
                   serialize = New JavaScriptSerializer()

                   ' The validation DataSet itself is serialized, so the caller receives
                   ' Checkvalidadmin_imei's Error_Code and Error_Message unchanged.
                   response = serialize.Serialize(ToDictionary(dschkvalid))


                   ' The rejection is logged against the request's KMR_Slno with flag "N", keeping
                   ' REQ and RES rows paired for rejected calls too.
                   respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")

                   ' WriteLog records the rejection response with the RES row's KMR_Slno.
                   WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
                   Return response

               End If
           End If

       Catch ex As Exception
           ' This point is reached from any step, so the shared members may hold values from any
           ' stage reached before the exception.
           serialize = New JavaScriptSerializer()

           ' GetErrorcode builds a result from Errorcode.Code0115 and the exception's message, so
           ' the caller's JSON carries ex.Message text.
           response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
           Try
               ' dsreq supplies the request's KMR_Slno as on every other path; if the REQ insert
               ' itself threw, dsreq has no row to read and this inner Try absorbs that failure.
               respDataset = obj.SmartService_InserLogRequest(obj1.Decode(Fundparam), "", responsestring, dsreq.Tables(0).Rows(0).Item("KMR_Slno").ToString, "RES", "N")
           Catch
               ' The error response is still returned when it cannot be logged.
           End Try

           ' The error response goes to WriteLog in the same form as the other failure paths, with
           ' the current time and the request string.
           WriteLog(respDataset.Tables(0).Rows(0).Item("KMR_Slno").ToString, response, DateTime.Now.ToString, methodname, responsestring)
           ' The JSON error response is returned, so a caller never receives an exception from
           ' this method while this line completes.
           Return response

       End Try


   End Function

End Class
