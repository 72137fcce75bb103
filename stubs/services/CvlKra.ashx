<%@ WebHandler Language="VB" Class="Services.CvlKra" %>
