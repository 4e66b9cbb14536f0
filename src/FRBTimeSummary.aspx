<%@ Page Language="C#" AutoEventWireup="false" Inherits="FREBill.FRBTimeSummary" %>
<%@ Register TagPrefix="uc" TagName="SecNav" Src="SecNav.ascx" %>
<html>
<head><title>FREBill - Time Summary</title></head>
<body>
    <uc:SecNav id="SecNav2" runat="server" />
    <form id="Form2" runat="server">
        <p>Examiner: <asp:Label id="lblExaminerName" runat="server" />
            Week ending: <asp:Label id="lblWeekEnding" runat="server" /></p>
        <p><asp:Label id="lblError" runat="server" /></p>

        <h3>Billable</h3>
        <table>
            <tr><th>NAIC number</th><th></th><th>Sun</th><th>Mon</th><th>Tue</th><th>Wed</th><th>Thu</th><th>Fri</th><th>Sat</th><th>Travel</th></tr>
            <tr><td></td><td></td><td><asp:Label id="lblBEDate1" runat="server" /></td><td><asp:Label id="lblBEDate2" runat="server" /></td><td><asp:Label id="lblBEDate3" runat="server" /></td><td><asp:Label id="lblBEDate4" runat="server" /></td><td><asp:Label id="lblBEDate5" runat="server" /></td><td><asp:Label id="lblBEDate6" runat="server" /></td><td><asp:Label id="lblBEDate7" runat="server" /></td><td></td></tr>
            <tr><td><asp:TextBox id="txtNaicNum" runat="server" AutoPostBack="True" Columns="6" /></td>
                <td>Regular</td><td><asp:TextBox id="txtBillSunReg" runat="server" Columns="4" /></td><td><asp:TextBox id="txtBillMonReg" runat="server" Columns="4" /></td><td><asp:TextBox id="txtBillTueReg" runat="server" Columns="4" /></td><td><asp:TextBox id="txtBillWedReg" runat="server" Columns="4" /></td><td><asp:TextBox id="txtBillThuReg" runat="server" Columns="4" /></td><td><asp:TextBox id="txtBillFriReg" runat="server" Columns="4" /></td><td><asp:TextBox id="txtBillSatReg" runat="server" Columns="4" /></td>
                <td><asp:TextBox id="txtBillTravel" runat="server" Columns="8" /></td></tr>
            <tr><td><asp:Label id="lblCompanyName" runat="server" /></td>
                <td>Overtime</td><td><asp:TextBox id="txtBillSunOT" runat="server" Columns="4" /></td><td><asp:TextBox id="txtBillMonOT" runat="server" Columns="4" /></td><td><asp:TextBox id="txtBillTueOT" runat="server" Columns="4" /></td><td><asp:TextBox id="txtBillWedOT" runat="server" Columns="4" /></td><td><asp:TextBox id="txtBillThuOT" runat="server" Columns="4" /></td><td><asp:TextBox id="txtBillFriOT" runat="server" Columns="4" /></td><td><asp:TextBox id="txtBillSatOT" runat="server" Columns="4" /></td><td></td></tr>
        </table>
        <asp:Button id="cmdBillable" runat="server" Text="Save" />
        <asp:Button id="cmdClrBillable" runat="server" Text="Clear" />
        <asp:DataGrid id="dgBillable" runat="server" AutoGenerateColumns="True">
            <Columns><asp:ButtonColumn CommandName="Select" Text="Select" ButtonType="PushButton" /></Columns>
        </asp:DataGrid>

        <h3>Non-billable</h3>
        <table>
            <tr><th>Reason</th><th>Sun</th><th>Mon</th><th>Tue</th><th>Wed</th><th>Thu</th><th>Fri</th><th>Sat</th><th>Travel</th></tr>
            <tr><td></td><td><asp:Label id="lblNBEDate1" runat="server" /></td><td><asp:Label id="lblNBEDate2" runat="server" /></td><td><asp:Label id="lblNBEDate3" runat="server" /></td><td><asp:Label id="lblNBEDate4" runat="server" /></td><td><asp:Label id="lblNBEDate5" runat="server" /></td><td><asp:Label id="lblNBEDate6" runat="server" /></td><td><asp:Label id="lblNBEDate7" runat="server" /></td><td></td></tr>
            <tr><td><asp:DropDownList id="ddlNonBillable" runat="server" /></td><td><asp:TextBox id="txtNonBillSun" runat="server" Columns="4" /></td><td><asp:TextBox id="txtNonBillMon" runat="server" Columns="4" /></td><td><asp:TextBox id="txtNonBillTue" runat="server" Columns="4" /></td><td><asp:TextBox id="txtNonBillWed" runat="server" Columns="4" /></td><td><asp:TextBox id="txtNonBillThu" runat="server" Columns="4" /></td><td><asp:TextBox id="txtNonBillFri" runat="server" Columns="4" /></td><td><asp:TextBox id="txtNonBillSat" runat="server" Columns="4" /></td>
                <td><asp:TextBox id="txtNonBillTravel" runat="server" Columns="8" /></td></tr>
        </table>
        <asp:Button id="cmdNonBillable" runat="server" Text="Save" />
        <asp:Button id="cmdClrNonBillable" runat="server" Text="Clear" />
        <asp:DataGrid id="dgNonBillable" runat="server" AutoGenerateColumns="True">
            <Columns><asp:ButtonColumn CommandName="Select" Text="Select" ButtonType="PushButton" /></Columns>
        </asp:DataGrid>

        <h3>Totals</h3>
        <asp:DataGrid id="dgTotals" runat="server" AutoGenerateColumns="True" />
    </form>
</body>
</html>
