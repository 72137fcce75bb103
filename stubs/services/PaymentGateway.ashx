<%@ WebHandler Language="VB" Class="Services.PaymentGateway" %>
