<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="CydeTec_EmailTracking.aspx.vb" Inherits="CydeTec_EmailTracking" %>
<form id="form1" runat="server"></form>
