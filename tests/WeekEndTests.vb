''' <summary>
''' The default page, the sign-in stand-in, the week-ending page, the navigation bar and sign off,
''' through the served site. stubs/oitshare.sql seeds the directory and the billing periods.
''' </summary>
Public Class WeekEndTests

    Public Shared Function SignIn(ByVal userId As String) As WebSession
        Dim web As New WebSession
        web.Get("/Gateway.ashx?userid=" & userId)
        Return web
    End Function

    <Fact>
    Public Sub DefaultPageIsServed()
        Dim web As New WebSession
        web.Get("/")
        Assert.Equal(Net.HttpStatusCode.OK, web.Status)
        Assert.Contains("id=""form1""", web.Html)
    End Sub

    <Fact>
    Public Sub GatewayAsksForUserIdThenSignsIn()
        Dim web As New WebSession
        web.Get("/Gateway.ashx")
        Assert.Contains("name=""userid""", web.Html)
        web.Post(Nothing, "userid", "jsmith")
        Assert.EndsWith("/FRBWeekEnd.aspx", web.Url.AbsolutePath)
        Assert.Equal("Jane Smith", web.Text("lblExaminerName"))
    End Sub

    <Fact>
    Public Sub WeekEndListsExaminerAndWeekEndings()
        Dim web As WebSession = SignIn("JDOE")
        Assert.Equal("John Doe", web.Text("lblExaminerName"))
        Dim values As List(Of String) = Regex.Matches(web.Text("ddlWeekEnd"), "value=""([^""]*)""").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToList()
        Assert.Equal("", values(0))
        ' Periods 11/1-11/28, 11/29-12/26 and 12/27/2026-1/30/2027: every Saturday from 11/7 to 1/30.
        Dim expected As IEnumerable(Of Date) = Enumerable.Range(0, 13).Select(Function(i) #11/7/2026#.AddDays(7 * i))
        Assert.Equal(expected, values.Skip(1).Select(Function(v) Date.Parse(v, CultureInfo.InvariantCulture)))
    End Sub

    <Fact>
    Public Sub UnknownUserIsRefused()
        Dim web As WebSession = SignIn("nobody")
        Assert.Equal("System ERROR. User not found.", web.Text("lblError"))
        Assert.Equal("", web.Text("lblExaminerName"))
        Assert.Contains("disabled=""disabled""", web.Tag("cmdSubmit"))
    End Sub

    <Fact>
    Public Sub SubmitWithoutWeekStays()
        Dim web As WebSession = SignIn("jsmith")
        web.Post("cmdSubmit", "ddlWeekEnd", "")
        Assert.Equal(Net.HttpStatusCode.OK, web.Status)
        Assert.EndsWith("/FRBWeekEnd.aspx", web.Url.AbsolutePath)
        Assert.Contains("id=""ddlWeekEnd""", web.Html)
        Assert.DoesNotContain("lblWeekEnding", web.Html)
    End Sub

    <Fact>
    Public Sub NavigationBarFollowsSignIn()
        Dim web As New WebSession
        web.Get("/FRBWeekEnd.aspx")
        Assert.Equal("Login", web.Text("SecNav2_lnkSign").Trim())
        Assert.EndsWith("Gateway.ashx", WebSession.Attr(web.Tag("SecNav2_lnkSign"), "href"))
        Assert.DoesNotContain("Logout", web.Html)

        web = SignIn("jsmith")
        Assert.Equal("ODI Gateway", web.Text("SecNav2_odiLink").Trim())
        Assert.EndsWith("Gateway.ashx", WebSession.Attr(web.Tag("SecNav2_odiLink"), "href"))
        Assert.Equal("Logout", web.Text("SecNav2_lnkSign").Trim())
        Assert.Equal("Signoff.aspx", WebSession.Attr(web.Tag("SecNav2_lnkSign"), "href"))
    End Sub

    <Fact>
    Public Sub SignOffEndsSession()
        Dim web As WebSession = SignIn("jsmith")
        web.Get(WebSession.Attr(web.Tag("SecNav2_lnkSign"), "href"))
        Assert.Equal(Net.HttpStatusCode.OK, web.Status)
        Assert.EndsWith("/Gateway.ashx", web.Url.AbsolutePath)
        web.Get("/FRBWeekEnd.aspx")
        Assert.Equal("Login", web.Text("SecNav2_lnkSign").Trim())
        Assert.Equal("", web.Text("lblExaminerName"))
    End Sub

End Class
