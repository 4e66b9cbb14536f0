<%@ Page Language="C#" AutoEventWireup="false" Inherits="FREBill.FRBWeekEnd" %>
<%@ Register TagPrefix="uc" TagName="SecNav" Src="SecNav.ascx" %>
<html>
<head><title>FREBill - Week Ending</title></head>
<body>
    <uc:SecNav id="SecNav2" runat="server" />
    <form id="Form2" runat="server">
        <p>Examiner: <asp:Label id="lblExaminerName" runat="server" /></p>
        <p><asp:Label id="lblError" runat="server" /></p>
        <p>Week ending: <asp:DropDownList id="ddlWeekEnd" runat="server" />
            <asp:Button id="cmdSubmit" runat="server" Text="Submit" /></p>
    </form>
</body>
</html>
