' Stand-in for the ODI Gateway sign-in, which can't be had here. Given a user id it signs the user
' in as the gateway does, by setting Session("USERID"), and sends them on to the week-ending page;
' without one it shows a one-box form asking for it. There is no password and no check.

Namespace FREBill

    Public Class Gateway
        Implements IHttpHandler, IRequiresSessionState

        Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
            Get
                Return True
            End Get
        End Property

        Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
            Dim strUserId As String = context.Request("userid")
            If Len(strUserId) > 0 Then
                context.Session("USERID") = strUserId
                context.Response.Redirect("FRBWeekEnd.aspx")
            Else
                context.Response.Write("<html><body><form method=""post"" action=""Gateway.ashx"">" &
                    "User id: <input type=""text"" name=""userid"" /> <input type=""submit"" value=""Sign in"" />" &
                    "</form></body></html>")
            End If
        End Sub

    End Class

End Namespace
