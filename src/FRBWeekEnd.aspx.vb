' Lets a signed-in examiner pick a week-ending date and then hands off to the time summary page.
' On the first request, Page_Load checks Session("USERID"), resolves the examiner's name through
' GetExaminerName and fills ddlWeekEnd through GetWeekends. GetWeekends gets billing periods from
' GetBillingPeriods and expands each one into weekly dates. The chosen date is kept in
' Session("FRBWeekEnding"), and failures are logged through clsFRBCommon.LogError and shown in
' lblError.
Imports System.Web.UI.WebControls
Imports System.Reflection

Public Class FRBWeekEnd
    Inherits BasePage

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        '
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        ' The examiner name and week list are built only on the first request.
        If Not IsPostBack Then
            ' Len of a missing session value is 0, so a user with no id falls to the Else branch
            ' and is sent to SignOff.aspx.
            If Len(Session("USERID")) > 0 Then
                If Session("USERID") Is Nothing Then
                    Response.Redirect("~/SignOff.aspx")
                    Exit Sub
                Else

                    ' The name is written straight into the label through the ByRef argument. On
                    ' failure the label is cleared and submit is disabled, but the week list below
                    ' is still built.
                    If Not GetExaminerName(Session("USERID"), lblExaminerName.Text) Then
                        lblError.Text = "System ERROR. User not found."
                        lblExaminerName.Text = ""
                        cmdSubmit.Enabled = False
                    Else
                        Session("FRBExaminerNAME") = lblExaminerName.Text
                    End If
                End If

                GetWeekends()

            Else
                Response.Redirect("~/SignOff.aspx")
            End If
        End If

    End Sub

    Private Sub cmdSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSubmit.Click
        ' The blank first item has an empty value, so choosing it leaves the user on this page.
        Session("FRBWeekEnding") = ddlWeekEnd.SelectedValue
        If Len(Session("FRBWeekEnding")) > 0 Then
            ' Passing True keeps the query string and form collections available to
            ' FRBTimeSummary.aspx.
            Server.Transfer("FRBTimeSummary.aspx", True)
        End If

    End Sub

    ''' <summary>
    ''' Returns the name through strExaminerName. It returns False for an empty id, an empty lookup
    ''' result or any exception, and the exception is logged.
    ''' </summary>
    Private Function GetExaminerName(ByVal strUserID As String, ByRef strExaminerName As String) As Boolean

        If Len(strUserID) <= 0 Then
            Return False
        End If

        Try
            strExaminerName = GetExaminer(strUserID)
            If Len(strExaminerName) > 0 Then
                Return True
            Else
                strExaminerName = String.Empty
                Return False
            End If


        Catch ex As Exception
            Call clsFRBCommon.LogError(ex.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & "." & MethodBase.GetCurrentMethod().Name)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Each period row becomes a run of dates 7 days apart, starting 6 days after PRD_FROM_DTE and
    ''' ending at the first one on or after PRD_TO_DTE. Example: a period from day D to D+10 gives
    ''' D+6 and D+13, because D+6 is still before the end date.
    ''' </summary>
    Private Sub GetWeekends()
        Dim ds As DataSet
        Dim dt1 As DataTable
        Dim iRow As Integer
        Dim StartDte As Date
        Dim EndDte As Date


        ' On failure ds is never assigned, so leaving here keeps the code below from reading it.
        If Not GetBillingPeriods(ds) Then
            lblError.Text = "System Error. Error in retrieving week endings. Please try later."
            Exit Sub
        End If
        ddlWeekEnd.Items.Add(String.Empty)
        dt1 = ds.Tables(0)
        For iRow = 0 To dt1.Rows.Count - 1
            StartDte = dt1.Rows(iRow).Item("PRD_FROM_DTE")
            EndDte = dt1.Rows(iRow).Item("PRD_TO_DTE")
            Dim dte As Date = StartDte.AddDays(-1)
            While dte < EndDte
                dte = dte.AddDays(7)
                Dim li2 As ListItem = New ListItem
                ' Text and value are the same culture-dependent short date string, and that string
                ' is what goes into the session.
                li2.Text = dte.ToShortDateString
                li2.Value = dte.ToShortDateString
                Me.ddlWeekEnd.Items.Add(li2)
            End While
        Next 'iRow
        dt1 = Nothing
    End Sub

    ''' <summary>
    ''' Runs the package procedure whose only parameter is an output ref cursor. It copies the rows
    ''' into a DataSet so they outlive the reader that is closed in Finally.
    ''' </summary>
    Private Function GetBillingPeriods(ByRef dsReturn As DataSet) As Boolean
        Dim cmd As System.Data.OracleClient.OracleCommand
        Dim cn As System.Data.OracleClient.OracleConnection
        Dim dRead As System.Data.OracleClient.OracleDataReader
        Dim Param As System.Data.OracleClient.OracleParameter

        cn = New System.Data.OracleClient.OracleConnection(ProdConnStr)
        cmd = New System.Data.OracleClient.OracleCommand()
        cmd.CommandText = "OITSHARE.FR_EBILL_PKG.FR_EBILL_WEEKENDS_SEL"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = cn

        Param = cmd.Parameters.Add("p_FR_EBILL_WEEKENDS_CUR", System.Data.OracleClient.OracleType.Cursor)
        Param.Direction = System.Data.ParameterDirection.Output

        Try
            cn.Open()
            ' CloseConnection closes the connection when the reader closes. The State check in
            ' Finally covers the case where no reader was created.
            dRead = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            dsReturn = ConvertDataReaderToDataSet(dRead)
            Return True
        Catch ex As Exception
            Call clsFRBCommon.LogError(ex.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & "." & MethodBase.GetCurrentMethod().Name)
            Return False
        Finally
            If Not (IsNothing(dRead)) Then
                dRead.Close()
            End If
            If cn.State = ConnectionState.Open Then
                cn.Close()
            End If
            dRead = Nothing
            cmd = Nothing
            cn = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Keeps the session value in step with each change of selection, even before submit.
    ''' </summary>
    Private Sub ddlWeekEnd_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ddlWeekEnd.SelectedIndexChanged
        Session("FRBWeekEnding") = ddlWeekEnd.SelectedValue
    End Sub
End Class
