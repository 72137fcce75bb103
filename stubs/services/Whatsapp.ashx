<%@ WebHandler Language="VB" Class="Services.Whatsapp" %>
