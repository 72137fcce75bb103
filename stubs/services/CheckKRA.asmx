<%@ WebService Language="VB" Class="Services.CheckKRA" %>
