<%@ WebHandler Language="VB" Class="Services.NameMatch" %>
