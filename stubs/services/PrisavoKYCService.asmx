<%@ WebService Language="VB" Class="Services.PrisavoKYCService" %>
