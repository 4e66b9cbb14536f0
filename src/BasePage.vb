''' <summary>
''' Base page of the examiner pages. WriteLog is the last resort when an error mail can't be sent,
''' so it never throws: SaveTextFile turns any write failure into False.
''' </summary>
Public Class BasePage
    Inherits System.Web.UI.Page

    Public Shared Sub WriteLog(ByVal strText As String, ByVal strCallingModule As String)
        Dim strBody As String = "Date: " & Now & vbCrLf & "Message: " & strText & vbCrLf & "Called from: " & strCallingModule & vbCrLf
        mUtility.SaveTextFile(System.IO.Path.Combine(System.IO.Path.GetTempPath(), "FREBill.log"), strBody, True)
    End Sub

End Class
