<%@ Control Language="C#" AutoEventWireup="false" Inherits="FREBill.SecNav" %>
<asp:HyperLink id="odiLink" runat="server" />
<asp:HyperLink id="lnkSign" runat="server" NavigateUrl="<%$ AppSettings:gatewayhome %>" />
