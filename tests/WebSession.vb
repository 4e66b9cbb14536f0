''' <summary>
''' One visitor of the served site (run.sh test serves it and sets FREBILL_URL): it keeps the
''' session cookie, follows redirects, and posts a page's form back as a browser would.
''' </summary>
Public Class WebSession

    Public Shared ReadOnly BaseUrl As New Uri(If(Environment.GetEnvironmentVariable("FREBILL_URL"), "http://127.0.0.1:8081/"))

    Private ReadOnly Cookies As New CookieContainer
    Public Property Html As String
    Public Property Url As Uri
    Public Property Status As HttpStatusCode

    Public Function [Get](ByVal path As String) As String
        Return Send(New Uri(If(Url, BaseUrl), path), Nothing)
    End Function

    ''' <summary>
    ''' Posts the form with every hidden field, enabled text box and list's selected value, the
    ''' given name/value pairs over them, and the clicked button (Nothing for an AutoPostBack,
    ''' which names its control in __EVENTTARGET).
    ''' </summary>
    Public Function Post(ByVal button As String, ByVal ParamArray changes() As String) As String
        Dim fields As New Dictionary(Of String, String)
        For Each tag As Match In Regex.Matches(Html, "<input\b[^>]*>")
            Dim type As String = If(Attr(tag.Value, "type"), "text")
            If (type = "hidden" OrElse type = "text") AndAlso Attr(tag.Value, "disabled") Is Nothing Then
                fields(Attr(tag.Value, "name")) = If(Attr(tag.Value, "value"), "")
            End If
        Next
        For Each list As Match In Regex.Matches(Html, "(<select\b[^>]*>)(.*?)</select>", RegexOptions.Singleline)
            If Attr(list.Groups(1).Value, "disabled") Is Nothing Then
                Dim chosen As String = ""
                For Each opt As Match In Regex.Matches(list.Groups(2).Value, "<option\b[^>]*>")
                    If Attr(opt.Value, "selected") IsNot Nothing Then chosen = Attr(opt.Value, "value")
                Next
                fields(Attr(list.Groups(1).Value, "name")) = chosen
            End If
        Next
        For i As Integer = 0 To changes.Length - 1 Step 2
            fields(changes(i)) = changes(i + 1)
        Next
        If button IsNot Nothing Then fields(button) = "x"
        Dim body As String = String.Join("&", fields.Select(Function(f) Uri.EscapeDataString(f.Key) & "=" & Uri.EscapeDataString(f.Value)))
        Return Send(New Uri(Url, Attr(Regex.Match(Html, "<form\b[^>]*>").Value, "action")), body)
    End Function

    ''' <summary>The decoded inner text of the element with that id, or Nothing.</summary>
    Public Function Text(ByVal id As String) As String
        Dim m As Match = Regex.Match(Html, "<(\w+)[^>]*\bid=""" & id & """[^>]*>(.*?)</\1>", RegexOptions.Singleline)
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(2).Value), Nothing)
    End Function

    ''' <summary>The opening tag of the element with that id, or "".</summary>
    Public Function Tag(ByVal id As String) As String
        Return Regex.Match(Html, "<[^>]*\bid=""" & id & """[^>]*>").Value
    End Function

    ''' <summary>
    ''' The data rows of a grid, header row left out: each cell's decoded, trimmed text, or the name
    ''' of the button in it.
    ''' </summary>
    Public Function Rows(ByVal id As String) As List(Of String())
        Dim table As String = Regex.Match(Html, "<table[^>]*\bid=""" & id & """[^>]*>(.*?)</table>", RegexOptions.Singleline).Groups(1).Value
        Return Regex.Matches(table, "<tr>(.*?)</tr>", RegexOptions.Singleline).Cast(Of Match).Skip(1).Select(
            Function(row) Regex.Matches(row.Groups(1).Value, "<td>(.*?)</td>", RegexOptions.Singleline).Cast(Of Match).Select(
                Function(cell) If(Attr(cell.Groups(1).Value, "name"), WebUtility.HtmlDecode(Regex.Replace(cell.Groups(1).Value, "<[^>]*>", "")).Trim())).ToArray()).ToList()
    End Function

    Public Shared Function Attr(ByVal tag As String, ByVal name As String) As String
        Dim m As Match = Regex.Match(tag, "\s" & name & "=""([^""]*)""")
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value), Nothing)
    End Function

    Private Function Send(ByVal target As Uri, ByVal body As String) As String
        Dim request As HttpWebRequest = WebRequest.Create(target)
        request.CookieContainer = Cookies
        If body IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(body)
            Using stream As Stream = request.GetRequestStream()
                stream.Write(bytes, 0, bytes.Length)
            End Using
        End If
        Dim response As HttpWebResponse
        Try
            response = request.GetResponse()
        Catch ex As WebException When ex.Response IsNot Nothing
            response = ex.Response
        End Try
        Using response
            Status = response.StatusCode
            Url = response.ResponseUri
            Using reader As New StreamReader(response.GetResponseStream())
                Html = reader.ReadToEnd()
            End Using
        End Using
        Return Html
    End Function

End Class
