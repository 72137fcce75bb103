Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports DotNetIntegrationKit
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Security.Cryptography

Imports System
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.Page


Partial Public Class GetData


    ''' <summary>
    ''' Saves one new purchase application through WB99_117_Kbolt_NewPurSave and returns the
    ''' procedure's result tables. Every field arrives as a string and is not validated here. Reqno
    ''' only labels the log entry and the error message; it is not passed to the procedure. Any
    ''' exception ends in the catch, which returns the error result instead of throwing.
    ''' </summary>
    Public Function SavePurchaseDetails_Taltevia(ByVal Reqno As String, ByVal i_fund As String, ByVal i_scheme As String, ByVal i_plan As String, ByVal i_option As String, ByVal i_appno As String, ByVal i_navdate As String, ByVal i_trtype As String, ByVal i_amount As String, ByVal i_macno As String, ByVal i_fname As String, ByVal i_mname As String, ByVal i_lname As String, ByVal i_email As String, ByVal i_mobileno As String, ByVal i_category As String, ByVal i_chqno As String, ByVal chqdt As String, ByVal chqbank As String, ByVal chqbranch As String, ByVal chqtype As String, ByVal i_chqcode As String, ByVal i_branch As String, ByVal i_depositdt As String, ByVal i_depslipno As String, ByVal i_depbankcode As String, ByVal i_depbankname As String, ByVal i_deposittype As String, ByVal i_remarks As String, ByVal i_coaflag As String, ByVal i_disitributorid As String, ByVal i_cuttime As String, ByVal i_entby As String, ByVal i_subBrokerCode As String, ByVal i_MOcode As String, ByVal i_ctdtr As String, ByVal o_ihno As String, ByVal o_refno As String, ByVal o_batchno As String, ByVal i_marketstatus As String, ByVal i_appldt As String, ByVal i_hvtoday As String, ByVal i_ddcharges As String, ByVal i_pangno As String, ByVal i_rcpno As String, ByVal i_multichqval As String, ByVal i_bnkacno As String, ByVal i_bnkacname As String, ByVal i_form6061 As String, ByVal i_mapin As String, ByVal i_pangno2 As String, ByVal i_pangno3 As String, ByVal i_panverify As String, ByVal i_bnkacctype As String, ByVal i_bnkadd1 As String, ByVal i_bnkadd2 As String, ByVal i_bnkadd3 As String, ByVal i_bnkcity As String, ByVal i_bnkpin As String, ByVal i_proxybrn As String, ByVal i_macid As String, ByVal i_options As String, ByVal i_salutation As String, ByVal i_dob As String, ByVal i_invgender As String, ByVal i_invadd1 As String, ByVal i_invadd2 As String, ByVal i_invadd3 As String, ByVal i_invcity As String, ByVal i_invstate As String, ByVal i_invcountry As String, ByVal i_invpin As String, ByVal i_invphone1 As String, ByVal i_invphone2 As String, ByVal i_invfax As String, ByVal i_jholder1 As String, ByVal i_jholder2 As String, ByVal i_jh1dob As String, ByVal i_jh2dob As String, ByVal i_jh1circle As String, ByVal i_jh2circle As String, ByVal i_divoption As String, ByVal i_paymode As String, ByVal i_redmode As String, ByVal i_genoccpn As String, ByVal i_genstatus As String, ByVal i_gencntctperson As String, ByVal i_genMOH As String, ByVal i_genguardian As String, ByVal i_genguardianDOB As String, ByVal i_pan2Form6061 As String, ByVal i_gencircle As String, ByVal i_pan3Form6061 As String, ByVal i_pan2Mapin As String, ByVal i_pan3Mapin As String, ByVal i_Nominee As String, ByVal i_NomRelation As String, ByVal i_NomDOB As String, ByVal i_nomadd1 As String, ByVal i_nomadd2 As String, ByVal i_nomadd3 As String, ByVal i_nomcity As String, ByVal i_nomstate As String, ByVal i_nompin As String, ByVal i_nriadd1 As String, ByVal i_nriadd2 As String, ByVal i_nriadd3 As String, ByVal i_nricity As String, ByVal i_nristate As String, ByVal i_nricountry As String, ByVal i_nripin As String, ByVal i_Donor As String, ByVal i_DonorCircle As String, ByVal i_DonorDob As String, ByVal i_Donoradd1 As String, ByVal i_Donoradd2 As String, ByVal i_Donoradd3 As String, ByVal i_Donorcity As String, ByVal i_Donorstate As String, ByVal i_Donorcountry As String, ByVal i_Donorpin As String, ByVal i_DonorEmail As String, ByVal i_DonorMobile As String, ByVal i_Donorphone1 As String, ByVal i_Donorphone2 As String, ByVal i_Donorfax As String, ByVal i_Assignee As String, ByVal i_AssigneeDob As String, ByVal i_Assigneeadd1 As String, ByVal i_Assigneeadd2 As String, ByVal i_Assigneeadd3 As String, ByVal i_Assigneecity As String, ByVal i_Assigneestate As String, ByVal i_Assigneepin As String, ByVal i_Altchild As String, ByVal i_Altcadd1 As String, ByVal i_Altcadd2 As String, ByVal i_Altcadd3 As String, ByVal i_Altccity As String, ByVal i_sipflag As String, ByVal i_sipstartdt As String, ByVal i_sipenddt As String, ByVal i_micrcode As String, ByVal i_ifsccode As String, ByVal i_guardianpan As String, ByVal i_nominee2 As String, ByVal i_NomRelation2 As String, ByVal i_NomDOB2 As String, ByVal i_nomadd21 As String, ByVal i_nomadd22 As String, ByVal i_nomadd23 As String, ByVal i_nomcity2 As String, ByVal i_nomstate2 As String, ByVal i_nompin2 As String, ByVal i_nominee3 As String, ByVal i_NomRelation3 As String, ByVal i_NomDOB3 As String, ByVal i_nomadd31 As String, ByVal i_nomadd32 As String, ByVal i_nomadd33 As String, ByVal i_nomcity3 As String, ByVal i_nomstate3 As String, ByVal i_nompin3 As String, ByVal i_Nominee1percentage As String, ByVal i_Nominee2percentage As String, ByVal i_Nominee3percentage As String, ByVal i_EUINno As String, ByVal i_EUINflag As String, ByVal i_EUINopt As String, ByVal i_EUINsubarncode As String, ByVal i_DPName As String, ByVal i_DPId As String, ByVal i_DPAcNo As String, ByVal i_DPOption As String, ByVal i_income As String, ByVal i_Occpn As String, ByVal FCountryofBirth As String, ByVal FNationality As String, ByVal FTaxResident As String, ByVal FForeignTaxId As String, ByVal SAnnualIncome As String, ByVal i_SOccpn As String, ByVal SCountryofBirth As String, ByVal SNationality As String, ByVal STaxResident As String, ByVal SForeignTaxId As String, ByVal TAnnualIncome As String, ByVal i_TOccpn As String, ByVal TCountryofBirth As String, ByVal TNationality As String, ByVal TTaxResident As String, ByVal TForeignTaxId As String, ByVal i_clientid As String, ByVal GAnnualIncome As String, ByVal GCountryofBirth As String, ByVal GNationality As String, ByVal GTaxResident As String, ByVal GForeignTaxId As String, ByVal FPEP As String, ByVal FRPEP As String, ByVal SPEP As String, ByVal SRPEP As String, ByVal TPEP As String, ByVal TRPEP As String, ByVal GPEP As String, ByVal GRPEP As String, ByVal i_nomGaurdian As String, ByVal i_nom2Gaurdian As String, ByVal i_nom3Gaurdian As String, ByVal i_invaadhaaruid As String, ByVal i_invPmistatus As String, ByVal i_Ckyc1 As String, ByVal i_Ckyc2 As String, ByVal i_Ckyc3 As String, ByVal i_gckyc As String, ByVal i_nomcountry As String, ByVal i_nom2country As String, ByVal i_nom3country As String, ByVal i_GoalAmount As String, ByVal i_Goalsip As String, ByVal o_errno As String, ByVal Invdistflag As String, ByVal CustomFund As String) As DataSet


        ' Each holds either the caller's date text or 01/01/1900 when that text is blank. Other
        ' date inputs, such as i_dob and i_genguardianDOB, are sent without this default.
        Dim i_navdate1, i_jh1dob1, i_jh2dob1, chqdt1, i_appldt1, i_depositdt1, i_NomDOB1, i_DonorDob1, i_AssigneeDob1, i_sipstartdt1, i_sipenddt1, i_NomDOB21, i_NomDOB31 As String

        ' The Try covers the configuration read, the connection string decode, building every
        ' parameter and the Fill. A failure at any of these steps therefore reaches the same
        ' catch, and the caller gets the error result rather than an exception.
        Try
            ' Only an exact empty string is replaced, and in Visual Basic a Nothing string also
            ' compares equal to "", so a missing argument gets 01/01/1900 too. Whitespace such as
            ' " " is not empty and passes through unchanged. IIf returns Object and evaluates both
            ' branches, which is why each result is converted with ToString.
            i_navdate1 = IIf(i_navdate = "", "01/01/1900", i_navdate).ToString
            ' The first joint holder's date is defaulted whether or not a joint holder name is
            ' given. For example, with i_jholder1 blank and i_jh1dob blank, @i_jh1dob still goes
            ' out as 01/01/1900.
            i_jh1dob1 = IIf(i_jh1dob = "", "01/01/1900", i_jh1dob).ToString
            ' The second joint holder's date follows the same rule as the first, independently. A
            ' filled i_jh1dob and a blank i_jh2dob give the caller's text for the first and
            ' 01/01/1900 for the second.
            i_jh2dob1 = IIf(i_jh2dob = "", "01/01/1900", i_jh2dob).ToString
            ' The argument is named chqdt without the i_ prefix, but the defaulted value is bound
            ' to @i_chqdt further down. The parameter name, not the argument name, is what the
            ' procedure sees.
            chqdt1 = IIf(chqdt = "", "01/01/1900", chqdt).ToString
            ' The defaulted application date is what reaches @i_appldt; the raw i_appldt argument
            ' is not used after this line.
            i_appldt1 = IIf(i_appldt = "", "01/01/1900", i_appldt).ToString
            ' Blank deposit dates become 01/01/1900 even when the deposit slip number and deposit
            ' bank fields are also blank.
            i_depositdt1 = IIf(i_depositdt = "", "01/01/1900", i_depositdt).ToString
            ' The first nominee's date of birth is defaulted even when i_Nominee itself is blank,
            ' so @i_NomDOB always carries a value.
            i_NomDOB1 = IIf(i_NomDOB = "", "01/01/1900", i_NomDOB).ToString
            ' The donor date of birth is the only donor field with a default. The other fourteen
            ' donor values are bound as they arrive.
            i_DonorDob1 = IIf(i_DonorDob = "", "01/01/1900", i_DonorDob).ToString
            ' The assignee date of birth is the only assignee field given a default here.
            i_AssigneeDob1 = IIf(i_AssigneeDob = "", "01/01/1900", i_AssigneeDob).ToString
            ' The SIP start and end dates are defaulted separately. A caller that gives only a
            ' start date sends that text for @i_sipstartdt and 01/01/1900 for @i_sipenddt.
            i_sipstartdt1 = IIf(i_sipstartdt = "", "01/01/1900", i_sipstartdt).ToString
            ' This default applies regardless of i_sipflag, so the end date is never blank or
            ' missing in the call.
            i_sipenddt1 = IIf(i_sipenddt = "", "01/01/1900", i_sipenddt).ToString
            ' The local name is i_NomDOB2 with a trailing 1 appended; its value is bound to
            ' @i_NomDOB2.
            i_NomDOB21 = IIf(i_NomDOB2 = "", "01/01/1900", i_NomDOB2).ToString
            ' Likewise the value held in i_NomDOB31 is bound to @i_NomDOB3, giving all three
            ' nominee dates the same default.
            i_NomDOB31 = IIf(i_NomDOB3 = "", "01/01/1900", i_NomDOB3).ToString

            ' The DataSet starts with no tables; Fill adds them, and on success this same object
            ' is returned to the caller.
            Dim _DtaClient As DataSet = New DataSet()
            Dim cmd As New SqlCommand
            ' A missing KBOLT setting returns Nothing, and ToString then throws. That exception is
            ' handled by the catch like any database failure.
            Dim KBOLT_connectionString As String = System.Configuration.ConfigurationManager.AppSettings("KBOLT").ToString()
            ' The configured text goes through TamperProofStringDecode with the key "KBCONSTR"
            ' before being used as the connection string. The connection is not opened here.
            Dim _con As New SqlConnection(TamperProofStringDecode(KBOLT_connectionString, "KBCONSTR"))
            ' Passing the procedure name here creates the adapter's SelectCommand, already bound
            ' to _con.
            Dim _da As New SqlDataAdapter("WB99_117_Kbolt_NewPurSave", _con)

            ' Every parameter below is sent as VarChar(100) to a stored procedure, so any
            ' conversion to dates or numbers happens inside the procedure. Parameters are matched
            ' by name, not by their order in this list. A value longer than 100 characters is cut
            ' to 100 on the way out. A parameter whose Value is Nothing is not sent at all, so the
            ' procedure must then have a default for it.
            _da.SelectCommand.CommandType = CommandType.StoredProcedure
            ' Parameters without IIf carry the caller's string unchanged. An empty string is sent
            ' as an empty VarChar, while a Nothing argument leaves that parameter out of the call.
            _da.SelectCommand.Parameters.Add("@i_fund", SqlDbType.VarChar, 100).Value = i_fund
            _da.SelectCommand.Parameters.Add("@i_scheme", SqlDbType.VarChar, 100).Value = i_scheme
            _da.SelectCommand.Parameters.Add("@i_plan", SqlDbType.VarChar, 100).Value = i_plan
            _da.SelectCommand.Parameters.Add("@i_option", SqlDbType.VarChar, 100).Value = i_option
            _da.SelectCommand.Parameters.Add("@i_appno", SqlDbType.VarChar, 100).Value = i_appno
            ' This binds the defaulted i_navdate1, not the raw argument. Binding i_navdate
            ' directly would send "" for a blank NAV date instead of 01/01/1900.
            _da.SelectCommand.Parameters.Add("@i_navdate", SqlDbType.VarChar, 100).Value = i_navdate1
            _da.SelectCommand.Parameters.Add("@i_trtype", SqlDbType.VarChar, 100).Value = i_trtype
            ' A blank amount is sent as "0", so an empty field reaches the procedure as zero
            ' rather than as an empty string. Any non-blank text, for example "5000", is sent as
            ' given.
            _da.SelectCommand.Parameters.Add("@i_amount", SqlDbType.VarChar, 100).Value = IIf(i_amount = "", "0", i_amount).ToString
            ' i_macno gets the same blank-to-"0" default as the amount, whereas i_macid further
            ' down has no default.
            _da.SelectCommand.Parameters.Add("@i_macno", SqlDbType.VarChar, 100).Value = IIf(i_macno = "", "0", i_macno).ToString
            ' The three name parts are bound separately and raw, so a blank middle name reaches
            ' the procedure as an empty string.
            _da.SelectCommand.Parameters.Add("@i_fname", SqlDbType.VarChar, 100).Value = i_fname
            _da.SelectCommand.Parameters.Add("@i_mname", SqlDbType.VarChar, 100).Value = i_mname
            _da.SelectCommand.Parameters.Add("@i_lname", SqlDbType.VarChar, 100).Value = i_lname
            ' Email and mobile number are passed as given; no format is checked before the call.
            _da.SelectCommand.Parameters.Add("@i_email", SqlDbType.VarChar, 100).Value = i_email
            _da.SelectCommand.Parameters.Add("@i_mobileno", SqlDbType.VarChar, 100).Value = i_mobileno
            _da.SelectCommand.Parameters.Add("@i_category", SqlDbType.VarChar, 100).Value = i_category
            _da.SelectCommand.Parameters.Add("@i_chqno", SqlDbType.VarChar, 100).Value = i_chqno
            ' The cheque date bound here is chqdt1, the defaulted copy of the chqdt argument.
            _da.SelectCommand.Parameters.Add("@i_chqdt", SqlDbType.VarChar, 100).Value = chqdt1
            ' The arguments chqbank, chqbranch and chqtype have no i_ prefix, but the procedure
            ' parameter names do. Renaming an argument does not affect the call, while renaming a
            ' parameter string does.
            _da.SelectCommand.Parameters.Add("@i_chqbank", SqlDbType.VarChar, 100).Value = chqbank
            _da.SelectCommand.Parameters.Add("@i_chqbranch", SqlDbType.VarChar, 100).Value = chqbranch
            _da.SelectCommand.Parameters.Add("@i_chqtype", SqlDbType.VarChar, 100).Value = chqtype
            ' A blank cheque code is sent as "0", like the amount.
            _da.SelectCommand.Parameters.Add("@i_chqcode", SqlDbType.VarChar, 100).Value = IIf(i_chqcode = "", "0", i_chqcode).ToString
            _da.SelectCommand.Parameters.Add("@i_branch", SqlDbType.VarChar, 100).Value = i_branch
            ' The deposit date uses the defaulted i_depositdt1. The deposit slip number, bank
            ' code, bank name and deposit type that follow are bound raw.
            _da.SelectCommand.Parameters.Add("@i_depositdt", SqlDbType.VarChar, 100).Value = i_depositdt1
            _da.SelectCommand.Parameters.Add("@i_depslipno", SqlDbType.VarChar, 100).Value = i_depslipno
            _da.SelectCommand.Parameters.Add("@i_depbankcode", SqlDbType.VarChar, 100).Value = i_depbankcode
            _da.SelectCommand.Parameters.Add("@i_depbankname", SqlDbType.VarChar, 100).Value = i_depbankname
            _da.SelectCommand.Parameters.Add("@i_deposittype", SqlDbType.VarChar, 100).Value = i_deposittype
            _da.SelectCommand.Parameters.Add("@i_remarks", SqlDbType.VarChar, 100).Value = i_remarks
            _da.SelectCommand.Parameters.Add("@i_coaflag", SqlDbType.VarChar, 100).Value = i_coaflag
            ' The argument and the parameter share the spelling i_disitributorid. The name string
            ' here must match the procedure's parameter exactly, whatever spelling is used.
            _da.SelectCommand.Parameters.Add("@i_disitributorid", SqlDbType.VarChar, 100).Value = i_disitributorid
            ' The cut time goes as plain text; how it is read as a time is left to the procedure.
            _da.SelectCommand.Parameters.Add("@i_cuttime", SqlDbType.VarChar, 100).Value = i_cuttime
            _da.SelectCommand.Parameters.Add("@i_entby", SqlDbType.VarChar, 100).Value = i_entby
            _da.SelectCommand.Parameters.Add("@i_subBrokerCode", SqlDbType.VarChar, 100).Value = i_subBrokerCode
            _da.SelectCommand.Parameters.Add("@i_MOcode", SqlDbType.VarChar, 100).Value = i_MOcode
            ' i_ctdtr is the last input before the three o_ values, and it is bound raw.
            _da.SelectCommand.Parameters.Add("@i_ctdtr", SqlDbType.VarChar, 100).Value = i_ctdtr
            ' The o_ values are sent with the default Input direction, blank becoming "0". Nothing
            ' the procedure does to them is read back into these arguments after Fill.
            _da.SelectCommand.Parameters.Add("@o_ihno", SqlDbType.VarChar, 100).Value = IIf(o_ihno = "", "0", o_ihno).ToString
            _da.SelectCommand.Parameters.Add("@o_refno", SqlDbType.VarChar, 100).Value = IIf(o_refno = "", "0", o_refno).ToString
            _da.SelectCommand.Parameters.Add("@o_batchno", SqlDbType.VarChar, 100).Value = IIf(o_batchno = "", "0", o_batchno).ToString
            ' The market status is bound raw, between the o_ values and the defaulted application
            ' date.
            _da.SelectCommand.Parameters.Add("@i_marketstatus", SqlDbType.VarChar, 100).Value = i_marketstatus
            ' i_appldt1 is used here, so a blank application date arrives as 01/01/1900.
            _da.SelectCommand.Parameters.Add("@i_appldt", SqlDbType.VarChar, 100).Value = i_appldt1
            _da.SelectCommand.Parameters.Add("@i_hvtoday", SqlDbType.VarChar, 100).Value = i_hvtoday
            ' Without ToString the Value is an Object holding the same String, so it is sent
            ' exactly like the other defaulted amounts.
            _da.SelectCommand.Parameters.Add("@i_ddcharges", SqlDbType.VarChar, 100).Value = IIf(i_ddcharges = "", "0", i_ddcharges)
            ' The three PAN-style values i_pangno, i_pangno2 and i_pangno3 are each bound raw,
            ' with no defaults.
            _da.SelectCommand.Parameters.Add("@i_pangno", SqlDbType.VarChar, 100).Value = i_pangno
            _da.SelectCommand.Parameters.Add("@i_rcpno", SqlDbType.VarChar, 100).Value = i_rcpno
            _da.SelectCommand.Parameters.Add("@i_multichqval", SqlDbType.VarChar, 100).Value = i_multichqval
            _da.SelectCommand.Parameters.Add("@i_bnkacno", SqlDbType.VarChar, 100).Value = i_bnkacno
            _da.SelectCommand.Parameters.Add("@i_bnkacname", SqlDbType.VarChar, 100).Value = i_bnkacname
            ' The form and mapin values for the first holder are bound here. The second and third
            ' holders' equivalents follow later as @i_pan2Form6061, @i_pan3Form6061, @i_pan2Mapin
            ' and @i_pan3Mapin.
            _da.SelectCommand.Parameters.Add("@i_form6061", SqlDbType.VarChar, 100).Value = i_form6061
            _da.SelectCommand.Parameters.Add("@i_mapin", SqlDbType.VarChar, 100).Value = i_mapin
            _da.SelectCommand.Parameters.Add("@i_pangno2", SqlDbType.VarChar, 100).Value = i_pangno2
            _da.SelectCommand.Parameters.Add("@i_pangno3", SqlDbType.VarChar, 100).Value = i_pangno3
            _da.SelectCommand.Parameters.Add("@i_panverify", SqlDbType.VarChar, 100).Value = i_panverify
            _da.SelectCommand.Parameters.Add("@i_bnkacctype", SqlDbType.VarChar, 100).Value = i_bnkacctype
            ' Each bank address line is a separate parameter, so each line is limited on its own
            ' rather than the address as a whole.
            _da.SelectCommand.Parameters.Add("@i_bnkadd1", SqlDbType.VarChar, 100).Value = i_bnkadd1
            _da.SelectCommand.Parameters.Add("@i_bnkadd2", SqlDbType.VarChar, 100).Value = i_bnkadd2
            _da.SelectCommand.Parameters.Add("@i_bnkadd3", SqlDbType.VarChar, 100).Value = i_bnkadd3
            _da.SelectCommand.Parameters.Add("@i_bnkcity", SqlDbType.VarChar, 100).Value = i_bnkcity
            _da.SelectCommand.Parameters.Add("@i_bnkpin", SqlDbType.VarChar, 100).Value = i_bnkpin
            _da.SelectCommand.Parameters.Add("@i_proxybrn", SqlDbType.VarChar, 100).Value = i_proxybrn
            ' i_macid is sent raw. Unlike i_macno, a blank value stays an empty string.
            _da.SelectCommand.Parameters.Add("@i_macid", SqlDbType.VarChar, 100).Value = i_macid
            ' i_options is a different parameter from i_option bound near the start. Both are
            ' sent, and neither replaces the other.
            _da.SelectCommand.Parameters.Add("@i_options", SqlDbType.VarChar, 100).Value = i_options
            _da.SelectCommand.Parameters.Add("@i_salutation", SqlDbType.VarChar, 100).Value = i_salutation
            ' A Nothing i_dob leaves @i_dob out of the call entirely, because there is no default
            ' to turn it into text.
            _da.SelectCommand.Parameters.Add("@i_dob", SqlDbType.VarChar, 100).Value = i_dob
            _da.SelectCommand.Parameters.Add("@i_invgender", SqlDbType.VarChar, 100).Value = i_invgender
            ' The investor address, city, state, country and pin are all bound raw, one parameter
            ' per line.
            _da.SelectCommand.Parameters.Add("@i_invadd1", SqlDbType.VarChar, 100).Value = i_invadd1
            _da.SelectCommand.Parameters.Add("@i_invadd2", SqlDbType.VarChar, 100).Value = i_invadd2
            _da.SelectCommand.Parameters.Add("@i_invadd3", SqlDbType.VarChar, 100).Value = i_invadd3
            _da.SelectCommand.Parameters.Add("@i_invcity", SqlDbType.VarChar, 100).Value = i_invcity
            _da.SelectCommand.Parameters.Add("@i_invstate", SqlDbType.VarChar, 100).Value = i_invstate
            _da.SelectCommand.Parameters.Add("@i_invcountry", SqlDbType.VarChar, 100).Value = i_invcountry
            _da.SelectCommand.Parameters.Add("@i_invpin", SqlDbType.VarChar, 100).Value = i_invpin
            _da.SelectCommand.Parameters.Add("@i_invphone1", SqlDbType.VarChar, 100).Value = i_invphone1
            _da.SelectCommand.Parameters.Add("@i_invphone2 ", SqlDbType.VarChar, 100).Value = i_invphone2
            _da.SelectCommand.Parameters.Add("@i_invfax", SqlDbType.VarChar, 100).Value = i_invfax
            ' The joint holder names are raw, but their dates of birth, bound just below, use the
            ' defaulted copies.
            _da.SelectCommand.Parameters.Add("@i_jholder1", SqlDbType.VarChar, 100).Value = i_jholder1
            _da.SelectCommand.Parameters.Add("@i_jholder2", SqlDbType.VarChar, 100).Value = i_jholder2
            ' i_jh1dob1 and i_jh2dob1 are the defaulted values prepared at the top of the Try.
            _da.SelectCommand.Parameters.Add("@i_jh1dob", SqlDbType.VarChar, 100).Value = i_jh1dob1
            _da.SelectCommand.Parameters.Add("@i_jh2dob", SqlDbType.VarChar, 100).Value = i_jh2dob1
            _da.SelectCommand.Parameters.Add("@i_jh1circle", SqlDbType.VarChar, 100).Value = i_jh1circle
            _da.SelectCommand.Parameters.Add("@i_jh2circle", SqlDbType.VarChar, 100).Value = i_jh2circle
            ' The dividend option, pay mode and redemption mode are passed as plain text for the
            ' procedure to interpret.
            _da.SelectCommand.Parameters.Add("@i_divoption", SqlDbType.VarChar, 100).Value = i_divoption
            _da.SelectCommand.Parameters.Add("@i_paymode", SqlDbType.VarChar, 100).Value = i_paymode
            _da.SelectCommand.Parameters.Add("@i_redmode", SqlDbType.VarChar, 100).Value = i_redmode
            _da.SelectCommand.Parameters.Add("@i_genoccpn", SqlDbType.VarChar, 100).Value = i_genoccpn
            _da.SelectCommand.Parameters.Add("@i_genstatus", SqlDbType.VarChar, 100).Value = i_genstatus
            _da.SelectCommand.Parameters.Add("@i_gencntctperson", SqlDbType.VarChar, 100).Value = i_gencntctperson
            _da.SelectCommand.Parameters.Add("@i_genMOH", SqlDbType.VarChar, 100).Value = i_genMOH
            ' The guardian name and guardian date of birth are raw. The guardian PAN travels
            ' separately as @i_guardianpan.
            _da.SelectCommand.Parameters.Add("@i_genguardian", SqlDbType.VarChar, 100).Value = i_genguardian
            _da.SelectCommand.Parameters.Add("@i_genguardianDOB", SqlDbType.VarChar, 100).Value = i_genguardianDOB
            _da.SelectCommand.Parameters.Add("@i_pan2Form6061", SqlDbType.VarChar, 100).Value = i_pan2Form6061
            _da.SelectCommand.Parameters.Add("@i_gencircle", SqlDbType.VarChar, 100).Value = i_gencircle
            _da.SelectCommand.Parameters.Add("@i_pan3Form6061", SqlDbType.VarChar, 100).Value = i_pan3Form6061
            _da.SelectCommand.Parameters.Add("@i_pan2Mapin", SqlDbType.VarChar, 100).Value = i_pan2Mapin
            _da.SelectCommand.Parameters.Add("@i_pan3Mapin", SqlDbType.VarChar, 100).Value = i_pan3Mapin
            ' The first nominee's fields have no numeric suffix in their names, while the second
            ' and third nominees' fields carry 2 and 3.
            _da.SelectCommand.Parameters.Add("@i_Nominee", SqlDbType.VarChar, 100).Value = i_Nominee
            _da.SelectCommand.Parameters.Add("@i_NomRelation", SqlDbType.VarChar, 100).Value = i_NomRelation
            ' The first nominee's defaulted date is bound here.
            _da.SelectCommand.Parameters.Add("@i_NomDOB", SqlDbType.VarChar, 100).Value = i_NomDOB1
            _da.SelectCommand.Parameters.Add("@i_nomadd1", SqlDbType.VarChar, 100).Value = i_nomadd1
            _da.SelectCommand.Parameters.Add("@i_nomadd2", SqlDbType.VarChar, 100).Value = i_nomadd2
            _da.SelectCommand.Parameters.Add("@i_nomadd3", SqlDbType.VarChar, 100).Value = i_nomadd3
            _da.SelectCommand.Parameters.Add("@i_nomcity", SqlDbType.VarChar, 100).Value = i_nomcity
            _da.SelectCommand.Parameters.Add("@i_nomstate", SqlDbType.VarChar, 100).Value = i_nomstate
            _da.SelectCommand.Parameters.Add("@i_nompin", SqlDbType.VarChar, 100).Value = i_nompin
            ' The NRI address block has seven raw fields: three lines, city, state, country and
            ' pin.
            _da.SelectCommand.Parameters.Add("@i_nriadd1", SqlDbType.VarChar, 100).Value = i_nriadd1
            _da.SelectCommand.Parameters.Add("@i_nriadd2", SqlDbType.VarChar, 100).Value = i_nriadd2
            _da.SelectCommand.Parameters.Add("@i_nriadd3", SqlDbType.VarChar, 100).Value = i_nriadd3
            _da.SelectCommand.Parameters.Add("@i_nricity", SqlDbType.VarChar, 100).Value = i_nricity
            _da.SelectCommand.Parameters.Add("@i_nristate", SqlDbType.VarChar, 100).Value = i_nristate
            _da.SelectCommand.Parameters.Add("@i_nricountry", SqlDbType.VarChar, 100).Value = i_nricountry
            _da.SelectCommand.Parameters.Add("@i_nripin", SqlDbType.VarChar, 100).Value = i_nripin
            ' The donor block runs to @i_Donorfax. Only @i_DonorDob is bound to a defaulted value.
            _da.SelectCommand.Parameters.Add("@i_Donor", SqlDbType.VarChar, 100).Value = i_Donor
            _da.SelectCommand.Parameters.Add("@i_DonorCircle", SqlDbType.VarChar, 100).Value = i_DonorCircle
            ' i_DonorDob1 holds 01/01/1900 when the donor date was blank.
            _da.SelectCommand.Parameters.Add("@i_DonorDob", SqlDbType.VarChar, 100).Value = i_DonorDob1
            _da.SelectCommand.Parameters.Add("@i_Donoradd1", SqlDbType.VarChar, 100).Value = i_Donoradd1
            _da.SelectCommand.Parameters.Add("@i_Donoradd2", SqlDbType.VarChar, 100).Value = i_Donoradd2
            _da.SelectCommand.Parameters.Add("@i_Donoradd3", SqlDbType.VarChar, 100).Value = i_Donoradd3
            _da.SelectCommand.Parameters.Add("@i_Donorcity", SqlDbType.VarChar, 100).Value = i_Donorcity
            _da.SelectCommand.Parameters.Add("@i_Donorstate", SqlDbType.VarChar, 100).Value = i_Donorstate
            _da.SelectCommand.Parameters.Add("@i_Donorcountry", SqlDbType.VarChar, 100).Value = i_Donorcountry
            _da.SelectCommand.Parameters.Add("@i_Donorpin", SqlDbType.VarChar, 100).Value = i_Donorpin
            _da.SelectCommand.Parameters.Add("@i_DonorEmail", SqlDbType.VarChar, 100).Value = i_DonorEmail
            _da.SelectCommand.Parameters.Add("@i_DonorMobile", SqlDbType.VarChar, 100).Value = i_DonorMobile
            _da.SelectCommand.Parameters.Add("@i_Donorphone1", SqlDbType.VarChar, 100).Value = i_Donorphone1
            _da.SelectCommand.Parameters.Add("@i_Donorphone2", SqlDbType.VarChar, 100).Value = i_Donorphone2
            _da.SelectCommand.Parameters.Add("@i_Donorfax", SqlDbType.VarChar, 100).Value = i_Donorfax
            ' The assignee block has eight fields and no country parameter. Its date uses
            ' i_AssigneeDob1.
            _da.SelectCommand.Parameters.Add("@i_Assignee", SqlDbType.VarChar, 100).Value = i_Assignee
            _da.SelectCommand.Parameters.Add("@i_AssigneeDob", SqlDbType.VarChar, 100).Value = i_AssigneeDob1
            _da.SelectCommand.Parameters.Add("@i_Assigneeadd1", SqlDbType.VarChar, 100).Value = i_Assigneeadd1
            _da.SelectCommand.Parameters.Add("@i_Assigneeadd2", SqlDbType.VarChar, 100).Value = i_Assigneeadd2
            _da.SelectCommand.Parameters.Add("@i_Assigneeadd3", SqlDbType.VarChar, 100).Value = i_Assigneeadd3
            _da.SelectCommand.Parameters.Add("@i_Assigneecity", SqlDbType.VarChar, 100).Value = i_Assigneecity
            _da.SelectCommand.Parameters.Add("@i_Assigneestate", SqlDbType.VarChar, 100).Value = i_Assigneestate
            _da.SelectCommand.Parameters.Add("@i_Assigneepin", SqlDbType.VarChar, 100).Value = i_Assigneepin
            ' The alternate child block is five raw fields with no date among them.
            _da.SelectCommand.Parameters.Add("@i_Altchild", SqlDbType.VarChar, 100).Value = i_Altchild
            _da.SelectCommand.Parameters.Add("@i_Altcadd1", SqlDbType.VarChar, 100).Value = i_Altcadd1
            _da.SelectCommand.Parameters.Add("@i_Altcadd2", SqlDbType.VarChar, 100).Value = i_Altcadd2
            _da.SelectCommand.Parameters.Add("@i_Altcadd3", SqlDbType.VarChar, 100).Value = i_Altcadd3
            _da.SelectCommand.Parameters.Add("@i_Altccity", SqlDbType.VarChar, 100).Value = i_Altccity
            ' The SIP flag is raw, while the two SIP dates bound next always carry text because of
            ' their defaults.
            _da.SelectCommand.Parameters.Add("@i_sipflag", SqlDbType.VarChar, 100).Value = i_sipflag
            _da.SelectCommand.Parameters.Add("@i_sipstartdt", SqlDbType.VarChar, 100).Value = i_sipstartdt1
            _da.SelectCommand.Parameters.Add("@i_sipenddt", SqlDbType.VarChar, 100).Value = i_sipenddt1
            ' The MICR and IFSC codes are sent as given; neither is defaulted.
            _da.SelectCommand.Parameters.Add("@i_micrcode", SqlDbType.VarChar, 100).Value = i_micrcode
            _da.SelectCommand.Parameters.Add("@i_ifsccode", SqlDbType.VarChar, 100).Value = i_ifsccode
            ' The guardian PAN is a separate parameter from the three i_pangno values.
            _da.SelectCommand.Parameters.Add("@i_guardianpan", SqlDbType.VarChar, 100).Value = i_guardianpan
            ' The second nominee block mirrors the first, with address names @i_nomadd21 to
            ' @i_nomadd23, and its date is taken from i_NomDOB21.
            _da.SelectCommand.Parameters.Add("@i_nominee2", SqlDbType.VarChar, 100).Value = i_nominee2
            _da.SelectCommand.Parameters.Add("@i_NomRelation2", SqlDbType.VarChar, 100).Value = i_NomRelation2
            _da.SelectCommand.Parameters.Add("@i_NomDOB2", SqlDbType.VarChar, 100).Value = i_NomDOB21
            _da.SelectCommand.Parameters.Add("@i_nomadd21", SqlDbType.VarChar, 100).Value = i_nomadd21
            _da.SelectCommand.Parameters.Add("@i_nomadd22", SqlDbType.VarChar, 100).Value = i_nomadd22
            _da.SelectCommand.Parameters.Add("@i_nomadd23", SqlDbType.VarChar, 100).Value = i_nomadd23
            _da.SelectCommand.Parameters.Add("@i_nomcity2", SqlDbType.VarChar, 100).Value = i_nomcity2
            _da.SelectCommand.Parameters.Add("@i_nomstate2", SqlDbType.VarChar, 100).Value = i_nomstate2
            _da.SelectCommand.Parameters.Add("@i_nompin2", SqlDbType.VarChar, 100).Value = i_nompin2
            ' The third nominee block mirrors the second, using @i_nomadd31 to @i_nomadd33 and the
            ' date in i_NomDOB31.
            _da.SelectCommand.Parameters.Add("@i_nominee3", SqlDbType.VarChar, 100).Value = i_nominee3
            _da.SelectCommand.Parameters.Add("@i_NomRelation3", SqlDbType.VarChar, 100).Value = i_NomRelation3
            _da.SelectCommand.Parameters.Add("@i_NomDOB3", SqlDbType.VarChar, 100).Value = i_NomDOB31
            _da.SelectCommand.Parameters.Add("@i_nomadd31", SqlDbType.VarChar, 100).Value = i_nomadd31
            _da.SelectCommand.Parameters.Add("@i_nomadd32", SqlDbType.VarChar, 100).Value = i_nomadd32
            _da.SelectCommand.Parameters.Add("@i_nomadd33", SqlDbType.VarChar, 100).Value = i_nomadd33
            _da.SelectCommand.Parameters.Add("@i_nomcity3", SqlDbType.VarChar, 100).Value = i_nomcity3
            _da.SelectCommand.Parameters.Add("@i_nomstate3", SqlDbType.VarChar, 100).Value = i_nomstate3
            _da.SelectCommand.Parameters.Add("@i_nompin3", SqlDbType.VarChar, 100).Value = i_nompin3
            ' Each blank nominee share becomes "0". For example, "60", "40" and "" are sent as 60,
            ' 40 and 0.
            _da.SelectCommand.Parameters.Add("@i_Nominee1percentage", SqlDbType.VarChar, 100).Value = IIf(i_Nominee1percentage = "", "0", i_Nominee1percentage)
            ' The shares are not added up here. Values of 60, 50 and "" go out unchanged as 60, 50
            ' and 0.
            _da.SelectCommand.Parameters.Add("@i_Nominee2percentage", SqlDbType.VarChar, 100).Value = IIf(i_Nominee2percentage = "", "0", i_Nominee2percentage)
            _da.SelectCommand.Parameters.Add("@i_Nominee3percentage", SqlDbType.VarChar, 100).Value = IIf(i_Nominee3percentage = "", "0", i_Nominee3percentage)
            ' The four EUIN values are bound raw and in the same form for every call.
            _da.SelectCommand.Parameters.Add("@i_EUINno", SqlDbType.VarChar, 100).Value = i_EUINno
            _da.SelectCommand.Parameters.Add("@i_EUINflag", SqlDbType.VarChar, 100).Value = i_EUINflag
            _da.SelectCommand.Parameters.Add("@i_EUINopt", SqlDbType.VarChar, 100).Value = i_EUINopt
            _da.SelectCommand.Parameters.Add("@i_EUINsubarncode", SqlDbType.VarChar, 100).Value = i_EUINsubarncode
            ' The DP name, ID, account number and option are passed through as given.
            _da.SelectCommand.Parameters.Add("@i_DPName", SqlDbType.VarChar, 100).Value = i_DPName
            _da.SelectCommand.Parameters.Add("@i_DPId", SqlDbType.VarChar, 100).Value = i_DPId
            _da.SelectCommand.Parameters.Add("@i_DPAcNo", SqlDbType.VarChar, 100).Value = i_DPAcNo
            _da.SelectCommand.Parameters.Add("@i_DPOption", SqlDbType.VarChar, 100).Value = i_DPOption
            ' The first holder's income and occupation use the i_ prefix, but the first holder's
            ' remaining values below use an F prefix. Each name must stay exactly as the procedure
            ' declares it.
            _da.SelectCommand.Parameters.Add("@i_income", SqlDbType.VarChar, 100).Value = i_income
            _da.SelectCommand.Parameters.Add("@i_Occpn", SqlDbType.VarChar, 100).Value = i_Occpn
            _da.SelectCommand.Parameters.Add("@FCountryofBirth", SqlDbType.VarChar, 100).Value = FCountryofBirth
            _da.SelectCommand.Parameters.Add("@FNationality", SqlDbType.VarChar, 100).Value = FNationality
            _da.SelectCommand.Parameters.Add("@FTaxResident", SqlDbType.VarChar, 100).Value = FTaxResident
            _da.SelectCommand.Parameters.Add("@FForeignTaxId", SqlDbType.VarChar, 100).Value = FForeignTaxId
            ' The second holder's set mixes prefixes: @SAnnualIncome has none, while @i_SOccpn
            ' carries i_.
            _da.SelectCommand.Parameters.Add("@SAnnualIncome", SqlDbType.VarChar, 100).Value = SAnnualIncome
            _da.SelectCommand.Parameters.Add("@i_SOccpn", SqlDbType.VarChar, 100).Value = i_SOccpn
            _da.SelectCommand.Parameters.Add("@SCountryofBirth", SqlDbType.VarChar, 100).Value = SCountryofBirth
            _da.SelectCommand.Parameters.Add("@SNationality", SqlDbType.VarChar, 100).Value = SNationality
            _da.SelectCommand.Parameters.Add("@STaxResident", SqlDbType.VarChar, 100).Value = STaxResident
            _da.SelectCommand.Parameters.Add("@SForeignTaxId", SqlDbType.VarChar, 100).Value = SForeignTaxId
            ' The third holder's set follows the same mixed naming as the second, with
            ' @TAnnualIncome and @i_TOccpn.
            _da.SelectCommand.Parameters.Add("@TAnnualIncome", SqlDbType.VarChar, 100).Value = TAnnualIncome
            _da.SelectCommand.Parameters.Add("@i_TOccpn", SqlDbType.VarChar, 100).Value = i_TOccpn
            _da.SelectCommand.Parameters.Add("@TCountryofBirth", SqlDbType.VarChar, 100).Value = TCountryofBirth
            _da.SelectCommand.Parameters.Add("@TNationality", SqlDbType.VarChar, 100).Value = TNationality
            _da.SelectCommand.Parameters.Add("@TTaxResident", SqlDbType.VarChar, 100).Value = TTaxResident
            _da.SelectCommand.Parameters.Add("@TForeignTaxId", SqlDbType.VarChar, 100).Value = TForeignTaxId
            ' The client ID is bound raw and sits between the third holder's set and the G set.
            _da.SelectCommand.Parameters.Add("@i_clientid", SqlDbType.VarChar, 100).Value = i_clientid
            ' The G set has annual income, country of birth, nationality, tax residency and
            ' foreign tax ID, but no occupation parameter.
            _da.SelectCommand.Parameters.Add("@GAnnualIncome", SqlDbType.VarChar, 100).Value = GAnnualIncome
            _da.SelectCommand.Parameters.Add("@GCountryofBirth", SqlDbType.VarChar, 100).Value = GCountryofBirth
            _da.SelectCommand.Parameters.Add("@GNationality", SqlDbType.VarChar, 100).Value = GNationality
            _da.SelectCommand.Parameters.Add("@GTaxResident", SqlDbType.VarChar, 100).Value = GTaxResident
            _da.SelectCommand.Parameters.Add("@GForeignTaxId", SqlDbType.VarChar, 100).Value = GForeignTaxId
            ' Each holder letter F, S, T and G has a PEP and an RPEP value, and all eight are sent
            ' raw.
            _da.SelectCommand.Parameters.Add("@FPEP", SqlDbType.VarChar, 100).Value = FPEP
            _da.SelectCommand.Parameters.Add("@FRPEP", SqlDbType.VarChar, 100).Value = FRPEP
            _da.SelectCommand.Parameters.Add("@SPEP", SqlDbType.VarChar, 100).Value = SPEP
            _da.SelectCommand.Parameters.Add("@SRPEP", SqlDbType.VarChar, 100).Value = SRPEP
            _da.SelectCommand.Parameters.Add("@TPEP ", SqlDbType.VarChar, 100).Value = TPEP
            _da.SelectCommand.Parameters.Add("@TRPEP", SqlDbType.VarChar, 100).Value = TRPEP
            _da.SelectCommand.Parameters.Add("@GPEP ", SqlDbType.VarChar, 100).Value = GPEP
            _da.SelectCommand.Parameters.Add("@GRPEP", SqlDbType.VarChar, 100).Value = GRPEP
            ' The nominee guardian parameter names use the spelling Gaurdian, and that exact text
            ' is what must match the procedure.
            _da.SelectCommand.Parameters.Add("@i_nomGaurdian", SqlDbType.VarChar, 100).Value = i_nomGaurdian
            _da.SelectCommand.Parameters.Add("@i_nom2Gaurdian", SqlDbType.VarChar, 100).Value = i_nom2Gaurdian
            _da.SelectCommand.Parameters.Add("@i_nom3Gaurdian", SqlDbType.VarChar, 100).Value = i_nom3Gaurdian
            ' The Aadhaar UID and PMI status are bound raw, so a blank is sent as an empty string.
            _da.SelectCommand.Parameters.Add("@i_invaadhaaruid", SqlDbType.VarChar, 100).Value = i_invaadhaaruid
            _da.SelectCommand.Parameters.Add("@i_invPmistatus", SqlDbType.VarChar, 100).Value = i_invPmistatus
            ' The three holder CKYC values and the guardian value @i_gckyc are each sent as given.
            _da.SelectCommand.Parameters.Add("@i_Ckyc1", SqlDbType.VarChar, 100).Value = i_Ckyc1
            _da.SelectCommand.Parameters.Add("@i_Ckyc2", SqlDbType.VarChar, 100).Value = i_Ckyc2
            _da.SelectCommand.Parameters.Add("@i_Ckyc3", SqlDbType.VarChar, 100).Value = i_Ckyc3
            _da.SelectCommand.Parameters.Add("@i_gckyc", SqlDbType.VarChar, 100).Value = i_gckyc
            ' The nominee country values are separate from the nominee address blocks bound
            ' earlier, which have no country field of their own.
            _da.SelectCommand.Parameters.Add("@i_nomcountry", SqlDbType.VarChar, 100).Value = i_nomcountry
            _da.SelectCommand.Parameters.Add("@i_nom2country", SqlDbType.VarChar, 100).Value = i_nom2country
            _da.SelectCommand.Parameters.Add("@i_nom3country", SqlDbType.VarChar, 100).Value = i_nom3country
            ' A blank goal amount is sent as "0"; i_Goalsip has no such default.
            _da.SelectCommand.Parameters.Add("@i_GoalAmount", SqlDbType.VarChar, 100).Value = IIf(i_GoalAmount = "", "0", i_GoalAmount).ToString
            ' A Nothing i_Goalsip leaves @i_Goalsip out of the call, while a blank is sent as an
            ' empty string.
            _da.SelectCommand.Parameters.Add("@i_Goalsip", SqlDbType.VarChar, 100).Value = i_Goalsip
            ' A blank error number goes out as "0" before the procedure runs.
            _da.SelectCommand.Parameters.Add("@o_errno", SqlDbType.VarChar, 100).Value = IIf(o_errno = "", "0", o_errno).ToString
            ' The timeout is in seconds: 1000 seconds is about 16.7 minutes, against the
            ' SqlCommand default of 30.
            _da.SelectCommand.CommandTimeout = 1000
            ' Fill opens the closed connection, runs the procedure and adds one table per result
            ' set. Because Fill opened the connection, it also closes it before returning.
            _da.Fill(_DtaClient)

            ' The tables are renamed because callers find them by name. With one result set only
            ' "Dtinformation" exists. With none, Tables(0) throws and the catch below returns the
            ' error code. A third result set keeps its default name "Table2".
            If _DtaClient.Tables.Count > 1 Then
                ' The first result set of the procedure becomes Dtinformation and the second
                ' becomes DtData.
                _DtaClient.Tables(0).TableName = "Dtinformation"
                _DtaClient.Tables(1).TableName = "DtData"
            Else
                ' This branch also runs when Fill produced no tables, and the indexing then fails
                ' into the catch.
                _DtaClient.Tables(0).TableName = "Dtinformation"
            End If
            ' On this path the caller receives the filled DataSet. Any tables after the second
            ' keep the names Fill gave them.
            Return _DtaClient

        Catch ex As Exception
            ' The request number is copied into Reqno1, so the log call receives the same text in
            ' two of its arguments.
            Dim Reqno1 As String = Reqno
            ' The request number is logged with the exception message and source so the failure
            ' can be matched to the caller's request.
            WriteLog_WithRef(Reqno, ex.Message, ex.Source, DateTime.Now.ToString, "miraeonline_distributorlinks_generate", Reqno1)
            ' Error code 100 is returned in place of the result tables. The request number is
            ' joined to the text with no separator, so "R1" gives "R1Error occured while
            ' processing the Request".
            Return GetErrorcode(100, Reqno & "Error occured while processing the Request")

        End Try
    End Function

End Class
