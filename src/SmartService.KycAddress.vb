' Looks up a KYC address for a PAN on behalf of an admin device. The request is logged first with
' the password masked, and the KMR_Slno serial from that log row keys both the address lookup and
' the response log. Admin credentials and IMEI are checked by Checkvalidadmin_imei before any
' lookup. Every outcome is serialized to JSON through ToDictionary. Failures are logged with flag
' "N" and also passed to WriteLog, while success is logged with flag "Y". Working values such as
' dsreq, response and respDataset are class fields shared by the partial class, not locals.
Imports System.ServiceModel.Activation
Imports System.Data
Imports System.Web
Imports System.Net.Mail
Imports System.Math
Imports System.Security.Cryptography


Partial Public Class SmartService
    Implements ISmartService

    Public Function Ktrack_GetKYCaddress(ByVal adminusername As String, ByVal adminpassword As String, ByVal imei As String, ByVal os As String, ByVal apkver As String, ByVal pan As String) As String Implements ISmartService.Ktrack_GetKYCaddress
        Try
            ' objmfsstring keeps the real password for validation, and keyval names the same six
            ' values in the same order for Preparereqrespstring.
            Dim objmfsstring = {adminusername, adminpassword, imei, os, apkver, pan}
            Dim keyval = "adminusername, adminpassword, imei, os, apkver,pan"
            methodname = "Ktrack_GetKYCaddress"
            ' A non-empty password becomes "****" in the logged copy, while a null or empty one is
            ' logged as it stands.
            Dim logpassword As String = If(String.IsNullOrEmpty(adminpassword), adminpassword, "****")
            Dim logmfsstring = {adminusername, logpassword, imei, os, apkver, pan}
            responsestring = Preparereqrespstring(methodname, logmfsstring, keyval)
            ' The request is logged before any other step because the KMR_Slno in its first row
            ' links the lookup and every response log entry to this call.
            dsreq = obj.SmartService_InserLogRequest(Fundparam, responsestring, "", "", "REQ", "Y")
            If responsestring <> "" Then
                Dim admindata As DataSet = Checkvalidadmin_imei(objmfsstring, keyval)
                ' Validation passes only when Error_Code is "500" and Error_Message is "Sucess",
                ' spelled as here. Any other result is serialized and returned to the caller as
                ' the response.
                If admindata.Tables(0).Rows(0)("Error_Code").ToString() = "500" And admindata.Tables(0).Rows(0)("Error_Message").ToString() = "Sucess" Then
                    ' The PAN arrives encoded and is decoded by obj1.Decode before the lookup.
                    encDataset = obj.GetKYCAddress(dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), obj1.Decode(pan))
                    ' A result with one table or none goes to the failure branch and is serialized
                    ' as it was returned.
                    If encDataset.Tables.Count > 1 Then
                        ' Error_Code "0" in the first table marks success, which is logged with
                        ' flag "Y" and skips WriteLog.
                        If encDataset.Tables(0).Rows(0)("Error_Code").ToString() = "0" Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "Y")

                            Return response

                        ElseIf encDataset.Tables(0).Rows(0)("Error_Code").ToString() <> "0" Then
                            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                            response = serialize.Serialize(ToDictionary(encDataset))
                            respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")

                            ' WriteLog receives the serialized response together with the logged
                            ' request string, keyed by the response log serial.
                            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                            Return response
                        End If
                    Else
                        serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                        response = serialize.Serialize(ToDictionary(encDataset))
                        respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")

                        WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                        Return response
                    End If
                Else
                    serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
                    response = serialize.Serialize(ToDictionary(admindata))
                    respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")

                    WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
                    Return response
                End If
            End If
        Catch ex As Exception
            serialize = New System.Web.Script.Serialization.JavaScriptSerializer()
            ' Any exception becomes a Code0115 error that carries the exception message.
            response = serialize.Serialize(ToDictionary(obj.GetErrorcode(Errorcode.Code0115, ex.Message)))
            Try
                respDataset = obj.SmartService_InserLogRequest(Fundparam, "", response.ToString(), dsreq.Tables(0).Rows(0)("KMR_Slno").ToString(), "RES", "N")
            Catch
                ' The error response is still returned when it cannot be logged.
            End Try

            ' The error response is passed to WriteLog with the request string built earlier in
            ' this call.
            WriteLog(respDataset.Tables(0).Rows(0)("KMR_Slno").ToString(), response, System.DateTime.Now.ToString(), methodname, responsestring)
            Return response
        End Try
    End Function

End Class
