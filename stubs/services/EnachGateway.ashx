<%@ WebHandler Language="VB" Class="Services.EnachGateway" %>
