Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic

Public Class SecNav
    Inherits System.Web.UI.UserControl

    Protected WithEvents odiLink As System.Web.UI.WebControls.HyperLink
    Protected WithEvents lnkSign As System.Web.UI.WebControls.HyperLink

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Len treats both a missing USERID and an empty one as zero, so either case shows the
        ' visitor's Login link.
        If Len(Session("USERID")) = 0 Then
            lnkSign.Text = "&nbsp;Login"
            ' _top opens the link in the full browser window rather than inside a frame.
            lnkSign.Target = "_top"
            lnkSign.CssClass = "main"
        Else
            odiLink.Text = "&nbsp;ODI Gateway"
            odiLink.CssClass = "main"
            ' A missing gatewayhome setting makes ToString throw, so the page fails for signed-in
            ' users.
            odiLink.NavigateUrl = System.Configuration.ConfigurationManager.AppSettings("gatewayhome").ToString
            lnkSign.Text = "&nbsp;Logout"
            lnkSign.Target = "_top"
            lnkSign.CssClass = "main"


            lnkSign.NavigateUrl = "Signoff.aspx"


        End If

    End Sub

End Class
