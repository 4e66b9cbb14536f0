' Two tests break a database procedure that the site reads (one on every sign-in), so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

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

    ''' <summary>Runs one SQL statement in the site's database (the settings in src/Web.config).</summary>
    Public Shared Sub RunSql(ByVal sql As String)
        Dim psql As New Diagnostics.ProcessStartInfo("psql", "-h localhost -U frebill -d oitshare -v ON_ERROR_STOP=1 -qc """ & sql & """")
        psql.UseShellExecute = False
        psql.EnvironmentVariables("PGPASSWORD") = "frebill"
        Using run As Diagnostics.Process = Diagnostics.Process.Start(psql)
            run.WaitForExit()
            Assert.Equal(0, run.ExitCode)
        End Using
    End Sub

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
    Public Sub UnreadableWeekEndingsShowError()
        RunSql("ALTER FUNCTION fr_ebill_pkg.fr_ebill_weekends_sel() RENAME TO fr_ebill_weekends_off")
        Try
            Dim web As WebSession = SignIn("jsmith")
            Assert.Equal(Net.HttpStatusCode.OK, web.Status)
            Assert.Equal("System Error. Error in retrieving week endings. Please try later.", web.Text("lblError"))
        Finally
            RunSql("ALTER FUNCTION fr_ebill_pkg.fr_ebill_weekends_off() RENAME TO fr_ebill_weekends_sel")
        End Try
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

        ' A week submitted earlier in the session isn't taken for the blank entry.
        web.Post("cmdSubmit", "ddlWeekEnd", "11/14/2026")
        Assert.Contains("id=""lblWeekEnding""", web.Html)
        web.Get("/FRBWeekEnd.aspx")
        web.Post("cmdSubmit", "ddlWeekEnd", "")
        Assert.Contains("id=""ddlWeekEnd""", web.Html)
        Assert.DoesNotContain("lblWeekEnding", web.Html)
    End Sub

    <Fact>
    Public Sub NavigationBarFollowsSignIn()
        Dim web As WebSession = SignIn("jsmith")
        Dim page As String = web.Html
        Assert.Equal("ODI Gateway", web.Text("SecNav2_odiLink").Trim())
        Assert.EndsWith("Gateway.ashx", WebSession.Attr(web.Tag("SecNav2_odiLink"), "href"))
        Assert.Equal("Logout", web.Text("SecNav2_lnkSign").Trim())
        Assert.Equal("Signoff.aspx", WebSession.Attr(web.Tag("SecNav2_lnkSign"), "href"))

        ' The page, left open past sign off, posts back with the Login link.
        web.Get("/SignOff.aspx")
        web.Html = page
        web.Url = New Uri(WebSession.BaseUrl, "FRBWeekEnd.aspx")
        web.Post("cmdSubmit")
        Assert.Equal("Login", web.Text("SecNav2_lnkSign").Trim())
        Assert.DoesNotContain("Logout", web.Html)
    End Sub

    <Fact>
    Public Sub SignOffEndsSession()
        Dim web As WebSession = SignIn("jsmith")
        web.Get(WebSession.Attr(web.Tag("SecNav2_lnkSign"), "href"))
        Assert.Equal(Net.HttpStatusCode.OK, web.Status)
        Assert.EndsWith("/Gateway.ashx", web.Url.AbsolutePath)
        ' With no user id, the week-ending page sends the visitor to sign in again.
        web.Get("/FRBWeekEnd.aspx")
        Assert.EndsWith("/Gateway.ashx", web.Url.AbsolutePath)
        Assert.Contains("name=""userid""", web.Html)
    End Sub

End Class
