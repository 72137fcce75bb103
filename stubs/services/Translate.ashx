<%@ WebHandler Language="VB" Class="Services.Translate" %>
