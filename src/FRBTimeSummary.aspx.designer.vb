Option Strict On
Option Explicit On


Partial Public Class FRBTimeSummary

    '''<summary>
    '''SecNav2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents SecNav2 As Global.FREBill.SecNav

    '''<summary>
    '''Form2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Form2 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''lblExaminerName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblExaminerName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblWeekEnding control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblWeekEnding As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblError control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblError As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblBEDate1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblBEDate1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblBEDate2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblBEDate2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblBEDate3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblBEDate3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblBEDate4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblBEDate4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblBEDate5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblBEDate5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblBEDate6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblBEDate6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblBEDate7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblBEDate7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblCompanyName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCompanyName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtNaicNum control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNaicNum As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtBillSunReg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBillSunReg As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtBillSunOT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBillSunOT As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtBillMonReg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBillMonReg As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtBillMonOT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBillMonOT As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtBillTueReg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBillTueReg As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtBillTueOT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBillTueOT As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtBillWedReg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBillWedReg As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtBillWedOT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBillWedOT As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtBillThuReg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBillThuReg As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtBillThuOT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBillThuOT As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtBillFriReg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBillFriReg As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtBillFriOT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBillFriOT As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtBillSatReg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBillSatReg As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtBillSatOT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBillSatOT As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtBillTravel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBillTravel As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdBillable control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdBillable As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''cmdClrBillable control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdClrBillable As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''dgBillable control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dgBillable As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''lblNBEDate1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNBEDate1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNBEDate2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNBEDate2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNBEDate3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNBEDate3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNBEDate4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNBEDate4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNBEDate5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNBEDate5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNBEDate6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNBEDate6 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNBEDate7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNBEDate7 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddlNonBillable control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ddlNonBillable As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtNonBillSun control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNonBillSun As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNonBillMon control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNonBillMon As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNonBillTue control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNonBillTue As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNonBillWed control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNonBillWed As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNonBillThu control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNonBillThu As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNonBillFri control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNonBillFri As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNonBillSat control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNonBillSat As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtNonBillTravel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNonBillTravel As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdNonBillable control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdNonBillable As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''cmdClrNonBillable control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdClrNonBillable As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''dgNonBillable control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dgNonBillable As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''dgTotals control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dgTotals As Global.System.Web.UI.WebControls.DataGrid
End Class
