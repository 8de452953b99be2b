''' <summary>
''' Sends one site's ping URL to every service in tblping marked ping = 1 and raises DisplayURL with
''' each service's reply as plain text. The site's ping URL is URL-encoded once and appended
''' directly to each row's url, and one downloader serves all the rows.
''' </summary>
Public Class clsPing

    Public Event DisplayURL(ByVal url As String, ByVal state As Boolean)

    Private m_strConnect As String

    Public Sub New()
        m_strConnect = databaseConnection
    End Sub

    Public Sub PingAll(ByVal site As Integer)

        Dim o_site As New clsDefineSite

        ' UrlEncode turns characters such as : and / into %3a and %2f, so the whole address
        ' becomes a single value when it is appended.
        Dim strPingURL As String = System.Web.HttpUtility.UrlEncode(o_site.PingURL(site))
        Dim strError, strSQL, mypage As String
        Dim strURL As String
        Dim intNumber As Integer
        Dim o_getpingpage As clsGetURL

        Dim tblPingURLs As System.Data.DataTable

        strSQL = " SELECT url, name FROM tblping WHERE ping = 1 "

        tblPingURLs = dbHelper.DataTable(strSQL)
        strError = dbHelper.errorMessage
        If strError = "" Then
            If tblPingURLs.Rows.Count > 0 Then
                o_getpingpage = New clsGetURL("", "", "", False)
                For intNumber = 0 To tblPingURLs.Rows.Count - 1
                    strURL = tblPingURLs.Rows(intNumber)("url").ToString
                    mypage = o_getpingpage.getPage(strURL & strPingURL, "", "site map crawler", site)
                    ' The reply is passed through clsHTML only to get its tag-free body, which is
                    ' shown after the service name; DisplayURL always gets True as its state,
                    ' whatever the reply says.
                    Dim o_html As New clsHTML(strURL, mypage, "", site)
                    mypage = "Ping result for '" & tblPingURLs.Rows(intNumber)("name").ToString & "' : " & o_html.getBodyLessTags
                    RaiseEvent DisplayURL(mypage, True)
                Next
            End If
        Else
            ' The failing SQL text is added to the message so that the log shows which statement
            ' failed.
            strError = strError & " SQL : " & strSQL
            If loggingState = "true" Then
                Dim o_log As New clsLogTable
                o_log.AddToTable("Error in sql command [clsPing, PingAll]", strError)
                Dim o_logfile As New clsLogToTextFile
                o_logfile.AddText("Error in sql command [clsPing, PingAll] " & strError & vbCrLf, CurDir() & "\error_" & site & ".txt")
            End If
        End If

    End Sub

End Class
