<%@ WebHandler Language="VB" Class="Services.PennyDropApi" %>
