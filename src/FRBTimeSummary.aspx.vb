' Weekly time-entry page for one examiner. It shows the billable rows, non-billable rows and
' totals stored for a single week ending date, and lets the user add or change a billable row
' (keyed by NAIC number) or a non-billable row (keyed by a reason code). The week ending date and
' examiner name come from session state, and Session("USERID") identifies the examiner in every
' stored-procedure call; if either of the first two is missing, the first request is redirected to
' FRBWeekend.aspx. Selecting a grid row refetches that one row into its edit form and locks its
' key field. The save buttons validate the form, query by key to choose between the insert and
' update procedures, then reload all three grids and clear the form. Each stored-procedure call
' here opens its own connection, logs exceptions through clsFRBCommon.LogError and returns a
' Boolean, with failures usually surfacing as text in lblError.
Imports System
Imports System.Data.OracleClient
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Configuration
Partial Public Class FRBTimeSummary
    Inherits BasePage

    ''' <summary>
    ''' Read from the SLSystemErrMsg application setting each time the page object is created; it is
    ''' shown alone, or after a short prefix, when a save, an existence check or the company lookup
    ''' fails.
    ''' </summary>
    Public ReadOnly gSystemErrMsg As String = ConfigurationSettings.AppSettings("SLSystemErrMsg")

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Does the full setup only on the first request; on postbacks the labels, grids and dropdown
    ''' keep their content through view state, and the event handlers below do the work.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not IsPostBack Then

            ' Both session values must be non-empty. Len of a missing session entry (Nothing) is
            ' 0, so an absent key counts as empty and leads to the redirect.
            If Len(Session("FRBWeekEnding")) > 0 And Len(Session("FRBExaminerName")) > 0 Then
                lblWeekEnding.Text = Session("FRBWeekEnding")
                lblExaminerName.Text = Session("FRBExaminerName")
                ' The seven column dates count back from the week ending date: day 1 is the ending
                ' date minus 6 days and day 7 is the ending date itself, so a week ending on a
                ' Saturday gives Sunday through Saturday. CDate converts the stored session value
                ' before the subtraction.
                lblBEDate1.Text = CStr(DateAdd(DateInterval.Day, -6, CDate(Session("FRBWeekEnding"))))
                lblBEDate2.Text = CStr(DateAdd(DateInterval.Day, -5, CDate(Session("FRBWeekEnding"))))
                lblBEDate3.Text = CStr(DateAdd(DateInterval.Day, -4, CDate(Session("FRBWeekEnding"))))
                lblBEDate4.Text = CStr(DateAdd(DateInterval.Day, -3, CDate(Session("FRBWeekEnding"))))
                lblBEDate5.Text = CStr(DateAdd(DateInterval.Day, -2, CDate(Session("FRBWeekEnding"))))
                lblBEDate6.Text = CStr(DateAdd(DateInterval.Day, -1, CDate(Session("FRBWeekEnding"))))
                ' Day 7 shows the session value as stored, rather than going through CDate and
                ' CStr like days 1 to 6.
                lblBEDate7.Text = CStr(Session("FRBWeekEnding"))
                ' The same seven dates are repeated for the non-billable form's day labels.
                lblNBEDate1.Text = CStr(DateAdd(DateInterval.Day, -6, CDate(Session("FRBWeekEnding"))))
                lblNBEDate2.Text = CStr(DateAdd(DateInterval.Day, -5, CDate(Session("FRBWeekEnding"))))
                lblNBEDate3.Text = CStr(DateAdd(DateInterval.Day, -4, CDate(Session("FRBWeekEnding"))))
                lblNBEDate4.Text = CStr(DateAdd(DateInterval.Day, -3, CDate(Session("FRBWeekEnding"))))
                lblNBEDate5.Text = CStr(DateAdd(DateInterval.Day, -2, CDate(Session("FRBWeekEnding"))))
                lblNBEDate6.Text = CStr(DateAdd(DateInterval.Day, -1, CDate(Session("FRBWeekEnding"))))
                lblNBEDate7.Text = CStr(Session("FRBWeekEnding"))
            Else
                ' Response.Redirect with one argument ends the response, so GetDetails and
                ' LoadNonBillable below are not reached when the session values are missing.
                Response.Redirect("FRBWeekend.aspx")
            End If

            ' GetDetails runs before LoadNonBillable, so its page-wide Databind calls happen
            ' before the dropdown's data source is assigned.
            GetDetails()
            LoadNonBillable()

        End If
    End Sub

    ''' <summary>
    ''' Fills the non-billable reason dropdown from the FR_EBILL_NCD lookup, with CODE as each
    ''' item's value and DESCRIPTION as its text. It is called only on the first request; after that
    ''' the items persist in view state.
    ''' </summary>
    Private Function LoadNonBillable() As Boolean

        ddlNonBillable.DataTextField = "DESCRIPTION"
        ddlNonBillable.DataValueField = "CODE"
        ddlNonBillable.DataSource = GetWebLookup("FR_EBILL_NCD", "")
        ddlNonBillable.DataBind()
        ' GetWebLookup leaves its reader open; closing it releases the connection. A failed lookup
        ' returns Nothing.
        If ddlNonBillable.DataSource IsNot Nothing Then ddlNonBillable.DataSource.Close()
        ' The blank entry is inserted after binding so DataBind does not discard it. Its value is
        ' the empty string, which InitializeNonBillable selects to mean no reason and which the
        ' insert and update calls send as DBNull.
        ddlNonBillable.Items.Insert(0, "")

    End Function

    ''' <summary>
    ''' Loads the billable grid, the non-billable grid and the totals grid in that order, each with
    ''' no filter key. It returns False at the first failed query with a message in lblError,
    ''' leaving the later grids as they were.
    ''' </summary>
    Private Function GetDetails() As Boolean

        Dim dsTotals As New DataSet
        Dim dsBillable As New DataSet
        Dim dsNonBillable As New DataSet

        ' String.Empty becomes DBNull for p_NAIC_NUM in GetBillable, so the query is not limited
        ' to one company.
        If GetBillable(String.Empty, dsBillable) Then
            dgBillable.DataSource = dsBillable
            ' Databind here is the page's own DataBind, which recurses through every control on
            ' the page, so each call also rebinds any grid already given a data source above.
            Databind()
        Else
            lblError.Text = "System Error. Error in retrieving non-billable records. Please try later."
            Return False
        End If

        ' Reached only if the billable query succeeded; a failure in either select returns before
        ' the totals are fetched.
        If GetNonBillable(String.Empty, dsNonBillable) Then
            dgNonBillable.DataSource = dsNonBillable
            Databind()
        Else
            lblError.Text = "System Error. Error in retrieving non-billable records. Please try later."
            Return False
        End If

        If GetTotals(dsTotals) Then
            dgTotals.DataSource = dsTotals
            Databind()
        Else
            lblError.Text = "System Error. Error in retrieving totals. Please try later."
            Return False
        End If

        dsTotals = Nothing
        dsBillable = Nothing
        dsNonBillable = Nothing

        Return True

    End Function

    ''' <summary>
    ''' Fetches the weekly totals for the session's examiner and the week shown in lblWeekEnding by
    ''' reading the FR_EBILL_TOTALS_SEL cursor into a DataSet. On success the caller's data set is
    ''' replaced; on failure it is left untouched and False is returned after logging.
    ''' </summary>
    Private Function GetTotals(ByRef dsTotals As DataSet) As Boolean

        Dim conn As New OracleConnection(ProdConnStr)
        Dim comm As New OracleCommand
        Dim reader As OracleDataReader

        comm.CommandText = "OITSHARE.FR_EBILL_PKG.FR_EBILL_TOTALS_SEL"
        comm.CommandType = CommandType.StoredProcedure
        comm.Connection = conn

        ' IIf evaluates both branches; an empty or missing USERID is sent as DBNull rather than as
        ' an empty string.
        comm.Parameters.Add(New OracleParameter("p_EXAMINER_ID", OracleType.VarChar)).Value = IIf(Len(Session("USERID")) > 0, Session("USERID"), DBNull.Value)
        ' The week comes from the label text set on the first request, which survives postbacks in
        ' view state, so the selects keep working without rereading the session.
        comm.Parameters.Add(New OracleParameter("p_WEEK_END_DTE", OracleType.DateTime)).Value = IIf(Len(lblWeekEnding.Text) > 0, lblWeekEnding.Text, DBNull.Value)
        ' The procedure returns its rows through this output cursor parameter, which ExecuteReader
        ' exposes as the reader.
        comm.Parameters.Add(New OracleParameter("p_FR_EBILL_TOTALS_CUR", OracleType.Cursor)).Direction = ParameterDirection.Output

        Try

            conn.Open()
            ' CloseConnection ties the connection to the reader, so closing the reader in Finally
            ' also closes the connection.
            reader = comm.ExecuteReader(CommandBehavior.CloseConnection)

            dsTotals = ConvertDataReaderToDataSet(reader)

            Return True

        Catch ex As Exception
            ' The log source is the full type name plus the method name, taken through reflection,
            ' so each method logs under its own name.
            clsFRBCommon.LogError(ex.ToString, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & "." & Reflection.MethodBase.GetCurrentMethod.Name, "")
            Return False
        Finally
            ' reader is still Nothing when Open or ExecuteReader threw, hence the check before
            ' closing it.
            If Not IsNothing(reader) Then
                reader.Close()
            End If
            ' The connection may already be closed through the reader's CloseConnection behaviour,
            ' so it is only closed here when still open.
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
            reader = Nothing
            comm = Nothing
            conn = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Same pattern as GetTotals against FR_EBILL_TIME_BILLABLE_SEL, with an optional NAIC filter.
    ''' An empty strNaicNum sends DBNull, which is how the grid is filled; a number narrows the
    ''' query to that company, which the row-select and save handlers use to fetch or test for an
    ''' existing record.
    ''' </summary>
    Private Function GetBillable(ByVal strNaicNum As String, ByRef dsReturnBillable As DataSet) As Boolean

        Dim conn As New OracleConnection(ProdConnStr)
        Dim comm As New OracleCommand
        Dim reader As OracleDataReader

        comm.CommandText = "OITSHARE.FR_EBILL_PKG.FR_EBILL_TIME_BILLABLE_SEL"
        comm.CommandType = CommandType.StoredProcedure
        comm.Connection = conn

        comm.Parameters.Add(New OracleParameter("p_EXAMINER_ID", OracleType.VarChar)).Value = IIf(Len(Session("USERID")) > 0, Session("USERID"), DBNull.Value)
        comm.Parameters.Add(New OracleParameter("p_WEEK_END_DTE", OracleType.DateTime)).Value = IIf(Len(lblWeekEnding.Text) > 0, lblWeekEnding.Text, DBNull.Value)
        comm.Parameters.Add(New OracleParameter("p_NAIC_NUM", OracleType.VarChar)).Value = IIf(Len(strNaicNum) > 0, strNaicNum, DBNull.Value)
        comm.Parameters.Add(New OracleParameter("p_FR_EBILL_BILLABLE_CUR", OracleType.Cursor)).Direction = ParameterDirection.Output

        Try
            conn.Open()
            reader = comm.ExecuteReader(CommandBehavior.CloseConnection)

            dsReturnBillable = ConvertDataReaderToDataSet(reader)

            Return True

        Catch ex As Exception
            clsFRBCommon.LogError(ex.ToString, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & "." & Reflection.MethodBase.GetCurrentMethod.Name, "")
            Return False
        Finally
            If Not IsNothing(reader) Then
                reader.Close()
            End If
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
            reader = Nothing
            comm = Nothing
            conn = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Non-billable counterpart of GetBillable against FR_EBILL_TIME_NON_BILLABLE_SEL, filtered by
    ''' reason code instead of NAIC number. An empty code sends DBNull for the grid; a code is
    ''' passed by the row-select and save handlers.
    ''' </summary>
    Private Function GetNonBillable(ByVal strNonBillCd As String, ByRef dsReturnNonBillable As DataSet) As Boolean

        Dim conn As New OracleConnection(ProdConnStr)
        Dim comm As New OracleCommand
        Dim reader As OracleDataReader

        comm.CommandText = "OITSHARE.FR_EBILL_PKG.FR_EBILL_TIME_NON_BILLABLE_SEL"
        comm.CommandType = CommandType.StoredProcedure
        comm.Connection = conn

        comm.Parameters.Add(New OracleParameter("p_EXAMINER_ID", OracleType.VarChar)).Value = IIf(Len(Session("USERID")) > 0, Session("USERID"), DBNull.Value)
        comm.Parameters.Add(New OracleParameter("p_WEEK_END_DTE", OracleType.DateTime)).Value = IIf(Len(lblWeekEnding.Text) > 0, lblWeekEnding.Text, DBNull.Value)
        comm.Parameters.Add(New OracleParameter("p_NON_BILL_CD", OracleType.VarChar)).Value = IIf(Len(strNonBillCd) > 0, strNonBillCd, DBNull.Value)
        comm.Parameters.Add(New OracleParameter("p_FR_EBILL_NON_BILLABLE_CUR", OracleType.Cursor)).Direction = ParameterDirection.Output

        Try
            conn.Open()
            reader = comm.ExecuteReader(CommandBehavior.CloseConnection)

            dsReturnNonBillable = ConvertDataReaderToDataSet(reader)

            Return True

        Catch ex As Exception
            clsFRBCommon.LogError(ex.ToString, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & "." & Reflection.MethodBase.GetCurrentMethod.Name, "")
            Return False
        Finally
            If Not IsNothing(reader) Then
                reader.Close()
            End If
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
            reader = Nothing
            comm = Nothing
            conn = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Resets the message, colour and save button first, so a valid number clears the state left by
    ''' an earlier bad one. GetCompanyName then disables them again if this number fails; its
    ''' Boolean result is not used here. dgBillable_SelectedIndexChanged also calls this handler
    ''' directly.
    ''' </summary>
    Private Sub txtNaicNum_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNaicNum.TextChanged

        Dim strCompanyName As String = ""

        lblError.Text = ""
        cmdBillable.Enabled = True
        txtNaicNum.BackColor = Drawing.Color.White
        GetCompanyName(txtNaicNum.Text, strCompanyName)

        lblCompanyName.Text = strCompanyName

    End Sub

    ''' <summary>
    ''' Looks up the company name for a NAIC number and sets the billable form's inputs to match: a
    ''' found name enables the hour and travel boxes and the save button, and a missing name
    ''' disables them. Returns False only for a too-short number or an exception; a number with no
    ''' company still returns True with an empty name.
    ''' </summary>
    Private Function GetCompanyName(ByVal strNaicNum As String, ByRef strCompanyName As String) As Boolean

        ' The check is on length alone: "1234" is rejected here with the red highlight and no
        ' database call, while any text of five or more characters goes on to the lookup.
        If Len(strNaicNum) < 5 Then
            lblError.Text = "The NAIC number must be five digits."
            txtNaicNum.BackColor = Drawing.Color.Red
            cmdBillable.Enabled = False
            strCompanyName = ""
            Return False
        End If

        Dim conn As New OracleConnection(ProdConnStr)
        Dim comm As New OracleCommand

        comm.CommandText = "OITSHARE.FR_EBILL_PKG.FR_EBILL_COMPANY_SEL"
        comm.CommandType = CommandType.StoredProcedure
        comm.Connection = conn

        comm.Parameters.Add(New OracleParameter("p_NAIC_NUM", OracleType.VarChar)).Value = IIf(Len(strNaicNum) > 0, strNaicNum, DBNull.Value)
        ' The company name comes back in this output parameter, sized for up to 80 characters.
        comm.Parameters.Add(New OracleParameter("p_COMPANY_NAME", OracleType.VarChar, 80)).Direction = ParameterDirection.Output

        Try
            conn.Open()
            comm.ExecuteNonQuery()

            ' A DBNull name and an empty name are both treated as not found and take the same
            ' disabling path.
            If Not IsDBNull(comm.Parameters("p_COMPANY_NAME").Value) Then
                If Len(comm.Parameters("p_COMPANY_NAME").Value) > 0 Then
                    strCompanyName = comm.Parameters("p_COMPANY_NAME").Value
                    txtBillSunReg.Enabled = True
                    txtBillSunOT.Enabled = True
                    txtBillMonReg.Enabled = True
                    txtBillMonOT.Enabled = True
                    txtBillTueReg.Enabled = True
                    txtBillTueOT.Enabled = True
                    txtBillWedReg.Enabled = True
                    txtBillWedOT.Enabled = True
                    txtBillThuReg.Enabled = True
                    txtBillThuOT.Enabled = True
                    txtBillFriReg.Enabled = True
                    txtBillFriOT.Enabled = True
                    txtBillSatReg.Enabled = True
                    txtBillSatOT.Enabled = True
                    txtBillTravel.Enabled = True
                    cmdBillable.Enabled = True
                Else
                    lblError.Text = "Company Name not found for this NAIC number."
                    strCompanyName = String.Empty
                    txtBillSunReg.Enabled = False
                    txtBillSunOT.Enabled = False
                    txtBillMonReg.Enabled = False
                    txtBillMonOT.Enabled = False
                    txtBillTueReg.Enabled = False
                    txtBillTueOT.Enabled = False
                    txtBillWedReg.Enabled = False
                    txtBillWedOT.Enabled = False
                    txtBillThuReg.Enabled = False
                    txtBillThuOT.Enabled = False
                    txtBillFriReg.Enabled = False
                    txtBillFriOT.Enabled = False
                    txtBillSatReg.Enabled = False
                    txtBillSatOT.Enabled = False
                    txtBillTravel.Enabled = False
                    cmdBillable.Enabled = False
                End If
            Else
                lblError.Text = "Company Name not found for this NAIC number."
                strCompanyName = String.Empty
                txtBillSunReg.Enabled = False
                txtBillSunOT.Enabled = False
                txtBillMonReg.Enabled = False
                txtBillMonOT.Enabled = False
                txtBillTueReg.Enabled = False
                txtBillTueOT.Enabled = False
                txtBillWedReg.Enabled = False
                txtBillWedOT.Enabled = False
                txtBillThuReg.Enabled = False
                txtBillThuOT.Enabled = False
                txtBillFriReg.Enabled = False
                txtBillFriOT.Enabled = False
                txtBillSatReg.Enabled = False
                txtBillSatOT.Enabled = False
                txtBillTravel.Enabled = False
                cmdBillable.Enabled = False
            End If

            Return True

        Catch ex As Exception
            clsFRBCommon.LogError(ex.ToString, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & "." & Reflection.MethodBase.GetCurrentMethod.Name, "")
            ' On an exception the name is cleared and the save button disabled, but the hour and
            ' travel boxes keep whatever enabled state they had.
            strCompanyName = String.Empty
            lblError.Text = gSystemErrMsg
            cmdBillable.Enabled = False
            Return False
        Finally
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
            comm = Nothing
            conn = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Empties the billable form and re-enables the NAIC box that selecting a grid row locks. It
    ''' leaves the boxes' enabled state and the save button as GetCompanyName last set them, and
    ''' does not touch lblError.
    ''' </summary>
    Private Sub InitializeBillable()
        lblCompanyName.Text = String.Empty
        txtNaicNum.Text = String.Empty
        txtNaicNum.Enabled = True
        txtBillSunReg.Text = String.Empty
        txtBillSunOT.Text = String.Empty
        txtBillMonReg.Text = String.Empty
        txtBillMonOT.Text = String.Empty
        txtBillTueReg.Text = String.Empty
        txtBillTueOT.Text = String.Empty
        txtBillWedReg.Text = String.Empty
        txtBillWedOT.Text = String.Empty
        txtBillThuReg.Text = String.Empty
        txtBillThuOT.Text = String.Empty
        txtBillFriReg.Text = String.Empty
        txtBillFriOT.Text = String.Empty
        txtBillSatReg.Text = String.Empty
        txtBillSatOT.Text = String.Empty
        txtBillTravel.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Returns the dropdown to the blank entry inserted by LoadNonBillable, unlocks it after a row
    ''' selection, and empties the day and travel boxes.
    ''' </summary>
    Private Sub InitializeNonBillable()
        ddlNonBillable.SelectedValue = String.Empty
        ddlNonBillable.Enabled = True
        txtNonBillSun.Text = String.Empty
        txtNonBillMon.Text = String.Empty
        txtNonBillTue.Text = String.Empty
        txtNonBillWed.Text = String.Empty
        txtNonBillThu.Text = String.Empty
        txtNonBillFri.Text = String.Empty
        txtNonBillSat.Text = String.Empty
        txtNonBillTravel.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Loads the clicked billable row back into the edit form. Both forms are cleared first, so
    ''' only one row is being edited, and ValidateFields, which requires the other form's key to be
    ''' empty, accepts the save.
    ''' </summary>
    Private Sub dgBillable_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgBillable.SelectedIndexChanged

        Dim dsBillable As New DataSet

        InitializeBillable()
        InitializeNonBillable()

        ' The text of the selected row's third cell (index 2) is sent as the NAIC filter, so the
        ' row is refetched from the database rather than read from the grid.
        If GetBillable(dgBillable.SelectedItem.Cells(2).Text, dsBillable) Then

            Dim tblBillable As DataTable
            Dim drBillable As DataRow

            tblBillable = dsBillable.Tables(0)

            If tblBillable.Rows.Count > 0 Then

                ' Only the first returned row is used. If no row comes back, because it was
                ' removed after the grid was bound, the message below is shown and the form stays
                ' empty.
                drBillable = tblBillable.Rows(0)

                lblCompanyName.Text = CheckNullForStr(drBillable.Item("COMPANY_NAME"))
                txtNaicNum.Text = CheckNullForStr(drBillable.Item("NAIC_NUM"))
                ' Locking the NAIC box keeps the key fixed while editing, so a save takes the
                ' update path for this same row.
                txtNaicNum.Enabled = False
                ' A failed lookup may have disabled the hour boxes and the save button; looking the
                ' row's company up again enables them.
                txtNaicNum_TextChanged(sender, e)
                ' The hours format string {0:0.0} is a one-decimal pattern (8 formats as 8.0);
                ' travel below uses {0:N}, the grouped number format with two decimals by default.
                txtBillSunReg.Text = CheckNullForDbl(drBillable.Item("SUN_REG_HRS"), "{0:0.0}")
                txtBillSunOT.Text = CheckNullForDbl(drBillable.Item("SUN_OT_HRS"), "{0:0.0}")
                txtBillMonReg.Text = CheckNullForDbl(drBillable.Item("MON_REG_HRS"), "{0:0.0}")
                txtBillMonOT.Text = CheckNullForDbl(drBillable.Item("MON_OT_HRS"), "{0:0.0}")
                txtBillTueReg.Text = CheckNullForDbl(drBillable.Item("TUE_REG_HRS"), "{0:0.0}")
                txtBillTueOT.Text = CheckNullForDbl(drBillable.Item("TUE_OT_HRS"), "{0:0.0}")
                txtBillWedReg.Text = CheckNullForDbl(drBillable.Item("WED_REG_HRS"), "{0:0.0}")
                txtBillWedOT.Text = CheckNullForDbl(drBillable.Item("WED_OT_HRS"), "{0:0.0}")
                txtBillThuReg.Text = CheckNullForDbl(drBillable.Item("THU_REG_HRS"), "{0:0.0}")
                txtBillThuOT.Text = CheckNullForDbl(drBillable.Item("THU_OT_HRS"), "{0:0.0}")
                txtBillFriReg.Text = CheckNullForDbl(drBillable.Item("FRI_REG_HRS"), "{0:0.0}")
                txtBillFriOT.Text = CheckNullForDbl(drBillable.Item("FRI_OT_HRS"), "{0:0.0}")
                txtBillSatReg.Text = CheckNullForDbl(drBillable.Item("SAT_REG_HRS"), "{0:0.0}")
                txtBillSatOT.Text = CheckNullForDbl(drBillable.Item("SAT_OT_HRS"), "{0:0.0}")
                txtBillTravel.Text = CheckNullForDbl(drBillable.Item("TRAVEL_EXP"), "{0:N}")
            Else
                lblError.Text = "No record found. Record probably deleted by administrator."
            End If

            tblBillable = Nothing

        Else
            lblError.Text = "System Error. Error in retrieving billable record. Please try later."
        End If

        dsBillable = Nothing

    End Sub

    ''' <summary>
    ''' Non-billable counterpart of the handler above: the selected row's third cell (index 2) holds
    ''' the reason code used to refetch the row.
    ''' </summary>
    Private Sub dgNonBillable_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgNonBillable.SelectedIndexChanged

        Dim dsNonBillable As New DataSet

        InitializeBillable()
        InitializeNonBillable()

        If GetNonBillable(dgNonBillable.SelectedItem.Cells(2).Text, dsNonBillable) Then

            Dim tblNonBillable As DataTable
            Dim drNonBillable As DataRow

            tblNonBillable = dsNonBillable.Tables(0)

            ' As with billable rows, zero returned rows leaves both forms cleared and shows the
            ' not-found message.
            If tblNonBillable.Rows.Count > 0 Then

                drNonBillable = tblNonBillable.Rows(0)

                ' SelectedValue picks the dropdown item whose value equals the stored code. The
                ' dropdown is then locked so a save updates this same reason's row; only the
                ' *_REG_HRS columns are shown, because the non-billable form has no overtime
                ' boxes.
                ddlNonBillable.SelectedValue = CheckNullForStr(drNonBillable.Item("NON_BILL_CD"))
                ddlNonBillable.Enabled = False
                txtNonBillSun.Text = CheckNullForDbl(drNonBillable.Item("SUN_REG_HRS"), "{0:0.0}")
                txtNonBillMon.Text = CheckNullForDbl(drNonBillable.Item("MON_REG_HRS"), "{0:0.0}")
                txtNonBillTue.Text = CheckNullForDbl(drNonBillable.Item("TUE_REG_HRS"), "{0:0.0}")
                txtNonBillWed.Text = CheckNullForDbl(drNonBillable.Item("WED_REG_HRS"), "{0:0.0}")
                txtNonBillThu.Text = CheckNullForDbl(drNonBillable.Item("THU_REG_HRS"), "{0:0.0}")
                txtNonBillFri.Text = CheckNullForDbl(drNonBillable.Item("FRI_REG_HRS"), "{0:0.0}")
                txtNonBillSat.Text = CheckNullForDbl(drNonBillable.Item("SAT_REG_HRS"), "{0:0.0}")
                txtNonBillTravel.Text = CheckNullForDbl(drNonBillable.Item("TRAVEL_EXP"), "{0:N}")
            Else
                lblError.Text = "No record found. Record probably deleted by administrator."
            End If

            tblNonBillable = Nothing

        Else
            lblError.Text = "System Error. Error in retrieving non-billable record. Please try later."
        End If

        dsNonBillable = Nothing

    End Sub

    ''' <summary>
    ''' Saves the billable form. After validation, a query by the entered NAIC number decides the
    ''' path: if that company already has a row for this examiner and week, it is updated; otherwise
    ''' a new row is inserted. The first save for a number adds a row, and a later save for the same
    ''' number in the same week updates it.
    ''' </summary>
    Private Sub cmdBillable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBillable.Click

        Dim dsBillable As New DataSet

        If ValidateFields("BILLABLE") Then

            Try

                If GetBillable(txtNaicNum.Text, dsBillable) Then

                    ' Any row in the first table means a record already exists for this key, so
                    ' the update path is taken.
                    If dsBillable.Tables(0).Rows.Count > 0 Then

                        If UpdateEBillTime() Then
                            lblError.Text = "Your data has been updated."
                        Else
                            lblError.Text = "Update failed. " & gSystemErrMsg
                            ' Exit Sub leaves the entered values in place so the user can retry;
                            ' the Finally block still runs.
                            Exit Sub
                        End If
                    Else
                        If AddEBillTime() Then
                            lblError.Text = "Your data has been saved."
                        Else
                            lblError.Text = "Submit Failed. " & gSystemErrMsg
                            Exit Sub
                        End If
                    End If
                Else
                    ' A failed existence query stops the save before anything is written.
                    lblError.Text = gSystemErrMsg
                    Exit Sub
                End If

                ' After a successful write the grids and totals are reloaded, the form is cleared
                ' and the grid selection is removed, so the next entry starts fresh.
                GetDetails()
                InitializeBillable()
                dgBillable.SelectedIndex = -1

            Catch ex As Exception
                clsFRBCommon.LogError(ex.ToString, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & "." & Reflection.MethodBase.GetCurrentMethod.Name, "")
            Finally
                dsBillable = Nothing
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Same flow for the non-billable form, keyed by the selected reason code: an existing row for
    ''' that code in the week is updated, otherwise one is inserted.
    ''' </summary>
    Private Sub cmdNonBillable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNonBillable.Click


        Dim dsNonBillable As New DataSet

        If ValidateFields("NONBILLABLE") Then

            Try

                ' The selected reason code is the key for the existence check, mirroring the NAIC
                ' number in cmdBillable_Click.
                If GetNonBillable(ddlNonBillable.SelectedValue, dsNonBillable) Then

                    If dsNonBillable.Tables(0).Rows.Count > 0 Then

                        If UpdateNonEBillTime() Then
                            lblError.Text = "Your data has been updated."
                        Else
                            lblError.Text = "Update failed. " & gSystemErrMsg
                            Exit Sub
                        End If
                    Else
                        If AddNonEBillTime() Then
                            lblError.Text = "Your data has been saved."
                        Else
                            lblError.Text = "Submit Failed. " & gSystemErrMsg
                            Exit Sub
                        End If
                    End If
                Else
                    lblError.Text = gSystemErrMsg
                    Exit Sub
                End If

                GetDetails()
                InitializeNonBillable()
                dgNonBillable.SelectedIndex = -1

            Catch ex As Exception
                clsFRBCommon.LogError(ex.ToString, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & "." & Reflection.MethodBase.GetCurrentMethod.Name, "")
            Finally
                dsNonBillable = Nothing
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Inserts a billable row through FR_EBILL_TIME_INS, taking every value from session state and
    ''' the billable form. Each empty text becomes DBNull, and the call succeeds only when the
    ''' procedure's p_RETVAL is greater than zero.
    ''' </summary>
    Private Function AddEBillTime() As Boolean

        Dim conn As New OracleConnection(ProdConnStr)
        Dim comm As New OracleCommand

        comm.CommandText = "OITSHARE.FR_EBILL_PKG.FR_EBILL_TIME_INS"
        comm.CommandType = CommandType.StoredProcedure
        comm.Connection = conn

        comm.Parameters.Add(New OracleParameter("p_EXAMINER_ID", OracleType.VarChar)).Value = IIf(Len(Session("USERID")) <= 0, DBNull.Value, Session("USERID"))
        ' The insert and update calls take the week from the session, while the selects use
        ' lblWeekEnding; both hold the same value because Page_Load copies one into the other.
        comm.Parameters.Add(New OracleParameter("p_WEEK_END_DTE", OracleType.DateTime)).Value = IIf(Len(Session("FRBWeekEnding")) <= 0, DBNull.Value, Session("FRBWeekEnding"))
        comm.Parameters.Add(New OracleParameter("p_NAIC_NUM", OracleType.VarChar)).Value = IIf(Len(txtNaicNum.Text) <= 0, DBNull.Value, txtNaicNum.Text)
        ' ValidateFields("BILLABLE") requires the dropdown to be blank, so by the time this runs
        ' the code is sent as DBNull.
        comm.Parameters.Add(New OracleParameter("p_NON_BILL_CD", OracleType.VarChar)).Value = IIf(Len(ddlNonBillable.SelectedValue) <= 0, DBNull.Value, ddlNonBillable.SelectedValue)
        ' Hour and travel boxes are passed as text to Double parameters. ValidateFields has
        ' already checked that each non-empty box parses with Double.Parse.
        comm.Parameters.Add(New OracleParameter("p_SUN_REG_HRS", OracleType.Double)).Value = IIf(Len(txtBillSunReg.Text) <= 0, DBNull.Value, txtBillSunReg.Text)
        comm.Parameters.Add(New OracleParameter("p_SUN_OT_HRS", OracleType.Double)).Value = IIf(Len(txtBillSunOT.Text) <= 0, DBNull.Value, txtBillSunOT.Text)
        comm.Parameters.Add(New OracleParameter("p_MON_REG_HRS", OracleType.Double)).Value = IIf(Len(txtBillMonReg.Text) <= 0, DBNull.Value, txtBillMonReg.Text)
        comm.Parameters.Add(New OracleParameter("p_MON_OT_HRS", OracleType.Double)).Value = IIf(Len(txtBillMonOT.Text) <= 0, DBNull.Value, txtBillMonOT.Text)
        comm.Parameters.Add(New OracleParameter("p_TUE_REG_HRS", OracleType.Double)).Value = IIf(Len(txtBillTueReg.Text) <= 0, DBNull.Value, txtBillTueReg.Text)
        comm.Parameters.Add(New OracleParameter("p_TUE_OT_HRS", OracleType.Double)).Value = IIf(Len(txtBillTueOT.Text) <= 0, DBNull.Value, txtBillTueOT.Text)
        comm.Parameters.Add(New OracleParameter("p_WED_REG_HRS", OracleType.Double)).Value = IIf(Len(txtBillWedReg.Text) <= 0, DBNull.Value, txtBillWedReg.Text)
        comm.Parameters.Add(New OracleParameter("p_WED_OT_HRS", OracleType.Double)).Value = IIf(Len(txtBillWedOT.Text) <= 0, DBNull.Value, txtBillWedOT.Text)
        comm.Parameters.Add(New OracleParameter("p_THU_REG_HRS", OracleType.Double)).Value = IIf(Len(txtBillThuReg.Text) <= 0, DBNull.Value, txtBillThuReg.Text)
        comm.Parameters.Add(New OracleParameter("p_THU_OT_HRS", OracleType.Double)).Value = IIf(Len(txtBillThuOT.Text) <= 0, DBNull.Value, txtBillThuOT.Text)
        comm.Parameters.Add(New OracleParameter("p_FRI_REG_HRS", OracleType.Double)).Value = IIf(Len(txtBillFriReg.Text) <= 0, DBNull.Value, txtBillFriReg.Text)
        comm.Parameters.Add(New OracleParameter("p_FRI_OT_HRS", OracleType.Double)).Value = IIf(Len(txtBillFriOT.Text) <= 0, DBNull.Value, txtBillFriOT.Text)
        comm.Parameters.Add(New OracleParameter("p_SAT_REG_HRS", OracleType.Double)).Value = IIf(Len(txtBillSatReg.Text) <= 0, DBNull.Value, txtBillSatReg.Text)
        comm.Parameters.Add(New OracleParameter("p_SAT_OT_HRS", OracleType.Double)).Value = IIf(Len(txtBillSatOT.Text) <= 0, DBNull.Value, txtBillSatOT.Text)
        comm.Parameters.Add(New OracleParameter("p_TRAVEL_EXP", OracleType.Double)).Value = IIf(Len(txtBillTravel.Text) <= 0, DBNull.Value, txtBillTravel.Text)
        ' The session user ID is also recorded as the row's inserting user.
        comm.Parameters.Add(New OracleParameter("p_ROW_INS_UID", OracleType.VarChar)).Value = IIf(Len(Session("USERID")) <= 0, DBNull.Value, Session("USERID"))
        comm.Parameters.Add(New OracleParameter("p_RETVAL", OracleType.Number)).Direction = ParameterDirection.Output

        Try
            conn.Open()
            comm.ExecuteNonQuery()

            ' A DBNull p_RETVAL makes CInt throw, and the Catch below turns that into False, the
            ' same result as a zero or negative value.
            If CInt(comm.Parameters("p_RETVAL").Value) <= 0 Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception

            clsFRBCommon.LogError(ex.ToString, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & "." & Reflection.MethodBase.GetCurrentMethod.Name, "")
            Return False

        Finally

            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
            conn.Close()

            comm = Nothing
            conn = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Update counterpart of AddEBillTime through FR_EBILL_TIME_UPD, with the same key, hour and
    ''' travel parameters. The session user is recorded as the updating user through p_ROW_UPD_UID,
    ''' and p_RETVAL again must be positive for success.
    ''' </summary>
    Private Function UpdateEBillTime() As Boolean

        Dim conn As New OracleConnection(ProdConnStr)
        Dim comm As New OracleCommand

        comm.CommandText = "OITSHARE.FR_EBILL_PKG.FR_EBILL_TIME_UPD"
        comm.CommandType = CommandType.StoredProcedure
        comm.Connection = conn

        comm.Parameters.Add(New OracleParameter("p_EXAMINER_ID", OracleType.VarChar)).Value = IIf(Len(Session("USERID")) <= 0, DBNull.Value, Session("USERID"))
        comm.Parameters.Add(New OracleParameter("p_WEEK_END_DTE", OracleType.DateTime)).Value = IIf(Len(Session("FRBWeekEnding")) <= 0, DBNull.Value, Session("FRBWeekEnding"))
        comm.Parameters.Add(New OracleParameter("p_NAIC_NUM", OracleType.VarChar)).Value = IIf(Len(txtNaicNum.Text) <= 0, DBNull.Value, txtNaicNum.Text)
        comm.Parameters.Add(New OracleParameter("p_NON_BILL_CD", OracleType.VarChar)).Value = IIf(Len(ddlNonBillable.SelectedValue) <= 0, DBNull.Value, ddlNonBillable.SelectedValue)
        comm.Parameters.Add(New OracleParameter("p_SUN_REG_HRS", OracleType.Double)).Value = IIf(Len(txtBillSunReg.Text) <= 0, DBNull.Value, txtBillSunReg.Text)
        comm.Parameters.Add(New OracleParameter("p_SUN_OT_HRS", OracleType.Double)).Value = IIf(Len(txtBillSunOT.Text) <= 0, DBNull.Value, txtBillSunOT.Text)
        comm.Parameters.Add(New OracleParameter("p_MON_REG_HRS", OracleType.Double)).Value = IIf(Len(txtBillMonReg.Text) <= 0, DBNull.Value, txtBillMonReg.Text)
        comm.Parameters.Add(New OracleParameter("p_MON_OT_HRS", OracleType.Double)).Value = IIf(Len(txtBillMonOT.Text) <= 0, DBNull.Value, txtBillMonOT.Text)
        comm.Parameters.Add(New OracleParameter("p_TUE_REG_HRS", OracleType.Double)).Value = IIf(Len(txtBillTueReg.Text) <= 0, DBNull.Value, txtBillTueReg.Text)
        comm.Parameters.Add(New OracleParameter("p_TUE_OT_HRS", OracleType.Double)).Value = IIf(Len(txtBillTueOT.Text) <= 0, DBNull.Value, txtBillTueOT.Text)
        comm.Parameters.Add(New OracleParameter("p_WED_REG_HRS", OracleType.Double)).Value = IIf(Len(txtBillWedReg.Text) <= 0, DBNull.Value, txtBillWedReg.Text)
        comm.Parameters.Add(New OracleParameter("p_WED_OT_HRS", OracleType.Double)).Value = IIf(Len(txtBillWedOT.Text) <= 0, DBNull.Value, txtBillWedOT.Text)
        comm.Parameters.Add(New OracleParameter("p_THU_REG_HRS", OracleType.Double)).Value = IIf(Len(txtBillThuReg.Text) <= 0, DBNull.Value, txtBillThuReg.Text)
        comm.Parameters.Add(New OracleParameter("p_THU_OT_HRS", OracleType.Double)).Value = IIf(Len(txtBillThuOT.Text) <= 0, DBNull.Value, txtBillThuOT.Text)
        comm.Parameters.Add(New OracleParameter("p_FRI_REG_HRS", OracleType.Double)).Value = IIf(Len(txtBillFriReg.Text) <= 0, DBNull.Value, txtBillFriReg.Text)
        comm.Parameters.Add(New OracleParameter("p_FRI_OT_HRS", OracleType.Double)).Value = IIf(Len(txtBillFriOT.Text) <= 0, DBNull.Value, txtBillFriOT.Text)
        comm.Parameters.Add(New OracleParameter("p_SAT_REG_HRS", OracleType.Double)).Value = IIf(Len(txtBillSatReg.Text) <= 0, DBNull.Value, txtBillSatReg.Text)
        comm.Parameters.Add(New OracleParameter("p_SAT_OT_HRS", OracleType.Double)).Value = IIf(Len(txtBillSatOT.Text) <= 0, DBNull.Value, txtBillSatOT.Text)
        comm.Parameters.Add(New OracleParameter("p_TRAVEL_EXP", OracleType.Double)).Value = IIf(Len(txtBillTravel.Text) <= 0, DBNull.Value, txtBillTravel.Text)
        comm.Parameters.Add(New OracleParameter("p_ROW_UPD_UID", OracleType.VarChar)).Value = IIf(Len(Session("USERID")) <= 0, DBNull.Value, Session("USERID"))
        comm.Parameters.Add(New OracleParameter("p_RETVAL", OracleType.Number)).Direction = ParameterDirection.Output

        Try
            conn.Open()
            comm.ExecuteNonQuery()

            If CInt(comm.Parameters("p_RETVAL").Value) <= 0 Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception

            clsFRBCommon.LogError(ex.ToString, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & "." & Reflection.MethodBase.GetCurrentMethod.Name, "")
            Return False

        Finally

            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
            conn.Close()

            comm = Nothing
            conn = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Writes a non-billable row through the same FR_EBILL_TIME_INS procedure as billable rows. The
    ''' two kinds differ by which key is set: validation leaves the NAIC number empty and the reason
    ''' code filled.
    ''' </summary>
    Private Function AddNonEBillTime() As Boolean

        Dim conn As New OracleConnection(ProdConnStr)
        Dim comm As New OracleCommand

        comm.CommandText = "OITSHARE.FR_EBILL_PKG.FR_EBILL_TIME_INS"
        comm.CommandType = CommandType.StoredProcedure
        comm.Connection = conn

        comm.Parameters.Add(New OracleParameter("p_EXAMINER_ID", OracleType.VarChar)).Value = IIf(Len(Session("USERID")) <= 0, DBNull.Value, Session("USERID"))
        comm.Parameters.Add(New OracleParameter("p_WEEK_END_DTE", OracleType.DateTime)).Value = IIf(Len(Session("FRBWeekEnding")) <= 0, DBNull.Value, Session("FRBWeekEnding"))
        comm.Parameters.Add(New OracleParameter("p_NAIC_NUM", OracleType.VarChar)).Value = IIf(Len(txtNaicNum.Text) <= 0, DBNull.Value, txtNaicNum.Text)
        comm.Parameters.Add(New OracleParameter("p_NON_BILL_CD", OracleType.VarChar)).Value = IIf(Len(ddlNonBillable.SelectedValue) <= 0, DBNull.Value, ddlNonBillable.SelectedValue)
        ' Each non-billable day box feeds the matching *_REG_HRS parameter, and every overtime
        ' parameter is sent as DBNull.
        comm.Parameters.Add(New OracleParameter("p_SUN_REG_HRS", OracleType.Double)).Value = IIf(Len(txtNonBillSun.Text) <= 0, DBNull.Value, txtNonBillSun.Text)
        comm.Parameters.Add(New OracleParameter("p_SUN_OT_HRS", OracleType.Double)).Value = DBNull.Value
        comm.Parameters.Add(New OracleParameter("p_MON_REG_HRS", OracleType.Double)).Value = IIf(Len(txtNonBillMon.Text) <= 0, DBNull.Value, txtNonBillMon.Text)
        comm.Parameters.Add(New OracleParameter("p_MON_OT_HRS", OracleType.Double)).Value = DBNull.Value
        comm.Parameters.Add(New OracleParameter("p_TUE_REG_HRS", OracleType.Double)).Value = IIf(Len(txtNonBillTue.Text) <= 0, DBNull.Value, txtNonBillTue.Text)
        comm.Parameters.Add(New OracleParameter("p_TUE_OT_HRS", OracleType.Double)).Value = DBNull.Value
        comm.Parameters.Add(New OracleParameter("p_WED_REG_HRS", OracleType.Double)).Value = IIf(Len(txtNonBillWed.Text) <= 0, DBNull.Value, txtNonBillWed.Text)
        comm.Parameters.Add(New OracleParameter("p_WED_OT_HRS", OracleType.Double)).Value = DBNull.Value
        comm.Parameters.Add(New OracleParameter("p_THU_REG_HRS", OracleType.Double)).Value = IIf(Len(txtNonBillThu.Text) <= 0, DBNull.Value, txtNonBillThu.Text)
        comm.Parameters.Add(New OracleParameter("p_THU_OT_HRS", OracleType.Double)).Value = DBNull.Value
        comm.Parameters.Add(New OracleParameter("p_FRI_REG_HRS", OracleType.Double)).Value = IIf(Len(txtNonBillFri.Text) <= 0, DBNull.Value, txtNonBillFri.Text)
        comm.Parameters.Add(New OracleParameter("p_FRI_OT_HRS", OracleType.Double)).Value = DBNull.Value
        comm.Parameters.Add(New OracleParameter("p_SAT_REG_HRS", OracleType.Double)).Value = IIf(Len(txtNonBillSat.Text) <= 0, DBNull.Value, txtNonBillSat.Text)
        comm.Parameters.Add(New OracleParameter("p_SAT_OT_HRS", OracleType.Double)).Value = DBNull.Value
        comm.Parameters.Add(New OracleParameter("p_TRAVEL_EXP", OracleType.Double)).Value = IIf(Len(txtNonBillTravel.Text) <= 0, DBNull.Value, txtNonBillTravel.Text)
        comm.Parameters.Add(New OracleParameter("p_ROW_INS_UID", OracleType.VarChar)).Value = IIf(Len(Session("USERID")) <= 0, DBNull.Value, Session("USERID"))
        comm.Parameters.Add(New OracleParameter("p_RETVAL", OracleType.Number)).Direction = ParameterDirection.Output

        Try
            conn.Open()
            comm.ExecuteNonQuery()

            If CInt(comm.Parameters("p_RETVAL").Value) <= 0 Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception

            clsFRBCommon.LogError(ex.ToString, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & "." & Reflection.MethodBase.GetCurrentMethod.Name, "")
            Return False

        Finally

            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
            conn.Close()

            comm = Nothing
            conn = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Update counterpart of AddNonEBillTime through FR_EBILL_TIME_UPD, with the same mapping: day
    ''' boxes to regular hours, overtime as DBNull, and the session user recorded in p_ROW_UPD_UID.
    ''' </summary>
    Private Function UpdateNonEBillTime() As Boolean

        Dim conn As New OracleConnection(ProdConnStr)
        Dim comm As New OracleCommand

        comm.CommandText = "OITSHARE.FR_EBILL_PKG.FR_EBILL_TIME_UPD"
        comm.CommandType = CommandType.StoredProcedure
        comm.Connection = conn

        comm.Parameters.Add(New OracleParameter("p_EXAMINER_ID", OracleType.VarChar)).Value = IIf(Len(Session("USERID")) <= 0, DBNull.Value, Session("USERID"))
        comm.Parameters.Add(New OracleParameter("p_WEEK_END_DTE", OracleType.DateTime)).Value = IIf(Len(Session("FRBWeekEnding")) <= 0, DBNull.Value, Session("FRBWeekEnding"))
        comm.Parameters.Add(New OracleParameter("p_NAIC_NUM", OracleType.VarChar)).Value = IIf(Len(txtNaicNum.Text) <= 0, DBNull.Value, txtNaicNum.Text)
        comm.Parameters.Add(New OracleParameter("p_NON_BILL_CD", OracleType.VarChar)).Value = IIf(Len(ddlNonBillable.SelectedValue) <= 0, DBNull.Value, ddlNonBillable.SelectedValue)
        comm.Parameters.Add(New OracleParameter("p_SUN_REG_HRS", OracleType.Double)).Value = IIf(Len(txtNonBillSun.Text) <= 0, DBNull.Value, txtNonBillSun.Text)
        comm.Parameters.Add(New OracleParameter("p_SUN_OT_HRS", OracleType.Double)).Value = DBNull.Value
        comm.Parameters.Add(New OracleParameter("p_MON_REG_HRS", OracleType.Double)).Value = IIf(Len(txtNonBillMon.Text) <= 0, DBNull.Value, txtNonBillMon.Text)
        comm.Parameters.Add(New OracleParameter("p_MON_OT_HRS", OracleType.Double)).Value = DBNull.Value
        comm.Parameters.Add(New OracleParameter("p_TUE_REG_HRS", OracleType.Double)).Value = IIf(Len(txtNonBillTue.Text) <= 0, DBNull.Value, txtNonBillTue.Text)
        comm.Parameters.Add(New OracleParameter("p_TUE_OT_HRS", OracleType.Double)).Value = DBNull.Value
        comm.Parameters.Add(New OracleParameter("p_WED_REG_HRS", OracleType.Double)).Value = IIf(Len(txtNonBillWed.Text) <= 0, DBNull.Value, txtNonBillWed.Text)
        comm.Parameters.Add(New OracleParameter("p_WED_OT_HRS", OracleType.Double)).Value = DBNull.Value
        comm.Parameters.Add(New OracleParameter("p_THU_REG_HRS", OracleType.Double)).Value = IIf(Len(txtNonBillThu.Text) <= 0, DBNull.Value, txtNonBillThu.Text)
        comm.Parameters.Add(New OracleParameter("p_THU_OT_HRS", OracleType.Double)).Value = DBNull.Value
        comm.Parameters.Add(New OracleParameter("p_FRI_REG_HRS", OracleType.Double)).Value = IIf(Len(txtNonBillFri.Text) <= 0, DBNull.Value, txtNonBillFri.Text)
        comm.Parameters.Add(New OracleParameter("p_FRI_OT_HRS", OracleType.Double)).Value = DBNull.Value
        comm.Parameters.Add(New OracleParameter("p_SAT_REG_HRS", OracleType.Double)).Value = IIf(Len(txtNonBillSat.Text) <= 0, DBNull.Value, txtNonBillSat.Text)
        comm.Parameters.Add(New OracleParameter("p_SAT_OT_HRS", OracleType.Double)).Value = DBNull.Value
        comm.Parameters.Add(New OracleParameter("p_TRAVEL_EXP", OracleType.Double)).Value = IIf(Len(txtNonBillTravel.Text) <= 0, DBNull.Value, txtNonBillTravel.Text)
        comm.Parameters.Add(New OracleParameter("p_ROW_UPD_UID", OracleType.VarChar)).Value = IIf(Len(Session("USERID")) <= 0, DBNull.Value, Session("USERID"))
        comm.Parameters.Add(New OracleParameter("p_RETVAL", OracleType.Number)).Direction = ParameterDirection.Output

        Try
            conn.Open()
            comm.ExecuteNonQuery()

            If CInt(comm.Parameters("p_RETVAL").Value) <= 0 Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception

            clsFRBCommon.LogError(ex.ToString, Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & "." & Reflection.MethodBase.GetCurrentMethod.Name, "")
            Return False

        Finally

            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
            conn.Close()

            comm = Nothing
            conn = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Checks the session values, then the form named by strType ("BILLABLE" or "NONBILLABLE", in
    ''' any case), collecting every failure into one message for lblError. Any other strType checks
    ''' only the session values.
    ''' </summary>
    Private Function ValidateFields(ByVal strType As String) As Boolean

        Dim strMsg As String = String.Empty

        If Len(Session("USERID")) <= 0 Then
            strMsg = strMsg & "Examiner ID not found.<br>"
        End If

        If Len(Session("FRBWeekEnding")) <= 0 Then
            strMsg = strMsg & "Week ending date not found.<br>"
        End If

        If UCase(strType) = "BILLABLE" Then

            ' A billable save needs a NAIC number and a blank reason. NAIC "12345" with no reason
            ' passes, while the same number with a reason selected fails, so the two forms cannot
            ' be saved together.
            If Not (Len(txtNaicNum.Text) > 0 And Len(ddlNonBillable.SelectedValue) <= 0) Then
                strMsg = strMsg & "NAIC Number can not be empty, inactive or pending."
            End If

            Try
                ' Double.Parse, using the current culture, throws on the first box that does not
                ' parse, so one bad box and several bad boxes give the same single message. Empty
                ' boxes are skipped because they are sent as DBNull.
                For Each txtHours As TextBox In New TextBox() {txtBillSunReg, txtBillSunOT, txtBillMonReg, txtBillMonOT, txtBillTueReg, txtBillTueOT, txtBillWedReg, txtBillWedOT, txtBillThuReg, txtBillThuOT, txtBillFriReg, txtBillFriOT, txtBillSatReg, txtBillSatOT, txtBillTravel}
                    If Len(txtHours.Text) > 0 Then
                        Double.Parse(txtHours.Text)
                    End If
                Next
            Catch ex As Exception
                strMsg = strMsg & "Billable hours must be numeric.<br>"
            End Try

        ElseIf UCase(strType) = "NONBILLABLE" Then
            ' The mirror rule for non-billable saves: a reason must be selected and the NAIC box
            ' must be empty, so a NAIC number left in the billable form blocks this save.
            If Not (Len(ddlNonBillable.SelectedValue) > 0 And Len(txtNaicNum.Text) <= 0) Then
                strMsg = strMsg & "Please select a Non-Billable Reason.<br>"
            End If
            Try
                For Each txtHours As TextBox In New TextBox() {txtNonBillSun, txtNonBillMon, txtNonBillTue, txtNonBillWed, txtNonBillThu, txtNonBillFri, txtNonBillSat, txtNonBillTravel}
                    If Len(txtHours.Text) > 0 Then
                        Double.Parse(txtHours.Text)
                    End If
                Next
            Catch ex As Exception
                strMsg = strMsg & "Non-Billable hours must be numeric.<br>"
            End Try
        End If

        ' An empty message means every check passed. Otherwise lblError shows all failures
        ' together, for example a missing week ending and non-numeric hours on separate lines.
        If Len(strMsg) > 0 Then
            lblError.Text = strMsg
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Clears only the billable form and its grid selection; the non-billable form and lblError are
    ''' left alone.
    ''' </summary>
    Private Sub cmdClrBillable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClrBillable.Click
        InitializeBillable()
        dgBillable.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' Clears only the non-billable form and its grid selection, returning the dropdown to its
    ''' blank entry.
    ''' </summary>
    Private Sub cmdClrNonBillable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClrNonBillable.Click
        InitializeNonBillable()
        dgNonBillable.SelectedIndex = -1
    End Sub
End Class
