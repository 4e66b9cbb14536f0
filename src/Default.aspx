<%@ Page Language="C#" AutoEventWireup="false" Inherits="FREBill._Default" %>
<html>
<head><title>FREBill</title></head>
<body>
    <form id="form1" runat="server">
    </form>
</body>
</html>
