<%@ WebService Language="VB" Class="Services.CamsService" %>
