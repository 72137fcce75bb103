<%@ WebService Language="VB" Class="Services.ARNDetail" %>
