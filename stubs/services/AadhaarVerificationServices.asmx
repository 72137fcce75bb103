<%@ WebService Language="VB" Class="Services.AadhaarVerificationServices" %>
