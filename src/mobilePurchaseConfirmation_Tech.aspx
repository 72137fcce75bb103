<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="mobilePurchaseConfirmation_Tech.aspx.vb" Inherits="ValneTia.mobilePurchaseConfirmation_Tech" %>
