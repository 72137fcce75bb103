<%@ WebService Language="VB" Class="Services.Clientsnew" %>
