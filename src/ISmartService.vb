' Declares a WCF service contract in which every operation is an HTTP GET with a JSON response.
' WCF takes each query-string key, matches it to the contract parameter of the same name, calls
' the implementing class's method with those values, and serializes the return value as the
' response body. Nearly all parameters and results are strings, so parsing, validation and any
' JSON shaping happen in the implementation, not in the binding. Many operations open with the
' same five keys, Adminusername, Adminpassword, IMEI, OS and APKVer, followed by keys specific to
' the operation. Several operations share whole key sets and differ only by a trailing key, by
' letter case or by return type. The contract sets no order between calls: each request is bound
' and dispatched on its own.
Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.ServiceModel
Imports System.ServiceModel.Web

Imports System.ServiceModel.Channels
Imports DotNetIntegrationKit


''' <summary>
''' SessionMode.Allowed lets the contract run on bindings with or without sessions, so a
''' session-less web endpoint can host it. WCF builds key names from this interface, not from the
''' implementing class. Renaming a parameter here changes the query-string key every client must
''' send, while the implementing method may name its parameters freely. VB's Implements check
''' matches parameter types, not names. With these all-String signatures, a parameter reordered here
''' but not in the implementation would still compile and silently hand each value to the wrong
''' argument.
''' </summary>
<ServiceContract(SessionMode:=SessionMode.Allowed)>
Public Interface ISmartService

    ''' <summary>
    ''' WrappedRequest affects only the request, which a GET takes from the query string, so the
    ''' response is bare: the returned String is written as a single JSON string value. If the
    ''' method returns JSON text such as {"a":1}, the client receives "{\"a\":1}" and must decode it
    ''' twice. The same applies to every String-returning operation below. TestSave takes only the
    ''' two admin keys plus id, name, sal and doj, with none of IMEI, OS or APKVer.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function TestSave(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal id As String, ByVal name As String, ByVal sal As String, ByVal doj As String) As String


    ''' <summary>
    ''' After the five leading keys it takes IFSC, BankName, BankCity and BankBranch. A key left out
    ''' of the query string arrives as Nothing rather than an empty string, so the implementation
    ''' sees either form for an unused lookup field.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetBankdetailsByIFSC(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal IFSC As String, ByVal BankName As String, ByVal BankCity As String, ByVal BankBranch As String) As String

    ''' <summary>
    ''' Takes username, password, ReqBy and LoginMode after the five leading keys.
    ''' GetUserLoginnew_facebook declares exactly the same keys in the same order, so a query string
    ''' built for one binds unchanged to the other. Only the operation name in the URI path decides
    ''' which method runs.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetUserLoginnew(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal username As String, ByVal password As String, ByVal ReqBy As String, ByVal LoginMode As String) As String

    ''' <summary>
    ''' Has GetUserLoginnew's keys in the same order plus Token and CustomFund at the end. A client
    ''' moving from GetUserLoginnew only appends two keys; if it omits them, both arrive as Nothing
    ''' and the call still binds.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetUserLoginnew_v17(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal username As String, ByVal password As String, ByVal ReqBy As String, ByVal LoginMode As String, ByVal Token As String, ByVal CustomFund As String) As String

    ''' <summary>
    ''' Its key set matches GetUserLoginnew's exactly. Because the two are separate declarations,
    ''' adding or renaming a key in one does not carry over to the other, and clients of each must
    ''' be updated separately.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetUserLoginnew_facebook(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal username As String, ByVal password As String, ByVal ReqBy As String, ByVal LoginMode As String) As String

    ''' <summary>
    ''' Takes Emailid, ReqBy, ModuleName and CustomFund. The same ModuleName and CustomFund pair
    ''' trails GetForgotPassword and GetChangePassword, so clients can append one shared suffix
    ''' across this group of account-recovery calls.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetForgotUsername(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Emailid As String, ByVal ReqBy As String, ByVal ModuleName As String, ByVal CustomFund As String) As String

    ''' <summary>
    ''' Adds Userid and OTP to the keys of GetForgotUsername. Here the email key is spelled emailid
    ''' in lower case, so a client reusing the GetForgotUsername query string must also pass Userid
    ''' and OTP for those parameters to be set.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetForgotPassword(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Userid As String, ByVal emailid As String, ByVal OTP As String, ByVal ReqBy As String, ByVal ModuleName As String, ByVal CustomFund As String) As String

    ''' <summary>
    ''' Takes email, otp, modulename and customfund, all lower case. GetemailOtp_New has the same
    ''' keys plus mobile, and Sentotpviamail carries the same two values under the names OTP and
    ''' MailId in the opposite order.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetemailOtp(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal email As String, ByVal otp As String, ByVal modulename As String, ByVal customfund As String) As String

    ''' <summary>
    ''' Identical to GetemailOtp except for the trailing mobile key. Callers that do not send mobile
    ''' still bind, with mobile as Nothing, so the two declarations can be served side by side
    ''' during a client change-over.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetemailOtp_New(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal email As String, ByVal otp As String, ByVal modulename As String, ByVal customfund As String, ByVal mobile As String) As String

    ''' <summary>
    ''' One of the few operations without the admin keys: it takes a byte array pFileBytes and a
    ''' file name. Its Boolean result is serialized as JSON true or false rather than a string.
    ''' Since the request is a GET, the whole byte payload has to fit in the URL, so the host's
    ''' query-string length limit caps the file size.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function UploadToTempFolder(ByVal pFileBytes() As Byte, ByVal pFileName As String) As Boolean

    ''' <summary>
    ''' Takes thirteen keys after the five leading ones, from Schemecode through ErrMsg. ErrNo and
    ''' ErrMsg are ordinary ByVal inputs, so anything the implementation assigns to them is lost
    ''' when the call returns. Any error detail must travel in the returned string.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetNav(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Schemecode As String, ByVal fundcode As String, ByVal emailid As String, ByVal navflag As String, ByVal fromdate As String, ByVal todate As String, ByVal noofdays As String, ByVal ReqBy As String, ByVal Agent As String, ByVal Folio As String, ByVal LoginMode As String, ByVal ErrNo As String, ByVal ErrMsg As String) As String

    ''' <summary>
    ''' Takes Userid, newPassword, oldpassword, ReqBy, ModuleName and CustomFund. ResetPassword
    ''' declares the same six keys in the same order, differing only in the letter case of
    ''' modulename and customfund.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetChangePassword(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Userid As String, ByVal newPassword As String, ByVal oldpassword As String, ByVal ReqBy As String, ByVal ModuleName As String, ByVal CustomFund As String) As String

    ''' <summary>
    ''' Takes Userid, pan, mobile and relation after the five leading keys. All four are plain
    ''' strings, so format checks on the PAN or mobile number are left to the implementation.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetOnlinePIN(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Userid As String, ByVal pan As String, ByVal mobile As String, ByVal relation As String) As String

    ''' <summary>
    ''' Takes refno, otp, modulename and customfund. DeAssociateFolio does not mirror this set: it
    ''' takes Fund and Foliono instead, so the two calls are not symmetric in what the client
    ''' supplies.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function AssociateFolio(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal refno As String, ByVal otp As String, ByVal modulename As String, ByVal customfund As String) As String

    ''' <summary>
    ''' Takes Fund, AgentCd, SubAgentCd and ErrNo. ErrNo is a ByVal input, so the caller cannot
    ''' receive an error number through it; only the returned string carries a result.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ValidateBrokercode(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal AgentCd As String, ByVal SubAgentCd As String, ByVal ErrNo As String) As String

    ''' <summary>
    ''' Takes Fund and Folio after the five leading keys. GetFolioDetailsByFund and
    ''' Visualimpaire_Save declare the same two keys, so one query string fits all three.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetAssetclass(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Folio As String) As String

    ''' <summary>
    ''' Takes ten keys after the five leading ones: category, fundCode, acno, trantype, schtype,
    ''' divflag, Field, Scheme, Plan and opt. Field is passed through as a string, so any column or
    ''' filter it names is interpreted only by the implementation.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetOtherSchemesSwitch(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal category As String, ByVal fundCode As String, ByVal acno As String, ByVal trantype As String, ByVal schtype As String, ByVal divflag As String, ByVal Field As String, ByVal Scheme As String, ByVal Plan As String, ByVal opt As String) As String

    ''' <summary>
    ''' Takes opt, fund, schemetype, plntype, customfund, Scheme, Plan, Requid and Reqsource.
    ''' GetMasterNewpur_All keeps only the first four of these, and GetMasterSIP shares opt, fund,
    ''' Customfund, Requid and Reqsource.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetMasterNewpur(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal opt As String, ByVal fund As String, ByVal schemetype As String, ByVal plntype As String, ByVal customfund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Requid As String, ByVal Reqsource As String) As String

    ''' <summary>
    ''' The longest of the three purchase-save signatures. Its keys match
    ''' PurchaseSaveAllTransaction's from i_Fund through Bankid. After that come nominee, UPI, SIP,
    ''' guardian, joint-holder and pennydrop keys, then Scheduleddt and CustomFund, so the last two
    ''' sit in a different position than in its sibling. Every value travels in the GET query
    ''' string, so a full request must stay within the host's URL length limit.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function SentpurchasemailRed(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_Fund As String, ByVal i_Scheme As String, ByVal i_Plan As String, ByVal i_Option As String, ByVal i_Acno As String, ByVal i_RedFlg As String, ByVal i_UntAmtFlg As String, ByVal i_UntAmtValue As String, ByVal i_Userid As String, ByVal i_Tpin As String, ByVal i_Mstatus As String, ByVal i_oldihno As String, ByVal i_InvDistFlag As String, ByVal i_Tfund As String, ByVal i_Tscheme As String, ByVal i_Tplan As String, ByVal i_Toption As String, ByVal i_Tacno As String, ByVal i_Agent As String, ByVal i_Mapinid As String, ByVal i_entby As String, ByVal ARNCode As String, ByVal EUINFlag As String, ByVal Subbroker As String, ByVal SubbrokerArn As String, ByVal EuinCode As String, ByVal EuinValid As String, ByVal o_ErrNo As String, ByVal Otp As String, ByVal trtype As String, ByVal PanNo As String, ByVal Desci As String, ByVal IMEINO As String, ByVal Bankid As String, ByVal nom1 As String, ByVal nom2 As String, ByVal nom3 As String, ByVal nomper1 As String, ByVal nomper2 As String, ByVal nomper3 As String, ByVal upiid As String, ByVal paymenttype As String, ByVal sipfrequency As String, ByVal sipstartdt As String, ByVal sipenddt As String, ByVal sipamount As String, ByVal guardianname As String, ByVal guardianpan As String, ByVal InvestorName As String, ByVal InvestorDob As String, ByVal Mobile As String, ByVal Email As String, ByVal Scheduleddt As String, ByVal CustomFund As String, ByVal ModuleName As String, ByVal paymode As String, ByVal comboswitch As String, ByVal ria_code As String, ByVal joint1name As String, ByVal joint1pan As String, ByVal joint2name As String, ByVal joint2pan As String, ByVal smart_flag As String, ByVal joint1dob As String, ByVal joint2dob As String, ByVal pennydrop_flag As String, ByVal pennydrop_reason As String, ByVal pennydrop_ihno As String, ByVal noofinstallments As String) As String

    ''' <summary>
    ''' Takes the keys i_Fund through Bankid, then Scheduleddt and CustomFund.
    ''' SentpurchasemailRed_SaveRedSwt declares exactly the same keys in the same order. o_ErrNo is
    ''' ByVal, so a value set on it by the implementation does not reach the caller.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function PurchaseSaveAllTransaction(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_Fund As String, ByVal i_Scheme As String, ByVal i_Plan As String, ByVal i_Option As String, ByVal i_Acno As String, ByVal i_RedFlg As String, ByVal i_UntAmtFlg As String, ByVal i_UntAmtValue As String, ByVal i_Userid As String, ByVal i_Tpin As String, ByVal i_Mstatus As String, ByVal i_oldihno As String, ByVal i_InvDistFlag As String, ByVal i_Tfund As String, ByVal i_Tscheme As String, ByVal i_Tplan As String, ByVal i_Toption As String, ByVal i_Tacno As String, ByVal i_Agent As String, ByVal i_Mapinid As String, ByVal i_entby As String, ByVal ARNCode As String, ByVal EUINFlag As String, ByVal Subbroker As String, ByVal SubbrokerArn As String, ByVal EuinCode As String, ByVal EuinValid As String, ByVal o_ErrNo As String, ByVal Otp As String, ByVal trtype As String, ByVal PanNo As String, ByVal Desci As String, ByVal IMEINO As String, ByVal Bankid As String, ByVal Scheduleddt As String, ByVal CustomFund As String) As String

    ''' <summary>
    ''' Takes Fund and Acno after the five leading keys. The same pair appears in several folio
    ''' lookups below, so a query string built for one folio call binds to the others unchanged.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetProfile(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String) As String


    ''' <summary>
    ''' Takes Fund, Pagename, Userid and logDttime. logDttime is a string rather than a Date, so the
    ''' binding accepts any text and the time format is whatever the client sends.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Pagelog(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Pagename As String, ByVal Userid As String, ByVal logDttime As String) As String

    ''' <summary>
    ''' Takes Fund, Folio, OtpPin, MobileNo, TranType, pan, modulename and customfund.
    ''' KTrack_GenerateOTP has exactly these keys. GenerateOTP_New inserts Amount between TranType
    ''' and pan, and GenerateOTP_PAN drops Folio and pan.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GenerateOTP(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Folio As String, ByVal OtpPin As String, ByVal MobileNo As String, ByVal TranType As String, ByVal pan As String, ByVal modulename As String, ByVal customfund As String) As String

    ''' <summary>
    ''' Takes redemption keys including name parts, bank fields, i_multibankdet and InstaRedflag,
    ''' ending with Scheduleddt, CustomFund and ModuleName. o_ErrNo sits among the inputs as a ByVal
    ''' string, so the implementation cannot pass an error number back through it.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Savetransaction_red(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_Fund As String, ByVal i_Scheme As String, ByVal i_Plan As String, ByVal i_Option As String, ByVal i_Acno As String, ByVal i_RedFlg As String, ByVal i_UntAmtFlg As String, ByVal i_UntAmtValue As String, ByVal i_Userid As String, ByVal i_Tpin As String, ByVal i_Mstatus As String, ByVal i_Fname As String, ByVal i_Mname As String, ByVal i_Lname As String, ByVal i_Cuttime As String, ByVal i_pangno As String, ByVal i_IP As String, ByVal i_bnkacname As String, ByVal i_bnkacno As String, ByVal i_bnkifsc As String, ByVal i_bnkacctype As String, ByVal i_bnkadd1 As String, ByVal i_bnkadd2 As String, ByVal i_bnkadd3 As String, ByVal i_bnkcity As String, ByVal i_bnkpin As String, ByVal i_micrcode As String, ByVal i_oldihno As String, ByVal i_InvDistFlag As String, ByVal o_ErrNo As String, ByVal i_multibankdet As String, ByVal ARNCode As String, ByVal InstaRedflag As String, ByVal Scheduleddt As String, ByVal CustomFund As String, ByVal ModuleName As String) As String


    ''' <summary>
    ''' Takes Fund and Userid after the five leading keys. GetPersonDetails takes the same two keys
    ''' in the same order, and Profilepercentage takes Fund and UserID, differing only in case.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetFoliobyUserid(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Userid As String) As String

    ''' <summary>
    ''' Takes Fund, Acno and Trtype. GetRedemptionBankDeatils and SIPCancellationReport declare the
    ''' same three keys in the same order, and GetSchemesPauseSIPCancellation repeats them in lower
    ''' case.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetSchemebyACno(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String, ByVal Trtype As String) As String

    ''' <summary>
    ''' Takes only the five leading keys and nothing specific to the call, so any filtering comes
    ''' from the implementation rather than from the request.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetActiveFunds(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String) As String

    ''' <summary>
    ''' Like GetActiveFunds, it accepts only the five leading keys. A request that carries extra
    ''' keys still binds, since keys that match no parameter are not bound to anything.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetBranchList(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String) As String

    ''' <summary>
    ''' Declares the same eight call-specific keys as GenerateOTP in the same order. Both are
    ''' reached by name in the URI path, so a client switches between them without changing its
    ''' query string.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function KTrack_GenerateOTP(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Folio As String, ByVal OtpPin As String, ByVal MobileNo As String, ByVal TranType As String, ByVal pan As String, ByVal modulename As String, ByVal customfund As String) As String

    ''' <summary>
    ''' Takes PAN, Invname, DOB, GuardianName, GaurdianPAN, Gender, EmailID, Mobile, MOH, tokenno
    ''' and Customfund. The guardian PAN key is spelled GaurdianPAN, and clients must send that
    ''' exact name for it to bind.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ProfileSavePersonalData(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal PAN As String, ByVal Invname As String, ByVal DOB As String, ByVal GuardianName As String, ByVal GaurdianPAN As String, ByVal Gender As String, ByVal EmailID As String, ByVal Mobile As String, ByVal MOH As String, ByVal tokenno As String, ByVal Customfund As String) As String

    ''' <summary>
    ''' Takes PAN, then nominee name, relation, DOB, two address lines, city, state and pin, then
    ''' Slno and Customfund. Slno is a string, so the row it selects is chosen only by the
    ''' implementation.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ProfileSaveNomineeData(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal PAN As String, ByVal NomName As String, ByVal NomRelation As String, ByVal NomDOB As String, ByVal NomAddress1 As String, ByVal NomAddress2 As String, ByVal NomCity As String, ByVal NomState As String, ByVal NomPin As String, ByVal Slno As String, ByVal Customfund As String) As String


    ''' <summary>
    ''' Takes PAN, IFSC, MICR, BankName, BankAcNo, Branchname, Accounttype, BankAdd, Slno and
    ''' Customfund. SaveBankDetails covers similar ground, but its keys differ: it adds Fund,
    ''' Cheque, PennydropStatus and ChequePath and spells the bank account key BankACNo.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ProfileSaveBankData(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal PAN As String, ByVal IFSC As String, ByVal MICR As String, ByVal BankName As String, ByVal BankAcNo As String, ByVal Branchname As String, ByVal Accounttype As String, ByVal BankAdd As String, ByVal Slno As String, ByVal Customfund As String) As String

    ''' <summary>
    ''' Takes PAN plus thirteen FATCA-style keys from AddType to IdentificationType, ending with
    ''' Customfund. NetWorthDate is a string, so its date format is not checked by the binding.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ProfileSaveFATCAData(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal PAN As String, ByVal AddType As String, ByVal PlaceOfBirth As String, ByVal CountryOfBirth As String, ByVal GrossIncome As String, ByVal NetWorth As String, ByVal NetWorthDate As String, ByVal Occupation As String, ByVal PEP As String, ByVal SourceOfWealth As String, ByVal TaxResidentCountry As String, ByVal TaxPayerIdentificationNumber As String, ByVal IdentificationType As String, ByVal Customfund As String) As String

    ''' <summary>
    ''' Takes PAN and then Fund, the reverse of the Fund-then-PAN order used by CheckFoliobyPAN.
    ''' Order does not matter to callers, because query keys bind by name, not by position.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetProfiledetailsByPAN(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal PAN As String, ByVal Fund As String) As String

    ''' <summary>
    ''' Takes only Trantype and Id after the five leading keys. Id is a string, so any numeric form
    ''' it carries is parsed by the implementation rather than by the binding.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function NewpurFolioCreation(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Trantype As String, ByVal Id As String) As String

    ''' <summary>
    ''' Takes Fund, OtpPin, MobileNo, TranType, modulename and customfund. This is GenerateOTP's set
    ''' without Folio and pan, so a GenerateOTP query string also binds here, with the two extra
    ''' keys ignored.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GenerateOTP_PAN(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal OtpPin As String, ByVal MobileNo As String, ByVal TranType As String, ByVal modulename As String, ByVal customfund As String) As String

    ''' <summary>
    ''' Takes opt, fund, astscheme, Customfund, Requid and Reqsource. Compared with GetMasterNewpur
    ''' it has no schemetype, plntype, Scheme or Plan and adds astscheme.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetMasterSIP(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal opt As String, ByVal fund As String, ByVal astscheme As String, ByVal Customfund As String, ByVal Requid As String, ByVal Reqsource As String) As String

    ''' <summary>
    ''' Declares exactly PurchaseSaveAllTransaction's keys, i_Fund through CustomFund, in the same
    ''' order. A change to either list must be repeated on the other for clients to keep building
    ''' one query string for both.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function SentpurchasemailRed_SaveRedSwt(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_Fund As String, ByVal i_Scheme As String, ByVal i_Plan As String, ByVal i_Option As String, ByVal i_Acno As String, ByVal i_RedFlg As String, ByVal i_UntAmtFlg As String, ByVal i_UntAmtValue As String, ByVal i_Userid As String, ByVal i_Tpin As String, ByVal i_Mstatus As String, ByVal i_oldihno As String, ByVal i_InvDistFlag As String, ByVal i_Tfund As String, ByVal i_Tscheme As String, ByVal i_Tplan As String, ByVal i_Toption As String, ByVal i_Tacno As String, ByVal i_Agent As String, ByVal i_Mapinid As String, ByVal i_entby As String, ByVal ARNCode As String, ByVal EUINFlag As String, ByVal Subbroker As String, ByVal SubbrokerArn As String, ByVal EuinCode As String, ByVal EuinValid As String, ByVal o_ErrNo As String, ByVal Otp As String, ByVal trtype As String, ByVal PanNo As String, ByVal Desci As String, ByVal IMEINO As String, ByVal Bankid As String, ByVal Scheduleddt As String, ByVal CustomFund As String) As String

    ''' <summary>
    ''' Takes iTranDate, Fund, TransactionType, Folio and Pan. iTranDate is a string, so any date
    ''' format is accepted at the binding and checked, if at all, by the implementation.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetTransactionDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal iTranDate As String, ByVal Fund As String, ByVal TransactionType As String, ByVal Folio As String, ByVal Pan As String) As String

    ''' <summary>
    ''' Takes City, latde and longtde. Latitude and longitude are strings, so decimal formatting
    ''' such as a comma or a point separator reaches the implementation exactly as the client wrote
    ''' it.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetBranchAddress(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal City As String, ByVal latde As String, ByVal longtde As String) As String

    ''' <summary>
    ''' Takes complaint keys from Fund through Comments, then Selqry, ReqBy and Agent. Comments is
    ''' free text inside a GET query string, so clients must percent-encode characters such as &amp;
    ''' and = or the value will be split into extra keys.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetComplaint(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal AcNo As String, ByVal AppNo As String, ByVal ChqNo As String, ByVal InvName As String, ByVal EmailID As String, ByVal QrySub As String, ByVal TrnDate As String, ByVal Comments As String, ByVal Selqry As String, ByVal ReqBy As String, ByVal Agent As String) As String

    ''' <summary>
    ''' Takes only fund, in lower case, after the five leading keys. It is the smallest fund-scoped
    ''' lookup in the contract.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetkycFundCode(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String) As String

    ''' <summary>
    ''' Declares the same keys as ChkpanexistsinKRA, Fund, Userid, i_pan, Customfund and Modulename,
    ''' in the same order. Each name maps to its own URI path, so the two can be pointed at
    ''' different implementations while sharing one query string.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ChkpanexistsinKRA_bkp02092021(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Userid As String, ByVal i_pan As String, ByVal Customfund As String, ByVal Modulename As String) As String

    ''' <summary>
    ''' Takes Fund, Agentcode, Tranid and Uid. Uid is a plain string, so any length or digit check
    ''' on it happens in the implementation.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ValidateAdharid(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Agentcode As String, ByVal Tranid As String, ByVal Uid As String) As String

    ''' <summary>
    ''' Sends no IMEI, OS or APKVer, only the two admin keys followed by i_ keys. It has
    ''' KTRACK_Newpurchasesave_New11's keys plus i_gpanno, i_gname and i_invtaxstatus at the end.
    ''' o_ErrNo and o_ErrMsg are ByVal inputs, so a result can come back only in the returned
    ''' string.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function KTRACK_Newpurchasesave_New11_New(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal i_id As String, ByVal i_tab As String, ByVal i_pan As String, ByVal i_fund As String, ByVal i_name As String, ByVal i_dob As String, ByVal i_gender As String, ByVal i_mobile As String, ByVal i_moh As String, ByVal i_incometype As String, ByVal i_income As String, ByVal i_occupation As String, ByVal i_pep As String, ByVal i_anyinfo As String, ByVal i_taxstatus As String, ByVal i_birthcountry As String, ByVal i_citizenship As String, ByVal i_nri As String, ByVal i_ifsccode As String, ByVal i_micrcode As String, ByVal i_bankname As String, ByVal i_bankacno As String, ByVal i_bankbranchname As String, ByVal i_accounttype As String, ByVal i_assettype As String, ByVal i_Schemetype As String, ByVal i_Scheme As String, ByVal i_plan As String, ByVal i_minamount As String, ByVal i_brokercode As String, ByVal i_sbbroker As String, ByVal i_euinno As String, ByVal i_amount As String, ByVal i_paymode As String, ByVal i_entdate As String, ByVal i_entby As String, ByVal i_otp As String, ByVal o_ErrNo As String, ByVal o_ErrMsg As String, ByVal i_trtype As String, ByVal i_option As String, ByVal i_euindec As String, ByVal i_email As String, ByVal i_Adharid As String, ByVal i_adharrefno As String, ByVal i_gpanno As String, ByVal i_gname As String, ByVal i_invtaxstatus As String) As String

    ''' <summary>
    ''' Takes only the two admin keys plus Fund and Refid, with no device keys. Refid is a string,
    ''' so the binding accepts any reference format.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function KtrackMobilevarification(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal Fund As String, ByVal Refid As String) As String

    ''' <summary>
    ''' Takes the two admin keys plus fund, refno, mobile and email. Like the other KTRACK
    ''' new-purchase helpers around it, it omits IMEI, OS and APKVer.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Ktrack_sentmail(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal fund As String, ByVal refno As String, ByVal mobile As String, ByVal email As String) As String


    ''' <summary>
    ''' Starts like KTRACK_Newpurchasesave_New11 but has no Aadhaar keys. It inserts address type,
    ''' place of birth, net-worth and tax-residency keys after i_nri, and appends i_NomineeWish and
    ''' i_NoofNom plus ten keys for each of three nominees. Its length makes the host's URL limit
    ''' the practical ceiling on request size.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function KTRACK_Newpurchasesave_New22(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal i_id As String, ByVal i_tab As String, ByVal i_pan As String, ByVal i_fund As String, ByVal i_name As String, ByVal i_dob As String, ByVal i_gender As String, ByVal i_mobile As String, ByVal i_moh As String, ByVal i_incometype As String, ByVal i_income As String, ByVal i_occupation As String, ByVal i_pep As String, ByVal i_anyinfo As String, ByVal i_taxstatus As String, ByVal i_birthcountry As String, ByVal i_citizenship As String, ByVal i_nri As String, ByVal i_AddressType As String, ByVal i_PlaceOfBirth As String, ByVal i_NetWorth As String, ByVal i_NetWorthDate As String, ByVal i_TaxOtherCountry As String, ByVal i_TPIDNo As String, ByVal i_TaxResidentCountry As String, ByVal i_TIDType As String, ByVal i_ifsccode As String, ByVal i_micrcode As String, ByVal i_bankname As String, ByVal i_bankacno As String, ByVal i_bankbranchname As String, ByVal i_accounttype As String, ByVal i_assettype As String, ByVal i_Schemetype As String, ByVal i_Scheme As String, ByVal i_plan As String, ByVal i_minamount As String, ByVal i_brokercode As String, ByVal i_sbbroker As String, ByVal i_euinno As String, ByVal i_amount As String, ByVal i_paymode As String, ByVal i_entdate As String, ByVal i_entby As String, ByVal i_otp As String, ByVal o_ErrNo As String, ByVal o_ErrMsg As String, ByVal i_trtype As String, ByVal i_option As String, ByVal i_euindec As String, ByVal i_email As String, ByVal i_NomineeWish As String, ByVal i_NoofNom As String, ByVal i_Nom1Name As String, ByVal i_Nom1Percentage As String, ByVal i_Nom1Relation As String, ByVal i_Nom1DOB As String, ByVal i_Nom1GuardName As String, ByVal i_Nom1Address1 As String, ByVal i_Nom1Address2 As String, ByVal i_Nom1State As String, ByVal i_Nom1City As String, ByVal i_Nom1Pin As String, ByVal i_Nom2Name As String, ByVal i_Nom2Percentage As String, ByVal i_Nom2Relation As String, ByVal i_Nom2DOB As String, ByVal i_Nom2GuardName As String, ByVal i_Nom2Address1 As String, ByVal i_Nom2Address2 As String, ByVal i_Nom2State As String, ByVal i_Nom2City As String, ByVal i_Nom2Pin As String, ByVal i_Nom3Name As String, ByVal i_Nom3Percentage As String, ByVal i_Nom3Relation As String, ByVal i_Nom3DOB As String, ByVal i_Nom3GuardName As String, ByVal i_Nom3Address1 As String, ByVal i_Nom3Address2 As String, ByVal i_Nom3State As String, ByVal i_Nom3City As String, ByVal i_Nom3Pin As String) As String

    ''' <summary>
    ''' Takes only the two admin keys and MICR, with no device keys. GetBankByIFSCorMICR also
    ''' accepts a MICR value, alongside ifsc and the lower-case leading keys.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function getBankdetailsByMICR(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal MICR As String) As String


    ''' <summary>
    ''' Shares its key list with KTRACK_Newpurchasesave_New11_New up to i_adharrefno, and stops
    ''' there. A client can target either one by name and simply leave off the three trailing
    ''' guardian and tax-status keys for this one.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function KTRACK_Newpurchasesave_New11(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal i_id As String, ByVal i_tab As String, ByVal i_pan As String, ByVal i_fund As String, ByVal i_name As String, ByVal i_dob As String, ByVal i_gender As String, ByVal i_mobile As String, ByVal i_moh As String, ByVal i_incometype As String, ByVal i_income As String, ByVal i_occupation As String, ByVal i_pep As String, ByVal i_anyinfo As String, ByVal i_taxstatus As String, ByVal i_birthcountry As String, ByVal i_citizenship As String, ByVal i_nri As String, ByVal i_ifsccode As String, ByVal i_micrcode As String, ByVal i_bankname As String, ByVal i_bankacno As String, ByVal i_bankbranchname As String, ByVal i_accounttype As String, ByVal i_assettype As String, ByVal i_Schemetype As String, ByVal i_Scheme As String, ByVal i_plan As String, ByVal i_minamount As String, ByVal i_brokercode As String, ByVal i_sbbroker As String, ByVal i_euinno As String, ByVal i_amount As String, ByVal i_paymode As String, ByVal i_entdate As String, ByVal i_entby As String, ByVal i_otp As String, ByVal o_ErrNo As String, ByVal o_ErrMsg As String, ByVal i_trtype As String, ByVal i_option As String, ByVal i_euindec As String, ByVal i_email As String, ByVal i_Adharid As String, ByVal i_adharrefno As String) As String

    ''' <summary>
    ''' Takes Fund, Frequency, StartDate, Installments, trtype and sch. Installments is a string, so
    ''' a value like 12 is not parsed as a number by the binding, and non-numeric input reaches the
    ''' implementation unchanged.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function CalcSIPEnddt(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Frequency As String, ByVal StartDate As String, ByVal Installments As String, ByVal trtype As String, ByVal sch As String) As String

    ''' <summary>
    ''' Takes Fund, ACno, Scheme, Plan, Option and sixteen more statement keys ending in SOAtype.
    ''' [Option] is bracketed only to escape the VB keyword, so the client sends the key Option.
    ''' InsertAcst_Ktrackgo takes the same values in the same order under names such as Sch, Pln and
    ''' Opt, and adds MailBack and MailId.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetAccountStatement_ByACno(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal ACno As String, ByVal Scheme As String, ByVal Plan As String, ByVal [Option] As String, ByVal Userid As String, ByVal FrmDt As String, ByVal ToDt As String, ByVal Remarks As String, ByVal Detail As String, ByVal Refno As String, ByVal RequestedBy As String, ByVal IdProof As String, ByVal idproofSubmitted As String, ByVal Source As String, ByVal MacId As String, ByVal MacIp As String, ByVal Branch As String, ByVal Language As String, ByVal SOAtype As String) As String

    ''' <summary>
    ''' Declares the same keys as GetChangePassword in the same order, with modulename and
    ''' customfund in lower case. A change to this key list should be made to both declarations.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ResetPassword(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Userid As String, ByVal newPassword As String, ByVal oldpassword As String, ByVal ReqBy As String, ByVal modulename As String, ByVal customfund As String) As String

    ''' <summary>
    ''' Takes Fund, Scheme, Plan, Opt and Folio. Opt is spelled out as a plain key here, unlike the
    ''' bracketed Option in SIPSave.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function PortfolioInvestmentDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Opt As String, ByVal Folio As String) As String

    ''' <summary>
    ''' Takes SIP keys from i_id through i_Amount, then Option, i_InvDistFlag, SubARN, Scheduleddt,
    ''' CustomFund and Umrn. [Option] escapes the VB keyword, so the client sends Option. o_ErrNo
    ''' and o_ErrMsg are ByVal, so values the implementation writes to them are discarded.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function SIPSave(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_id As String, ByVal i_fund As String, ByVal i_folio As String, ByVal i_assettype As String, ByVal i_SchemeCode As String, ByVal i_brokercode As String, ByVal i_subbroker As String, ByVal i_euinno As String, ByVal i_euinDeclaration As String, ByVal i_frequency As String, ByVal i_SIPday As String, ByVal i_NoofInstalment As String, ByVal i_SIPStartDate As String, ByVal i_PerpetialSIP As String, ByVal i_SIPEndDate As String, ByVal i_ModeofPayment As String, ByVal i_BankName As String, ByVal i_EntBy As String, ByVal EntDt As String, ByVal o_ErrNo As String, ByVal o_ErrMsg As String, ByVal i_Amount As String, ByVal [Option] As String, ByVal i_InvDistFlag As String, ByVal SubARN As String, ByVal Scheduleddt As String, ByVal CustomFund As String, ByVal Umrn As String) As String

    ''' <summary>
    ''' Takes PAN, Userid and Customfund. GetPrimaryPan reads with Userid, fund and pan, so the read
    ''' and the update do not share one key set.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function PrimaryPANUpdate(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal PAN As String, ByVal Userid As String, ByVal Customfund As String) As String

    ''' <summary>
    ''' Takes Fund, Trtype, Refno and ModuleName. ShowpurchaseconfirmationData_reinitiate identifies
    ''' the transaction by Ihno and Customfund instead of Trtype and Refno.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ShowpurchaseconfirmationData(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Trtype As String, ByVal Refno As String, ByVal ModuleName As String) As String

    ''' <summary>
    ''' Takes Fund, Trtype, Refno, PaymentType, Bankid, OrderId, customfund, ModuleName, umrn and
    ''' seven neft_ keys. A client paying by another method still binds if it omits the neft_ keys,
    ''' which then arrive as Nothing.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function SaveDTRWeb(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Trtype As String, ByVal Refno As String, ByVal PaymentType As String, ByVal Bankid As String, ByVal OrderId As String, ByVal customfund As String, ByVal ModuleName As String, ByVal umrn As String, ByVal neft_utrno As String, ByVal neft_amt As String, ByVal neft_date As String, ByVal neft_bnkname_sch As String, ByVal neft_invaccno As String, ByVal neft_invifsc As String, ByVal neft_bnkname As String) As String

    ''' <summary>
    ''' Takes no parameters, so any query string is ignored. Its attributes use explicit
    ''' line-continuation underscores, which do not change how they apply.
    ''' </summary>
    <OperationContract()> _
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)> _
    Function testredirect() As String


    ''' <summary>
    ''' Takes Fund, Uid, PAN, InvdDistFlag and AcNo. The flag key is spelled InvdDistFlag here, so a
    ''' client reusing the InvDistFlag name from other operations will not set this parameter.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetTrxnDatabyFund(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Uid As String, ByVal PAN As String, ByVal InvdDistFlag As String, ByVal AcNo As String) As String


    ''' <summary>
    ''' Takes Fund and Foliono. The folio key here is Foliono, not Folio or Acno as in most folio
    ''' operations, so shared client code must map the name per call.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function DeAssociateFolio(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Foliono As String) As String


    ''' <summary>
    ''' Takes Fund, PAN and Customfund. GetBankDetailsbyPAN, GetNomineeDetailsbyPAN and
    ''' GetFATCADetailsbyPAN declare the same three keys in the same order, so one query string
    ''' serves all four.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetPersonalDetailsbyPAN(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal Customfund As String) As String

    ''' <summary>
    ''' Same three keys as GetPersonalDetailsbyPAN. Only the operation name in the path
    ''' distinguishes this call.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetBankDetailsbyPAN(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal Customfund As String) As String

    ''' <summary>
    ''' Same Fund, PAN and Customfund keys as the other by-PAN detail reads. Addnominee also takes
    ''' these three keys, with CustomFund in different case.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetNomineeDetailsbyPAN(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal Customfund As String) As String

    ''' <summary>
    ''' Completes the set of four by-PAN detail reads, all with identical keys. Adding a key to one
    ''' does not change the other three.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetFATCADetailsbyPAN(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal Customfund As String) As String

    ''' <summary>
    ''' Takes Fund, PAN and Customfund like the by-PAN detail reads, plus a trailing ModuleName.
    ''' Callers of those reads must add ModuleName for it to be set here.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetFoliosByPan(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal Customfund As String, ByVal ModuleName As String) As String

    ''' <summary>
    ''' Takes pan, fund, aadharno, invname, dob, Gender, place, country, occupation, tokenno,
    ''' UserId, Customfund and Ri_flg. panbasecommunicationdetails uses the same Ri_flg spelling,
    ''' while panbasecommunicationdetails_save uses RIFlag.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function SavePersonalDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal pan As String, ByVal fund As String, ByVal aadharno As String, ByVal invname As String, ByVal dob As String, ByVal Gender As String, ByVal place As String, ByVal country As String, ByVal occupation As String, ByVal tokenno As String, ByVal UserId As String, ByVal Customfund As String, ByVal Ri_flg As String) As String

    ''' <summary>
    ''' Takes bank keys from Fund through Customfund, then Cheque, PennydropStatus and ChequePath.
    ''' ChequePath and Cheque are strings in the query string, so any image or path they carry must
    ''' be percent-encoded and fit the URL length limit.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function SaveBankDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal IFSC As String, ByVal MICR As String, ByVal BankName As String, ByVal BankACNo As String, ByVal BranchName As String, ByVal Accounttype As String, ByVal bankadd As String, ByVal SLNO As String, ByVal Customfund As String, ByVal Cheque As String, ByVal PennydropStatus As String, ByVal ChequePath As String) As String

    ''' <summary>
    ''' Takes Fund, PAN and FATCA keys through Customfund, then Nationality, birth and tax-status
    ''' countries, TaxId and a City, PIN, State, Country and Address block. Address is free text and
    ''' must be percent-encoded to stay one key.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function SaveFATCADetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal GrossAnnIncome As String, ByVal SourceOfWealth As String, ByVal Networth As String, ByVal NetworthDate As String, ByVal PEP As String, ByVal TaxResidentofanyCountry As String, ByVal CountryofTaxResident As String, ByVal TaxPayerIdentificationNumber As String, ByVal IdentificationType As String, ByVal Customfund As String, ByVal Nationality As String, ByVal CountryofBirth As String, ByVal CountryofTaxStatus As String, ByVal TaxId As String, ByVal City As String, ByVal PIN As String, ByVal State As String, ByVal Country As String, ByVal Address As String) As String

    ''' <summary>
    ''' Takes Fund, PAN, nominee name, relation, DOB, address, city, state, country and PIN, then
    ''' Slno, Customfund, GuardianPan and GuardianName. ProfileSaveNomineeData takes two address
    ''' lines and no country or guardian keys.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function SaveNomineeDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal NomName As String, ByVal NomRelation As String, ByVal NomDOB As String, ByVal NomAdd As String, ByVal NomCity As String, ByVal NomState As String, ByVal NomCountry As String, ByVal NomPIN As String, ByVal Slno As String, ByVal Customfund As String, ByVal GuardianPan As String, ByVal GuardianName As String) As String


    ''' <summary>
    ''' This has the same keys as GetNAVGraph_PrisavoMFS. flag selects what is returned.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetNAVGraph(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal flag As String) As String

    ''' <summary>
    ''' Takes Fund, UserID, Adhaarno, AgencyCode, AgencyTransactionID, Pan, PanName, Mobile, EmailID
    ''' and Refno. Every identifier is a string, so leading zeros in Adhaarno or Refno reach the
    ''' implementation intact.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ChkeKYC(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal UserID As String, ByVal Adhaarno As String, ByVal AgencyCode As String, ByVal AgencyTransactionID As String, ByVal Pan As String, ByVal PanName As String, ByVal Mobile As String, ByVal EmailID As String, ByVal Refno As String) As String


    ''' <summary>
    ''' Takes fund, scheme, plan, acno, units, Amount, trdt and ttrtype.
    ''' ExitLoadCalculator_FundLevel has the same keys in the same order, but its last one is Trtype
    ''' rather than ttrtype. One query string therefore does not bind the transaction type in both.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function exitloadcalc(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String, ByVal scheme As String, ByVal plan As String, ByVal acno As String, ByVal units As String, ByVal Amount As String, ByVal trdt As String, ByVal ttrtype As String) As String

    ''' <summary>
    ''' Takes Fund and UserID. KycProfilePercentage adds Flag, Pan and Customfund and drops Fund, so
    ''' the two are not interchangeable.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Profilepercentage(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal UserID As String) As String

    ''' <summary>
    ''' Takes Fund, pan, Customfund and Ri_flg. The matching save, panbasecommunicationdetails_save,
    ''' expects its flag under RIFlag, so a client must rename the key between read and write.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function panbasecommunicationdetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal pan As String, ByVal Customfund As String, ByVal Ri_flg As String) As String

    ''' <summary>
    ''' Takes Fund, pan, email, phone, address, Customfund and RIFlag. address is free text in the
    ''' query string, so commas are harmless, but &amp; or # must be percent-encoded or the value is
    ''' cut short.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function panbasecommunicationdetails_save(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal pan As String, ByVal email As String, ByVal phone As String, ByVal address As String, ByVal Customfund As String, ByVal RIFlag As String) As String

    ''' <summary>
    ''' Takes Fund, pan and image. The image travels in the GET query string, so its size is bounded
    ''' by the host's URL length limit, and characters such as + and / must be percent-encoded to
    ''' survive decoding.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function profileimage_save(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal pan As String, ByVal image As String) As String

    ''' <summary>
    ''' Takes only uid after the five leading keys. GetNotifications_Distributor is the PAN-keyed
    ''' counterpart and takes Pan instead.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function getNotifications(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal uid As String) As String


    ''' <summary>
    ''' Takes Fund, Userid, Mobile, Pin and Customfund. Pin is a string, so a value like 0123 keeps
    ''' its leading zero.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Foliowithmobile(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Userid As String, ByVal Mobile As String, ByVal Pin As String, ByVal Customfund As String) As String

    ''' <summary>
    ''' Takes Fund and PAN. GetProfiledetailsByPAN takes the same two keys in the reverse order,
    ''' which does not matter to callers since binding is by name.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function CheckFoliobyPAN(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String) As String

    ''' <summary>
    ''' Takes Fund, PAN and CustomFund, the same names as the by-PAN detail reads apart from the
    ''' case of CustomFund.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Addnominee(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal CustomFund As String) As String


    ''' <summary>
    ''' Takes Fund, PAN and acno. CheckPANAotm takes these plus uid and customfund, with acno moved
    ''' to the end.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function CheckPANKotm(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal acno As String) As String

    ''' <summary>
    ''' Takes Userid, fund and pan. Compared with PrimaryPANUpdate it has fund rather than
    ''' Customfund, so the read and the update cannot share one query string.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetPrimaryPan(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Userid As String, ByVal fund As String, ByVal pan As String) As String

    ''' <summary>
    ''' Takes fund, userid and token. The token is an opaque string to the binding, so any length or
    ''' character limits are the implementation's.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function TokenUpdate(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String, ByVal userid As String, ByVal token As String) As String

    ''' <summary>
    ''' Takes Fund, Appno, BankRefno and UpiOrderid. Each is a string, so reference numbers longer
    ''' than a 64-bit integer still bind without loss.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function AddPurConfirmKOTM(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Appno As String, ByVal BankRefno As String, ByVal UpiOrderid As String) As String

    ''' <summary>
    ''' Takes forty STP keys through InvDistFlag, then Scheduleddt and CustomFund. SaveSTP has the
    ''' same list without Scheduleddt, so a client must drop that key, and a SaveSTP query string
    ''' leaves Scheduleddt as Nothing here.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function SaveSTPconfirmationWeb(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String, ByVal Scheme As String, ByVal Plan As String, ByVal i_option As String, ByVal TargetSchPln As String, ByVal Distributor As String, ByVal Subbroker As String, ByVal Euin As String, ByVal Euinvalid As String, ByVal ToScheme As String, ByVal Toplan As String, ByVal Tooption As String, ByVal DividendOption As String, ByVal Freq As String, ByVal Trdate As String, ByVal Stdt As String, ByVal Enddt As String, ByVal NoofTransfer As String, ByVal Amount As String, ByVal Branch As String, ByVal Trtype As String, ByVal Entby As String, ByVal Ihno As String, ByVal Refno As String, ByVal Batchno As String, ByVal Remarks As String, ByVal Barcode As String, ByVal Errno As String, ByVal Sipcategory As String, ByVal Subarncode As String, ByVal Stpday As String, ByVal Stpoption As String, ByVal InvDistFlag As String, ByVal Scheduleddt As String, ByVal CustomFund As String) As String

    ''' <summary>
    ''' Same keys as SaveSTPconfirmationWeb minus Scheduleddt, with the last key spelled Customfund.
    ''' Errno is a ByVal input, so the implementation cannot report an error number back through it.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function SaveSTP(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String, ByVal Scheme As String, ByVal Plan As String, ByVal i_option As String, ByVal TargetSchPln As String, ByVal Distributor As String, ByVal Subbroker As String, ByVal Euin As String, ByVal Euinvalid As String, ByVal ToScheme As String, ByVal Toplan As String, ByVal Tooption As String, ByVal DividendOption As String, ByVal Freq As String, ByVal Trdate As String, ByVal Stdt As String, ByVal Enddt As String, ByVal NoofTransfer As String, ByVal Amount As String, ByVal Branch As String, ByVal Trtype As String, ByVal Entby As String, ByVal Ihno As String, ByVal Refno As String, ByVal Batchno As String, ByVal Remarks As String, ByVal Barcode As String, ByVal Errno As String, ByVal Sipcategory As String, ByVal Subarncode As String, ByVal Stpday As String, ByVal Stpoption As String, ByVal InvDistFlag As String, ByVal Customfund As String) As String

    ''' <summary>
    ''' Takes SWP keys from Fund through InvDistFlag, then Scheduleddt and CustomFund.
    ''' SWPDetailsSave has the same list without the last two.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function SWPDetailsSave_WEB(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Optn As String, ByVal Acno As String, ByVal Withdrawaltype As String, ByVal Freq As String, ByVal Trdate As String, ByVal Stdt As String, ByVal Enddt As String, ByVal Noofwithdrawals As String, ByVal Amount As String, ByVal Branch As String, ByVal Trtype As String, ByVal Entby As String, ByVal Ihno As String, ByVal Refno As String, ByVal Batchno As String, ByVal Remarks As String, ByVal Errno As String, ByVal InvDistFlag As String, ByVal Scheduleddt As String, ByVal CustomFund As String) As String

    ''' <summary>
    ''' The shorter SWP save: the same keys as SWPDetailsSave_WEB up to InvDistFlag, with no
    ''' Scheduleddt or CustomFund. Errno is a ByVal input like the other o-style keys.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function SWPDetailsSave(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Optn As String, ByVal Acno As String, ByVal Withdrawaltype As String, ByVal Freq As String, ByVal Trdate As String, ByVal Stdt As String, ByVal Enddt As String, ByVal Noofwithdrawals As String, ByVal Amount As String, ByVal Branch As String, ByVal Trtype As String, ByVal Entby As String, ByVal Ihno As String, ByVal Refno As String, ByVal Batchno As String, ByVal Remarks As String, ByVal Errno As String, ByVal InvDistFlag As String) As String

    ''' <summary>
    ''' Takes Fund and Refno only. It is reached by name for both STP and SWP references, so the
    ''' reference value alone tells the implementation which record is meant.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ShowSTPSWPConfirmation(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Refno As String) As String

    ''' <summary>
    ''' Takes value and key after the five leading keys. Ktrack_TamperProofStringDecode declares the
    ''' same keys, so clients can build both requests with one helper.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Ktrack_TamperProofStringEncode(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal value As String, ByVal key As String) As String

    ''' <summary>
    ''' Same keys as Ktrack_TamperProofStringEncode. Both value and key ride in the query string, so
    ''' characters such as + or = in either must be percent-encoded to arrive unchanged.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Ktrack_TamperProofStringDecode(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal value As String, ByVal key As String) As String

    ''' <summary>
    ''' Takes Fund, Acno and Trtype, the same three keys as GetSchemebyACno and
    ''' SIPCancellationReport.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetRedemptionBankDeatils(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String, ByVal Trtype As String) As String

    ''' <summary>
    ''' Takes a single str key with no admin or device keys. Whatever str holds must be
    ''' percent-encoded and fit within the URL length limit.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ImageSave_test(ByVal str As String) As String

    ''' <summary>
    ''' Takes a single base64img key and no admin keys. Base64 text contains + and /, which must be
    ''' percent-encoded or query decoding turns + into a space.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Captureimage(ByVal base64img As String) As String

    ''' <summary>
    ''' Takes Fund, pan, UserId, invdstflg and customfund. The flag key is spelled invdstflg here,
    ''' unlike InvDistFlag elsewhere, so the exact spelling must be sent.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetFundslistByPAN(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal pan As String, ByVal UserId As String, ByVal invdstflg As String, ByVal customfund As String) As String

    ''' <summary>
    ''' Takes forty SIP-cancel keys, including trtype, the cycle fields, distributor keys, requid
    ''' and reqsource. [option] is bracketed only to escape the VB keyword, so the client sends
    ''' option. errno is a ByVal input and returns nothing to the caller.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function SIPCancelSave(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal scheme As String, ByVal Toscheme As String, ByVal plan As String, ByVal [option] As String, ByVal acno As String, ByVal trdate As String, ByVal branch As String, ByVal trtype As String, ByVal lname As String, ByVal entby As String, ByVal ihno As String, ByVal refno As String, ByVal batchno As String, ByVal rcpno As String, ByVal appldt As String, ByVal termdt As String, ByVal cycledtpart As String, ByVal cycleihno As String, ByVal amt As String, ByVal remarks As String, ByVal barcode As String, ByVal mobile As String, ByVal subTrType As String, ByVal chqtype As String, ByVal allotmentFlag As String, ByVal dpid As String, ByVal clientid As String, ByVal cmlflag As String, ByVal disitributorid As String, ByVal subBrokerCode As String, ByVal todate As String, ByVal invdistflag As String, ByVal customfund As String, ByVal errno As String, ByVal ToPlan As String, ByVal ToOption As String, ByVal Frequency As String, ByVal requid As String, ByVal reqsource As String) As String

    ''' <summary>
    ''' Takes Fund, Ihno and errno. errno is passed in by value, so the implementation cannot return
    ''' an error number through it.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetIhnoDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Ihno As String, ByVal errno As String) As String

    ''' <summary>
    ''' Same Fund, Acno and Trtype keys as GetSchemebyACno and GetRedemptionBankDeatils, so one
    ''' query string serves all three.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function SIPCancellationReport(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String, ByVal Trtype As String) As String

    ''' <summary>
    ''' Takes Fund, Name, Folio, Email, Mobile, Content, pan and qrytype. Content is free text and
    ''' must be percent-encoded to stay a single key.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Ktrackcomplaint(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Name As String, ByVal Folio As String, ByVal Email As String, ByVal Mobile As String, ByVal Content As String, ByVal pan As String, ByVal qrytype As String) As String

    ''' <summary>
    ''' Takes PAN, Slno and Customfund. DeleteNominee declares the same three keys in the same
    ''' order, so a client chooses between them only by operation name.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function DeleteBankDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal PAN As String, ByVal Slno As String, ByVal Customfund As String) As String

    ''' <summary>
    ''' Same PAN, Slno and Customfund keys as DeleteBankDetails. MinorDelete takes pan and slno with
    ''' no Customfund.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function DeleteNominee(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal PAN As String, ByVal Slno As String, ByVal Customfund As String) As String

    ''' <summary>
    ''' Takes Fund, Pan, Trtype and InvDistFlag. Ktrack_Dist_SipCancellation adds Agent, Ihno, Folio
    ''' and Uid and spells its flag Invdistflag.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetFoliosForSIPCancelation(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Pan As String, ByVal Trtype As String, ByVal InvDistFlag As String) As String

    ''' <summary>
    ''' Takes Fund and Mobile. A mobile number is a string here, so a leading plus sign must be
    ''' percent-encoded or it arrives as a space.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function KOTMSTATUSByMobile(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Mobile As String) As String

    ''' <summary>
    ''' Takes Fund, Uid, PAN and Customfund. GetTrxnDatabyFund takes the same first three, but adds
    ''' InvdDistFlag and AcNo and has no Customfund.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetDividend(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Uid As String, ByVal PAN As String, ByVal Customfund As String) As String

    ''' <summary>
    ''' Takes Fund, Uid, Loginmode, PAN, CustomFund and InvDistFlag. The login mode key is Loginmode
    ''' here but LoginMode in GetUserLoginnew and GetAIFUserInfo.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetDistributorDetailsbyPAN(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Uid As String, ByVal Loginmode As String, ByVal PAN As String, ByVal CustomFund As String, ByVal InvDistFlag As String) As String

    ''' <summary>
    ''' Takes Fund, EmailID, Folio, Pan, Soapwd, Soaflag, Broker, Brokermail, Userid, Loginflag,
    ''' Password, Source, reqip, reqBy, remarks and Device. It shares most statement keys with
    ''' GetAccountStatement, though their casing and the date keys differ.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function InsertSOARequest(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal EmailID As String, ByVal Folio As String, ByVal Pan As String, ByVal Soapwd As String, ByVal Soaflag As String, ByVal Broker As String, ByVal Brokermail As String, ByVal Userid As String, ByVal Loginflag As String, ByVal Password As String, ByVal Source As String, ByVal reqip As String, ByVal reqBy As String, ByVal remarks As String, ByVal Device As String) As String

    ''' <summary>
    ''' Takes Fund, ARNCode, UserId and OTPMsg. OTPMsg is a string, so whether it holds a code or
    ''' message text is decided by the implementation.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function DistributorSignup(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal ARNCode As String, ByVal UserId As String, ByVal OTPMsg As String) As String

    ''' <summary>
    ''' Takes pan, name, dob, foliocreatdt, gender, slno and Customfund. MinordetailsbyPAN reads
    ''' back with only pan and Customfund, and MinorDelete removes by pan and slno.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Minordata(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal pan As String, ByVal name As String, ByVal dob As String, ByVal foliocreatdt As String, ByVal gender As String, ByVal slno As String, ByVal Customfund As String) As String

    ''' <summary>
    ''' Takes Email, fromdt, todate, Password and PAN, then five Optional keys. The Optional
    ''' defaults of "" apply only to direct VB callers. Over HTTP, WCF fills a missing key with
    ''' Nothing, so trtype and the rest arrive as Nothing, not as empty strings, when a client
    ''' leaves them out.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function CapitalGainsByEmailID(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Email As String, ByVal fromdt As String, ByVal todate As String, ByVal Password As String, ByVal PAN As String, Optional trtype As String = "", Optional distUid As String = "", Optional distCode As String = "", Optional StmtFlag As String = "", Optional customfund As String = "") As String
    ''' <summary>
    ''' Takes only pan and slno after the five leading keys, with no Customfund. It differs from
    ''' DeleteBankDetails and DeleteNominee, which both carry Customfund.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function MinorDelete(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal pan As String, ByVal slno As String) As String

    ''' <summary>
    ''' Takes pan and Customfund. This is the read side of Minordata, which also takes the row keys
    ''' slno and name.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function MinordetailsbyPAN(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal pan As String, ByVal Customfund As String) As String

    ''' <summary>
    ''' Takes Fund and Acno. ValidAcnoCheck_Ktrackgo, Getmobilenobyfolio_Ktrackgo,
    ''' GetGuardianPanByFolio and Ktrack_Invdetailsbyfolio take the same two keys.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function verifypan(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String) As String

    ''' <summary>
    ''' verifypan's keys plus bnkacno. Bank account numbers are strings, so leading zeros are kept.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function verifyAcno(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String, ByVal bnkacno As String) As String

    ''' <summary>
    ''' Takes no admin keys and returns a DataSet. acno is Int64, so the query-string converter
    ''' parses it before the method runs: a folio sent as 00123 arrives as 123, non-numeric text
    ''' fails the request, and a missing key gives 0.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function InsertMailBackSOARequestInvestorStatus(ByVal strfund As String, ByVal trtype As String, ByVal acno As Int64, ByVal chqno As String, ByVal Amc As String, ByVal Pan As String, ByVal Applino As String) As DataSet

    ''' <summary>
    ''' Takes opt, mailid and pan, with no admin keys, and returns a DataSet. The JSON formatter
    ''' serializes that DataSet itself, so its response shape differs from the pre-built strings
    ''' returned by most operations.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function InsertMailBackSOARequestemailpan(ByVal opt As String, ByVal mailid As String, ByVal pan As String) As DataSet

    ''' <summary>
    ''' Takes no parameters and returns a DataSet. Any query string sent is ignored by the binding.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function InsertMailBackSOARequestRefNo() As DataSet

    ''' <summary>
    ''' Takes refno, reqtype, reqname, funds, three Date keys fdt, tdt and rdt, and pswd. The Date
    ''' keys are parsed by the query-string converter: an unparseable value fails the request before
    ''' the method runs, and a missing one gives DateTime.MinValue.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function InsertMailBackSOARequesttranactionReport(ByVal refno As String, ByVal reqtype As String, ByVal reqname As String, ByVal funds As String, ByVal fdt As Date, ByVal tdt As Date, ByVal rdt As Date, ByVal pswd As String) As DataSet
    ''' <summary>
    ''' Takes only emailid and Password, with no admin keys, and returns a DataSet.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function InsertMailBackSOARequestEmailPortfoliovaluation(ByVal emailid As String, ByVal Password As String) As DataSet
    ''' <summary>
    ''' Takes only emailid. InsertMailBackSOARequestNavSubsMailidInsert declares the same single
    ''' key, so one query string serves both.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function InsertMailBackSOARequestNavSubsChkMailid(ByVal emailid As String) As DataSet
    ''' <summary>
    ''' Same single emailid key as InsertMailBackSOARequestNavSubsChkMailid, returning a DataSet.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function InsertMailBackSOARequestNavSubsMailidInsert(ByVal emailid As String) As DataSet
    ''' <summary>
    ''' Takes only Ref_type. Insertcapitalgainsbyemailid_new takes Ref_type first and then splrpt's
    ''' report keys without refno, so the two cover one value and the full set.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Insertcapitalgainsbyemailid(ByVal Ref_type As String) As DataSet
    ''' <summary>
    ''' Takes fund, stDt, endDt, reptype, distUid, distCode, refno, Email, zippwd, reptypedesc,
    ''' EncType, reportno and trtype, and returns a DataSet. Ktrack_KARVYMFS_247SPLREPORTS_INSERT
    ''' has the same keys in upper case, plus PAN, i_detailed and the five leading keys.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function splrpt(ByVal fund As String, ByVal stDt As String, ByVal endDt As String, ByVal reptype As String, ByVal distUid As String, ByVal distCode As String, ByVal refno As String, ByVal Email As String, ByVal zippwd As String, ByVal reptypedesc As String, ByVal EncType As String, ByVal reportno As String, ByVal trtype As String) As DataSet
    ''' <summary>
    ''' Takes Fund and acno and returns a DataSet. RegMailID has the same two keys but returns a
    ''' String, so clients get different response shapes from the two.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetMailID(ByVal Fund As String, ByVal acno As String) As DataSet
    ''' <summary>
    ''' acno is a Double, so the converter parses it as floating point. Values above 2^53 lose
    ''' digits, for example 9007199254740993 becomes 9007199254740992. fdt and tdt are Dates parsed
    ''' before the method runs. AccountFolioInsertData takes the same keys as strings and so avoids
    ''' both conversions.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function InsertMailBackSOARequesteAccountFolioInsertData(ByVal fund As String, ByVal arncode As String, ByVal acno As Double, ByVal email As String, ByVal pswd As String, ByVal fdt As Date, ByVal tdt As Date, ByVal detailed As String, ByVal flag As String) As DataSet
    ''' <summary>
    ''' Takes only Email and returns a DataSet. It has no admin keys.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function sendmail(ByVal Email As String) As DataSet
    ''' <summary>
    ''' Takes Fund, Folio, FromDate, ToDate and Password. InsertCapitalGainsByFolio_new has exactly
    ''' the same keys, so only the operation name decides which runs.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function InsertCapitalGainsByFolio(ByVal Fund As String, ByVal Folio As String, ByVal FromDate As String, ByVal ToDate As String, ByVal Password As String) As String

    ''' <summary>
    ''' Declares the same five keys as InsertCapitalGainsByFolio, in the same order.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function InsertCapitalGainsByFolio_new(ByVal Fund As String, ByVal Folio As String, ByVal FromDate As String, ByVal ToDate As String, ByVal Password As String) As String
    ''' <summary>
    ''' Takes i_StatementType, i_can, i_fromdate, i_todate, i_password, i_reqip and i_TimePeriod,
    ''' and returns a DataSet. Ktrack_mailer_cannogetdata shares i_can, the two date keys,
    ''' i_password and i_reqip but returns a String.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function InsertCanBaseAccountStmt(ByVal i_StatementType As String, ByVal i_can As String, ByVal i_fromdate As String, ByVal i_todate As String, ByVal i_password As String, ByVal i_reqip As String, ByVal i_TimePeriod As String) As DataSet
    ''' <summary>
    ''' Takes a single Str key with no admin keys. Its input rides in the URL, so any character
    ''' outside the unreserved set must be percent-encoded.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function PrisavoKyc_Encrypt(ByVal Str As String) As String
    ''' <summary>
    ''' Takes Fund and InvName. A name with spaces must be encoded as %20 or + in the query string.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetcontactDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal InvName As String) As String
    ''' <summary>
    ''' Takes Fund and Userid, the same keys in the same order as GetFoliobyUserid.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetPersonDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Userid As String) As String
    ''' <summary>
    ''' Takes Fund, Userid and Acceptflag. Acceptflag is a string, so its accepted values are fixed
    ''' by the implementation, not by the binding.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function UserMigrationSave(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Userid As String, ByVal Acceptflag As String) As String

    ''' <summary>
    ''' Takes Username, Fullname, Add1, Add2, City, Emailid, Password, tpin and DistCode.
    ''' DistributorAddUserReg shares Username and tpin and spells the code key distCode.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function DistributorAddUser(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Username As String, ByVal Fullname As String, ByVal Add1 As String, ByVal Add2 As String, ByVal City As String, ByVal Emailid As String, ByVal Password As String, ByVal tpin As String, ByVal DistCode As String) As String
    ''' <summary>
    ''' Takes Username, funds, distCode and tpin. funds is a single string, so any list of funds
    ''' must be packed into one value by the client.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function DistributorAddUserReg(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Username As String, ByVal funds As String, ByVal distCode As String, ByVal tpin As String) As String

    ''' <summary>
    ''' Takes Fund, FolioNo, EligibleFlag and Output, then Optional scheme and pln. Over HTTP a
    ''' missing scheme or pln arrives as Nothing, not the declared "".
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function InstaRedemption(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal FolioNo As String, ByVal EligibleFlag As String, ByVal Output As String, Optional ByVal scheme As String = "", Optional ByVal pln As String = "") As String

    ''' <summary>
    ''' Takes Pan, ParamType and UpdateFlag. SaveNCTEmailData writes with Paramtype, differing only
    ''' in letter case, plus Email, Mobile and Old_Mobile.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetNCTMobilebyEmail(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String, ByVal ParamType As String, ByVal UpdateFlag As String) As String

    ''' <summary>
    ''' Takes Pan, Email, Mobile, Paramtype, Old_Mobile and UpdateFlag. Old_Mobile travels beside
    ''' the new Mobile, so the implementation receives both numbers in one request.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function SaveNCTEmailData(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String, ByVal Email As String, ByVal Mobile As String, ByVal Paramtype As String, ByVal Old_Mobile As String, ByVal UpdateFlag As String) As String
    ''' <summary>
    ''' Takes a single xmlParams key after the five leading keys. XML in a query string must be
    ''' percent-encoded, since characters such as &amp; and = would otherwise split it into separate
    ''' keys.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetCAMSPortFolio(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal xmlParams As String) As String

    ''' <summary>
    ''' Declares the same keys as DIST_ChkpanexistsinKRA, i_pan, fund and userid, in the same order.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function DIST_ChkpanexistsinKRA_bkp02092021(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_pan As String, ByVal fund As String, ByVal userid As String) As String


    ''' <summary>
    ''' Takes OTP, MailId, modulename and customfund. These are the same values GetemailOtp takes as
    ''' email and otp, under different names and order.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Sentotpviamail(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal OTP As String, ByVal MailId As String, ByVal modulename As String, ByVal customfund As String) As String

    ''' <summary>
    ''' Takes Fund, Scheme and Plan. GetNAVGraph's flag key is absent, so this call carries no
    ''' selector.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetLoadCaptionMaster(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String) As String

    ''' <summary>
    ''' Omits IMEI, OS and APKVer. It takes ReportNumber, Fund, FromDate, ToDate, ReqBy, Agent,
    ''' ZipPwd, Userid, EmailID, LogInFlag and Reporttype after the two admin keys.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetDistMailbackRequest(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal ReportNumber As String, ByVal Fund As String, ByVal FromDate As String, ByVal ToDate As String, ByVal ReqBy As String, ByVal Agent As String, ByVal ZipPwd As String, ByVal Userid As String, ByVal EmailID As String, ByVal LogInFlag As String, ByVal Reporttype As String) As String
    ''' <summary>
    ''' Takes Pan after the five leading keys and returns a DataSet rather than a string, unlike the
    ''' other CAMS operations.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetCamsMultipleEmails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String) As DataSet


    ''' <summary>
    ''' Takes Pan, UserId, FromDate and ToDate. The dates are strings, so their format is not
    ''' checked by the binding.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetCAMSAccountStatementData(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String, ByVal UserId As String, ByVal FromDate As String, ByVal ToDate As String) As String

    ''' <summary>
    ''' Takes ApplicationId, password, PanEmailFlag, PanNo, EmailId, AMCCode, FromDate, ToDate and
    ''' BrokerCode. PanEmailFlag is a string, so the implementation decides whether PanNo or EmailId
    ''' applies.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function CamsAccountStatement(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal ApplicationId As String, ByVal password As String, ByVal PanEmailFlag As String, ByVal PanNo As String, ByVal EmailId As String, ByVal AMCCode As String, ByVal FromDate As String, ByVal ToDate As String, ByVal BrokerCode As String) As String

    ''' <summary>
    ''' Takes a single text key after the five leading keys. text is free-form and must be
    ''' percent-encoded.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetRedGuideLoad(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal text As String) As String

    ''' <summary>
    ''' Takes pan, email, pwd and ip, with no admin keys. Each is a plain string, so the binding
    ''' performs no address or IP validation.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GrandfthrNAVStmt(ByVal pan As String, ByVal email As String, ByVal pwd As String, ByVal ip As String) As String

    ''' <summary>
    ''' Takes funds, pan, pswd, myIp, pagetype and emailid. InsertMailBackSOARequestByPanRpt_new has
    ''' the same keys plus fromdate and todate.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function InsertMailBackSOARequestByPanRpt(ByVal funds As String, ByVal pan As String, ByVal pswd As String, ByVal myIp As String, ByVal pagetype As String, ByVal emailid As String) As String

    ''' <summary>
    ''' Takes StatementType, FromDate, ToDate, Password, EmailId, Period, AsOn and RequestIP, then
    ''' Optional AccountStatementType. ConsolidatedAccountStaement takes the same first five plus
    ''' PAN. A missing AccountStatementType over HTTP arrives as Nothing.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function AccountStatementByEmailId(ByVal StatementType As String, ByVal FromDate As String, ByVal ToDate As String, ByVal Password As String, ByVal EmailId As String, ByVal Period As String, ByVal AsOn As String, ByVal RequestIP As String, Optional ByVal AccountStatementType As String = "") As String

    ''' <summary>
    ''' GenerateOTP's keys with Amount inserted between TranType and pan. Order does not matter to
    ''' callers, but the implementation's parameter order must follow this declaration.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GenerateOTP_New(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Folio As String, ByVal OtpPin As String, ByVal MobileNo As String, ByVal TranType As String, ByVal Amount As String, ByVal pan As String, ByVal modulename As String, ByVal customfund As String) As String


    ''' <summary>
    ''' Takes OtpPin, MobileNo, Email, TranType, Pan, Fund, CommMod, modulename, customfund and
    ''' Validatepan. CommMod is a string, so the implementation chooses between email and mobile
    ''' from its value.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GenerateOTP_EmailOrMob(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal OtpPin As String, ByVal MobileNo As String, ByVal Email As String, ByVal TranType As String, ByVal Pan As String, ByVal Fund As String, ByVal CommMod As String, ByVal modulename As String, ByVal customfund As String, ByVal Validatepan As String) As String

    ''' <summary>
    ''' Takes fund, arncode, acno, email, pswd, fdt, tdt, detailed and flag, all as strings.
    ''' InsertMailBackSOARequesteAccountFolioInsertData takes the same names but types acno as
    ''' Double and the dates as Date.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function AccountFolioInsertData(ByVal fund As String, ByVal arncode As String, ByVal acno As String, ByVal email As String, ByVal pswd As String, ByVal fdt As String, ByVal tdt As String, ByVal detailed As String, ByVal flag As String) As String

    ''' <summary>
    ''' Takes Fund and acno and returns a String. GetMailID has the same keys but returns a DataSet.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function RegMailID(ByVal Fund As String, ByVal acno As String) As String

    ''' <summary>
    ''' Takes Pan after the five leading keys. getNotifications takes uid instead, so the investor
    ''' and distributor reads use different identifiers.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetNotifications_Distributor(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String) As String


    ''' <summary>
    ''' Takes Fund, ReqBy and Agent. Agent is a string, so the binding applies no format check to an
    ''' agent code.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetBrokerageDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal ReqBy As String, ByVal Agent As String) As String

    ''' <summary>
    ''' Takes UserId, Agent and FromDate. The device version key is spelled APKVER here, in upper
    ''' case.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetMailBackRequestStatus(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVER As String, ByVal UserId As String, ByVal Agent As String, ByVal FromDate As String) As String

    ''' <summary>
    ''' Takes SlNo and Flag. The notification row comes from SlNo, and the meaning of Flag's values
    ''' is fixed by the implementation.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function NotificationUpdateRead_Distributor(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal SlNo As String, ByVal Flag As String) As String

    ''' <summary>
    ''' Takes only IhNo after the five leading keys. TrackTransactionDetails also takes Ihno, plus
    ''' Fund, Status, SchemeDesc and TrDate.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetTransactionStatus(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal IhNo As String) As String

    ''' <summary>
    ''' Takes Fund, MobileNo and Msg. Msg is free text and must be percent-encoded to stay one key.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function SendMessageSMS(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal MobileNo As String, ByVal Msg As String) As String

    ''' <summary>
    ''' Takes Opt, Fund, SchemeType and Plntype only. These are the first four keys of
    ''' GetMasterNewpur, without its customfund, Scheme, Plan, Requid and Reqsource.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetMasterNewpur_All(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Opt As String, ByVal Fund As String, ByVal SchemeType As String, ByVal Plntype As String) As String


    ''' <summary>
    ''' A rename of any key here must be repeated on GetNAVGraph for one query string to keep
    ''' binding to both operations.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetNAVGraph_PrisavoMFS(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal flag As String) As String

    ''' <summary>
    ''' Takes Fund and Acno, the same two keys as verifypan.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetGuardianPanByFolio(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String) As String


    ''' <summary>
    ''' Has exitloadcalc's keys in the same order, except that the last is Trtype rather than
    ''' ttrtype, and names are capitalised.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ExitLoadCalculator_FundLevel(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As String, ByVal Units As String, ByVal Amount As String, ByVal Trdt As String, ByVal Trtype As String) As String

    ''' <summary>
    ''' Takes Fund, Name, Folio, Pan, Mobile, Email, Uid, Agent, customfund and InvDistFlag. A key
    ''' the client leaves out arrives as Nothing, so the implementation sees which search fields
    ''' were sent.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function InvestorSearch(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Name As String, ByVal Folio As String, ByVal Pan As String, ByVal Mobile As String, ByVal Email As String, ByVal Uid As String, ByVal Agent As String, ByVal customfund As String, ByVal InvDistFlag As String) As String

    ''' <summary>
    ''' Takes userid and email. Both are lower case, so this call uses a different key spelling from
    ''' the UserId used elsewhere.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Getemailassociate(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal userid As String, ByVal email As String) As String

    ''' <summary>
    ''' Takes ReqBy, FUND, Emailid, Folio, Pan, Soapwd, Soaflag, Broker, Brokermail, Userid,
    ''' LogInFlag, FromDate, ToDate and StmtFlag. SaveElssReport has the same keys in the same order
    ''' but with different letter case, such as Fund and SoaFlag.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetAccountStatement(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal ReqBy As String, ByVal FUND As String, ByVal Emailid As String, ByVal Folio As String, ByVal Pan As String, ByVal Soapwd As String, ByVal Soaflag As String, ByVal Broker As String, ByVal Brokermail As String, ByVal Userid As String, ByVal LogInFlag As String, ByVal FromDate As String, ByVal ToDate As String, ByVal StmtFlag As String) As String

    ''' <summary>
    ''' Takes Arn, SubArn and Fund. All three are strings, so the binding applies no format check to
    ''' ARN codes.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ArnSearch(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Arn As String, ByVal SubArn As String, ByVal Fund As String) As String

    ''' <summary>
    ''' Takes Fname, Lname, MailId, Hintqstn, HintAns, dob, mobile, userid, pwd, pan and ModuleName.
    ''' RegisterUser_Viaemailotp_New adds customfund at the end.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function RegisterUser_Viaemailotp(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fname As String, ByVal Lname As String, ByVal MailId As String, ByVal Hintqstn As String, ByVal HintAns As String, ByVal dob As String, ByVal mobile As String, ByVal userid As String, ByVal pwd As String, ByVal pan As String, ByVal ModuleName As String) As String

    ''' <summary>
    ''' The same keys as RegisterUser_Viaemailotp with customfund appended. A caller that omits it
    ''' still binds, with customfund as Nothing.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function RegisterUser_Viaemailotp_New(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fname As String, ByVal Lname As String, ByVal MailId As String, ByVal Hintqstn As String, ByVal HintAns As String, ByVal dob As String, ByVal mobile As String, ByVal userid As String, ByVal pwd As String, ByVal pan As String, ByVal ModuleName As String, ByVal customfund As String) As String

    ''' <summary>
    ''' Takes Fund, TrType, Folio, Ihno, Amount, Mobile, MsgTrType, OtpPin, ModuleName, Scheme,
    ''' Email and customfund. Amount is a string, so a value like 1000.50 reaches the implementation
    ''' unparsed.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function MultiRed_Otp(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal TrType As String, ByVal Folio As String, ByVal Ihno As String, ByVal Amount As String, ByVal Mobile As String, ByVal MsgTrType As String, ByVal OtpPin As String, ByVal ModuleName As String, ByVal Scheme As String, ByVal Email As String, ByVal customfund As String) As String

    ''' <summary>
    ''' Takes Uid, ModuleName and CustomFund. It is keyed by Uid, like getNotifications.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function AcceptTermsAndConditions(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Uid As String, ByVal ModuleName As String, ByVal CustomFund As String) As String


    ''' <summary>
    ''' Attribute order differs from most operations here, but WCF reads both attributes regardless
    ''' of order. Takes Pan, YearFlag and customfund. GetSipFundDetailsToday takes only Pan.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GetSipFundDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String, ByVal YearFlag As String, ByVal customfund As String) As String

    ''' <summary>
    ''' Takes Fund, Scheme, Amount, Ihno, TrType, SipSrtDt, SipEndDt and SipFlg. SipSrtDt is spelled
    ''' without the a, and Ktrack_UpdateScheduledTransactions uses the same spelling.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function CheckTransactionValidation(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Scheme As String, ByVal Amount As String, ByVal Ihno As String, ByVal TrType As String, ByVal SipSrtDt As String, ByVal SipEndDt As String, ByVal SipFlg As String) As String

    ''' <summary>
    ''' Takes AccountStatementByEmailId's keys with PAN inserted after EmailId and no optional
    ''' AccountStatementType. No admin keys are taken.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function ConsolidatedAccountStaement(ByVal StatementType As String, ByVal FromDate As String, ByVal ToDate As String, ByVal Password As String, ByVal EmailId As String, ByVal PAN As String, ByVal Period As String, ByVal AsOn As String, ByVal RequestIP As String) As String

    ''' <summary>
    ''' Takes Fund, Scheme, Plan, Acno, Ihno and ModuleName.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function SipNotAllowed(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Scheme As String, ByVal Plan As String, ByVal Acno As String, ByVal Ihno As String, ByVal ModuleName As String) As String

    ''' <summary>
    ''' Takes only CustomFund after the five leading keys.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GetDistMailbackList(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal CustomFund As String) As String

    ''' <summary>
    ''' Takes AgentCode and customfund. KtrackgoDashboard takes the same two keys with agentcode in
    ''' lower case.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function Dist_Dashboard(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal AgentCode As String, ByVal customfund As String) As String

    ''' <summary>
    ''' Takes Fund, TrType, Invname, Arn, transflag, customfund, invdistflag, requid and reqsource.
    ''' Ktrack_Dist_DetailedTransaction_new keeps only the first five.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function Ktrack_Dist_DetailedTransaction(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal TrType As String, ByVal Invname As String, ByVal Arn As String, ByVal transflag As String, ByVal customfund As String, ByVal invdistflag As String, ByVal requid As String, ByVal reqsource As String) As String

    ''' <summary>
    ''' Takes Fund, PAN, Agent and ModuleName. GetFoliosByPan takes Fund, PAN, Customfund and
    ''' ModuleName, so the investor and distributor reads differ in one key.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GetDistFoliobyPan(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal Agent As String, ByVal ModuleName As String) As String

    ''' <summary>
    ''' Takes UserId, Fund, StDt, EndDt, RepType, ARN, Pan, Freq, Zippwd and Acno. Zippwd is a
    ''' string in the URL, so it needs the same percent-encoding as other free text.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function SOAMailBackReport(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal UserId As String, ByVal Fund As String, ByVal StDt As String, ByVal EndDt As String, ByVal RepType As String, ByVal ARN As String, ByVal Pan As String, ByVal Freq As String, ByVal Zippwd As String, ByVal Acno As String) As String

    ''' <summary>
    ''' Takes only the five leading keys.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GetDistPostQryData(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String) As String

    ''' <summary>
    ''' Takes only Agent after the five leading keys. GetDistributorDetails takes UserId and Agent.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function KTRACK_DFW_LANDING_PAGE(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Agent As String) As String

    ''' <summary>
    ''' Takes UserId and Agent.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GetDistributorDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal UserId As String, ByVal Agent As String) As String

    ''' <summary>
    ''' Takes ToEmail and Amount. Amount is a string, so currency formatting is left to the
    ''' implementation.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function TestMailForCurrency(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal ToEmail As String, ByVal Amount As String) As String

    ''' <summary>
    ''' Takes ARN, AllFavFlag and customfund. DistSavefavourite writes favourites with AgentCode and
    ''' FavFlag, so its key names differ from this read.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Dist_AllClientDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal ARN As String, ByVal AllFavFlag As String, ByVal customfund As String) As String


    ''' <summary>
    ''' Takes only EID and ENAME, with no admin keys.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function TestAPI(ByVal EID As String, ByVal ENAME As String) As String


    ''' <summary>
    ''' InsertMailBackSOARequestByPanRpt's keys plus fromdate and todate. Ktrack_NetWorthPortfolio
    ''' takes exactly these eight keys after the five leading ones.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function InsertMailBackSOARequestByPanRpt_new(ByVal funds As String, ByVal pan As String, ByVal pswd As String, ByVal myIp As String, ByVal pagetype As String, ByVal emailid As String, ByVal fromdate As String, ByVal todate As String) As String

    ''' <summary>
    ''' Takes only Pan. GetSipFundDetails adds YearFlag and customfund.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GetSipFundDetailsToday(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String) As String

    ''' <summary>
    ''' Takes Ihno, DateNotification, NotificationFlag, onedayNotificationFlag,
    ''' twodaysNotificationFlag, Timestamp and UserId. Timestamp is a string, so its format is
    ''' whatever the client sends. GetSipNotifications reads back by Ihno alone.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function SipDetailNotifications(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Ihno As String, ByVal DateNotification As String, ByVal NotificationFlag As String, ByVal onedayNotificationFlag As String, ByVal twodaysNotificationFlag As String, ByVal Timestamp As String, ByVal UserId As String) As String

    ''' <summary>
    ''' Takes only Ihno after the five leading keys.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GetSipNotifications(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Ihno As String) As String


    ''' <summary>
    ''' Takes Fund, Ihno, Status, SchemeDesc and TrDate. SchemeDesc is free text and must be
    ''' percent-encoded.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function TrackTransactionDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Ihno As String, ByVal Status As String, ByVal SchemeDesc As String, ByVal TrDate As String) As String

    ''' <summary>
    ''' Takes AgentCode, InvPan, FavFlag and Name.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function DistSavefavourite(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal AgentCode As String, ByVal InvPan As String, ByVal FavFlag As String, ByVal Name As String) As String

    ''' <summary>
    ''' Takes Search_text, Uid and InvDistFlag. Search_text is free text, so spaces and &amp; must
    ''' be encoded for the value to bind whole.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function VoiceSearch(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Search_text As String, ByVal Uid As String, ByVal InvDistFlag As String) As String

    ''' <summary>
    ''' Takes Fund and IhNo.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GetNotificationData(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal IhNo As String) As String


    ''' <summary>
    ''' Takes Fund, ARN, Pan and BankAcNo.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GetBankManadateFunds(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal ARN As String, ByVal Pan As String, ByVal BankAcNo As String) As String

    ''' <summary>
    ''' Takes Pan, Bank, DistFlag and Entby. Bank is one string, so any bank fields must be packed
    ''' into it by the client.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function SaveNctBankCorrection(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String, ByVal Bank As String, ByVal DistFlag As String, ByVal Entby As String) As String



    ''' <summary>
    ''' Declares the same keys as GetAccountStatement, ReqBy through StmtFlag in the same order,
    ''' with different letter case in several of them.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function SaveElssReport(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal ReqBy As String, ByVal Fund As String, ByVal EmailId As String, ByVal Folio As String, ByVal Pan As String, ByVal Soapwd As String, ByVal SoaFlag As String, ByVal Broker As String, ByVal BrokerMail As String, ByVal UserId As String, ByVal LoginFlag As String, ByVal FromDate As String, ByVal ToDate As String, ByVal StmtFlag As String) As String


    ''' <summary>
    ''' Takes Pan and BankAcnoifsccode. The account number and IFSC arrive as one string, so how
    ''' they are combined is decided by the implementation.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GetEmailMobile(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String, ByVal BankAcnoifsccode As String) As String

    ''' <summary>
    ''' Takes UserId and LoginMode.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GetAIFUserInfo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal UserId As String, ByVal LoginMode As String) As String

    ''' <summary>
    ''' Takes a single params key after the five leading keys. Everything the bank change needs
    ''' arrives packed in that one string, which must be percent-encoded.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function SaveChangeBankDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal params As String) As String

    ''' <summary>
    ''' Ktrack_Dist_DetailedTransaction's first five keys only: Fund, TrType, Invname, Arn and
    ''' transflag.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Ktrack_Dist_DetailedTransaction_new(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal TrType As String, ByVal Invname As String, ByVal Arn As String, ByVal transflag As String) As String


    ''' <summary>
    ''' Takes Ref_type followed by splrpt's keys without refno, and returns a String, where splrpt
    ''' returns a DataSet.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Insertcapitalgainsbyemailid_new(ByVal Ref_type As String, ByVal fund As String, ByVal stDt As String, ByVal endDt As String, ByVal reptype As String, ByVal distUid As String, ByVal distCode As String, ByVal Email As String, ByVal zippwd As String, ByVal reptypedesc As String, ByVal EncType As String, ByVal reportno As String, ByVal trtype As String) As String


    ''' <summary>
    ''' Takes only Pan after the five leading keys.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function CKYC_ClientRequest_pan(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String) As String

    ''' <summary>
    ''' Takes Fund and PAN, the same two keys as CheckFoliobyPAN.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function KtrackeKYCStatus(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String) As String


    ''' <summary>
    ''' Takes UserId, Flag, Pan and Customfund.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function KycProfilePercentage(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal UserId As String, ByVal Flag As String, ByVal Pan As String, ByVal Customfund As String) As String

    ''' <summary>
    ''' Takes Fund, Agentcode and UserId.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetDistributorAUM(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Agentcode As String, ByVal UserId As String) As String


    ''' <summary>
    ''' Takes InvName, InvEmail, InvPan, InvMobile, DistName, DistUserId, Url, ArnCode, InvFund,
    ''' InvDistFlag and customfund. Url must be percent-encoded, since its own ? and &amp; would
    ''' otherwise split it into extra keys.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Send_eKYCMail(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal InvName As String, ByVal InvEmail As String, ByVal InvPan As String, ByVal InvMobile As String, ByVal DistName As String, ByVal DistUserId As String, ByVal Url As String, ByVal ArnCode As String, ByVal InvFund As String, ByVal InvDistFlag As String, ByVal customfund As String) As String


    ''' <summary>
    ''' Takes the five leading keys and then exactly the keys of
    ''' InsertMailBackSOARequestByPanRpt_new, funds through todate.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Ktrack_NetWorthPortfolio(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal funds As String, ByVal pan As String, ByVal pswd As String, ByVal myIp As String, ByVal pagetype As String, ByVal emailid As String, ByVal fromdate As String, ByVal todate As String) As String

    ''' <summary>
    ''' Takes only UserId. Ktrack_ScheduledTransactions takes the same single key.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ktrack_frequent_mailback_request(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal UserId As String) As String


    ''' <summary>
    ''' Takes only UserId. Ktrack_UpdateScheduledTransactions adds the keys that identify and change
    ''' one entry.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Ktrack_ScheduledTransactions(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal UserId As String) As String
    ''' <summary>
    ''' Takes UserId, Fund, Ihno, Amount, PayMode, Frequency, CycleDay, Inst_Paymode, STPSWP_type,
    ''' SipSrtDt, SipEnddt and NoOfInstallments. The end-date key is SipEnddt here but SipEndDt in
    ''' CheckTransactionValidation.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Ktrack_UpdateScheduledTransactions(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal UserId As String, ByVal Fund As String, ByVal Ihno As String, ByVal Amount As String, ByVal PayMode As String, ByVal Frequency As String, ByVal CycleDay As String, ByVal Inst_Paymode As String, ByVal STPSWP_type As String, ByVal SipSrtDt As String, ByVal SipEnddt As String, ByVal NoOfInstallments As String) As String
    ''' <summary>
    ''' Takes Fund, Agent, Ihno, Trtype, Pan, Folio, Uid and Invdistflag.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Ktrack_Dist_SipCancellation(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Agent As String, ByVal Ihno As String, ByVal Trtype As String, ByVal Pan As String, ByVal Folio As String, ByVal Uid As String, ByVal Invdistflag As String) As String

    ''' <summary>
    ''' Takes Fund, Scheme, Trtype, Frequency, Amount and noofinstallments, all as strings.
    ''' Comparisons with a minimum amount therefore happen in the implementation.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Ktrack_GetMinAmt(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Scheme As String, ByVal Trtype As String, ByVal Frequency As String, ByVal Amount As String, ByVal noofinstallments As String) As String


    ''' <summary>
    ''' Takes Pan, FromDate, ToDate, Ip and Period.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function DividendSummaryReport(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String, ByVal FromDate As String, ByVal ToDate As String, ByVal Ip As String, ByVal Period As String) As String

    ''' <summary>
    ''' Takes Fund, UserId, Pwd, ModuleName and CustomFund.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function FirstUpdatePassword(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal UserId As String, ByVal Pwd As String, ByVal ModuleName As String, ByVal CustomFund As String) As String


    ''' <summary>
    ''' Takes Mobile, Opt, UserId and Customfund. Opt is a string, so its accepted values are set by
    ''' the implementation.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function WhatsAppOptsave(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Mobile As String, ByVal Opt As String, ByVal UserId As String, ByVal Customfund As String) As String

    ''' <summary>
    ''' Takes DateVal, UserId, AgentCode and customfund. ktrackGetSipAum takes the same keys without
    ''' DateVal.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function KtrackDistAumSummary(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal DateVal As String, ByVal UserId As String, ByVal AgentCode As String, ByVal customfund As String) As String


    ''' <summary>
    ''' Takes UserId, AgentCode and customfund.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ktrackGetSipAum(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal UserId As String, ByVal AgentCode As String, ByVal customfund As String) As String

    ''' <summary>
    ''' Takes twenty-six keys from mobNo through whatsappflag. apiHeader is one of them, so any
    ''' header value the implementation uses arrives in the URL like every other key.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Ktarck_CheckWhatsappMessage(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal mobNo As String, ByVal msgType As String, ByVal source As String, ByVal tmpltName As String, ByVal locale As String, ByVal policy As String, ByVal invDistFlag As String, ByVal entDate As String, ByVal ihno As String, ByVal amount As String, ByVal apiHeader As String, ByVal fund As String, ByVal trtype As String, ByVal folio As String, ByVal scheme As String, ByVal toscheme As String, ByVal untamtflag As String, ByVal umrno As String, ByVal bankname As String, ByVal urn As String, ByVal whatsappflag As String) As String

    ''' <summary>
    ''' Takes IFSC, AccountNo, MobileNo, PAN and InvestorName, with no admin keys. Ktrack_PennyDrop
    ''' has the same five plus the leading keys, UserId, Fund and CustomFund.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function PennyDrop(ByVal IFSC As String, ByVal AccountNo As String, ByVal MobileNo As String, ByVal PAN As String, ByVal InvestorName As String) As String

    ''' <summary>
    ''' Takes IFSCcode, bnkacno, custno, Mobileno and PAN and returns a DataSet. Pennydropupdate
    ''' shares IFSCcode and bnkacno.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function PennydropValidate(ByVal IFSCcode As String, ByVal bnkacno As String, ByVal custno As String, ByVal Mobileno As String, ByVal PAN As String) As DataSet

    ''' <summary>
    ''' Takes IFSCcode, bnkacno, beneeficaryname and status and returns a DataSet. The name key is
    ''' spelled beneeficaryname, and clients must match it exactly.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Pennydropupdate(ByVal IFSCcode As String, ByVal bnkacno As String, ByVal beneeficaryname As String, ByVal status As String) As DataSet

    ''' <summary>
    ''' Takes Fund and AgentCode. Ktrack_GetAgentName_Taltevia takes only AgentCode.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ktrack_getAgentName(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal AgentCode As String) As String

    ''' <summary>
    ''' Takes Pan, CustomFund, ModuleName and UserId. ValidateuserbyPANFOLIOBANK inserts Fund, Folio
    ''' and Bank after Pan.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ValidatePAN(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String, ByVal CustomFund As String, ByVal ModuleName As String, ByVal UserId As String) As String

    ''' <summary>
    ''' ValidatePAN's keys with Fund, Folio and Bank added after Pan.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ValidateuserbyPANFOLIOBANK(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Pan As String, ByVal Fund As String, ByVal Folio As String, ByVal Bank As String, ByVal CustomFund As String, ByVal ModuleName As String, ByVal UserId As String) As String


    ''' <summary>
    ''' Takes Frequency and UserId. Dashboard_Krackgo_New drops UserId and adds fund, trdate,
    ''' branch, requid and reqsource before Frequency.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Dashboard_Krackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Frequency As String, ByVal UserId As String) As String

    ''' <summary>
    ''' Takes fund, trdate, branch, requid, reqsource and Frequency.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Dashboard_Krackgo_New(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String, ByVal trdate As String, ByVal branch As String, ByVal requid As String, ByVal reqsource As String, ByVal Frequency As String) As String

    ''' <summary>
    ''' Takes Fund, Acno and DateVal. DateVal is a string, so its date format is not checked by the
    ''' binding.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function ComputeCost_Acl_Ktrackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String, ByVal DateVal As String) As String

    ''' <summary>
    ''' Takes Fund, Branch and Pan.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function PANFolio_Ktrackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Branch As String, ByVal Pan As String) As String

    ''' <summary>
    ''' Takes GetAccountStatement_ByACno's values under the names Sch, Pln, Opt, Fromdate, Todate,
    ''' Detailed and others, then adds MailBack and MailId. InsertAcst_Ktrackgo_New declares exactly
    ''' these keys.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function InsertAcst_Ktrackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String, ByVal Sch As String, ByVal Pln As String, ByVal Opt As String, ByVal Userid As String, ByVal Fromdate As String, ByVal Todate As String, ByVal Remarks As String, ByVal Detailed As String, ByVal Refno As String, ByVal Requestedby As String, ByVal IdProof As String, ByVal IdproofSubmitted As String, ByVal Source As String, ByVal Macid As String, ByVal Macip As String, ByVal Branch As String, ByVal Language As String, ByVal SoaType As String, ByVal MailBack As String, ByVal MailId As String) As String

    ''' <summary>
    ''' Takes Fund, UserId, Password, TPin, SessoinId, IpAddress and ErrNo. The session key is
    ''' spelled SessoinId. ErrNo is a ByVal input and returns nothing to the caller.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Login_mobile_Ktrackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal UserId As String, ByVal Password As String, ByVal TPin As String, ByVal SessoinId As String, ByVal IpAddress As String, ByVal ErrNo As String) As String

    ''' <summary>
    ''' Takes Fund and Acno, the same keys as verifypan.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ValidAcnoCheck_Ktrackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String) As String

    ''' <summary>
    ''' Takes Fund and Acno.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function Getmobilenobyfolio_Ktrackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String) As String

    ''' <summary>
    ''' Takes UserId and CustomFund.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function Ktrack_registration_Customfund(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal UserId As String, ByVal CustomFund As String) As String


    ''' <summary>
    ''' Takes Fund, Pan, Acno, Userid, Customfund and Modulename.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GetProfileDataViaPan(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Pan As String, ByVal Acno As String, ByVal Userid As String, ByVal Customfund As String, ByVal Modulename As String) As String

    ''' <summary>
    ''' Takes Fund, Acno and Pan.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetSchemes_Ktrackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String, ByVal Pan As String) As String
    ''' <summary>
    ''' Takes Fund and Folio, the same two keys as GetAssetclass.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetFolioDetailsByFund(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Folio As String) As String


    ''' <summary>
    ''' Takes Fund and Folio.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Visualimpaire_Save(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Folio As String) As String

    ''' <summary>
    ''' Takes Email, Mobile, OTP, CustomFund, ModuleName, UserId and AutoRead.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function SendOTP_EmailandMob(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Email As String, ByVal Mobile As String, ByVal OTP As String, ByVal CustomFund As String, ByVal ModuleName As String, ByVal UserId As String, ByVal AutoRead As String) As String


    ''' <summary>
    ''' Takes UserId, Name, Mobile, Rating, Comment, Version and RedirectionFlag. InvestorAppRating
    ''' takes uid, Rating and Comment. Rating is a string in both, so the binding does not check its
    ''' range.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function KtrackTrxnRatingSave(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal UserId As String, ByVal Name As String, ByVal Mobile As String, ByVal Rating As String, ByVal Comment As String, ByVal Version As String, ByVal RedirectionFlag As String) As String

    ''' <summary>
    ''' Takes Fund, Acno, Limit, Pan and UserId. Limit is a string, so a value like 50000 is not
    ''' parsed by the binding.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function KtrackRedLimitSave(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String, ByVal Limit As String, ByVal Pan As String, ByVal UserId As String) As String

    ''' <summary>
    ''' Takes email, content and credential, with no admin keys. content must be percent-encoded to
    ''' stay one key.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function testmail(ByVal email As String, ByVal content As String, ByVal credential As String) As String

    ''' <summary>
    ''' Takes Fund and Acno.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Ktrack_Invdetailsbyfolio(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String) As String

    ''' <summary>
    ''' Takes Fund, Trdate, Todate, Branch, InvStatus and BtnFlag.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Objection_Ktrackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Trdate As String, ByVal Todate As String, ByVal Branch As String, ByVal InvStatus As String, ByVal BtnFlag As String) As String

    ''' <summary>
    ''' DepositSlip_Ktrackgo's keys plus email at the end.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function DepositSlip_Ktrackgo_Test(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Trdate As String, ByVal Branch As String, ByVal RefNo As String, ByVal email As String) As String

    ''' <summary>
    ''' Takes Fund, Trdate, Branch and RefNo.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function DepositSlip_Ktrackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Trdate As String, ByVal Branch As String, ByVal RefNo As String) As String

    ''' <summary>
    ''' Takes TrType, RefNo, PaymentType, BankId, Upi_OrderId, UserId and Fund. Compared with
    ''' ShowpurchaseconfirmationData it drops ModuleName and adds the payment keys.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function ShowTrxnConfirmationData(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal TrType As String, ByVal RefNo As String, ByVal PaymentType As String, ByVal BankId As String, ByVal Upi_OrderId As String, ByVal UserId As String, ByVal Fund As String) As String

    ''' <summary>
    ''' Takes Fund, plan, scheme, acno, pauseihno, sipregihno, freq, sipstdt, sipenddt,
    ''' pausesipstdt, pausesipenddt, amt and reportingdt. All dates are strings, so comparing the
    ''' pause window with the SIP period is left to the implementation.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function SIPPauseVAlidation(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal plan As String, ByVal scheme As String, ByVal acno As String, ByVal pauseihno As String, ByVal sipregihno As String, ByVal freq As String, ByVal sipstdt As String, ByVal sipenddt As String, ByVal pausesipstdt As String, ByVal pausesipenddt As String, ByVal amt As String, ByVal reportingdt As String) As String

    ''' <summary>
    ''' Takes SrtDt, Count and Fund. Count is a string, so a value like 3 is parsed, if at all, by
    ''' the implementation.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function PauseSIPEnddateDecider(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal SrtDt As String, ByVal Count As String, ByVal Fund As String) As String

    ''' <summary>
    ''' Takes Fund, acno and trtype, the lower-case form of GetSchemebyACno's keys.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GetSchemesPauseSIPCancellation(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal acno As String, ByVal trtype As String) As String

    ''' <summary>
    ''' Takes old and new scheme, plan and option, acno, cycle and distributor keys, sipstdt,
    ''' sipenddt, sipamt, sipfreq, chqtype, chqbank, noofinst, invdistflag and customfund.
    ''' SIPCancelSave shares many of these keys but has a single scheme, plan and option.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function SIPPause(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal oldscheme As String, ByVal oldplan As String, ByVal newscheme As String, ByVal newplan As String, ByVal oldoption As String, ByVal newoption As String, ByVal acno As String, ByVal trdate As String, ByVal branch As String, ByVal trtype As String, ByVal lname As String, ByVal entby As String, ByVal ihno As String, ByVal refno As String, ByVal batchno As String, ByVal rcpno As String, ByVal appldt As String, ByVal termdt As String, ByVal cycledtpart As String, ByVal cycleihno As String, ByVal amt As String, ByVal remarks As String, ByVal barcode As String, ByVal slno As String, ByVal mobile As String, ByVal subTrType As String, ByVal allotmentFlag As String, ByVal dpid As String, ByVal clientid As String, ByVal cmlflag As String, ByVal distributorid As String, ByVal subBrokerCode As String, ByVal sipstdt As String, ByVal sipenddt As String, ByVal sipamt As String, ByVal sipfreq As String, ByVal chqtype As String, ByVal chqbank As String, ByVal noofinst As String, ByVal invdistflag As String, ByVal customfund As String) As String

    ''' <summary>
    ''' Takes Fund, Userid, Type, Lang and CustomFund.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetTranslationData(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Userid As String, ByVal Type As String, ByVal Lang As String, ByVal CustomFund As String) As String

    ''' <summary>
    ''' Takes Fund, ihno, customfund and uid.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetSIPPauseDate(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal ihno As String, ByVal customfund As String, ByVal uid As String) As String

    ''' <summary>
    ''' Takes Fund, i_userid, intRefno and Acno.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Whatsapp_PrintAccountStatement(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal i_userid As String, ByVal intRefno As String, ByVal Acno As String) As String


    ''' <summary>
    ''' Declares exactly InsertAcst_Ktrackgo's keys in the same order. A key change on either must
    ''' be repeated on the other to keep one query string valid for both.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function InsertAcst_Ktrackgo_New(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Acno As String, ByVal Sch As String, ByVal Pln As String, ByVal Opt As String, ByVal Userid As String, ByVal Fromdate As String, ByVal Todate As String, ByVal Remarks As String, ByVal Detailed As String, ByVal Refno As String, ByVal Requestedby As String, ByVal IdProof As String, ByVal IdproofSubmitted As String, ByVal Source As String, ByVal Macid As String, ByVal Macip As String, ByVal Branch As String, ByVal Language As String, ByVal SoaType As String, ByVal MailBack As String, ByVal MailId As String) As String
    ''' <summary>
    ''' PennyDrop's five keys plus the leading keys, UserId, Fund and CustomFund.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function Ktrack_PennyDrop(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal IFSC As String, ByVal AccountNo As String, ByVal MobileNo As String, ByVal PAN As String, ByVal InvestorName As String, ByVal UserId As String, ByVal Fund As String, ByVal CustomFund As String) As String

    ''' <summary>
    ''' Takes Fund, PAN, uid, customfund and acno. GetuserinfoNonlogin has the same keys, with Acno
    ''' capitalised.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function CheckPANAotm(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal uid As String, ByVal customfund As String, ByVal acno As String) As String

    ''' <summary>
    ''' Takes Fund, PAN, uid, customfund and Acno.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetuserinfoNonlogin(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal PAN As String, ByVal uid As String, ByVal customfund As String, ByVal Acno As String) As String

    ''' <summary>
    ''' Takes Fund, LoginRef, Oldpassword, Newpassword, FromIP and Errno.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function PasswordUpdate_Ktrackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal LoginRef As String, ByVal Oldpassword As String, ByVal Newpassword As String, ByVal FromIP As String, ByVal Errno As String) As String

    ''' <summary>
    ''' Takes Fund, usertype, tpin, sessionid, Ipadd, Userid and password. Login_mobile_Ktrackgo
    ''' carries similar values under different names, such as TPin, SessoinId and IpAddress.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ValidateLogin_Ktrackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal usertype As String, ByVal tpin As String, ByVal sessionid As String, ByVal Ipadd As String, ByVal Userid As String, ByVal password As String) As String

    ''' <summary>
    ''' Takes fund, branch, password and errno.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function IsPasswordmatch_Ktrackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String, ByVal branch As String, ByVal password As String, ByVal errno As String) As String

    ''' <summary>
    ''' Takes fund, requid and reqsource.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GetNCTKtrackgo(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String, ByVal requid As String, ByVal reqsource As String) As String

    ''' <summary>
    ''' Takes twenty-three keys in lower-case style, from fund through BankName. txnamount and
    ''' siamount are strings, so decimal amounts reach the implementation unparsed.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function enachregdbilldesk(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal fund As String, ByVal name As String, ByVal email As String, ByVal contact As String, ByVal bank_code As String, ByVal bank_acno As String, ByVal bank_ifsc As String, ByVal userid As String, ByVal pan As String, ByVal txnamount As String, ByVal startdate As String, ByVal enddate As String, ByVal siamount As String, ByVal InvDistFlag As String, ByVal arncode As String, ByVal modulename As String, ByVal requid As String, ByVal reqsource As String, ByVal branch As String, ByVal customfund As String, ByVal acno As String, ByVal frequency As String, ByVal BankName As String) As String

    ''' <summary>
    ''' Takes ihno, modulename, requid and reqsource.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GetEnachFunds(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal ihno As String, ByVal modulename As String, ByVal requid As String, ByVal reqsource As String) As String

    ''' <summary>
    ''' Takes fund, pan, modulename, requid and reqsource.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetinvBankDetailsBypan(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal fund As String, ByVal pan As String, ByVal modulename As String, ByVal requid As String, ByVal reqsource As String) As String

    ''' <summary>
    ''' Takes pan, customfund, acno, profilefolioflag, requid and reqsource.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Checkprofilecompletion(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal pan As String, ByVal customfund As String, ByVal acno As String, ByVal profilefolioflag As String, ByVal requid As String, ByVal reqsource As String) As String

    ''' <summary>
    ''' Takes only pan after the five leading keys.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function Ktrack_GetNCTNomineeDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal pan As String) As String

    ''' <summary>
    ''' Takes fund, acno, pan, name, type and slno.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function NCTNomineeDelete(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String, ByVal acno As String, ByVal pan As String, ByVal name As String, ByVal type As String, ByVal slno As String) As String

    ''' <summary>
    ''' Nominee 1 uses nom-prefixed keys with no number, such as nomname, while nominees 2 and 3 use
    ''' nom2 and nom3. Nominees 2 and 3 each have a pan key that nominee 1 lacks, and the order of
    ''' their address, dob and country keys differs. Three primaryflag keys close the list.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function NCTNomineeSave(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String, ByVal acno As String, ByVal pan As String, ByVal nomname As String, ByVal nomrelation As String, ByVal nomadd1 As String, ByVal nomadd2 As String, ByVal nomadd3 As String, ByVal nomcity As String, ByVal nomstate As String, ByVal nomdob As String, ByVal nomcountry As String, ByVal nompin As String, ByVal slno As String, ByVal nomguardianpan As String, ByVal nomguardianname As String, ByVal nomper As String, ByVal type1 As String, ByVal nom2name As String, ByVal nom2relation As String, ByVal nom2add1 As String, ByVal nom2add2 As String, ByVal nom2add3 As String, ByVal nom2city As String, ByVal nom2state As String, ByVal nom2country As String, ByVal nom2pin As String, ByVal nom2dob As String, ByVal nom2pan As String, ByVal nom2guardianname As String, ByVal nom2guardianpan As String, ByVal nom2per As String, ByVal type2 As String, ByVal nom3name As String, ByVal nom3relation As String, ByVal nom3add1 As String, ByVal nom3add2 As String, ByVal nom3add3 As String, ByVal nom3city As String, ByVal nom3state As String, ByVal nom3country As String, ByVal nom3pin As String, ByVal nom3dob As String, ByVal nom3pan As String, ByVal nom3guardianname As String, ByVal nom3guardianpan As String, ByVal nom3per As String, ByVal type3 As String, ByVal primaryflag1 As String, ByVal primaryflag2 As String, ByVal primaryflag3 As String) As String


    ''' <summary>
    ''' Takes agentcode and customfund, the same keys as Dist_Dashboard apart from case.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function KtrackgoDashboard(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal agentcode As String, ByVal customfund As String) As String

    ''' <summary>
    ''' Takes fund and customfund.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GetNFOSchemes(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String, ByVal customfund As String) As String

    ''' <summary>
    ''' Takes fund, scheme, userid, invdistflag, arncode, subarn, subbroker, euinflag and euincode.
    ''' SendNFOLink_ITI takes no parameters at all.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function SendNFOLink(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String, ByVal scheme As String, ByVal userid As String, ByVal invdistflag As String, ByVal arncode As String, ByVal subarn As String, ByVal subbroker As String, ByVal euinflag As String, ByVal euincode As String) As String

    ''' <summary>
    ''' Takes fund, assetclass and ftype.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function MyTriggertoschemes(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String, ByVal assetclass As String, ByVal ftype As String) As String


    ''' <summary>
    ''' Carries ten numbered pairs, indxfallper1 with indxfallamt1 through indxfallper10 with
    ''' indxfallamt10, among its other keys. An unused pair arrives as Nothing when the client omits
    ''' it. Effromdt and Eftodt bound the trigger period as strings.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function SaveMyTriggerSTPDetails(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String, ByVal fscheme As String, ByVal fplan As String, ByVal foption As String, ByVal facno As String, ByVal tscheme As String, ByVal tplan As String, ByVal toption As String, ByVal tacno As String, ByVal indextype As String, ByVal entby As String, ByVal applrecdt As String, ByVal rcpno As String, ByVal trgihno As String, ByVal indxfallper1 As String, ByVal indxfallamt1 As String, ByVal indxfallper2 As String, ByVal indxfallamt2 As String, ByVal indxfallper3 As String, ByVal indxfallamt3 As String, ByVal indxfallper4 As String, ByVal indxfallamt4 As String, ByVal indxfallper5 As String, ByVal indxfallamt5 As String, ByVal indxfallper6 As String, ByVal indxfallamt6 As String, ByVal indxfallper7 As String, ByVal indxfallamt7 As String, ByVal indxfallper8 As String, ByVal indxfallamt8 As String, ByVal indxfallper9 As String, ByVal indxfallamt9 As String, ByVal indxfallper10 As String, ByVal indxfallamt10 As String, ByVal Effromdt As String, ByVal Eftodt As String, ByVal autostptype As String, ByVal agent As String, ByVal euin As String, ByVal subbroker As String, ByVal arnsubBrokerCode As String, ByVal branch As String, ByVal barcode As String, ByVal slno As String, ByVal NumofTimes As String, ByVal CancelReason As String, ByVal imagepath As String, ByVal Trtype As String) As String


    ''' <summary>
    ''' Takes fund, acno, trtype, branch, assetclass, planmode, plandivtype and errno.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetSchemeDetailsByFolio(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal fund As String, ByVal acno As String, ByVal trtype As String, ByVal branch As String, ByVal assetclass As String, ByVal planmode As String, ByVal plandivtype As String, ByVal errno As String) As String

    ''' <summary>
    ''' Takes no parameters, so any query string is ignored.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function SendNFOLink_ITI() As String

    ''' <summary>
    ''' Takes Ref_type, trno and OutPutFlag.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Ktrack_WB99_GetNextRefno_Cons(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Ref_type As String, ByVal trno As String, ByVal OutPutFlag As String) As String


    ''' <summary>
    ''' Takes i_can, i_fromdate, i_todate, i_password, i_status, i_reqip, i_detailed and i_source,
    ''' and returns a String. InsertCanBaseAccountStmt shares five of these keys but returns a
    ''' DataSet.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Ktrack_mailer_cannogetdata(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_can As String, ByVal i_fromdate As String, ByVal i_todate As String, ByVal i_password As String, ByVal i_status As String, ByVal i_reqip As String, ByVal i_detailed As String, ByVal i_source As String) As String

    ''' <summary>
    ''' splrpt's keys in upper case plus PAN and i_detailed, after the five leading keys.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function Ktrack_KARVYMFS_247SPLREPORTS_INSERT(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal FUND As String, ByVal STDT As String, ByVal ENDDT As String, ByVal REPTYPE As String, ByVal DISTUID As String, ByVal DISTCODE As String, ByVal REFNO As String, ByVal EMAIL As String, ByVal ZIPPWD As String, ByVal REPTYPEDESC As String, ByVal ENCTYPE As String, ByVal REPORTNO As String, ByVal TRTYPE As String, ByVal PAN As String, ByVal i_detailed As String) As String

    ''' <summary>
    ''' Takes i_TrType, i_Appno, i_PAN, i_Acno, i_Chqno and fund. i_Acno is a string here, so a
    ''' value like 00123 keeps its zeros, unlike the Int64 acno of
    ''' InsertMailBackSOARequestInvestorStatus.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function KtrackKarvymfsTransactionsStatus(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_TrType As String, ByVal i_Appno As String, ByVal i_PAN As String, ByVal i_Acno As String, ByVal i_Chqno As String, ByVal fund As String) As String

    ''' <summary>
    ''' Takes a single input key with no admin keys. input must be percent-encoded to arrive
    ''' unchanged.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function DecryptString(ByVal input As String) As String

    ''' <summary>
    ''' Takes uid, Rating and Comment.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function InvestorAppRating(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal uid As String, ByVal Rating As String, ByVal Comment As String) As String

    ''' <summary>
    ''' Takes pan and amt.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ktrack_taltevia_EB_amt_validation(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal pan As String, ByVal amt As String) As String

    ''' <summary>
    ''' Takes fund, pan and acno.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GetEnachBankByFolio(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal fund As String, ByVal pan As String, ByVal acno As String) As String

    ''' <summary>
    ''' Takes only the five leading keys, in lower case.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GetEnachFrequency(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String) As String

    ''' <summary>
    ''' Declares the same keys as DIST_ChkpanexistsinKRA_bkp02092021, i_pan, fund and userid.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function DIST_ChkpanexistsinKRA(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_pan As String, ByVal fund As String, ByVal userid As String) As String

    ''' <summary>
    ''' Declares the same keys as ChkpanexistsinKRA_bkp02092021, Fund, Userid, i_pan, Customfund and
    ''' Modulename.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function ChkpanexistsinKRA(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Userid As String, ByVal i_pan As String, ByVal Customfund As String, ByVal Modulename As String) As String

    ''' <summary>
    ''' Takes only i_ifsc after the five leading keys.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function ktrack_enach_bank_valid(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_ifsc As String) As String

    ''' <summary>
    ''' Takes only AgentCode. ktrack_getAgentName adds Fund.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function Ktrack_GetAgentName_Taltevia(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal AgentCode As String) As String

    ''' <summary>
    ''' Takes Fund, BroCode, SubBroCode, Euin, TrDate, OutFlag and AllowFlag.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function Ktrack_EUINValidation_Taltevia(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal BroCode As String, ByVal SubBroCode As String, ByVal Euin As String, ByVal TrDate As String, ByVal OutFlag As String, ByVal AllowFlag As String) As String

    ''' <summary>
    ''' Takes agentid, subbroker, euin, scheme, ipadd, customfund, plan and opt.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GenerateDistLinks(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal agentid As String, ByVal subbroker As String, ByVal euin As String, ByVal scheme As String, ByVal ipadd As String, ByVal customfund As String, ByVal plan As String, ByVal opt As String) As String

    ''' <summary>
    ''' Takes email, agent_pin, mobile, pan and arncode.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function SaveDist_EmpanelmentForm(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal email As String, ByVal agent_pin As String, ByVal mobile As String, ByVal pan As String, ByVal arncode As String) As String

    ''' <summary>
    ''' Takes fund, otp, mobile, email, arncode, active and ipadd. ValidateEmpanelOtp takes only
    ''' arncode and otp, so those two keys carry the same names in both calls.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GenerateEmpanelOtp(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal fund As String, ByVal otp As String, ByVal mobile As String, ByVal email As String, ByVal arncode As String, ByVal active As String, ByVal ipadd As String) As String

    ''' <summary>
    ''' Takes arncode and otp.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function ValidateEmpanelOtp(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal arncode As String, ByVal otp As String) As String

    ''' <summary>
    ''' The parameter list spans lines through VB's implicit continuation after each comma. It
    ''' carries distributor profile, bank, business-volume, nominee, exchange and AUM keys, ending
    ''' with customfund. Its length makes the host's URL limit the practical bound on a request.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function SaveAllDetails_Empanelment(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal agentcode As String, ByVal passedon As String, ByVal validupto As String, ByVal name As String, ByVal email As String, ByVal commadd As String, ByVal add2 As String, ByVal add3 As String,
       ByVal agent_state As String, ByVal agent_city As String, ByVal agent_pin As String, ByVal telno1 As String, ByVal telno2 As String,
       ByVal mobile As String, ByVal fax As String, ByVal agent_status As String, ByVal dtofKYDletter As String, ByVal bnk_name As String, ByVal branch As String, ByVal bnk_city As String,
       ByVal bnk_micr As String, ByVal bnk_accno As String, ByVal bnk_ifsc As String, ByVal bnk_acctype As String, ByVal pan As String, ByVal corporatePAN As String, ByVal dob As String, ByVal dateofIncorporation As String,
       ByVal educ_qualification As String, ByVal noofinvestors As String, ByVal cumulativetodate As String, ByVal lstoneyr As String, ByVal brkupAmountEquity As String, ByVal brkupAmountDebt As String, ByVal expectedBusinessCurrentFY As String, ByVal insurance As String,
       ByVal insuranceValue As String, ByVal fixedDeposit As String, ByVal fixedDepositVal As String, ByVal IPOs As String, ByVal IPOsVal As String, ByVal bonds As String, ByVal bondsVal As String, ByVal others As String,
       ByVal othersVal As String, ByVal distDueDiligenceA As String, ByVal distDueDiligenceB As String, ByVal distDueDiligenceC As String, ByVal AwardsAchievements As String, ByVal nominee_name As String, ByVal nomineedobifminor As String, ByVal relationship As String,
       ByVal guardianNameIfMinor As String, ByVal nominee_add As String, ByVal nominee_state As String, ByVal nominee_city As String, ByVal nominee_pin As String, ByVal termsAndConditionAccept As String, ByVal KYDLetter As String, ByVal gender As String,
       ByVal ServiceTaxNo As String, ByVal panpdf As String, ByVal BSESTAR As String, ByVal NSEMFSS As String, ByVal NSENMFII As String, ByVal ofcArea As String, ByVal noofcomputers As String, ByVal noofbranches As String,
       ByVal noofemployees As String, ByVal geographicalAreas As String, ByVal fundHouses As String, ByVal experience As String, ByVal totalnoofInvestors As String, ByVal totalnoofSubbrokers As String, ByVal equityAUM As String, ByVal debtAUM As String,
       ByVal totalAUM As String, ByVal experienceinBusiness As String, ByVal multiplepointpresence1 As String, ByVal multiplepointpresence2 As String, ByVal multiplepointpresence3 As String, ByVal multiplepointpresence4 As String, ByVal bnk_pincode As String, ByVal bnk_state As String,
       ByVal teleno4 As String, ByVal remarks As String, ByVal euin As String, ByVal amcbranch As String, ByVal rmname As String, ByVal customfund As String) As String

    ''' <summary>
    ''' Takes ifsc and micr. getBankdetailsByMICR takes only MICR and the two admin keys.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GetBankByIFSCorMICR(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal ifsc As String, ByVal micr As String) As String

    ''' <summary>
    ''' Takes ARNcode, PAN, Email, Mobileno and customfund.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function EvsaVik(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal ARNcode As String, ByVal PAN As String, ByVal Email As String, ByVal Mobileno As String, ByVal customfund As String) As String

    ''' <summary>
    ''' Takes fund, arncode, registration, bank and checker keys, then Euin, errorno, errormsg,
    ''' Ihno, AMC_Branch, rmname, Customfund, CDSL and NSDL. errorno and errormsg are ByVal inputs,
    ''' so no value comes back through them.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function Empanelment_AgentRegistration(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal fund As String, ByVal arncode As String, ByVal name As String, ByVal add1 As String, ByVal add2 As String, ByVal add3 As String, ByVal add4 As String, ByVal pincode As String, ByVal state As String, ByVal country As String, ByVal contactperson As String, ByVal email As String, ByVal mobile As String, ByVal pan As String, ByVal Validitydate As String, ByVal DOB As String, ByVal Status As String, ByVal Category As String, ByVal bnk_name As String, ByVal branch As String, ByVal bnk_city As String, ByVal bnk_accno As String, ByVal bnk_ifsc As String, ByVal bnk_acctype As String, ByVal AGENT_REGDT As String, ByVal AGENT_BRANCH As String, ByVal Checker_date As String, ByVal Paymode As String, ByVal CheckerIp As String, ByVal Hostname As String, ByVal Euin As String, ByVal errorno As String, ByVal errormsg As String, ByVal Ihno As String, ByVal AMC_Branch As String, ByVal rmname As String, ByVal Customfund As String, ByVal CDSL As String, ByVal NSDL As String) As String

    ''' <summary>
    ''' Takes Fund and Arncode.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ValidateArncode_Taltevia(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal Fund As String, ByVal Arncode As String) As String

    ''' <summary>
    ''' Takes IFSC, AccountNo, MobileNo, PAN, InvestorName, RequestType, Fund, Consent, APPID,
    ''' CustomFund and CustomFundCode. centdrip shares the first five and RequestType through APPID.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function ValidatePennyDrop(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal IFSC As String, ByVal AccountNo As String, ByVal MobileNo As String, ByVal PAN As String, ByVal InvestorName As String, ByVal RequestType As String, ByVal Fund As String, ByVal Consent As String, ByVal APPID As String, ByVal CustomFund As String, ByVal CustomFundCode As String) As String

    ''' <summary>
    ''' Its parameters use explicit underscore continuations. It takes ValidatePennyDrop's keys with
    ''' RequestKey inserted before RequestType, SessionID appended, and no CustomFund or
    ''' CustomFundCode.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function centdrip( _
                            ByVal Adminusername As String, _
                            ByVal Adminpassword As String, _
                            ByVal IMEI As String, _
                            ByVal OS As String, _
                            ByVal APKVer As String, _
                            ByVal IFSC As String, _
                            ByVal AccountNo As String, _
                            ByVal MobileNo As String, _
                            ByVal PAN As String, _
                            ByVal InvestorName As String, _
                            ByVal RequestKey As String, _
                            ByVal RequestType As String, _
                            ByVal Fund As String, _
                            ByVal Consent As String, _
                            ByVal APPID As String, _
                            ByVal SessionID As String) As String


    ''' <summary>
    ''' Takes only the five leading keys in lower case.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetCities(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String) As String

    ''' <summary>
    ''' Takes Fund, Ihno and Customfund. Ktrack_ReinitiateTransaction adds Trtype and Invdistflag.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function ShowpurchaseconfirmationData_reinitiate(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Ihno As String, ByVal Customfund As String) As String

    ''' <summary>
    ''' Takes Fund, Trtype, Ihno, Invdistflag and Customfund.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function Ktrack_ReinitiateTransaction(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal Fund As String, ByVal Trtype As String, ByVal Ihno As String, ByVal Invdistflag As String, ByVal Customfund As String) As String


    ''' <summary>
    ''' o_ihno, o_refno, o_batchno and o_errno are ByVal inputs. Whatever the implementation assigns
    ''' to them is discarded on return, so anything the caller must learn has to be in the returned
    ''' string. Clients send these keys like any other, or omit them and get Nothing.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function SavePurchaseDetails_Taltevia(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_fund As String, ByVal i_scheme As String, ByVal i_plan As String, ByVal i_option As String, ByVal i_appno As String, ByVal i_navdate As String, ByVal i_trtype As String, ByVal i_amount As String, ByVal i_macno As String, ByVal i_fname As String, ByVal i_mname As String, ByVal i_lname As String, ByVal i_email As String, ByVal i_mobileno As String, ByVal i_category As String, ByVal i_chqno As String, ByVal chqdt As String, ByVal chqbank As String, ByVal chqbranch As String, ByVal chqtype As String, ByVal i_chqcode As String, ByVal i_branch As String, ByVal i_depositdt As String, ByVal i_depslipno As String, ByVal i_depbankcode As String, ByVal i_depbankname As String, ByVal i_deposittype As String, ByVal i_remarks As String, ByVal i_coaflag As String, ByVal i_disitributorid As String, ByVal i_cuttime As String, ByVal i_entby As String, ByVal i_subBrokerCode As String, ByVal i_MOcode As String, ByVal i_ctdtr As String, ByVal o_ihno As String, ByVal o_refno As String, ByVal o_batchno As String, ByVal i_marketstatus As String, ByVal i_appldt As String, ByVal i_hvtoday As String, ByVal i_ddcharges As String, ByVal i_pangno As String, ByVal i_rcpno As String, ByVal i_multichqval As String, ByVal i_bnkacno As String, ByVal i_bnkacname As String, ByVal i_form6061 As String, ByVal i_mapin As String, ByVal i_pangno2 As String, ByVal i_pangno3 As String, ByVal i_panverify As String, ByVal i_bnkacctype As String, ByVal i_bnkadd1 As String, ByVal i_bnkadd2 As String, ByVal i_bnkadd3 As String, ByVal i_bnkcity As String, ByVal i_bnkpin As String, ByVal i_proxybrn As String, ByVal i_macid As String, ByVal i_options As String, ByVal i_salutation As String, ByVal i_dob As String, ByVal i_invgender As String, ByVal i_invadd1 As String, ByVal i_invadd2 As String, ByVal i_invadd3 As String, ByVal i_invcity As String, ByVal i_invstate As String, ByVal i_invcountry As String, ByVal i_invpin As String, ByVal i_invphone1 As String, ByVal i_invphone2 As String, ByVal i_invfax As String, ByVal i_jholder1 As String, ByVal i_jholder2 As String, ByVal i_jh1dob As String, ByVal i_jh2dob As String, ByVal i_jh1circle As String, ByVal i_jh2circle As String, ByVal i_divoption As String, ByVal i_paymode As String, ByVal i_redmode As String, ByVal i_genoccpn As String, ByVal i_genstatus As String, ByVal i_gencntctperson As String, ByVal i_genMOH As String, ByVal i_genguardian As String, ByVal i_genguardianDOB As String, ByVal i_pan2Form6061 As String, ByVal i_gencircle As String, ByVal i_pan3Form6061 As String, ByVal i_pan2Mapin As String, ByVal i_pan3Mapin As String, ByVal i_Nominee As String, ByVal i_NomRelation As String, ByVal i_NomDOB As String, ByVal i_nomadd1 As String, ByVal i_nomadd2 As String, ByVal i_nomadd3 As String, ByVal i_nomcity As String, ByVal i_nomstate As String, ByVal i_nompin As String, ByVal i_nriadd1 As String, ByVal i_nriadd2 As String, ByVal i_nriadd3 As String, ByVal i_nricity As String, ByVal i_nristate As String, ByVal i_nricountry As String, ByVal i_nripin As String, ByVal i_Donor As String, ByVal i_DonorCircle As String, ByVal i_DonorDob As String, ByVal i_Donoradd1 As String, ByVal i_Donoradd2 As String, ByVal i_Donoradd3 As String, ByVal i_Donorcity As String, ByVal i_Donorstate As String, ByVal i_Donorcountry As String, ByVal i_Donorpin As String, ByVal i_DonorEmail As String, ByVal i_DonorMobile As String, ByVal i_Donorphone1 As String, ByVal i_Donorphone2 As String, ByVal i_Donorfax As String, ByVal i_Assignee As String, ByVal i_AssigneeDob As String, ByVal i_Assigneeadd1 As String, ByVal i_Assigneeadd2 As String, ByVal i_Assigneeadd3 As String, ByVal i_Assigneecity As String, ByVal i_Assigneestate As String, ByVal i_Assigneepin As String, ByVal i_Altchild As String, ByVal i_Altcadd1 As String, ByVal i_Altcadd2 As String, ByVal i_Altcadd3 As String, ByVal i_Altccity As String, ByVal i_sipflag As String, ByVal i_sipstartdt As String, ByVal i_sipenddt As String, ByVal i_micrcode As String, ByVal i_ifsccode As String, ByVal i_guardianpan As String, ByVal i_nominee2 As String, ByVal i_NomRelation2 As String, ByVal i_NomDOB2 As String, ByVal i_nomadd21 As String, ByVal i_nomadd22 As String, ByVal i_nomadd23 As String, ByVal i_nomcity2 As String, ByVal i_nomstate2 As String, ByVal i_nompin2 As String, ByVal i_nominee3 As String, ByVal i_NomRelation3 As String, ByVal i_NomDOB3 As String, ByVal i_nomadd31 As String, ByVal i_nomadd32 As String, ByVal i_nomadd33 As String, ByVal i_nomcity3 As String, ByVal i_nomstate3 As String, ByVal i_nompin3 As String, ByVal i_Nominee1percentage As String, ByVal i_Nominee2percentage As String, ByVal i_Nominee3percentage As String, ByVal i_EUINno As String, ByVal i_EUINflag As String, ByVal i_EUINopt As String, ByVal i_EUINsubarncode As String, ByVal i_DPName As String, ByVal i_DPId As String, ByVal i_DPAcNo As String, ByVal i_DPOption As String, ByVal i_income As String, ByVal i_Occpn As String, ByVal FCountryofBirth As String, ByVal FNationality As String, ByVal FTaxResident As String, ByVal FForeignTaxId As String, ByVal SAnnualIncome As String, ByVal i_SOccpn As String, ByVal SCountryofBirth As String, ByVal SNationality As String, ByVal STaxResident As String, ByVal SForeignTaxId As String, ByVal TAnnualIncome As String, ByVal i_TOccpn As String, ByVal TCountryofBirth As String, ByVal TNationality As String, ByVal TTaxResident As String, ByVal TForeignTaxId As String, ByVal i_clientid As String, ByVal GAnnualIncome As String, ByVal GCountryofBirth As String, ByVal GNationality As String, ByVal GTaxResident As String, ByVal GForeignTaxId As String, ByVal FPEP As String, ByVal FRPEP As String, ByVal SPEP As String, ByVal SRPEP As String, ByVal TPEP As String, ByVal TRPEP As String, ByVal GPEP As String, ByVal GRPEP As String, ByVal i_nomGaurdian As String, ByVal i_nom2Gaurdian As String, ByVal i_nom3Gaurdian As String, ByVal i_invaadhaaruid As String, ByVal i_invPmistatus As String, ByVal i_Ckyc1 As String, ByVal i_Ckyc2 As String, ByVal i_Ckyc3 As String, ByVal i_gckyc As String, ByVal i_nomcountry As String, ByVal i_nom2country As String, ByVal i_nom3country As String, ByVal i_GoalAmount As String, ByVal i_Goalsip As String, ByVal o_errno As String, ByVal Invdistflag As String, ByVal CustomFund As String) As String

    ''' <summary>
    ''' This is SavePurchaseDetails_Taltevia plus i_urnno, i_frequency and i_noofinst. The same ByVal
    ''' rule applies to its o_ keys.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function SaveSIPPurchaseDetails_Taltevia(ByVal Adminusername As String, ByVal Adminpassword As String, ByVal IMEI As String, ByVal OS As String, ByVal APKVer As String, ByVal i_fund As String, ByVal i_scheme As String, ByVal i_plan As String, ByVal i_option As String, ByVal i_appno As String, ByVal i_navdate As String, ByVal i_trtype As String, ByVal i_amount As String, ByVal i_macno As String, ByVal i_fname As String, ByVal i_mname As String, ByVal i_lname As String, ByVal i_email As String, ByVal i_mobileno As String, ByVal i_category As String, ByVal i_chqno As String, ByVal chqdt As String, ByVal chqbank As String, ByVal chqbranch As String, ByVal chqtype As String, ByVal i_chqcode As String, ByVal i_branch As String, ByVal i_depositdt As String, ByVal i_depslipno As String, ByVal i_depbankcode As String, ByVal i_depbankname As String, ByVal i_deposittype As String, ByVal i_remarks As String, ByVal i_coaflag As String, ByVal i_disitributorid As String, ByVal i_cuttime As String, ByVal i_entby As String, ByVal i_subBrokerCode As String, ByVal i_MOcode As String, ByVal i_ctdtr As String, ByVal o_ihno As String, ByVal o_refno As String, ByVal o_batchno As String, ByVal i_marketstatus As String, ByVal i_appldt As String, ByVal i_hvtoday As String, ByVal i_ddcharges As String, ByVal i_pangno As String, ByVal i_rcpno As String, ByVal i_multichqval As String, ByVal i_bnkacno As String, ByVal i_bnkacname As String, ByVal i_form6061 As String, ByVal i_mapin As String, ByVal i_pangno2 As String, ByVal i_pangno3 As String, ByVal i_panverify As String, ByVal i_bnkacctype As String, ByVal i_bnkadd1 As String, ByVal i_bnkadd2 As String, ByVal i_bnkadd3 As String, ByVal i_bnkcity As String, ByVal i_bnkpin As String, ByVal i_proxybrn As String, ByVal i_macid As String, ByVal i_options As String, ByVal i_salutation As String, ByVal i_dob As String, ByVal i_invgender As String, ByVal i_invadd1 As String, ByVal i_invadd2 As String, ByVal i_invadd3 As String, ByVal i_invcity As String, ByVal i_invstate As String, ByVal i_invcountry As String, ByVal i_invpin As String, ByVal i_invphone1 As String, ByVal i_invphone2 As String, ByVal i_invfax As String, ByVal i_jholder1 As String, ByVal i_jholder2 As String, ByVal i_jh1dob As String, ByVal i_jh2dob As String, ByVal i_jh1circle As String, ByVal i_jh2circle As String, ByVal i_divoption As String, ByVal i_paymode As String, ByVal i_redmode As String, ByVal i_genoccpn As String, ByVal i_genstatus As String, ByVal i_gencntctperson As String, ByVal i_genMOH As String, ByVal i_genguardian As String, ByVal i_genguardianDOB As String, ByVal i_pan2Form6061 As String, ByVal i_gencircle As String, ByVal i_pan3Form6061 As String, ByVal i_pan2Mapin As String, ByVal i_pan3Mapin As String, ByVal i_Nominee As String, ByVal i_NomRelation As String, ByVal i_NomDOB As String, ByVal i_nomadd1 As String, ByVal i_nomadd2 As String, ByVal i_nomadd3 As String, ByVal i_nomcity As String, ByVal i_nomstate As String, ByVal i_nompin As String, ByVal i_nriadd1 As String, ByVal i_nriadd2 As String, ByVal i_nriadd3 As String, ByVal i_nricity As String, ByVal i_nristate As String, ByVal i_nricountry As String, ByVal i_nripin As String, ByVal i_Donor As String, ByVal i_DonorCircle As String, ByVal i_DonorDob As String, ByVal i_Donoradd1 As String, ByVal i_Donoradd2 As String, ByVal i_Donoradd3 As String, ByVal i_Donorcity As String, ByVal i_Donorstate As String, ByVal i_Donorcountry As String, ByVal i_Donorpin As String, ByVal i_DonorEmail As String, ByVal i_DonorMobile As String, ByVal i_Donorphone1 As String, ByVal i_Donorphone2 As String, ByVal i_Donorfax As String, ByVal i_Assignee As String, ByVal i_AssigneeDob As String, ByVal i_Assigneeadd1 As String, ByVal i_Assigneeadd2 As String, ByVal i_Assigneeadd3 As String, ByVal i_Assigneecity As String, ByVal i_Assigneestate As String, ByVal i_Assigneepin As String, ByVal i_Altchild As String, ByVal i_Altcadd1 As String, ByVal i_Altcadd2 As String, ByVal i_Altcadd3 As String, ByVal i_Altccity As String, ByVal i_sipflag As String, ByVal i_sipstartdt As String, ByVal i_sipenddt As String, ByVal i_micrcode As String, ByVal i_ifsccode As String, ByVal i_guardianpan As String, ByVal i_nominee2 As String, ByVal i_NomRelation2 As String, ByVal i_NomDOB2 As String, ByVal i_nomadd21 As String, ByVal i_nomadd22 As String, ByVal i_nomadd23 As String, ByVal i_nomcity2 As String, ByVal i_nomstate2 As String, ByVal i_nompin2 As String, ByVal i_nominee3 As String, ByVal i_NomRelation3 As String, ByVal i_NomDOB3 As String, ByVal i_nomadd31 As String, ByVal i_nomadd32 As String, ByVal i_nomadd33 As String, ByVal i_nomcity3 As String, ByVal i_nomstate3 As String, ByVal i_nompin3 As String, ByVal i_Nominee1percentage As String, ByVal i_Nominee2percentage As String, ByVal i_Nominee3percentage As String, ByVal i_EUINno As String, ByVal i_EUINflag As String, ByVal i_EUINopt As String, ByVal i_EUINsubarncode As String, ByVal i_DPName As String, ByVal i_DPId As String, ByVal i_DPAcNo As String, ByVal i_DPOption As String, ByVal i_income As String, ByVal i_Occpn As String, ByVal FCountryofBirth As String, ByVal FNationality As String, ByVal FTaxResident As String, ByVal FForeignTaxId As String, ByVal SAnnualIncome As String, ByVal i_SOccpn As String, ByVal SCountryofBirth As String, ByVal SNationality As String, ByVal STaxResident As String, ByVal SForeignTaxId As String, ByVal TAnnualIncome As String, ByVal i_TOccpn As String, ByVal TCountryofBirth As String, ByVal TNationality As String, ByVal TTaxResident As String, ByVal TForeignTaxId As String, ByVal i_clientid As String, ByVal GAnnualIncome As String, ByVal GCountryofBirth As String, ByVal GNationality As String, ByVal GTaxResident As String, ByVal GForeignTaxId As String, ByVal FPEP As String, ByVal FRPEP As String, ByVal SPEP As String, ByVal SRPEP As String, ByVal TPEP As String, ByVal TRPEP As String, ByVal GPEP As String, ByVal GRPEP As String, ByVal i_nomGaurdian As String, ByVal i_nom2Gaurdian As String, ByVal i_nom3Gaurdian As String, ByVal i_invaadhaaruid As String, ByVal i_invPmistatus As String, ByVal i_Ckyc1 As String, ByVal i_Ckyc2 As String, ByVal i_Ckyc3 As String, ByVal i_gckyc As String, ByVal i_nomcountry As String, ByVal i_nom2country As String, ByVal i_nom3country As String, ByVal i_GoalAmount As String, ByVal i_Goalsip As String, ByVal o_errno As String, ByVal Invdistflag As String, ByVal CustomFund As String, ByVal i_urnno As String, ByVal i_frequency As String, ByVal i_noofinst As String) As String

    ''' <summary>
    ''' Takes Customfund after the five lower-case leading keys.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GetBanks_Taltevia(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal Customfund As String) As String

    ''' <summary>
    ''' Takes Customfund and state.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function Getcitybtstate_Taltevia(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal Customfund As String, ByVal state As String) As String

    ''' <summary>
    ''' Takes only Customfund. GetStates declares the same key set.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GetCountries(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal Customfund As String) As String

    ''' <summary>
    ''' Same lower-case leading keys and Customfund as GetCountries.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function GetStates(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal Customfund As String) As String

    ''' <summary>
    ''' Takes fund, scheme, Plan, Trtype and InvestorCategory.
    ''' </summary>
    <OperationContract()>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    Function GetNavData(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal fund As String, ByVal scheme As String, ByVal Plan As String, ByVal Trtype As String, ByVal InvestorCategory As String) As String

    ''' <summary>
    ''' Takes only pan after the five lower-case leading keys.
    ''' </summary>
    <WebGet(BodyStyle:=WebMessageBodyStyle.WrappedRequest, ResponseFormat:=WebMessageFormat.Json)>
    <OperationContract()>
    Function Ktrack_GetKYCaddress(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal pan As String) As String

End Interface
