' Records one purchase application by sending every field it receives to one SQL Server stored
' procedure and returning the result sets that procedure produces. The function reads an encoded
' connection string from application settings and decodes it with TamperProofStringDecode. It then
' replaces empty date and numeric fields with fixed placeholders, binds each value by name as a
' varchar parameter, and fills a DataSet. The first result table is renamed Dtinformation and a
' second, when present, DtData, so callers can find tables by those names. Any exception is logged
' against the request number and answered with the DataSet from GetErrorcode, so it does not
' propagate to the caller.
Imports System.ServiceModel
Imports System.Web
Imports System
Imports ValneTia.GetData
Imports CheckClient
Imports System.Configuration
Imports Newtonsoft.Json
Imports System.Security.Cryptography

Partial Public Class GetData

    ''' <summary>
    ''' Every argument is a String and is sent to the procedure as text, so the procedure itself
    ''' turns it into a date or number. Reqno is never sent to the database: it serves only to tag
    ''' the log entry and the error message on failure. Arguments are ByVal, so the placeholder
    ''' substitutions below change only local copies, never the caller's variables. The returned
    ''' DataSet holds either the procedure's result tables or whatever GetErrorcode builds.
    ''' </summary>
    Function SaveSIPPurchaseDetails_Taltevia(ByVal Reqno As String, ByVal i_fund As String, ByVal i_scheme As String, ByVal i_plan As String, ByVal i_option As String, ByVal i_appno As String, ByVal i_navdate As String, ByVal i_trtype As String,
                                              ByVal i_amount As String, ByVal i_macno As String, ByVal i_fname As String, ByVal i_mname As String, ByVal i_lname As String, ByVal i_email As String, ByVal i_mobileno As String,
                                              ByVal i_category As String, ByVal i_chqno As String, ByVal chqdt As String, ByVal chqbank As String, ByVal chqbranch As String, ByVal chqtype As String, ByVal i_chqcode As String,
                                              ByVal i_branch As String, ByVal i_depositdt As String, ByVal i_depslipno As String, ByVal i_depbankcode As String,
                                              ByVal i_depbankname As String, ByVal i_deposittype As String, ByVal i_remarks As String, ByVal i_coaflag As String, ByVal i_disitributorid As String,
                                              ByVal i_cuttime As String, ByVal i_entby As String, ByVal i_subBrokerCode As String, ByVal i_MOcode As String, ByVal i_ctdtr As String,
                                              ByVal o_ihno As String, ByVal o_refno As String, ByVal o_batchno As String, ByVal i_marketstatus As String, ByVal i_appldt As String, ByVal i_hvtoday As String,
                                              ByVal i_ddcharges As String, ByVal i_pangno As String, ByVal i_rcpno As String, ByVal i_multichqval As String, ByVal i_bnkacno As String, ByVal i_bnkacname As String, ByVal i_form6061 As String,
                                              ByVal i_mapin As String, ByVal i_pangno2 As String, ByVal i_pangno3 As String, ByVal i_panverify As String, ByVal i_bnkacctype As String, ByVal i_bnkadd1 As String,
                                              ByVal i_bnkadd2 As String, ByVal i_bnkadd3 As String, ByVal i_bnkcity As String, ByVal i_bnkpin As String, ByVal i_proxybrn As String,
                                              ByVal i_macid As String, ByVal i_options As String, ByVal i_salutation As String, ByVal i_dob As String, ByVal i_invgender As String, ByVal i_invadd1 As String,
                                              ByVal i_invadd2 As String, ByVal i_invadd3 As String, ByVal i_invcity As String, ByVal i_invstate As String, ByVal i_invcountry As String,
                                              ByVal i_invpin As String, ByVal i_invphone1 As String, ByVal i_invphone2 As String, ByVal i_invfax As String, ByVal i_jholder1 As String, ByVal i_jholder2 As String,
                                              ByVal i_jh1dob As String, ByVal i_jh2dob As String, ByVal i_jh1circle As String, ByVal i_jh2circle As String, ByVal i_divoption As String, ByVal i_paymode As String, ByVal i_redmode As String,
                                              ByVal i_genoccpn As String, ByVal i_genstatus As String, ByVal i_gencntctperson As String, ByVal i_genMOH As String, ByVal i_genguardian As String, ByVal i_genguardianDOB As String,
                                              ByVal i_pan2Form6061 As String, ByVal i_gencircle As String, ByVal i_pan3Form6061 As String, ByVal i_pan2Mapin As String, ByVal i_pan3Mapin As String,
                                              ByVal i_Nominee As String, ByVal i_NomRelation As String, ByVal i_NomDOB As String, ByVal i_nomadd1 As String, ByVal i_nomadd2 As String, ByVal i_nomadd3 As String, ByVal i_nomcity As String,
                                              ByVal i_nomstate As String, ByVal i_nompin As String, ByVal i_nriadd1 As String, ByVal i_nriadd2 As String, ByVal i_nriadd3 As String, ByVal i_nricity As String, ByVal i_nristate As String,
                                              ByVal i_nricountry As String, ByVal i_nripin As String, ByVal i_Donor As String, ByVal i_DonorCircle As String, ByVal i_DonorDob As String, ByVal i_Donoradd1 As String, ByVal i_Donoradd2 As String,
                                              ByVal i_Donoradd3 As String, ByVal i_Donorcity As String, ByVal i_Donorstate As String, ByVal i_Donorcountry As String, ByVal i_Donorpin As String, ByVal i_DonorEmail As String,
                                              ByVal i_DonorMobile As String, ByVal i_Donorphone1 As String, ByVal i_Donorphone2 As String, ByVal i_Donorfax As String, ByVal i_Assignee As String, ByVal i_AssigneeDob As String, ByVal i_Assigneeadd1 As String, ByVal i_Assigneeadd2 As String, ByVal i_Assigneeadd3 As String, ByVal i_Assigneecity As String,
                                              ByVal i_Assigneestate As String, ByVal i_Assigneepin As String, ByVal i_Altchild As String, ByVal i_Altcadd1 As String, ByVal i_Altcadd2 As String, ByVal i_Altcadd3 As String, ByVal i_Altccity As String,
                                              ByVal i_sipflag As String, ByVal i_sipstartdt As String, ByVal i_sipenddt As String, ByVal i_micrcode As String, ByVal i_ifsccode As String, ByVal i_guardianpan As String, ByVal i_nominee2 As String,
                                              ByVal i_NomRelation2 As String, ByVal i_NomDOB2 As String, ByVal i_nomadd21 As String, ByVal i_nomadd22 As String, ByVal i_nomadd23 As String, ByVal i_nomcity2 As String, ByVal i_nomstate2 As String, ByVal i_nompin2 As String,
                                              ByVal i_nominee3 As String, ByVal i_NomRelation3 As String, ByVal i_NomDOB3 As String, ByVal i_nomadd31 As String, ByVal i_nomadd32 As String, ByVal i_nomadd33 As String, ByVal i_nomcity3 As String,
                                              ByVal i_nomstate3 As String, ByVal i_nompin3 As String, ByVal i_Nominee1percentage As String, ByVal i_Nominee2percentage As String, ByVal i_Nominee3percentage As String, ByVal i_EUINno As String,
                                              ByVal i_EUINflag As String, ByVal i_EUINopt As String, ByVal i_EUINsubarncode As String, ByVal i_DPName As String, ByVal i_DPId As String, ByVal i_DPAcNo As String, ByVal i_DPOption As String,
                                              ByVal i_income As String, ByVal i_Occpn As String, ByVal FCountryofBirth As String, ByVal FNationality As String, ByVal FTaxResident As String, ByVal FForeignTaxId As String, ByVal SAnnualIncome As String,
                                              ByVal i_SOccpn As String, ByVal SCountryofBirth As String, ByVal SNationality As String, ByVal STaxResident As String, ByVal SForeignTaxId As String, ByVal TAnnualIncome As String, ByVal i_TOccpn As String,
                                              ByVal TCountryofBirth As String, ByVal TNationality As String, ByVal TTaxResident As String, ByVal TForeignTaxId As String, ByVal i_clientid As String, ByVal GAnnualIncome As String,
                                              ByVal GCountryofBirth As String, ByVal GNationality As String, ByVal GTaxResident As String, ByVal GForeignTaxId As String, ByVal FPEP As String, ByVal FRPEP As String, ByVal SPEP As String,
                                              ByVal SRPEP As String, ByVal TPEP As String, ByVal TRPEP As String, ByVal GPEP As String, ByVal GRPEP As String, ByVal i_nomGaurdian As String, ByVal i_nom2Gaurdian As String, ByVal i_nom3Gaurdian As String,
                                              ByVal i_invaadhaaruid As String, ByVal i_invPmistatus As String, ByVal i_Ckyc1 As String, ByVal i_Ckyc2 As String, ByVal i_Ckyc3 As String, ByVal i_gckyc As String, ByVal i_nomcountry As String,
                                              ByVal i_nom2country As String, ByVal i_nom3country As String, ByVal i_GoalAmount As String, ByVal i_Goalsip As String, ByVal o_errno As String, ByVal Invdistflag As String, ByVal CustomFund As String, ByVal i_urnno As String, ByVal i_frequency As String, ByVal i_noofinst As String) As DataSet
        ' Everything from reading configuration to filling the DataSet sits inside this Try. A
        ' missing setting, a failed decode, a connection or procedure error, or an empty result
        ' all end in the Catch below.
        Try
            ' This first DataSet is replaced by a fresh instance before the fill, so only the
            ' later one reaches the caller.
            Dim ObjDS As New DataSet
            Dim cmd As New SqlClient.SqlCommand
            ' AppSettings returns Nothing when the KBOLT key is absent, and calling ToString on
            ' Nothing throws. That exception is handled by the Catch.
            Dim KBOLT As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString
            ' The setting holds an encoded value rather than a plain connection string.
            ' TamperProofStringDecode is given that value and the name KBCONSTR, and its result is
            ' the connection string. Building the SqlConnection does not open it; Fill opens and
            ' closes it later.
            Dim con1 As New SqlClient.SqlConnection(TamperProofStringDecode(KBOLT, "KBCONSTR"))
            ' The adapter's select command is the procedure call. Every parameter below is
            ' attached to that command, not to the unused SqlCommand above.
            Dim cmd1 As New SqlClient.SqlDataAdapter("WB99_117_Kbolt_NewPurSave_ISIP", con1)
            ' With StoredProcedure, the command text is treated as a procedure name and parameters
            ' are matched by their names. Their order of addition therefore does not matter, but
            ' each name must match one the procedure declares.
            cmd1.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Empty date fields become the sentinel 01/01/1900 so the procedure always gets a
            ' parseable date string. VB string equality treats Nothing as equal to "", so a
            ' Nothing argument is replaced too. A non-empty value is passed through unchanged;
            ' ToString leaves the chosen string as it is.
            i_navdate = If(i_navdate = "", "01/01/1900", i_navdate).ToString
            ' Empty numeric fields become "0" so the procedure can convert them. For example, an
            ' empty i_macno is sent as "0", while "12" stays "12". Fields not listed in this block
            ' keep an empty string, or Nothing, as given.
            i_macno = If(i_macno = "", "0", i_macno).ToString
            ' The cheque date argument is named chqdt without the i_ prefix, but it is bound below
            ' as @i_chqdt.
            chqdt = If(chqdt = "", "01/01/1900", chqdt).ToString
            i_appldt = If(i_appldt = "", "01/01/1900", i_appldt).ToString
            i_chqcode = If(i_chqcode = "", "0", i_chqcode).ToString
            ' An empty amount is sent as "0" rather than rejected here. Any check that the amount
            ' is positive is left to the procedure.
            i_amount = If(i_amount = "", "0", i_amount).ToString
            ' o_ihno, o_refno and o_batchno look like outputs but are bound below as ordinary
            ' input parameters. They need a numeric placeholder like the other number fields.
            o_ihno = If(o_ihno = "", "0", o_ihno).ToString
            o_refno = If(o_refno = "", "0", o_refno).ToString
            i_ddcharges = If(i_ddcharges = "", "0", i_ddcharges).ToString
            o_batchno = If(o_batchno = "", "0", o_batchno).ToString
            ' The deposit date and the holder, nominee, assignee and donor birth dates that follow
            ' all use the same 01/01/1900 sentinel. The procedure can therefore treat that value
            ' as "not supplied".
            i_depositdt = If(i_depositdt = "", "01/01/1900", i_depositdt).ToString
            i_jh1dob = If(i_jh1dob = "", "01/01/1900", i_jh1dob).ToString
            i_jh2dob = If(i_jh2dob = "", "01/01/1900", i_jh2dob).ToString
            i_NomDOB = If(i_NomDOB = "", "01/01/1900", i_NomDOB).ToString
            i_AssigneeDob = If(i_AssigneeDob = "", "01/01/1900", i_AssigneeDob).ToString
            ' Both SIP start and end dates default to the sentinel independently, so one may be
            ' real while the other is the placeholder.
            i_sipstartdt = If(i_sipstartdt = "", "01/01/1900", i_sipstartdt).ToString
            i_sipenddt = If(i_sipenddt = "", "01/01/1900", i_sipenddt).ToString
            i_NomDOB2 = If(i_NomDOB2 = "", "01/01/1900", i_NomDOB2).ToString
            i_NomDOB3 = If(i_NomDOB3 = "", "01/01/1900", i_NomDOB3).ToString
            ' Each of the three nominee shares defaults to "0" on its own. With only one nominee
            ' given as "100", the other two arrive as "0". Nothing here checks that the shares add
            ' up to 100.
            i_Nominee1percentage = If(i_Nominee1percentage = "", "0", i_Nominee1percentage).ToString
            i_Nominee2percentage = If(i_Nominee2percentage = "", "0", i_Nominee2percentage).ToString
            i_Nominee3percentage = If(i_Nominee3percentage = "", "0", i_Nominee3percentage).ToString
            ' The goal amount uses the numeric placeholder. The companion goal field i_Goalsip is
            ' not defaulted, so it may arrive empty.
            i_GoalAmount = If(i_GoalAmount = "", "0", i_GoalAmount).ToString
            i_DonorDob = If(i_DonorDob = "", "01/01/1900", i_DonorDob).ToString
            ' o_errno is sent as an input like the other o_ fields, starting at "0" when empty.
            o_errno = If(o_errno = "", "0", o_errno).ToString
            ' The investor's own date of birth and the guardian's date of birth use the same
            ' sentinel as the other dates.
            i_dob = If(i_dob = "", "01/01/1900", i_dob).ToString
            i_genguardianDOB = If(i_genguardianDOB = "", "01/01/1900", i_genguardianDOB).ToString
            ' The instalment count is defaulted here but bound further down, next to
            ' i_multichqval. Binding is by name, so that position has no effect.
            i_noofinst = If(i_noofinst = "", "0", i_noofinst).ToString
            ' Fill adds one table per result set it reads, so it starts from an empty DataSet to
            ' keep table indexes 0 and 1 aligned with the procedure's first and second result
            ' sets.
            ObjDS = New DataSet
            ' Every parameter is a varchar of size 100 with the default input direction. For an
            ' input parameter, SqlClient sends at most Size characters, so a longer address or
            ' remark reaches the procedure cut to its first 100 characters.
            cmd1.SelectCommand.Parameters.Add("@i_fund", SqlDbType.VarChar, 100).Value = i_fund
            cmd1.SelectCommand.Parameters.Add("@i_scheme", SqlDbType.VarChar, 100).Value = i_scheme
            cmd1.SelectCommand.Parameters.Add("@i_plan", SqlDbType.VarChar, 100).Value = i_plan
            cmd1.SelectCommand.Parameters.Add("@i_option", SqlDbType.VarChar, 100).Value = i_option
            cmd1.SelectCommand.Parameters.Add("@i_appno", SqlDbType.VarChar, 100).Value = i_appno
            ' The NAV date reaches the procedure either as the caller's text or as the sentinel
            ' from above. The procedure is responsible for interpreting its format.
            cmd1.SelectCommand.Parameters.Add("@i_navdate", SqlDbType.VarChar, 100).Value = i_navdate
            cmd1.SelectCommand.Parameters.Add("@i_trtype", SqlDbType.VarChar, 100).Value = i_trtype
            ' The amount travels as text, for example "0" when empty. Any numeric precision is
            ' decided by the procedure's conversion.
            cmd1.SelectCommand.Parameters.Add("@i_amount", SqlDbType.VarChar, 100).Value = i_amount
            cmd1.SelectCommand.Parameters.Add("@i_macno", SqlDbType.VarChar, 100).Value = i_macno
            cmd1.SelectCommand.Parameters.Add("@i_fname", SqlDbType.VarChar, 100).Value = i_fname
            cmd1.SelectCommand.Parameters.Add("@i_mname", SqlDbType.VarChar, 100).Value = i_mname
            cmd1.SelectCommand.Parameters.Add("@i_lname", SqlDbType.VarChar, 100).Value = i_lname
            cmd1.SelectCommand.Parameters.Add("@i_email", SqlDbType.VarChar, 100).Value = i_email
            cmd1.SelectCommand.Parameters.Add("@i_mobileno", SqlDbType.VarChar, 100).Value = i_mobileno
            cmd1.SelectCommand.Parameters.Add("@i_category", SqlDbType.VarChar, 100).Value = i_category
            cmd1.SelectCommand.Parameters.Add("@i_chqno", SqlDbType.VarChar, 100).Value = i_chqno
            ' The procedure's parameter is named @i_chqdt while the VB argument is chqdt. Cheque
            ' bank, branch and type below follow the same pattern.
            cmd1.SelectCommand.Parameters.Add("@i_chqdt", SqlDbType.VarChar, 100).Value = chqdt
            cmd1.SelectCommand.Parameters.Add("@i_chqbank", SqlDbType.VarChar, 100).Value = chqbank
            cmd1.SelectCommand.Parameters.Add("@i_chqbranch", SqlDbType.VarChar, 100).Value = chqbranch
            cmd1.SelectCommand.Parameters.Add("@i_chqtype", SqlDbType.VarChar, 100).Value = chqtype
            ' The cheque code was defaulted to "0" above, unlike the cheque number on the line
            ' before it, which passes through as given.
            cmd1.SelectCommand.Parameters.Add("@i_chqcode", SqlDbType.VarChar, 100).Value = i_chqcode
            cmd1.SelectCommand.Parameters.Add("@i_branch", SqlDbType.VarChar, 100).Value = i_branch
            cmd1.SelectCommand.Parameters.Add("@i_depositdt", SqlDbType.VarChar, 100).Value = i_depositdt
            cmd1.SelectCommand.Parameters.Add("@i_depslipno", SqlDbType.VarChar, 100).Value = i_depslipno
            cmd1.SelectCommand.Parameters.Add("@i_depbankcode", SqlDbType.VarChar, 100).Value = i_depbankcode
            cmd1.SelectCommand.Parameters.Add("@i_depbankname", SqlDbType.VarChar, 100).Value = i_depbankname
            cmd1.SelectCommand.Parameters.Add("@i_deposittype", SqlDbType.VarChar, 100).Value = i_deposittype
            cmd1.SelectCommand.Parameters.Add("@i_remarks", SqlDbType.VarChar, 100).Value = i_remarks
            cmd1.SelectCommand.Parameters.Add("@i_coaflag", SqlDbType.VarChar, 100).Value = i_coaflag
            cmd1.SelectCommand.Parameters.Add("@i_disitributorid", SqlDbType.VarChar, 100).Value = i_disitributorid
            cmd1.SelectCommand.Parameters.Add("@i_cuttime", SqlDbType.VarChar, 100).Value = i_cuttime
            cmd1.SelectCommand.Parameters.Add("@i_entby", SqlDbType.VarChar, 100).Value = i_entby
            cmd1.SelectCommand.Parameters.Add("@i_subBrokerCode", SqlDbType.VarChar, 100).Value = i_subBrokerCode
            cmd1.SelectCommand.Parameters.Add("@i_MOcode", SqlDbType.VarChar, 100).Value = i_MOcode
            cmd1.SelectCommand.Parameters.Add("@i_ctdtr", SqlDbType.VarChar, 100).Value = i_ctdtr
            ' These three output-named values are added with the default Input direction. Whatever
            ' the procedure produces for the caller comes back through the result sets that Fill
            ' reads, not through these parameters.
            cmd1.SelectCommand.Parameters.Add("@o_ihno", SqlDbType.VarChar, 100).Value = o_ihno
            cmd1.SelectCommand.Parameters.Add("@o_refno", SqlDbType.VarChar, 100).Value = o_refno
            cmd1.SelectCommand.Parameters.Add("@o_batchno", SqlDbType.VarChar, 100).Value = o_batchno
            cmd1.SelectCommand.Parameters.Add("@i_marketstatus", SqlDbType.VarChar, 100).Value = i_marketstatus
            cmd1.SelectCommand.Parameters.Add("@i_appldt", SqlDbType.VarChar, 100).Value = i_appldt
            cmd1.SelectCommand.Parameters.Add("@i_hvtoday", SqlDbType.VarChar, 100).Value = i_hvtoday
            cmd1.SelectCommand.Parameters.Add("@i_ddcharges", SqlDbType.VarChar, 100).Value = i_ddcharges
            cmd1.SelectCommand.Parameters.Add("@i_pangno", SqlDbType.VarChar, 100).Value = i_pangno
            cmd1.SelectCommand.Parameters.Add("@i_rcpno", SqlDbType.VarChar, 100).Value = i_rcpno
            cmd1.SelectCommand.Parameters.Add("@i_multichqval", SqlDbType.VarChar, 100).Value = i_multichqval
            ' Here the instalment count is bound under @i_noofinst. It is the last argument of the
            ' function but is grouped with the payment fields here.
            cmd1.SelectCommand.Parameters.Add("@i_noofinst", SqlDbType.VarChar, 100).Value = i_noofinst

            ' The bank account details follow, bound one to one with their arguments under the
            ' same names. None of them is defaulted, so empty input is sent as an empty string.
            cmd1.SelectCommand.Parameters.Add("@i_bnkacno", SqlDbType.VarChar, 100).Value = i_bnkacno
            cmd1.SelectCommand.Parameters.Add("@i_bnkacname", SqlDbType.VarChar, 100).Value = i_bnkacname
            cmd1.SelectCommand.Parameters.Add("@i_form6061", SqlDbType.VarChar, 100).Value = i_form6061
            cmd1.SelectCommand.Parameters.Add("@i_mapin", SqlDbType.VarChar, 100).Value = i_mapin
            cmd1.SelectCommand.Parameters.Add("@i_pangno2", SqlDbType.VarChar, 100).Value = i_pangno2
            cmd1.SelectCommand.Parameters.Add("@i_pangno3", SqlDbType.VarChar, 100).Value = i_pangno3
            cmd1.SelectCommand.Parameters.Add("@i_panverify", SqlDbType.VarChar, 100).Value = i_panverify
            cmd1.SelectCommand.Parameters.Add("@i_bnkacctype", SqlDbType.VarChar, 100).Value = i_bnkacctype
            cmd1.SelectCommand.Parameters.Add("@i_bnkadd1", SqlDbType.VarChar, 100).Value = i_bnkadd1
            cmd1.SelectCommand.Parameters.Add("@i_bnkadd2", SqlDbType.VarChar, 100).Value = i_bnkadd2
            cmd1.SelectCommand.Parameters.Add("@i_bnkadd3", SqlDbType.VarChar, 100).Value = i_bnkadd3
            cmd1.SelectCommand.Parameters.Add("@i_bnkcity", SqlDbType.VarChar, 100).Value = i_bnkcity
            cmd1.SelectCommand.Parameters.Add("@i_bnkpin", SqlDbType.VarChar, 100).Value = i_bnkpin
            ' The proxy branch and the two option-like fields after it are passed through as
            ' given. Note that i_option above and i_options here are separate procedure
            ' parameters.
            cmd1.SelectCommand.Parameters.Add("@i_proxybrn", SqlDbType.VarChar, 100).Value = i_proxybrn
            cmd1.SelectCommand.Parameters.Add("@i_macid", SqlDbType.VarChar, 100).Value = i_macid
            cmd1.SelectCommand.Parameters.Add("@i_options", SqlDbType.VarChar, 100).Value = i_options
            cmd1.SelectCommand.Parameters.Add("@i_salutation", SqlDbType.VarChar, 100).Value = i_salutation
            ' The investor date of birth here may be the 01/01/1900 sentinel substituted above.
            cmd1.SelectCommand.Parameters.Add("@i_dob", SqlDbType.VarChar, 100).Value = i_dob
            cmd1.SelectCommand.Parameters.Add("@i_invgender", SqlDbType.VarChar, 100).Value = i_invgender
            cmd1.SelectCommand.Parameters.Add("@i_invadd1", SqlDbType.VarChar, 100).Value = i_invadd1
            cmd1.SelectCommand.Parameters.Add("@i_invadd2", SqlDbType.VarChar, 100).Value = i_invadd2
            cmd1.SelectCommand.Parameters.Add("@i_invadd3", SqlDbType.VarChar, 100).Value = i_invadd3
            cmd1.SelectCommand.Parameters.Add("@i_invcity", SqlDbType.VarChar, 100).Value = i_invcity
            cmd1.SelectCommand.Parameters.Add("@i_invstate", SqlDbType.VarChar, 100).Value = i_invstate
            cmd1.SelectCommand.Parameters.Add("@i_invcountry", SqlDbType.VarChar, 100).Value = i_invcountry
            cmd1.SelectCommand.Parameters.Add("@i_invpin", SqlDbType.VarChar, 100).Value = i_invpin
            cmd1.SelectCommand.Parameters.Add("@i_invphone1", SqlDbType.VarChar, 100).Value = i_invphone1
            cmd1.SelectCommand.Parameters.Add("@i_invphone2 ", SqlDbType.VarChar, 100).Value = i_invphone2
            cmd1.SelectCommand.Parameters.Add("@i_invfax", SqlDbType.VarChar, 100).Value = i_invfax
            ' The two joint holder names and their dates of birth are bound next. An absent joint
            ' holder arrives as an empty name with sentinel dates.
            cmd1.SelectCommand.Parameters.Add("@i_jholder1", SqlDbType.VarChar, 100).Value = i_jholder1
            cmd1.SelectCommand.Parameters.Add("@i_jholder2", SqlDbType.VarChar, 100).Value = i_jholder2
            cmd1.SelectCommand.Parameters.Add("@i_jh1dob", SqlDbType.VarChar, 100).Value = i_jh1dob
            cmd1.SelectCommand.Parameters.Add("@i_jh2dob", SqlDbType.VarChar, 100).Value = i_jh2dob
            cmd1.SelectCommand.Parameters.Add("@i_jh1circle", SqlDbType.VarChar, 100).Value = i_jh1circle
            cmd1.SelectCommand.Parameters.Add("@i_jh2circle", SqlDbType.VarChar, 100).Value = i_jh2circle
            cmd1.SelectCommand.Parameters.Add("@i_divoption", SqlDbType.VarChar, 100).Value = i_divoption
            cmd1.SelectCommand.Parameters.Add("@i_paymode", SqlDbType.VarChar, 100).Value = i_paymode
            cmd1.SelectCommand.Parameters.Add("@i_redmode", SqlDbType.VarChar, 100).Value = i_redmode
            ' i_gencircle is bound before the other gen fields although it comes later in the
            ' argument list. Order is irrelevant because binding is by name.
            cmd1.SelectCommand.Parameters.Add("@i_gencircle", SqlDbType.VarChar, 100).Value = i_gencircle
            cmd1.SelectCommand.Parameters.Add("@i_genoccpn", SqlDbType.VarChar, 100).Value = i_genoccpn
            cmd1.SelectCommand.Parameters.Add("@i_genstatus", SqlDbType.VarChar, 100).Value = i_genstatus
            cmd1.SelectCommand.Parameters.Add("@i_gencntctperson", SqlDbType.VarChar, 100).Value = i_gencntctperson
            cmd1.SelectCommand.Parameters.Add("@i_genMOH", SqlDbType.VarChar, 100).Value = i_genMOH
            cmd1.SelectCommand.Parameters.Add("@i_genguardian", SqlDbType.VarChar, 100).Value = i_genguardian
            cmd1.SelectCommand.Parameters.Add("@i_genguardianDOB", SqlDbType.VarChar, 100).Value = i_genguardianDOB
            cmd1.SelectCommand.Parameters.Add("@i_pan2Form6061", SqlDbType.VarChar, 100).Value = i_pan2Form6061
            cmd1.SelectCommand.Parameters.Add("@i_pan3Form6061", SqlDbType.VarChar, 100).Value = i_pan3Form6061
            cmd1.SelectCommand.Parameters.Add("@i_pan2Mapin", SqlDbType.VarChar, 100).Value = i_pan2Mapin
            cmd1.SelectCommand.Parameters.Add("@i_pan3Mapin", SqlDbType.VarChar, 100).Value = i_pan3Mapin
            ' The first nominee block follows: name, relation, date of birth and address. The
            ' second and third nominees use parallel parameters further down with 2 and 3 in their
            ' names.
            cmd1.SelectCommand.Parameters.Add("@i_Nominee", SqlDbType.VarChar, 100).Value = i_Nominee
            cmd1.SelectCommand.Parameters.Add("@i_NomRelation", SqlDbType.VarChar, 100).Value = i_NomRelation
            cmd1.SelectCommand.Parameters.Add("@i_NomDOB", SqlDbType.VarChar, 100).Value = i_NomDOB
            cmd1.SelectCommand.Parameters.Add("@i_nomadd1", SqlDbType.VarChar, 100).Value = i_nomadd1
            cmd1.SelectCommand.Parameters.Add("@i_nomadd2", SqlDbType.VarChar, 100).Value = i_nomadd2
            cmd1.SelectCommand.Parameters.Add("@i_nomadd3", SqlDbType.VarChar, 100).Value = i_nomadd3
            cmd1.SelectCommand.Parameters.Add("@i_nomcity", SqlDbType.VarChar, 100).Value = i_nomcity
            cmd1.SelectCommand.Parameters.Add("@i_nomstate", SqlDbType.VarChar, 100).Value = i_nomstate
            cmd1.SelectCommand.Parameters.Add("@i_nompin", SqlDbType.VarChar, 100).Value = i_nompin
            ' The overseas address fields are passed through as given, with no placeholder for
            ' empty values.
            cmd1.SelectCommand.Parameters.Add("@i_nriadd1", SqlDbType.VarChar, 100).Value = i_nriadd1
            cmd1.SelectCommand.Parameters.Add("@i_nriadd2", SqlDbType.VarChar, 100).Value = i_nriadd2
            cmd1.SelectCommand.Parameters.Add("@i_nriadd3", SqlDbType.VarChar, 100).Value = i_nriadd3
            cmd1.SelectCommand.Parameters.Add("@i_nricity", SqlDbType.VarChar, 100).Value = i_nricity
            cmd1.SelectCommand.Parameters.Add("@i_nristate", SqlDbType.VarChar, 100).Value = i_nristate
            cmd1.SelectCommand.Parameters.Add("@i_nricountry", SqlDbType.VarChar, 100).Value = i_nricountry
            cmd1.SelectCommand.Parameters.Add("@i_nripin", SqlDbType.VarChar, 100).Value = i_nripin
            ' The donor block mirrors the investor's contact fields. Of these, only the donor's
            ' date of birth was defaulted above.
            cmd1.SelectCommand.Parameters.Add("@i_Donor", SqlDbType.VarChar, 100).Value = i_Donor
            cmd1.SelectCommand.Parameters.Add("@i_DonorCircle", SqlDbType.VarChar, 100).Value = i_DonorCircle
            cmd1.SelectCommand.Parameters.Add("@i_DonorDob", SqlDbType.VarChar, 100).Value = i_DonorDob
            cmd1.SelectCommand.Parameters.Add("@i_Donoradd1", SqlDbType.VarChar, 100).Value = i_Donoradd1
            cmd1.SelectCommand.Parameters.Add("@i_Donoradd2", SqlDbType.VarChar, 100).Value = i_Donoradd2
            cmd1.SelectCommand.Parameters.Add("@i_Donoradd3", SqlDbType.VarChar, 100).Value = i_Donoradd3
            cmd1.SelectCommand.Parameters.Add("@i_Donorcity", SqlDbType.VarChar, 100).Value = i_Donorcity
            cmd1.SelectCommand.Parameters.Add("@i_Donorstate", SqlDbType.VarChar, 100).Value = i_Donorstate
            cmd1.SelectCommand.Parameters.Add("@i_Donorcountry", SqlDbType.VarChar, 100).Value = i_Donorcountry
            cmd1.SelectCommand.Parameters.Add("@i_Donorpin", SqlDbType.VarChar, 100).Value = i_Donorpin
            cmd1.SelectCommand.Parameters.Add("@i_DonorEmail", SqlDbType.VarChar, 100).Value = i_DonorEmail
            cmd1.SelectCommand.Parameters.Add("@i_DonorMobile", SqlDbType.VarChar, 100).Value = i_DonorMobile
            cmd1.SelectCommand.Parameters.Add("@i_Donorphone1", SqlDbType.VarChar, 100).Value = i_Donorphone1
            cmd1.SelectCommand.Parameters.Add("@i_Donorphone2", SqlDbType.VarChar, 100).Value = i_Donorphone2
            cmd1.SelectCommand.Parameters.Add("@i_Donorfax", SqlDbType.VarChar, 100).Value = i_Donorfax
            ' The assignee and the alternate child fields that follow are passed through unchanged
            ' except for the assignee date of birth.
            cmd1.SelectCommand.Parameters.Add("@i_Assignee", SqlDbType.VarChar, 100).Value = i_Assignee
            cmd1.SelectCommand.Parameters.Add("@i_AssigneeDob", SqlDbType.VarChar, 100).Value = i_AssigneeDob
            cmd1.SelectCommand.Parameters.Add("@i_Assigneeadd1", SqlDbType.VarChar, 100).Value = i_Assigneeadd1
            cmd1.SelectCommand.Parameters.Add("@i_Assigneeadd2", SqlDbType.VarChar, 100).Value = i_Assigneeadd2
            cmd1.SelectCommand.Parameters.Add("@i_Assigneeadd3", SqlDbType.VarChar, 100).Value = i_Assigneeadd3
            cmd1.SelectCommand.Parameters.Add("@i_Assigneecity", SqlDbType.VarChar, 100).Value = i_Assigneecity
            cmd1.SelectCommand.Parameters.Add("@i_Assigneestate", SqlDbType.VarChar, 100).Value = i_Assigneestate
            cmd1.SelectCommand.Parameters.Add("@i_Assigneepin", SqlDbType.VarChar, 100).Value = i_Assigneepin
            cmd1.SelectCommand.Parameters.Add("@i_Altchild", SqlDbType.VarChar, 100).Value = i_Altchild
            cmd1.SelectCommand.Parameters.Add("@i_Altcadd1", SqlDbType.VarChar, 100).Value = i_Altcadd1
            cmd1.SelectCommand.Parameters.Add("@i_Altcadd2", SqlDbType.VarChar, 100).Value = i_Altcadd2
            cmd1.SelectCommand.Parameters.Add("@i_Altcadd3", SqlDbType.VarChar, 100).Value = i_Altcadd3
            cmd1.SelectCommand.Parameters.Add("@i_Altccity", SqlDbType.VarChar, 100).Value = i_Altccity
            ' The SIP flag is sent as given, while both SIP dates may be the sentinel. A caller
            ' that sets the flag without dates would send the flag with placeholder dates.
            cmd1.SelectCommand.Parameters.Add("@i_sipflag", SqlDbType.VarChar, 100).Value = i_sipflag
            cmd1.SelectCommand.Parameters.Add("@i_sipstartdt", SqlDbType.VarChar, 100).Value = i_sipstartdt
            cmd1.SelectCommand.Parameters.Add("@i_sipenddt", SqlDbType.VarChar, 100).Value = i_sipenddt
            ' The MICR and IFSC codes are sent as plain text. No format check happens in this
            ' method.
            cmd1.SelectCommand.Parameters.Add("@i_micrcode", SqlDbType.VarChar, 100).Value = i_micrcode
            cmd1.SelectCommand.Parameters.Add("@i_ifsccode", SqlDbType.VarChar, 100).Value = i_ifsccode
            cmd1.SelectCommand.Parameters.Add("@i_guardianpan", SqlDbType.VarChar, 100).Value = i_guardianpan
            ' The second nominee's fields are bound here. Their placeholder date came from the
            ' i_NomDOB2 defaulting above.
            cmd1.SelectCommand.Parameters.Add("@i_nominee2", SqlDbType.VarChar, 100).Value = i_nominee2
            cmd1.SelectCommand.Parameters.Add("@i_NomRelation2", SqlDbType.VarChar, 100).Value = i_NomRelation2
            cmd1.SelectCommand.Parameters.Add("@i_NomDOB2", SqlDbType.VarChar, 100).Value = i_NomDOB2
            cmd1.SelectCommand.Parameters.Add("@i_nomadd21", SqlDbType.VarChar, 100).Value = i_nomadd21
            cmd1.SelectCommand.Parameters.Add("@i_nomadd22", SqlDbType.VarChar, 100).Value = i_nomadd22
            cmd1.SelectCommand.Parameters.Add("@i_nomadd23", SqlDbType.VarChar, 100).Value = i_nomadd23
            cmd1.SelectCommand.Parameters.Add("@i_nomcity2", SqlDbType.VarChar, 100).Value = i_nomcity2
            cmd1.SelectCommand.Parameters.Add("@i_nomstate2", SqlDbType.VarChar, 100).Value = i_nomstate2
            cmd1.SelectCommand.Parameters.Add("@i_nompin2", SqlDbType.VarChar, 100).Value = i_nompin2
            ' The third nominee's fields follow the same pattern as the second, with i_NomDOB3
            ' possibly being the sentinel.
            cmd1.SelectCommand.Parameters.Add("@i_nominee3", SqlDbType.VarChar, 100).Value = i_nominee3
            cmd1.SelectCommand.Parameters.Add("@i_NomRelation3", SqlDbType.VarChar, 100).Value = i_NomRelation3
            cmd1.SelectCommand.Parameters.Add("@i_NomDOB3", SqlDbType.VarChar, 100).Value = i_NomDOB3
            cmd1.SelectCommand.Parameters.Add("@i_nomadd31", SqlDbType.VarChar, 100).Value = i_nomadd31
            cmd1.SelectCommand.Parameters.Add("@i_nomadd32", SqlDbType.VarChar, 100).Value = i_nomadd32
            cmd1.SelectCommand.Parameters.Add("@i_nomadd33", SqlDbType.VarChar, 100).Value = i_nomadd33
            cmd1.SelectCommand.Parameters.Add("@i_nomcity3", SqlDbType.VarChar, 100).Value = i_nomcity3
            cmd1.SelectCommand.Parameters.Add("@i_nomstate3", SqlDbType.VarChar, 100).Value = i_nomstate3
            cmd1.SelectCommand.Parameters.Add("@i_nompin3", SqlDbType.VarChar, 100).Value = i_nompin3
            ' The three share values are sent as text, each "0" when empty, so any arithmetic on
            ' them happens in the procedure.
            cmd1.SelectCommand.Parameters.Add("@i_Nominee1percentage", SqlDbType.VarChar, 100).Value = i_Nominee1percentage
            cmd1.SelectCommand.Parameters.Add("@i_Nominee2percentage", SqlDbType.VarChar, 100).Value = i_Nominee2percentage
            cmd1.SelectCommand.Parameters.Add("@i_Nominee3percentage", SqlDbType.VarChar, 100).Value = i_Nominee3percentage
            ' The EUIN fields, then the depository fields, are sent exactly as received.
            cmd1.SelectCommand.Parameters.Add("@i_EUINno", SqlDbType.VarChar, 100).Value = i_EUINno
            cmd1.SelectCommand.Parameters.Add("@i_EUINflag", SqlDbType.VarChar, 100).Value = i_EUINflag
            cmd1.SelectCommand.Parameters.Add("@i_EUINopt", SqlDbType.VarChar, 100).Value = i_EUINopt
            cmd1.SelectCommand.Parameters.Add("@i_EUINsubarncode", SqlDbType.VarChar, 100).Value = i_EUINsubarncode
            cmd1.SelectCommand.Parameters.Add("@i_DPName", SqlDbType.VarChar, 100).Value = i_DPName
            cmd1.SelectCommand.Parameters.Add("@i_DPId", SqlDbType.VarChar, 100).Value = i_DPId
            cmd1.SelectCommand.Parameters.Add("@i_DPAcNo", SqlDbType.VarChar, 100).Value = i_DPAcNo
            cmd1.SelectCommand.Parameters.Add("@i_DPOption", SqlDbType.VarChar, 100).Value = i_DPOption
            ' The client id comes from an argument late in the signature but is bound here among
            ' the depository fields.
            cmd1.SelectCommand.Parameters.Add("@i_clientid ", SqlDbType.VarChar, 100).Value = i_clientid
            cmd1.SelectCommand.Parameters.Add("@i_income", SqlDbType.VarChar, 100).Value = i_income
            cmd1.SelectCommand.Parameters.Add("@i_Occpn", SqlDbType.VarChar, 100).Value = i_Occpn
            ' From here, the F, S, T and G prefixes group country of birth, nationality, tax
            ' residence and foreign tax id for four related parties. The first party's income and
            ' occupation use the i_income and i_Occpn parameters just above instead of an F
            ' prefix.
            cmd1.SelectCommand.Parameters.Add("@FCountryofBirth", SqlDbType.VarChar, 100).Value = FCountryofBirth
            cmd1.SelectCommand.Parameters.Add("@FNationality", SqlDbType.VarChar, 100).Value = FNationality
            cmd1.SelectCommand.Parameters.Add("@FTaxResident", SqlDbType.VarChar, 100).Value = FTaxResident
            cmd1.SelectCommand.Parameters.Add("@FForeignTaxId", SqlDbType.VarChar, 100).Value = FForeignTaxId
            cmd1.SelectCommand.Parameters.Add("@SAnnualIncome", SqlDbType.VarChar, 100).Value = SAnnualIncome
            cmd1.SelectCommand.Parameters.Add("@i_SOccpn", SqlDbType.VarChar, 100).Value = i_SOccpn
            cmd1.SelectCommand.Parameters.Add("@SCountryofBirth", SqlDbType.VarChar, 100).Value = SCountryofBirth
            cmd1.SelectCommand.Parameters.Add("@SNationality", SqlDbType.VarChar, 100).Value = SNationality
            cmd1.SelectCommand.Parameters.Add("@STaxResident", SqlDbType.VarChar, 100).Value = STaxResident
            cmd1.SelectCommand.Parameters.Add("@SForeignTaxId", SqlDbType.VarChar, 100).Value = SForeignTaxId
            cmd1.SelectCommand.Parameters.Add("@TAnnualIncome", SqlDbType.VarChar, 100).Value = TAnnualIncome
            cmd1.SelectCommand.Parameters.Add("@i_TOccpn", SqlDbType.VarChar, 100).Value = i_TOccpn
            cmd1.SelectCommand.Parameters.Add("@TCountryofBirth", SqlDbType.VarChar, 100).Value = TCountryofBirth
            cmd1.SelectCommand.Parameters.Add("@TNationality", SqlDbType.VarChar, 100).Value = TNationality
            cmd1.SelectCommand.Parameters.Add("@TTaxResident", SqlDbType.VarChar, 100).Value = TTaxResident
            cmd1.SelectCommand.Parameters.Add("@TForeignTaxId", SqlDbType.VarChar, 100).Value = TForeignTaxId
            ' The G group mirrors the S and T groups, with its own annual income but no separate
            ' occupation parameter in this call.
            cmd1.SelectCommand.Parameters.Add("@GAnnualIncome", SqlDbType.VarChar, 100).Value = GAnnualIncome
            cmd1.SelectCommand.Parameters.Add("@GCountryofBirth", SqlDbType.VarChar, 100).Value = GCountryofBirth
            cmd1.SelectCommand.Parameters.Add("@GNationality", SqlDbType.VarChar, 100).Value = GNationality
            cmd1.SelectCommand.Parameters.Add("@GTaxResident", SqlDbType.VarChar, 100).Value = GTaxResident
            cmd1.SelectCommand.Parameters.Add("@GForeignTaxId", SqlDbType.VarChar, 100).Value = GForeignTaxId
            ' The PEP and RPEP pairs are bound for the same four prefixes, F, S, T and G, as plain
            ' text flags.
            cmd1.SelectCommand.Parameters.Add("@FPEP", SqlDbType.VarChar, 100).Value = FPEP
            cmd1.SelectCommand.Parameters.Add("@FRPEP", SqlDbType.VarChar, 100).Value = FRPEP
            cmd1.SelectCommand.Parameters.Add("@SPEP", SqlDbType.VarChar, 100).Value = SPEP
            cmd1.SelectCommand.Parameters.Add("@SRPEP", SqlDbType.VarChar, 100).Value = SRPEP
            cmd1.SelectCommand.Parameters.Add("@TPEP ", SqlDbType.VarChar, 100).Value = TPEP
            cmd1.SelectCommand.Parameters.Add("@TRPEP", SqlDbType.VarChar, 100).Value = TRPEP
            cmd1.SelectCommand.Parameters.Add("@GPEP ", SqlDbType.VarChar, 100).Value = GPEP
            cmd1.SelectCommand.Parameters.Add("@GRPEP", SqlDbType.VarChar, 100).Value = GRPEP
            ' One guardian parameter for each of the three nominees is sent as given.
            cmd1.SelectCommand.Parameters.Add("@i_nomGaurdian", SqlDbType.VarChar, 100).Value = i_nomGaurdian
            cmd1.SelectCommand.Parameters.Add("@i_nom2Gaurdian", SqlDbType.VarChar, 100).Value = i_nom2Gaurdian
            cmd1.SelectCommand.Parameters.Add("@i_nom3Gaurdian", SqlDbType.VarChar, 100).Value = i_nom3Gaurdian
            ' The procedure parameter name here differs from the argument: i_urnno is sent under
            ' an @i_urno name.
            cmd1.SelectCommand.Parameters.Add("@i_urno ", SqlDbType.VarChar, 100).Value = i_urnno
            ' The frequency argument is sent under a shortened @i_freq name. The binding only
            ' works if the procedure accepts this exact name.
            cmd1.SelectCommand.Parameters.Add("@i_freq  ", SqlDbType.VarChar, 100).Value = i_frequency
            ' The identity and CKYC values are sent as given, one per holder plus one for the
            ' guardian.
            cmd1.SelectCommand.Parameters.Add("@i_invaadhaaruid", SqlDbType.VarChar, 100).Value = i_invaadhaaruid
            cmd1.SelectCommand.Parameters.Add("@i_invPmistatus", SqlDbType.VarChar, 100).Value = i_invPmistatus
            cmd1.SelectCommand.Parameters.Add("@i_Ckyc1", SqlDbType.VarChar, 100).Value = i_Ckyc1
            cmd1.SelectCommand.Parameters.Add("@i_Ckyc2", SqlDbType.VarChar, 100).Value = i_Ckyc2
            cmd1.SelectCommand.Parameters.Add("@i_Ckyc3", SqlDbType.VarChar, 100).Value = i_Ckyc3
            cmd1.SelectCommand.Parameters.Add("@i_gckyc", SqlDbType.VarChar, 100).Value = i_gckyc
            ' The country for each of the three nominees is bound here, separately from the rest
            ' of each nominee's fields.
            cmd1.SelectCommand.Parameters.Add("@i_nomcountry", SqlDbType.VarChar, 100).Value = i_nomcountry
            cmd1.SelectCommand.Parameters.Add("@i_nom2country", SqlDbType.VarChar, 100).Value = i_nom2country
            cmd1.SelectCommand.Parameters.Add("@i_nom3country", SqlDbType.VarChar, 100).Value = i_nom3country
            ' The Invdistflag argument is sent under the procedure name @inv_flag. Its spelling
            ' differs from the argument name, so renaming either side requires matching the other.
            cmd1.SelectCommand.Parameters.Add("@inv_flag", SqlDbType.VarChar, 100).Value = Invdistflag
            cmd1.SelectCommand.Parameters.Add("@i_GoalAmount", SqlDbType.VarChar, 100).Value = i_GoalAmount
            ' The goal SIP value is passed through without a placeholder, unlike i_GoalAmount on
            ' the previous line.
            cmd1.SelectCommand.Parameters.Add("@i_Goalsip", SqlDbType.VarChar, 100).Value = i_Goalsip
            cmd1.SelectCommand.Parameters.Add("@o_errno", SqlDbType.VarChar, 100).Value = o_errno
            ' CommandTimeout is in seconds, so 1000 allows the procedure about 16 minutes,
            ' compared with the ADO.NET default of 30 seconds.
            cmd1.SelectCommand.CommandTimeout = 1000
            ' Fill opens the closed connection, runs the procedure, adds one DataTable for each
            ' result set returned, and closes the connection again.
            cmd1.Fill(ObjDS)
            ' With two or more result sets, only the first two are renamed. Any further tables
            ' keep the default names Fill gave them.
            If ObjDS.Tables.Count > 1 Then
                ' Callers look up the first result set by the name Dtinformation whether one or
                ' more tables came back.
                ObjDS.Tables(0).TableName = "Dtinformation"
                ObjDS.Tables(1).TableName = "DtData"
            Else
                ' Exactly one table gets only the Dtinformation name. If the procedure returns no
                ' result set at all, Tables(0) throws, and the Catch turns that into the error
                ' DataSet.
                ObjDS.Tables(0).TableName = "Dtinformation"
            End If
            ' On success the caller receives the filled DataSet with its renamed tables.
            Return ObjDS
        Catch ex As Exception
            ' The log entry carries the request number in two argument positions, the exception
            ' message and source, the current time as text, and the method name, so one failure
            ' can be traced back to its request.
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, Date.Now.ToString, "SaveSIPPurchaseDetails_Taltevia", Reqno)
            ' The caller still gets a DataSet, built by GetErrorcode from code 100 and a message.
            ' The request number is joined to the text with no separator, so Reqno "R1" yields
            ' "R1Error occured while processing the Request".
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")
        End Try
    End Function
   
End Class
