<%@ WebHandler Language="VB" Class="Services.PennyDropImps" %>
