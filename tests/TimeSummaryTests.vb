''' <summary>
''' The time summary page through the served site. Each test works in a week of its own, so that
''' the rows one test saves don't show in another's grids.
''' </summary>
Public Class TimeSummaryTests

    ''' <summary>Signs in and submits the week ending at that place in the list (1 is 11/07/2026).</summary>
    Private Shared Function OpenWeek(ByVal userId As String, ByVal index As Integer) As WebSession
        Dim web As WebSession = WeekEndTests.SignIn(userId)
        ' The list's first option is the blank entry, so index 0 is blank and index 1 is
        ' 11/07/2026; each later index adds seven days, so 6 gives 11/7 plus 35 days, 12/12/2026.
        Dim week As String = Regex.Matches(web.Text("ddlWeekEnd"), "value=""([^""]*)""")(index).Groups(1).Value
        web.Post("cmdSubmit", "ddlWeekEnd", week)
        Return web
    End Function

    Private Shared Function Day(ByVal text As String) As Date
        ' Parsing with the invariant culture reads the month/day/year text the labels show,
        ' whatever culture the test host runs under.
        Return Date.Parse(text, CultureInfo.InvariantCulture)
    End Function

    <Fact>
    Public Sub SubmittedWeekShowsHeader()
        Dim web As WebSession = OpenWeek("jsmith", 6)
        Assert.Equal("Jane Smith", web.Text("lblExaminerName"))
        Assert.Equal(#12/12/2026#, Day(web.Text("lblWeekEnding")))
        For i As Integer = 1 To 7
            ' Day 1 is the Sunday six days before the week ending and day 7 is the week ending
            ' itself: for 12/12/2026, i = 1 gives 12/6 and i = 7 gives 12/12.
            Assert.Equal(#12/12/2026#.AddDays(i - 7), Day(web.Text("lblBEDate" & i)))
            Assert.Equal(#12/12/2026#.AddDays(i - 7), Day(web.Text("lblNBEDate" & i)))
        Next
        Dim reasons As String() = Regex.Matches(web.Text("ddlNonBillable"), "value=""([^""]*)""").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToArray()
        ' The blank first entry is kept in front of the reason codes the lookup returns.
        Assert.Equal({"", "ADM", "HOL", "SCK", "TRN", "VAC"}, reasons)

        ' A failed reason lookup leaves the list with only its blank entry.
        WeekEndTests.RunSql("ALTER FUNCTION web_lookup_pkg.get_web_lookup RENAME TO get_web_lookup_off")
        ' Finally restores the name even when an assertion fails; otherwise every later test that
        ' loads this page would meet the broken lookup.
        Try
            ' A plain reload, not a postback, so the page builds the list again while the lookup
            ' is broken.
            web.Get("/FRBTimeSummary.aspx")
            Assert.Equal(Net.HttpStatusCode.OK, web.Status)
            Assert.Equal("<option value=""""></option>", web.Text("ddlNonBillable").Trim())
        Finally
            WeekEndTests.RunSql("ALTER FUNCTION web_lookup_pkg.get_web_lookup_off RENAME TO get_web_lookup")
        End Try
    End Sub

    <Fact>
    Public Sub NoWeekChosenRedirectsToWeekEnd()
        Dim web As WebSession = WeekEndTests.SignIn("jsmith")
        web.Get("/FRBTimeSummary.aspx")
        ' Lower-cased because the redirect target's casing need not match the path typed here.
        Assert.Equal("/frbweekend.aspx", web.Url.AbsolutePath.ToLower())
        Assert.Contains("id=""ddlWeekEnd""", web.Html)
    End Sub

    <Fact>
    Public Sub NaicLookupShowsCompanyOrRefuses()
        Dim web As WebSession = OpenWeek("jsmith", 1)
        ' No button with __EVENTTARGET naming the box imitates the box's AutoPostBack, so only the
        ' NAIC lookup runs.
        web.Post(Nothing, "__EVENTTARGET", "txtNaicNum", "txtNaicNum", "12345")
        Assert.Equal("Buckeye Mutual Insurance Company", web.Text("lblCompanyName"))
        Assert.Equal("", web.Text("lblError"))

        ' Four digits fail the length rule before any lookup; 99999 below is well formed but
        ' matches no company.
        web.Post(Nothing, "__EVENTTARGET", "txtNaicNum", "txtNaicNum", "1234")
        Assert.Equal("The NAIC number must be five digits.", web.Text("lblError"))
        Assert.Contains("background-color:Red", web.Tag("txtNaicNum"))
        Assert.Contains("disabled=""disabled""", web.Tag("cmdBillable"))

        web.Post(Nothing, "__EVENTTARGET", "txtNaicNum", "txtNaicNum", "99999")
        Assert.Equal("Company Name not found for this NAIC number.", web.Text("lblError"))
        Assert.Equal("", web.Text("lblCompanyName"))
        Assert.Contains("disabled=""disabled""", web.Tag("txtBillSunReg"))
        Assert.Contains("disabled=""disabled""", web.Tag("txtBillTravel"))
        Assert.Contains("disabled=""disabled""", web.Tag("cmdBillable"))
    End Sub

    <Fact>
    Public Sub BillableSavedThenUpdated()
        Dim web As WebSession = OpenWeek("jdoe", 2)
        web.Post("cmdBillable", "txtNaicNum", "23456", "txtBillSunReg", "8", "txtBillMonOT", "2")
        Assert.Equal("Your data has been saved.", web.Text("lblError"))
        Dim row As String() = Assert.Single(web.Rows("dgBillable"))
        ' Skip(1) drops the select-button cell; after the NAIC the hours run regular then overtime
        ' for each day, so Monday overtime is the fourth hours cell.
        Assert.Equal({"Lake Erie Casualty Company", "23456", "8", "", "", "2"}, row.Skip(1).Take(6))
        ' Cell 14 is the total-hours column after the fourteen day columns: 8 + 2 = 10.
        Assert.Equal("10", Assert.Single(web.Rows("dgTotals"))(14))
        ' A saved row leaves the NAIC box without a value, so the form is empty for the next
        ' entry.
        Assert.Null(WebSession.Attr(web.Tag("txtNaicNum"), "value"))

        ' The same NAIC again updates its row instead of adding one.
        web.Post("cmdBillable", "txtNaicNum", "23456", "txtBillSunReg", "6.5")
        Assert.Equal("Your data has been updated.", web.Text("lblError"))
        row = Assert.Single(web.Rows("dgBillable"))
        ' The update replaces every hour cell: Monday overtime, not posted this time, is blank now
        ' instead of 2.
        Assert.Equal({"23456", "6.5", "", "", ""}, row.Skip(2).Take(5))
    End Sub

    <Fact>
    Public Sub BillableSaveRefusedWritesNothing()
        Dim web As WebSession = OpenWeek("jdoe", 3)
        web.Post("cmdBillable", "txtNaicNum", "", "txtBillSunReg", "8")
        Assert.Equal("NAIC Number can not be empty, inactive or pending.", web.Text("lblError"))

        ' The NAIC is valid here, so the refusal comes only from the non-numeric hours.
        web.Post("cmdBillable", "txtNaicNum", "12345", "txtBillSunReg", "abc")
        Assert.Equal("Billable hours must be numeric.<br>", web.Text("lblError"))
        ' Reloading shows that neither refused post left a row or a total behind; with no rows the
        ' total cell is blank, not 0.
        web.Get("/FRBTimeSummary.aspx")
        Assert.Empty(web.Rows("dgBillable"))
        Assert.Equal("", Assert.Single(web.Rows("dgTotals"))(14))
    End Sub

    <Fact>
    Public Sub SelectedBillableRowFillsFormAndClearEmptiesIt()
        Dim web As WebSession = OpenWeek("abrown", 4)
        web.Post("cmdBillable", "txtNaicNum", "34567", "txtBillSunReg", "8", "txtBillTravel", "1234.5")
        ' The first cell of a grid row is the name of its select button; posting it selects that
        ' row.
        web.Post(web.Rows("dgBillable")(0)(0))
        Assert.Equal("Scioto Life Insurance Company", web.Text("lblCompanyName"))
        Assert.Equal("34567", WebSession.Attr(web.Tag("txtNaicNum"), "value"))
        Assert.Contains("disabled=""disabled""", web.Tag("txtNaicNum"))
        ' Hours come back with one decimal place; travel is formatted with "N", so the expected
        ' text is built the same way in the test's culture.
        Assert.Equal("8.0", WebSession.Attr(web.Tag("txtBillSunReg"), "value"))
        Assert.Equal(1234.5.ToString("N"), WebSession.Attr(web.Tag("txtBillTravel"), "value"))

        ' The locked NAIC box isn't posted; the save still updates that company's row.
        web.Post("cmdBillable", "txtBillSunReg", "7")
        Assert.Equal("Your data has been updated.", web.Text("lblError"))
        ' Cell 3 is Sunday regular hours: the button, company name and NAIC come before it.
        Assert.Equal("7", Assert.Single(web.Rows("dgBillable"))(3))

        ' The row is selected again so that Clear has a filled, locked form to empty.
        web.Post(web.Rows("dgBillable")(0)(0))
        web.Post("cmdClrBillable")
        Assert.Null(WebSession.Attr(web.Tag("txtNaicNum"), "value"))
        Assert.DoesNotContain("disabled", web.Tag("txtNaicNum"))
        Assert.Null(WebSession.Attr(web.Tag("txtBillSunReg"), "value"))
        Assert.Equal("", web.Text("lblCompanyName"))
    End Sub

    <Fact>
    Public Sub NonBillableSavedUpdatedSelectedAndCleared()
        Dim web As WebSession = OpenWeek("abrown", 5)
        web.Post("cmdNonBillable", "txtNonBillSun", "4")
        ' A row without a reason is refused and nothing is written.
        Assert.Equal("Please select a Non-Billable Reason.<br>", web.Text("lblError"))
        Assert.Empty(web.Rows("dgNonBillable"))

        web.Post("cmdNonBillable", "ddlNonBillable", "TRN", "txtNonBillSun", "4")
        Assert.Equal("Your data has been saved.", web.Text("lblError"))
        ' The same reason again updates the existing row, as the NAIC does for billable rows.
        web.Post("cmdNonBillable", "ddlNonBillable", "TRN", "txtNonBillSun", "5", "txtNonBillTravel", "20")
        Assert.Equal("Your data has been updated.", web.Text("lblError"))
        Dim row As String() = Assert.Single(web.Rows("dgNonBillable"))
        ' The grid shows the reason's description next to its code.
        Assert.Equal({"Training", "TRN", "5"}, row.Skip(1).Take(3))

        ' row still holds the select button's name read before this post.
        web.Post(row(0))
        Assert.Contains("selected=""selected"" value=""TRN""", web.Text("ddlNonBillable"))
        ' Either pattern is accepted, since a disabled list may be rendered with the attribute or
        ' with the aspNetDisabled class.
        Assert.Matches("disabled=""disabled""|aspNetDisabled", web.Tag("ddlNonBillable"))
        Assert.Equal("5.0", WebSession.Attr(web.Tag("txtNonBillSun"), "value"))
        Assert.Equal(20.ToString("N"), WebSession.Attr(web.Tag("txtNonBillTravel"), "value"))

        web.Post("cmdClrNonBillable")
        ' Clear sets the list back to its blank entry and unlocks it.
        Assert.Contains("selected=""selected"" value=""""", web.Text("ddlNonBillable"))
        Assert.DoesNotMatch("disabled", web.Tag("ddlNonBillable"))
        Assert.Null(WebSession.Attr(web.Tag("txtNonBillSun"), "value"))
    End Sub

    <Fact>
    Public Sub TotalsAddUpBillableAndNonBillable()
        Dim web As WebSession = OpenWeek("jsmith", 7)
        web.Post("cmdBillable", "txtNaicNum", "12345", "txtBillSunReg", "8", "txtBillSunOT", "1.5", "txtBillTravel", "100")
        web.Post("cmdBillable", "txtNaicNum", "23456", "txtBillSunReg", "2", "txtBillSatOT", "3")
        web.Post("cmdNonBillable", "ddlNonBillable", "HOL", "txtNonBillSun", "4", "txtNonBillTravel", "20")
        ' SUN_REG_HRS, SUN_OT_HRS, ... SAT_OT_HRS, TOTAL_HRS, TRAVEL_EXP
        Dim totals As String() = Assert.Single(web.Rows("dgTotals"))
        ' Sunday regular hours add the billable and non-billable rows: 8 + 2 + 4 = 14; Sunday
        ' overtime is the single 1.5.
        Assert.Equal({"14", "1.5"}, totals.Take(2))
        ' Cell 13 is Saturday overtime, 3; the total is 8 + 1.5 + 2 + 3 + 4 = 18.5; travel is 100
        ' + 20 = 120.
        Assert.Equal({"3", "18.5", "120"}, totals.Skip(13))
    End Sub

    <Fact>
    Public Sub RepeatedVisitsReleaseConnections()
        Dim web As WebSession = OpenWeek("jdoe", 8)
        ' 120 loads is more than Npgsql's default pool of 100 connections, so a connection kept
        ' open on each load would make a later load fail.
        For i As Integer = 1 To 120
            web.Get("/FRBTimeSummary.aspx")
            Assert.Equal(Net.HttpStatusCode.OK, web.Status)
        Next
        ' Six options, the blank entry and five reasons, show the lookup still works after all the
        ' loads.
        Assert.Equal(6, Regex.Matches(web.Text("ddlNonBillable"), "<option").Count)
    End Sub

End Class
