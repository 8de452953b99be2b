Imports System.Diagnostics
Imports System.Reflection
Imports System.Windows.Forms
Imports valmerex
Imports Xunit

''' <summary>
''' Upload by FTP, ping and e-mail notices, each against a real server on 127.0.0.1: pyftpdlib,
''' python's http.server and the SMTP sink. SmtpClient takes its host from tblEmail and, under
''' Mono, its port from the tests' mailSettings, so the sink listens on that port.
''' </summary>
Public Class FtpPingEmailTests

    ''' <summary>
    ''' The sink has to listen on this port because, under Mono, SmtpClient takes its port from the
    ''' tests' mailSettings rather than from tblEmail.
    ''' </summary>
    Private Const SmtpPort As Integer = 2526

    ''' <summary>
    ''' pyftpdlib with its debug log, which names each command (PASV or PORT) it receives.
    ''' </summary>
    Private Shared Function FtpServer(ByVal folder As String, ByVal port As Integer) As Process
        ' The xml and html subfolders match the remotepath and htmlremotepath that NewFtpSite
        ' stores, so uploads land in them and the tests read the uploaded maps back from there.
        Directory.CreateDirectory(Path.Combine(folder, "xml"))
        Directory.CreateDirectory(Path.Combine(folder, "html"))
        ' -w allows writes, -d is the served folder, -u and -P give the login that NewFtpSite
        ' stores, -r limits passive data ports to 30000-30010, and -D turns on the debug log read
        ' later from standard error.
        Return Servers.Start("/usr/bin/python3", "-m pyftpdlib -i 127.0.0.1 -p " & port & " -w -d """ & folder & """ -u ftpuser -P secret -r 30000-30010 -D", port)
    End Function

    ''' <summary>
    ''' What a stopped server wrote to its log.
    ''' </summary>
    Private Shared Function StopAndLog(ByVal server As Process) As String
        ' The server is stopped before its error stream is read, because ReadToEnd waits for the
        ' end of the stream, which comes when the process has exited.
        Servers.Stop(server)
        Return server.StandardError.ReadToEnd()
    End Function

    ''' <summary>
    ''' A fresh site whose maps go to out\ in the working folder, crawling rootsite, with the FTP
    ''' settings of FtpServer stored as the set-up panel stores them.
    ''' </summary>
    Private Shared Function NewFtpSite(ByVal work As String, ByVal rootsite As String, ByVal ftpPort As Integer) As Integer
        TestDb.Reset()
        Dim site As Integer = TestDb.NewSite()
        Directory.CreateDirectory(Path.Combine(work, "out"))
        ' The password goes in encrypted with clsCrypt, as the panel stores it; ftpsitemap = 0 and
        ' notify = 0 keep map creation from uploading or pinging until a test turns them on, and
        ' @p0 to @p5 are bound in order to the trailing arguments.
        TestDb.Exec("UPDATE tblDefineSite SET rootsite = @p0, rootpage = @p1, outputfolder = @p2, sitemapfilename = 'sitemap.xml', htmlsitemapfilename = 'sitemap.html', " & _
                    "title = 1, titlehyperlink = 1, host = '127.0.0.1', port = @p3, name = 'ftpuser', pw = @p4, remotepath = 'xml', htmlremotepath = 'html', " & _
                    "usepassive = 1, ftpsitemap = 0, notify = 0 WHERE recid = @p5", _
                    rootsite, rootsite & "index.html", Path.Combine(work, "out"), ftpPort, New clsCrypt("secret").Encrypt(), site)
        Return site
    End Function

    Private Shared Sub AddPages(ByVal site As Integer, ByVal rootsite As String)
        ' Two pages give both maps content; @p0 is used for both rows, so both belong to the same
        ' site.
        TestDb.Exec("INSERT INTO tblIndex (site_id, url, file_size, pagetitle) VALUES (@p0, @p1, 100, 'Home'), (@p0, @p2, 100, 'Apple')", site, rootsite & "index.html", rootsite & "a.html")
    End Sub

    ''' <summary>
    ''' Brings the tab holding the control to the front.
    ''' </summary>
    Private Shared Sub ShowTab(ByVal target As Control)
        ' The walk goes from the control's parent up to the form and selects every enclosing
        ' TabPage in its own TabControl, so a control on a nested tab is brought fully to the
        ' front before it is focused or clicked.
        Dim page As Control = target.Parent
        While page IsNot Nothing
            If TypeOf page Is TabPage Then CType(page.Parent, TabControl).SelectedTab = CType(page, TabPage)
            page = page.Parent
        End While
    End Sub

    ''' <summary>
    ''' Types into a bound box and leaves it, which is when the panel saves the field.
    ''' </summary>
    Private Shared Sub TypeInto(ByVal box As Control, ByVal text As String, ByVal nextBox As Control)
        ShowTab(box)
        ' Focus comes first and the pump lets the box's enter handling run, so the text set next
        ' counts as typed while the box is active.
        box.Focus()
        Gui.Pump(100)
        box.Text = text
        ' Moving focus to nextBox is what makes the box lose focus, and the 300 ms pump gives the
        ' panel's save time to reach the database before the test reads it.
        nextBox.Focus()
        Gui.Pump(300)
    End Sub

    ''' <summary>
    ''' Clicks a button on its tab; returns the messages it showed.
    ''' </summary>
    Private Shared Function Click(ByVal panel As Control, ByVal button As String) As List(Of String)
        Dim target As Button = Find(Of Button)(panel, button)
        ShowTab(target)
        ' The click runs inside AnswerMessageBoxes, and Messages is copied with ToList afterwards,
        ' so the caller gets the texts shown during this click.
        Gui.AnswerMessageBoxes(Sub() target.PerformClick())
        Return Gui.Messages.ToList()
    End Function

    Private Shared Function SiteValue(ByVal site As Integer, ByVal column As String) As Object
        ' The column name is joined into the SQL text, so callers pass only literal column names;
        ' Rows(0) needs the site row to exist, and a NULL column comes back as DBNull.Value, which
        ' the tests compare against.
        Return TestDb.Query("SELECT " & column & " FROM tblDefineSite WHERE recid = @p0", site).Rows(0)(0)
    End Function

    <Fact>
    Public Sub TestConnectionLogsInWithThePasswordTypedInThePanel()
        InFolder(Sub(work)
                         Dim port As Integer = Servers.FreePort()
                         Dim site As Integer = NewFtpSite(work, "http://127.0.0.1/", port)
                         ' Clearing pw first means that any password that works later can only
                         ' have come from what is typed into the panel.
                         TestDb.Exec("UPDATE tblDefineSite SET pw = '' WHERE recid = @p0", site)
                         Dim ftp As Process = FtpServer(Path.Combine(work, "ftp"), port)
                         Dim main As frmMain = Gui.OpenMain()
                         Try
                             Dim panel As Control = OpenSite(main, "Test Site")
                             Dim password As Control = Find(Of Control)(panel, "txtPassword")
                             Dim host As Control = Find(Of Control)(panel, "txtHost")

                             ' A wrong password first, then the right one typed over it: each is
                             ' stored encrypted once, and the test logs in with what was typed.
                             TypeInto(password, "wrong", host)
                             ' Decrypting the stored value shows that the typed text was saved,
                             ' and saved encrypted, as soon as the box lost focus.
                             Assert.Equal("wrong", New clsCrypt(SiteValue(site, "pw").ToString()).Decrypt())
                             Assert.Equal({"FTP Message: Unable to log in Connection failed"}, Click(panel, "cmdTestFTP"))

                             TypeInto(password, "secret", host)
                             ' The stored value differs from the plain text, while decrypting it
                             ' gives the plain text back.
                             Assert.NotEqual("secret", SiteValue(site, "pw").ToString())
                             Assert.Equal("secret", New clsCrypt(SiteValue(site, "pw").ToString()).Decrypt())
                             Assert.Equal({"FTP Message: Connection OK"}, Click(panel, "cmdTestFTP"))

                             ' Entering and leaving either password box without typing keeps what
                             ' is stored, and the panel opened again still logs in.
                             Dim windows As Control = Find(Of Control)(panel, "txtWindows_Password")
                             Dim domain As Control = Find(Of Control)(panel, "txtWindows_Domain")
                             TypeInto(windows, "domain secret", domain)
                             ' A snapshot of both encrypted values is taken here: if leaving an
                             ' unchanged box encrypted the shown text again, the values read after
                             ' the next two steps would no longer match it.
                             Dim stored As Object() = {SiteValue(site, "pw"), SiteValue(site, "windows_password")}
                             TypeInto(password, password.Text, host)
                             TypeInto(windows, windows.Text, domain)
                             Assert.Equal(stored, {SiteValue(site, "pw"), SiteValue(site, "windows_password")})
                             Assert.Equal("domain secret", New clsCrypt(stored(1).ToString()).Decrypt())
                             ' Close runs inside AnswerMessageBoxes so that any box it shows is
                             ' answered; the panel opened again next reads the password from the
                             ' database, not from the box.
                             Gui.AnswerMessageBoxes(Sub() Find(Of Button)(panel, "cmdClose").PerformClick())
                             panel = OpenSite(main, "Test Site")
                             Assert.Equal({"FTP Message: Connection OK"}, Click(panel, "cmdTestFTP"))

                             ' With no host the test says it can not log in.
                             TypeInto(Find(Of Control)(panel, "txtHost"), "", Find(Of Control)(panel, "txtPassword"))
                             Assert.Equal({"FTP Message: Unable to log in Connection failed"}, Click(panel, "cmdTestFTP"))
                         Finally
                             ' Finally closes the form and stops the server even when an assertion
                             ' fails, so the port and window do not carry over into later tests.
                             Gui.Close(main)
                             Servers.Stop(ftp)
                         End Try
                     End Sub)
    End Sub

    <Fact>
    Public Sub FtpButtonsUploadEveryRegisteredFilePassiveOrActiveAsSet()
        InFolder(Sub(work)
                         Dim port As Integer = Servers.FreePort()
                         Dim site As Integer = NewFtpSite(work, "http://127.0.0.1/", port)
                         AddPages(site, "http://127.0.0.1/")
                         ' Both maps are made before the panel opens so that the two FTP buttons
                         ' have a local sitemap.xml and sitemap.html to upload.
                         Call New clsXMLSiteMap().CreateXMLSiteMap(site)
                         Call New clsHTMLSiteMap().CreateHTMLSiteMap(site)
                         Dim ftp As Process = FtpServer(Path.Combine(work, "ftp"), port)
                         Dim main As frmMain = Gui.OpenMain()
                         Dim log As String
                         Try
                             Dim panel As Control = OpenSite(main, "Test Site")
                             Assert.Equal({"FTP Upload: Uploaded with no errors"}, Click(panel, "cmdFTPSiteMap"))
                             ' The last_ftp stamp is NULL on a fresh site, so a non-null value
                             ' shows that the upload recorded its time.
                             Assert.NotEqual(DBNull.Value, SiteValue(site, "last_ftp"))

                             ' Passive mode off for the HTML map.
                             Dim passive As CheckBox = Find(Of CheckBox)(panel, "chkUsePassive")
                             ' The box is focused, unticked and then left by focusing txtHost,
                             ' which is when the panel saves usepassive; the pump lets that save
                             ' finish before the assertion reads the row.
                             passive.Focus()
                             passive.Checked = False
                             Find(Of Control)(panel, "txtHost").Focus()
                             Gui.Pump(300)
                             Assert.Equal(0, CInt(SiteValue(site, "usepassive")))
                             Assert.Equal({"FTP Upload: Uploaded with no errors"}, Click(panel, "cmdFTPHTMLSiteMap"))
                         Finally
                             Gui.Close(main)
                             ' The log is taken in Finally, so it is read even when an assertion
                             ' fails; the assertions below run only after the server has exited.
                             log = StopAndLog(ftp)
                         End Try
                         ' Each uploaded copy must match the local map byte for byte as text,
                         ' which shows that the whole file was sent.
                         Assert.Equal(File.ReadAllText(Path.Combine(work, "out", "sitemap.xml")), File.ReadAllText(Path.Combine(work, "ftp", "xml", "sitemap.xml")))
                         Assert.Equal(File.ReadAllText(Path.Combine(work, "out", "sitemap.html")), File.ReadAllText(Path.Combine(work, "ftp", "html", "sitemap.html")))
                         ' For a debug line such as "... <- PASV", the four characters after "<- "
                         ' give "PASV", and "<- PORT 127,0,0,1,..." gives "PORT"; the exact pair
                         ' shows the XML map went passive, the HTML map went active, and each used
                         ' one data connection.
                         Dim modes As String() = log.Split({vbLf}, StringSplitOptions.None).Where(Function(l) l.Contains("<- PASV") OrElse l.Contains("<- PORT")).Select(Function(l) l.Substring(l.IndexOf("<- ") + 3, 4)).ToArray()
                         Assert.Equal({"PASV", "PORT"}, modes)
                     End Sub)
    End Sub

    <Fact>
    Public Sub MakingAMapWithFtpSiteMapSetUploadsItAtOnce()
        InFolder(Sub(work)
                         Dim port As Integer = Servers.FreePort()
                         Dim site As Integer = NewFtpSite(work, "http://127.0.0.1/", port)
                         AddPages(site, "http://127.0.0.1/")
                         ' With ftpsitemap set, creating a map uploads it at once; the wrong
                         ' password makes the first round fail on login.
                         TestDb.Exec("UPDATE tblDefineSite SET ftpsitemap = 1, pw = @p0 WHERE recid = @p1", New clsCrypt("wrong").Encrypt(), site)
                         Dim ftp As Process = FtpServer(Path.Combine(work, "ftp"), port)
                         Dim shown As New List(Of String)
                         Dim xml As New clsXMLSiteMap
                         ' Each shown line is the state followed by the text, so failures start
                         ' with "False" and successes with "True".
                         AddHandler xml.DisplayURL, Sub(text As String, state As Boolean) shown.Add(state & " " & text)
                         Dim html As New clsHTMLSiteMap
                         AddHandler html.DisplayURL, Sub(text As String, state As Boolean) shown.Add(state & " " & text)
                         ' Each round clears shown, so the assertions see only that round, and
                         ' runs DeleteXMLFilesInTable and DeleteHTMLFilesInTable before creating
                         ' each map, in the same order both times.
                         Dim makeMaps As Action = Sub()
                                                      shown.Clear()
                                                      Call New clsFTP().DeleteXMLFilesInTable(site)
                                                      xml.CreateXMLSiteMap(site)
                                                      Call New clsFTP().DeleteHTMLFilesInTable(site)
                                                      html.CreateHTMLSiteMap(site)
                                                  End Sub
                         Dim out As String = Path.Combine(work, "out")
                         Try
                             ' A refused login is shown as a failed upload and nothing is stamped.
                             makeMaps()
                             ' There are two failures, one for each map, and each reports the FTP
                             ' error with the same prefix.
                             Assert.Equal(2, shown.Where(Function(l) l.StartsWith("False Error - Site map upload : FTP Upload error - ")).Count())
                             ' A failed login leaves last_ftp NULL, so the stamp is set only by a
                             ' successful upload.
                             Assert.Equal(DBNull.Value, SiteValue(site, "last_ftp"))

                             ' With the right password stored, the second round is expected to
                             ' upload both maps.
                             TestDb.Exec("UPDATE tblDefineSite SET pw = @p0 WHERE recid = @p1", New clsCrypt("secret").Encrypt(), site)
                             makeMaps()
                         Finally
                             Servers.Stop(ftp)
                         End Try
                         ' The path is joined with a literal backslash because that is how the
                         ' message spells the full local path of the uploaded file.
                         Assert.Contains("True Site map uploaded with no errors : " & out & "\sitemap.xml", shown)
                         Assert.Contains("True Site map uploaded with no errors : " & out & "\sitemap.html", shown)
                         Assert.True(File.Exists(Path.Combine(work, "ftp", "xml", "sitemap.xml")))
                         Assert.True(File.Exists(Path.Combine(work, "ftp", "html", "sitemap.html")))
                         Assert.NotEqual(DBNull.Value, SiteValue(site, "last_ftp"))
                     End Sub)
    End Sub

    <Fact>
    Public Sub MapsPastTheSizeLimitsAreNotUploaded()
        InFolder(Sub(work)
                         Dim port As Integer = Servers.FreePort()
                         Dim site As Integer = NewFtpSite(work, "http://127.0.0.1/", port)
                         TestDb.Exec("UPDATE tblDefineSite SET ftpsitemap = 1 WHERE recid = @p0", site)
                         ' Eleven pages of 1 MB addresses make a map of more than 10 MB.
                         For n As Integer = 1 To 11
                             ' Each URL is the root, then n, which keeps the URLs distinct, then
                             ' 1,048,576 'a' characters; eleven of them come to more than
                             ' 11,534,336 bytes, above the 10,485,760-byte (10 × 1024 × 1024)
                             ' limit checked below.
                             TestDb.Exec("INSERT INTO tblIndex (site_id, url, file_size) VALUES (@p0, @p1, 100)", site, "http://127.0.0.1/" & n & New String("a"c, 1048576))
                         Next
                         Dim ftp As Process = FtpServer(Path.Combine(work, "ftp"), port)
                         Dim main As frmMain = Nothing
                         Dim log As String
                         ' The path is written with a backslash because the log text and error
                         ' file give it in that form.
                         Dim map As String = Path.Combine(work, "out") & "\sitemap.xml"
                         Try
                             Call New clsXMLSiteMap().CreateXMLSiteMap(site)
                             Assert.True(New FileInfo(Path.Combine(work, "out", "sitemap.xml")).Length > 10485760)
                             Dim logged As DataTable = TestDb.Query("SELECT logtext FROM tblLogText WHERE logtype LIKE 'Error - File size%'")
                             ' Single requires exactly one size-error row, so the oversize map was
                             ' refused once, and its text is the map's path.
                             Assert.Equal(map, logged.Rows.Cast(Of DataRow)().Single()("logtext").ToString())
                             Assert.Contains("Error - File size is more than 10Mbytes, FTP aborted " & map, File.ReadAllText(Path.Combine(work, "error_" & site & ".txt")))

                             ' A registered file of 50,001 lines is refused by the FTP button.
                             File.WriteAllText(Path.Combine(work, "out", "sitemap.xml"), String.Concat(Enumerable.Repeat("<url/>" & vbLf, 50001)))
                             main = Gui.OpenMain()
                             Dim panel As Control = OpenSite(main, "Test Site")
                             Assert.Equal({"Error: Error - Number of lines in XML site map file is more than 50,000, FTP aborted"}, Click(panel, "cmdFTPSiteMap"))
                             Assert.Equal(DBNull.Value, SiteValue(site, "last_ftp"))
                         Finally
                             ' main is still Nothing if a step before OpenMain failed, so it is
                             ' closed only when it was opened.
                             If main IsNot Nothing Then Gui.Close(main)
                             log = StopAndLog(ftp)
                         End Try
                         Assert.Empty(Directory.GetFiles(Path.Combine(work, "ftp", "xml")))
                         ' The server log never records a login, so neither refusal got as far as
                         ' connecting with the stored credentials.
                         Assert.DoesNotContain("logged in", log)
                     End Sub)
    End Sub

    <Fact>
    Public Sub PingUrlsAreSetUpInTheGridAndRequestedWithTheSiteMapAddress()
        InFolder(Sub(work)
                         Dim www As String = Path.Combine(work, "www")
                         Directory.CreateDirectory(www)
                         File.WriteAllText(Path.Combine(www, "ping.html"), "<html><body>Received</body></html>")
                         Dim port As Integer = Servers.FreePort()
                         Dim root As String = "http://127.0.0.1:" & port & "/"
                         ' The site root is the HTTP server's port, so the map address sent with
                         ' each ping points there; the FTP port is a second free port with no
                         ' server behind it.
                         Dim site As Integer = NewFtpSite(work, root, Servers.FreePort())
                         AddPages(site, root)
                         ' Unticking every existing row leaves the two rows added next as the only
                         ' ones that can be requested.
                         TestDb.Exec("UPDATE tblping SET ping = 0")
                         TestDb.Exec("INSERT INTO tblping (ping, name, url) VALUES (0, 'Local ping', 'http://127.0.0.1/'), (0, 'Local ping 2', @p0)", root & "ping.html?second=")
                         Dim http As Process = Servers.Http(www, port)
                         Dim main As frmMain = Nothing
                         Dim log As String
                         Dim shown As New List(Of String)
                         Try
                             ' Ping is ticked in two rows, then the address typed in the first,
                             ' and Close is clicked while that row is still being edited.
                             Dim setUp As New frmPing
                             setUp.Show()
                             Gui.Pump(200)
                             Dim grid As DataGridView = Find(Of DataGridView)(setUp, "dgPing")
                             ' Cells(2) holds the name, Cells(1) the ping tick and Cells(3) the
                             ' URL; calling name.Equals on the argument also copes with cells
                             ' whose value is Nothing.
                             Dim rowNamed = Function(name As String) grid.Rows.Cast(Of DataGridViewRow)().Single(Function(r) name.Equals(r.Cells(2).Value))
                             Dim row As DataGridViewRow = rowNamed("Local ping")
                             grid.Focus()
                             ' Each tick is set through the editing cell and then marked dirty
                             ' with NotifyCurrentCellDirty, as a real click on the check box would
                             ' be, rather than by writing the cell value directly.
                             For Each ticked As DataGridViewRow In {row, rowNamed("Local ping 2")}
                                 grid.CurrentCell = ticked.Cells(1)
                                 grid.BeginEdit(True)
                                 CType(grid.CurrentCell, DataGridViewCheckBoxCell).EditingCellFormattedValue = True
                                 grid.NotifyCurrentCellDirty(True)
                             Next
                             ' The URL cell is left in edit mode, with its new text not yet
                             ' committed, so the saved row shows that Close keeps an edit still in
                             ' progress.
                             grid.CurrentCell = row.Cells(3)
                             grid.BeginEdit(True)
                             grid.EditingControl.Text = root & "ping.html?sitemap="
                             Find(Of Button)(setUp, "cmdClose").Focus()
                             Gui.Pump(100)
                             Click(setUp, "cmdClose")
                             ' Ordering by name puts "Local ping" first, so Rows(0) is the row
                             ' whose URL was edited.
                             Dim saved As DataTable = TestDb.Query("SELECT name, url FROM tblping WHERE ping = 1 ORDER BY name")
                             Assert.Equal({"Local ping", "Local ping 2"}, saved.Rows.Cast(Of DataRow)().Select(Function(r) r("name").ToString()).ToArray())
                             Assert.Equal(root & "ping.html?sitemap=", saved.Rows(0)("url").ToString())

                             ' Opened again, the grid shows the two ticks.
                             setUp = New frmPing
                             setUp.Show()
                             Gui.Pump(200)
                             grid = Find(Of DataGridView)(setUp, "dgPing")
                             ' A FormattedValue of True marks a ticked box, so the ticks came back
                             ' from the database and not from the previous form.
                             Assert.Equal({"Local ping", "Local ping 2"}, grid.Rows.Cast(Of DataGridViewRow)().Where(Function(r) True.Equals(r.Cells(1).FormattedValue)).Select(Function(r) r.Cells(2).Value.ToString()).ToArray())
                             Click(setUp, "cmdClose")

                             main = Gui.OpenMain()
                             Dim panel As Control = OpenSite(main, "Test Site")
                             Assert.Equal({"Search engine submission: URL has been submitted to search engines"}, Click(panel, "cmdPingSearchURLs"))
                             ' last_ping is stamped by the ping button, as last_ftp is by an
                             ' upload.
                             Assert.NotEqual(DBNull.Value, SiteValue(site, "last_ping"))

                             ' With notify set, making the XML map pings as well.
                             TestDb.Exec("UPDATE tblDefineSite SET notify = 1, last_ping = NULL WHERE recid = @p0", site)
                             Dim xml As New clsXMLSiteMap
                             AddHandler xml.DisplayURL, Sub(text As String, state As Boolean) shown.Add(text)
                             xml.CreateXMLSiteMap(site)
                             Assert.NotEqual(DBNull.Value, SiteValue(site, "last_ping"))
                         Finally
                             If main IsNot Nothing Then Gui.Close(main)
                             log = StopAndLog(http)
                             ' The added rows are removed in Finally so later tests see tblping
                             ' without them.
                             TestDb.Exec("DELETE FROM tblping WHERE name LIKE 'Local ping%'")
                         End Try
                         ' Each ticked row is requested twice, with the site map's address.
                         Dim requests As String() = log.Split({vbLf}, StringSplitOptions.None)
                         For Each query As String In {"sitemap", "second"}
                             Dim request As String = "GET /ping.html?" & query & "=http%3a%2f%2f127.0.0.1%3a" & port & "%2fsitemap.xml "
                             ' Two requests for each row: one from the button and one from making
                             ' the map with notify set; the first row's old address was replaced
                             ' by the edit.
                             Assert.Equal(2, requests.Count(Function(l) l.Contains(request)))
                         Next
                         Assert.Contains("Ping result for 'Local ping' : Received", shown)
                         Assert.Contains("Search engines notified", shown)
                     End Sub)
    End Sub

    <Fact>
    Public Sub EmailDialogLoadsAndSavesTheSettingsRow()
        TestDb.Reset()
        TestDb.Exec("UPDATE tblEmail SET smtpservername = 'mail.local', smtpusername = 'u', smtppassword = 'p', fromaddress = 'a@local', toaddress = 'b@local', sendemail = 0 WHERE recid = 1")
        Dim dialog As New frmEmail
        dialog.Show()
        Gui.Pump(200)
        Try
            Assert.Equal("mail.local", Find(Of Control)(dialog, "txtSMTPServername").Text)
            Assert.Equal("b@local", Find(Of Control)(dialog, "txtToAddress").Text)
            Assert.False(Find(Of CheckBox)(dialog, "chkSendEmails").Checked)

            ' The quote in the from address and the username checks that quoted text is stored as
            ' typed.
            Find(Of Control)(dialog, "txtSMTPServername").Text = "127.0.0.1"
            Find(Of Control)(dialog, "txtFromAddress").Text = "o'neil@local"
            ' 49 letters and a quote fill the 50 characters; what follows is cut.
            Find(Of Control)(dialog, "txtSMTPUsername").Text = New String("u"c, 49) & "'s"
            Find(Of CheckBox)(dialog, "chkSendEmails").Checked = True
            Assert.Equal({"Updated: Details updated"}, Click(dialog, "cmdUpdate"))
        Finally
            Gui.Close(dialog)
        End Try
        ' The row is read before SetEmail(0) writes over it; SetEmail then puts back the settings
        ' the other tests rely on.
        Dim row As DataRow = TestDb.Query("SELECT * FROM tblEmail WHERE recid = 1").Rows(0)
        SetEmail(0)
        ' Every value is compared as a string, so sendemail is expected as "1" from the ticked
        ' box, along with the subject and body the dialog left unchanged.
        Assert.Equal({"127.0.0.1", New String("u"c, 49) & "'", "o'neil@local", "b@local", "valmerex", "log file", "1"}, _
                     {row("smtpservername"), row("smtpusername"), row("fromaddress"), row("toaddress"), row("emailsubject"), row("body"), row("sendemail")}.Select(Function(v) v.ToString()).ToArray())
    End Sub

    ''' <summary>
    ''' The sink's messages, oldest first.
    ''' </summary>
    Private Shared Function Mails(ByVal folder As String) As String()
        ' The files are sorted by name with OrderBy before reading, so the caller can index the
        ' messages by position.
        Return Directory.GetFiles(folder, "mail*.eml").OrderBy(Function(f) f).Select(Function(f) File.ReadAllText(f)).ToArray()
    End Function

    ''' <summary>
    ''' The decoded text of a message's attachment.
    ''' </summary>
    Private Shared Function Attachment(ByVal mail As String) As String
        ' After "filename=" the first blank line (CRLF CRLF) ends the part's headers, and + 4
        ' skips those four characters; the body runs to the next CRLF followed by "--", the
        ' boundary line.
        Dim start As Integer = mail.IndexOf(vbCrLf & vbCrLf, mail.IndexOf("filename=")) + 4
        Dim body As String = mail.Substring(start, mail.IndexOf(vbCrLf & "--", start) - start)
        ' Convert.FromBase64String skips the line breaks inside the encoded body, and the bytes
        ' are read as UTF-8 text.
        Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(body))
    End Function

    Private Shared Sub SetEmail(ByVal sendemail As Integer)
        ' Every field the tests check is set here, and only sendemail varies, so callers switch
        ' sending on with 1 and off with 0.
        TestDb.Exec("UPDATE tblEmail SET smtpservername = '127.0.0.1', smtpusername = '', smtppassword = '', fromaddress = 'crawler@local', toaddress = 'admin@local', " & _
                    "emailsubject = 'valmerex', body = 'log file', sendemail = @p0 WHERE recid = 1", sendemail)
    End Sub

    <Fact>
    Public Sub ACrawlMailsItsLogsAndTheEndOfTheRunMailsErrorTxt()
        InFolder(Sub(work)
                         Dim www As String = Path.Combine(work, "www")
                         Directory.CreateDirectory(www)
                         File.WriteAllText(Path.Combine(www, "index.html"), "<html><head><title>Home</title></head><body>Home</body></html>")
                         Dim port As Integer = Servers.FreePort()
                         Dim site As Integer = NewFtpSite(work, "http://127.0.0.1:" & port & "/", Servers.FreePort())
                         ' With the site active, the HTML map on and a crawl interval of 0, runone
                         ' can crawl the site straight away.
                         TestDb.Exec("UPDATE tblDefineSite SET active = 1, activehtmlsitemap = 1, crawlinterval = 0 WHERE recid = @p0", site)
                         SetEmail(1)
                         Dim mail As String = Path.Combine(work, "mail")
                         Directory.CreateDirectory(mail)
                         Dim http As Process = Servers.Http(www, port)
                         Dim smtp As Process = Servers.Smtp(mail, SmtpPort)
                         Dim main As frmMain = Gui.OpenMain()
                         Try
                             ' runone starts the crawl, and the loop below waits for its mails
                             ' while pumping, so work posted to the UI thread keeps running.
                             main.runone(site)
                             ' The wait ends at three mails or after 30 seconds; the extra 500 ms
                             ' lets the log finish writing before it is read.
                             Dim until As Date = Now.AddSeconds(30)
                             While Mails(mail).Length < 3 AndAlso Now < until
                                 Gui.Pump(200)
                             End While
                             Gui.Pump(500)
                         Finally
                             Gui.Close(main)
                             Servers.Stop(http)
                             Servers.Stop(smtp)
                             ' Sending is turned off again in Finally so later tests do not send
                             ' mail.
                             SetEmail(0)
                         End Try
                         Dim sent As String() = Mails(mail)
                         Assert.Equal(3, sent.Length)
                         ' The order expected is the crawl log, the site's error file, then
                         ' error.txt, matching the sorted mail files.
                         Dim attached As String() = {"logging_" & site & ".txt", "error_" & site & ".txt", "error.txt"}
                         For n As Integer = 0 To 2
                             Assert.Contains("To: admin@local", sent(n))
                             Assert.Contains("Subject: valmerex", sent(n))
                             Assert.Contains("filename=" & attached(n), sent(n))
                         Next
                         ' The log goes on after the notices: the HTML map is made once they are sent.
                         Dim logged As String = File.ReadAllText(Path.Combine(work, attached(0)))
                         ' The attached log is a prefix of the log file as it is now, and "HTML
                         ' site map created" appears only in the part written after the attachment
                         ' was taken.
                         Assert.StartsWith(Attachment(sent(0)), logged)
                         Assert.Contains("HTML site map created", logged.Substring(Attachment(sent(0)).Length))
                         Assert.Contains("***** Begin crawling site: http://127.0.0.1:" & port, Attachment(sent(0)))
                         ' No "Sharing violation" entry is logged, so attaching the logs did not
                         ' clash with the crawler still writing to them.
                         Assert.Equal(0, TestDb.Query("SELECT recid FROM tblLogText WHERE logtext LIKE '%Sharing violation%'").Rows.Count)
                     End Sub)
    End Sub

    <Fact>
    Public Sub NoMailWhenSendEmailIsOffAndAnUnreachableServerIsNotFatal()
        InFolder(Sub(work)
                         TestDb.Reset()
                         Dim mail As String = Path.Combine(work, "mail")
                         Directory.CreateDirectory(mail)
                         Dim main As frmMain = Gui.OpenMain()
                         Dim smtp As Process = Servers.Smtp(mail, SmtpPort)
                         Try
                             SetEmail(0)
                             ' With sendemail at 0 the crawl-finished handler sends nothing,
                             ' although the sink is listening.
                             main.CrawlerEventHandler()
                             Assert.Empty(Mails(mail))

                             ' A missing attachment is left out and the notice still goes.
                             Dim notice As New clsEmail("127.0.0.1", "", "", "admin@local", "crawler@local", "valmerex", "", "", "log file", "", "", Path.Combine(work, "none.txt"))
                             Assert.Equal("", notice.SendEmail())
                             ' Single means exactly one mail has arrived so far, and it carries no
                             ' attachment.
                             Assert.DoesNotContain("filename=", Mails(mail).Single())
                             ' So is a notice that names no attachment.
                             Assert.Equal("", New clsEmail("127.0.0.1", "", "", "admin@local", "crawler@local", "valmerex", "", "", "log file", "", "", "").SendEmail())
                             ' That makes two mails: the one with the missing attachment left out
                             ' and the one naming no attachment.
                             Assert.Equal(2, Mails(mail).Length)
                             ' An attached file is released once the notice is sent, and also
                             ' when sending fails.
                             File.WriteAllText(Path.Combine(work, "error.txt"), "Error")
                             Dim attachedNotice As New clsEmail("127.0.0.1", "", "", "admin@local", "crawler@local", "valmerex", "", "", "log file", "", "", Path.Combine(work, "error.txt"))
                             Assert.Equal("", attachedNotice.SendEmail())
                             ' Appending right after the send succeeds only because the notice no
                             ' longer holds error.txt open.
                             File.AppendAllText(Path.Combine(work, "error.txt"), " and more")

                             ' With no server listening the send fails with its reason, and the
                             ' crawl-finished handler carries on.
                             Servers.Stop(smtp)
                             ' With the sink stopped, SendEmail returns a non-empty reason, and
                             ' the append that follows shows that the file is released after a
                             ' failed send too.
                             Assert.NotEqual("", attachedNotice.SendEmail())
                             File.AppendAllText(Path.Combine(work, "error.txt"), " and more")
                             ' The left side sends again and fails a second time; GetError then
                             ' gives the same reason, which is why two error rows are counted
                             ' next.
                             Assert.Equal(attachedNotice.SendEmail(), attachedNotice.GetError)
                             Assert.Equal(2, TestDb.Query("SELECT logtype FROM tblLogText WHERE logtype LIKE 'Error sending email%'").Rows.Count)
                             SetEmail(1)
                             main.CrawlerEventHandler()
                             ' The count stays at three, the mails from the three successful sends
                             ' above: with the server down, the handler's send fails without
                             ' stopping the handler.
                             Assert.Equal(3, Mails(mail).Length)
                         Finally
                             ' The sink is stopped again here in case an assertion failed before
                             ' the stop above.
                             Servers.Stop(smtp)
                             SetEmail(0)
                             Gui.Close(main)
                         End Try
                     End Sub)
    End Sub

End Class
