Imports System.Web.UI

Public Class SignOff
    Inherits System.Web.UI.Page

    Protected WithEvents Form2 As System.Web.UI.HtmlControls.HtmlForm

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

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
        ' Abandon only takes effect after the request ends, so these keys are cleared first for
        ' anything still reading them during this request.
        Session("USERID") = Nothing
        Session("USERTYPE") = Nothing
        Session("ORGID") = Nothing
        Session("INDVID") = Nothing
        Session("REFERURL") = Nothing
        Session.Abandon()
        ' A missing logoffpath setting makes ToString throw before any redirect.
        Response.Redirect(System.Configuration.ConfigurationManager.AppSettings("logoffpath").ToString)
    End Sub

End Class
