' Shared helpers for the web pages. They cover configuration values read once from app settings,
' text and number formatting, null-safe conversion of database values, Oracle queries for lookups,
' states and examiner names, and copying a data reader into a DataSet. Error reporting runs
' LogGlobalError, which writes a text entry through SaveTextFile and mails an HTML copy through
' SendEmail. SendEmail writes its own send failures to BasePage.WriteLog instead of raising them.
' GetExaminer binds the :Username variable of the query constant through AddParamToCmd.
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.Strings
Imports System.Web.UI
Imports System.Reflection
Imports System.Configuration

Imports System.Net.Mail
Imports System.IO
Imports LHSurveyAdmin

Module mUtility

    ''' <summary>
    ''' Both the column and the bound value are lowercased, so user id matching ignores case.
    ''' </summary>
    Private Const SQL_GET_PERSONID_By_USERNAME As String = "select PERSON_ID,PERSON_LNAME,
    PERSON_FNAME from odidir_admin.personnpnodiuser_vw@directory.example 
    where lower(CALLANIA_USER_ID) = lower(:Username)"

    ''' <summary>
    ''' Read once when the module is first used; a missing key leaves the field Nothing.
    ''' </summary>
    Public ReadOnly CosmosConnStr As String = ConfigurationManager.AppSettings("CosmosP")
    Public ReadOnly ProdConnStr As String = ConfigurationManager.AppSettings("Prod")
    Public ReadOnly CrystalUserId As String = ConfigurationManager.AppSettings("CrystalUserId")
    Public ReadOnly CrystalUserPwd As String = ConfigurationManager.AppSettings("CrystalUserPwd")
    Public ReadOnly CrystalAPS As String = ConfigurationManager.AppSettings("CrystalAPS")
    Public ReadOnly CrystalAuth As String = ConfigurationManager.AppSettings("CrystalAuth")
    ''' <summary>
    ''' True only when a debugger is attached at module initialization.
    ''' </summary>
    Public ReadOnly Debug As Boolean = Debugger.IsAttached
    'used for emailing error logs
    Public ReadOnly gErrorEmailTo As String = ConfigurationManager.AppSettings("FRBErrorEmailTo")
    Public ReadOnly gErrorEmailCC As String = ConfigurationManager.AppSettings("FRBErrorEmailCC")
    Public ReadOnly gErrorEmailFrom As String = ConfigurationManager.AppSettings("FRBErrorEmailFrom")

    Public ReadOnly gMailServerAddress As String = ConfigurationManager.AppSettings("gMailServerAddress")

    ''' <summary>
    ''' Int floors toward negative infinity, so halves round up. For example, X 1.25 with Factor 10
    ''' gives Int(13)/10 = 1.3, while -1.25 gives Int(-12)/10 = -1.2.
    ''' </summary>
    Function AsymArithRounding(ByVal X As Double, Optional ByVal Factor As Double = 1) As Double
        Return Int((X * Factor) + 0.5) / Factor
    End Function

    ''' <summary>
    ''' Formatting with N and parsing back rounds the value and also rewrites the caller's string.
    ''' Under an en-US culture, "1234.567" becomes "1,234.57" and the function returns 1234.57.
    ''' Empty text, Nothing (whose Length throws) or unparsable text all return 0.
    ''' </summary>
    Public Function ConvertStrtoDbl(ByRef inString As String) As Double
        'This function converts an input string parameter to a double and returns it
        'formatted as a double. Examples: .5 becomes X.50
        '                                 1.8 becomes 1.80
        Try
            If inString.Length > 0 Then
                inString = String.Format("{0:N}", Double.Parse(inString))
                Return Double.Parse(inString)
            Else
                Return 0
            End If
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' An empty code is sent as DBNull. The returned reader keeps the connection open until it is
    ''' closed, so the caller must close it. If execution fails, the connection is closed and
    ''' Nothing is returned; a failed Open reaches the caller.
    ''' </summary>
    Public Function GetWebLookup(ByVal strFieldName As String, Optional ByVal strCode As String = "") As OracleClient.OracleDataReader
        Dim cn As New OracleClient.OracleConnection(ProdConnStr)
        Dim cmd As System.Data.OracleClient.OracleCommand
        Dim param As System.Data.OracleClient.OracleParameter
        Dim dread As System.Data.OracleClient.OracleDataReader

        cmd = New System.Data.OracleClient.OracleCommand()

        cmd.CommandText = "OITSHARE.WEB_LOOKUP_PKG.GET_WEB_LOOKUP"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = cn

        If Len(strCode) > 0 Then
            param = cmd.Parameters.Add("p_CODE", System.Data.OracleClient.OracleType.VarChar)
            param.Value = strCode
        Else
            param = cmd.Parameters.Add("p_CODE", System.Data.OracleClient.OracleType.VarChar)
            param.Value = DBNull.Value
        End If

        param = cmd.Parameters.Add("p_FIELD_NAME", System.Data.OracleClient.OracleType.VarChar)
        param.Value = strFieldName

        param = cmd.Parameters.Add("p_WEB_LOOKUP_CUR", System.Data.OracleClient.OracleType.Cursor)
        param.Direction = System.Data.ParameterDirection.Output
        cn.Open()
        Try
            dread = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            cmd.Parameters.Clear()
            Return dread
        Catch ex As Exception
            cn.Close()
        End Try
    End Function

    Public Function FormatNumber(ByVal Input As String) As String
        Return addCommas(Input)
    End Function

    Public Function FormatFedId(ByVal Input As String) As String
        ' In each nine-digit match a hyphen goes after the first two digits, so "123456789"
        ' becomes "12-3456789".
        Return System.Text.RegularExpressions.Regex.Replace(Input, "(\d{2})(\d{7})", "$1-$2")
    End Function

    Public Function FormatPhone(ByVal Input As String) As String
        ' Each ten-digit run is reformatted, so "5551234567" becomes "(555) 123-4567".
        Return System.Text.RegularExpressions.Regex.Replace(Input, "(\d{3})(\d{3})(\d{4})", "($1) $2-$3")
    End Function

    ''' <summary>
    ''' Adds ".00" only when no decimal point is present. "1234" becomes "1234.00" and then
    ''' "1,234.00", while "5.5" keeps its single decimal.
    ''' </summary>
    Public Function FormatCurrency(ByVal strValue As String) As String
        If InStr(strValue, ".") <= 0 Then
            strValue = strValue & ".00"
        End If
        Return addCommas(strValue)
    End Function

    ''' <summary>
    ''' The greedy first group leaves the last three digits of a run for the second group, so each
    ''' pass inserts one comma. "1234567" becomes "1234,567" and then "1,234,567", and the loop
    ''' stops once no run of four digits remains.
    ''' </summary>
    Public Function addCommas(ByVal strValue As String) As String
        Dim objRegex As New Regex("(-?[0-9]+)([0-9]{3})")

        While objRegex.IsMatch(strValue)
            strValue = objRegex.Replace(strValue, "$1,$2")
        End While
        objRegex = Nothing
        Return strValue
    End Function

    ''' <summary>
    ''' Removes every occurrence of each character in Remove, so "(555) 123-4567" with "() -" gives
    ''' "5551234567". Empty input is returned as is.
    ''' </summary>
    Public Function RemoveChars(ByVal Input As String, ByVal Remove As String) As String
        Dim ArrChar As Array
        Dim idx As Integer
        ArrChar = Remove.ToCharArray()
        If Len(Input) > 0 Then
            For idx = 0 To ArrChar.GetUpperBound(0)
                Input = Replace(Input, ArrChar(idx), "")
            Next
        End If
        Return Input
    End Function

    ''' <summary>
    ''' The addresses and CC are built before the Try, so a malformed address raises to the caller.
    ''' Only sending failures are caught and written to BasePage.WriteLog. The server's host name is
    ''' added to the subject.
    ''' </summary>
    Public Sub SendEmail(ByVal EmailTo As String, ByVal EmailCC As String, ByVal Body As String, ByVal Subject As String)
        Dim strHost As String = System.Net.Dns.GetHostName()

        Dim _from As New MailAddress(gErrorEmailFrom)
        Dim _to As New MailAddress(EmailTo)
        Dim msg As New MailMessage(_from, _to)
        msg.CC.Add(EmailCC)
        msg.IsBodyHtml = True
        msg.Subject = Subject & ", Server : " & strHost
        msg.Body = Body
        Try
            Using client As New SmtpClient(gMailServerAddress)
                client.Send(msg)
            End Using
        Catch ex As SmtpException
            BasePage.WriteLog(ex.ToString(), "SendMail()")
        Catch ex As Exception
            BasePage.WriteLog(ex.ToString(), "SendEmail()")
        Finally
            msg = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Append True adds to the end of the file and False replaces it; the file is created if
    ''' absent. Any failure returns False, and Finally closes the writer so the text is flushed.
    ''' </summary>
    Public Function SaveTextFile(ByVal FilePath As String, ByRef FileContent As String, Optional ByVal Append As Boolean = False) As Boolean
        Dim oWrite As System.IO.StreamWriter
        Try
            oWrite = New System.IO.StreamWriter(FilePath, Append)
            oWrite.Write(FileContent)
            Return True
        Catch ex As Exception
            Return False
        Finally
            If Not (oWrite Is Nothing) Then oWrite.Close()
        End Try
    End Function

    ''' <summary>
    ''' Uses the same entry format as clsFRBCommon.LogError. The text goes to GlobalError.log in a
    ''' directory derived from the executing assembly's CodeBase, and the mail goes to the gError
    ''' addresses. Always returns True.
    ''' </summary>
    Public Function LogGlobalError(ByVal strDesc As String, ByVal strCallingModule As String, Optional ByVal strSql As String = "") As Boolean
        Dim strError As String = String.Empty
        Dim strErrorHtml As String = String.Empty

        Dim dir As New Uri(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.CodeBase))

        strError = strError & vbTab & "Date: " & Now & vbCrLf
        strError = strError & vbTab & "Message: " & strDesc & vbCrLf
        strError = strError & vbTab & "Called from: " & strCallingModule & vbCrLf
        strError = strError & vbTab & "Data Values: " & strSql & vbCrLf
        strError = strError & "---------------------------------------------------------------------------------------" & vbCrLf
        'Save error to file
        SaveTextFile(dir.LocalPath & "\GlobalError.log", strError, True)

        strErrorHtml = strErrorHtml & "<html><body><table border='1'>"
        strErrorHtml = strErrorHtml & "<tr><td>" & "Date: " & Now & "</td></tr>"
        strErrorHtml = strErrorHtml & "<tr><td>" & "Message: " & strDesc & "</td></tr>"
        strErrorHtml = strErrorHtml & "<tr><td>" & "Called from: " & strCallingModule & "</td></tr>"
        strErrorHtml = strErrorHtml & "<tr><td>" & "Data Values: " & strSql & "</td></tr>"
        strErrorHtml = strErrorHtml & "</table></body></html>"

        SendEmail(gErrorEmailTo, gErrorEmailCC, strErrorHtml, "Error in LHSurveyAdmin Internal Project")
        Return True
    End Function

    ''' <summary>
    ''' Builds one table whose column names and types come from the reader's schema, then copies
    ''' each row by ordinal. The reader is read to the end but not closed, so the caller must close
    ''' it. An empty result gives a table with columns and no rows, and a repeated column name makes
    ''' Columns.Add throw.
    ''' </summary>
    Function ConvertDataReaderToDataSet(ByVal reader As System.Data.OracleClient.OracleDataReader) As DataSet

        Dim dataSet As New DataSet()
        Dim schemaTable As DataTable = reader.GetSchemaTable()
        Dim dataTable As New DataTable()
        Dim i As Integer

        For i = 0 To schemaTable.Rows.Count - 1
            Dim dataRow As DataRow = schemaTable.Rows(i)
            Dim columnName As String = CType(dataRow("ColumnName"), String)
            Dim column As DataColumn = New DataColumn(columnName, CType(dataRow("DataType"), Type))
            dataTable.Columns.Add(column)
        Next

        dataSet.Tables.Add(dataTable)

        While reader.Read()
            Dim dataRow As DataRow = dataTable.NewRow()

            For i = 0 To reader.FieldCount - 1
                dataRow(i) = reader.GetValue(i)
            Next

            dataTable.Rows.Add(dataRow)
        End While

        Return dataSet

    End Function

    ''' <summary>
    ''' DBNull becomes an empty string. Other values are parsed as an integer and returned as text,
    ''' so "42" gives "42" and "4.5" throws FormatException.
    ''' </summary>
    Public Function CheckNullForInt(ByVal obj As Object) As String
        If (IsDBNull(obj)) Then
            Return String.Empty
        Else
            Return Int32.Parse(obj)
        End If
    End Function

    ''' <summary>
    ''' Without a format string, N applies, so under an en-US culture 1234.5 becomes "1,234.50".
    ''' </summary>
    Public Function CheckNullForDbl(ByVal obj As Object, Optional ByVal format As String = "") As String
        If (IsDBNull(obj)) Then
            Return String.Empty
        ElseIf Len(format) > 0 Then
            Return String.Format(format, Double.Parse(obj))
        Else
            Return String.Format("{0:N}", Double.Parse(obj))
        End If
    End Function

    ''' <summary>
    ''' Tests one character at a time and stops at the first non-numeric one, so "12a3" returns
    ''' False at 'a'. An empty string returns True because the loop never runs.
    ''' </summary>
    Public Function IsStringAllNumbers(ByVal obj As Object) As Boolean
        Dim i As Integer
        Dim strInput As String = CType(obj, String)
        Dim bFlag As Boolean = True

        With strInput
            For i = 1 To Len(strInput)
                If Not (IsNumeric(Mid(strInput, i, 1))) Then
                    bFlag = False
                End If
                If bFlag = False Then
                    Exit For
                End If
            Next
        End With
        Return bFlag
    End Function

    Public Function CheckNullForStr(ByVal obj As Object) As String
        If (IsDBNull(obj)) Then
            Return String.Empty
        Else
            Return obj
        End If
    End Function

    ''' <summary>
    ''' Binds the ST_CD codes from web_lookup in code order, then puts a blank item at the top and
    ''' optionally selects OH. DataBind reads the reader fully before Finally closes it. Any error,
    ''' including OH missing from the list, is logged through LogGlobalError and the function
    ''' returns False.
    ''' </summary>
    Public Function GetState(ByRef dlState As WebControls.DropDownList, ByVal blnDefaultOH As Boolean) As Boolean

        Dim strSql As String
        Dim dRead As System.Data.OracleClient.OracleDataReader
        Dim cn As System.Data.OracleClient.OracleConnection
        Dim cmd As System.Data.OracleClient.OracleCommand

        strSql = "Select code from web_lookup where field_name = 'ST_CD' order by code"

        cn = New System.Data.OracleClient.OracleConnection(ProdConnStr)
        cmd = New System.Data.OracleClient.OracleCommand(strSql, cn)

        cn.Open()
        Try
            dRead = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            dlState.DataSource = dRead
            dlState.DataTextField = "code"
            dlState.DataValueField = "code"
            dlState.DataBind()
            dlState.Items.Insert(0, "")
            If blnDefaultOH Then
                dlState.SelectedValue = "OH"
            End If

            Return True
        Catch ex As Exception
            Call LogGlobalError(ex.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & "." & MethodBase.GetCurrentMethod().Name)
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
    ''' Returns "First Last" for the user id, or an empty string for Nothing or empty input. When
    ''' several rows match, the last row read wins, and a row with both names null gives a single
    ''' space.
    ''' </summary>
    Function GetExaminer(ByVal userid As String) As String
        Dim retVal As String
        Dim strPersonFirstName As String = String.Empty
        Dim strPersonLastName As String = String.Empty

        retVal = String.Empty
        If (String.IsNullOrEmpty(userid)) Then
            Return retVal
        End If

        If (userid.Length <= 0) Then
            Throw New NoNullAllowedException("UserName")
        End If

        Using cn As New OracleClient.OracleConnection(ProdConnStr)
            Dim cmd As New OracleClient.OracleCommand
            AddParamToCmd(cmd, "Username", OracleClient.OracleType.VarChar, 0, ParameterDirection.Input, userid.ToLower)
            cmd.CommandText = SQL_GET_PERSONID_By_USERNAME
            cmd.CommandType = CommandType.Text
            cmd.Connection = cn
            cn.Open()
            Dim rdr As OracleClient.OracleDataReader = cmd.ExecuteReader()
            If (rdr.HasRows) Then

                While (rdr.Read())

                    rdr.GetInt32(0)
                    strPersonFirstName = IIf(IsDBNull(rdr("PERSON_FNAME")), String.Empty, rdr("PERSON_FNAME"))
                    strPersonLastName = IIf(IsDBNull(rdr("PERSON_LNAME")), String.Empty, rdr("PERSON_LNAME"))
                    retVal = strPersonFirstName & " " & strPersonLastName

                End While

            End If
        End Using
        Return retVal
    End Function

    ''' <summary>
    ''' Size is set only when positive, and Value only when the given value is not Nothing. A null
    ''' command or an empty name throws.
    ''' </summary>
    Private Sub AddParamToCmd(ByVal Cmd As OracleClient.OracleCommand, ByVal paramId As String, ByVal ParamType As OracleClient.OracleType, ByVal paramSize As Integer, ByVal paramDirection As ParameterDirection, ByVal paramvalue As Object)
        If Cmd Is Nothing Then
            Throw New ArgumentNullException("Cmd")
        End If
        If paramId = String.Empty Then
            Throw New ArgumentOutOfRangeException("paramId")
        End If

        Dim prm As New OracleClient.OracleParameter
        prm.ParameterName = paramId
        prm.OracleType = ParamType
        prm.Direction = paramDirection
        If paramSize > 0 Then
            prm.Size = paramSize
        End If
        If paramvalue IsNot Nothing Then
            prm.Value = paramvalue
        End If
        Cmd.Parameters.Add(prm)
    End Sub

End Module
