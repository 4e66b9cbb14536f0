' Records application errors. LogError appends a plain-text entry to a fixed log file through
' mUtility.SaveTextFile and then mails the same fields as an HTML table through SendEmail. The
' recipient addresses come from app settings read once into shared read-only fields.
Imports System.Web.HttpContext
Imports System.Configuration

Public Class clsFRBCommon

    Public Shared ReadOnly gFRBAppId As String = ConfigurationManager.AppSettings("FRBAppId")
    Public Shared ReadOnly gFRBErrorEmailTo As String = ConfigurationManager.AppSettings("FRBErrorEmailTo")
    Public Shared ReadOnly gFRBErrorEmailCC As String = ConfigurationManager.AppSettings("FRBErrorEmailCC")

    ''' <summary>
    ''' strSql is optional and fills the Data Values line, which stays empty when it is not given.
    ''' </summary>
    Public Shared Function LogError(ByVal strDesc As String, ByVal strCallingModule As String, Optional ByVal strSql As String = "") As Boolean
        Dim strBody As String = String.Empty
        Dim strErrorHtml As String = String.Empty

        strBody = strBody & vbTab & "Date: " & Now & vbCrLf
        strBody = strBody & vbTab & "Message: " & strDesc & vbCrLf
        strBody = strBody & vbTab & "Called from: " & strCallingModule & vbCrLf
        strBody = strBody & vbTab & "Data Values: " & strSql & vbCrLf
        strBody = strBody & "---------------------------------------------------------------------------------------" & vbCrLf
        'Save error to file
        mUtility.SaveTextFile("C:\Errors\FREBillError.log", strBody, True)

        strErrorHtml = strErrorHtml & "<html><body><table border='1'>"
        strErrorHtml = strErrorHtml & "<tr><td>" & "Date:" & Now & "</td></tr>"
        strErrorHtml = strErrorHtml & "<tr><td>" & "Message:" & strDesc & "</td></tr>"
        strErrorHtml = strErrorHtml & "<tr><td>" & "Called from:" & strCallingModule & "</td></tr>"
        strErrorHtml = strErrorHtml & "<tr><td>" & "Data Values:" & strSql & "</td></tr>"
        strErrorHtml = strErrorHtml & "</table></body></html>"

        SendEmail(gFRBErrorEmailTo, gFRBErrorEmailCC, strErrorHtml, "Error in FREBill Project")
        ' Returns True whatever happens, because the file result is ignored and SendEmail handles
        ' its own send failures.
        Return True

    End Function


End Class
