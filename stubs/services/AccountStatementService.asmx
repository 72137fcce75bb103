<%@ WebService Language="VB" Class="Services.AccountStatementService" %>
