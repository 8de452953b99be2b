Imports System.Diagnostics
Imports System.Reflection
Imports System.Windows.Forms
Imports UglyToad.PdfPig.Fonts.Standard14Fonts
Imports UglyToad.PdfPig.Writer
Imports valmerex

''' <summary>
''' The small web site the crawl tests share: tests/data/site with survey.doc and a PDF made here,
''' served by python3's http.server on 127.0.0.1.
''' </summary>
Public Class CrawlSite
    Implements IDisposable

    ''' <summary>
    ''' A new folder under a random GUID name in the temp folder, so runs cannot collide. It becomes
    ''' the HTTP server's document root, and Dispose deletes it with everything in it.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
    ''' <summary>
    ''' Host is the loopback address and port, for example ending ":8123" for port 8123. The tests
    ''' expect the crawler to store this value in the folder column for pages at the site root, and
    ''' as that site's folder alias.
    ''' </summary>
    Public ReadOnly Host As String
    ''' <summary>
    ''' Root is Host with the http scheme and a trailing slash. Every expected URL in the tests is
    ''' built by appending a relative page path to it.
    ''' </summary>
    Public ReadOnly Root As String
    ''' <summary>
    ''' The server process is kept so that Dispose can stop it before the folder is deleted.
    ''' </summary>
    Private ReadOnly Server As Process

    Public Sub New()
        ' The "data" folder is looked up beside the test assembly, not in the current directory,
        ' because the tests change the current directory.
        Dim data As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
        For Each file As String In Directory.GetFiles(Path.Combine(data, "site"), "*", SearchOption.AllDirectories)
            ' The Substring strips the source prefix and leaves the relative path with its leading
            ' separator. A file under site\news thus lands under Folder\news. Plain concatenation
            ' is used here because Path.Combine would treat a second part that begins with a
            ' separator as rooted.
            Dim target As String = Folder & file.Substring(Path.Combine(data, "site").Length)
            ' File.Copy does not create missing folders, so subfolders such as news and private
            ' are created first. Creating an existing folder does nothing.
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            System.IO.File.Copy(file, target)
        Next
        ' survey.doc is placed at the site root so the index page's link to it resolves.
        System.IO.File.Copy(Path.Combine(data, "docs", "survey.doc"), Path.Combine(Folder, "survey.doc"))
        ' A one-page PDF is built in memory. Its title goes in the document information and one
        ' line of 12-point Helvetica text goes on the page. The document tests check that the
        ' stored title and text come from these two places.
        Dim builder As New PdfDocumentBuilder()
        builder.DocumentInformation.Title = "Harbour Report"
        Dim font = builder.AddStandard14Font(Standard14Font.Helvetica)
        builder.AddPage(UglyToad.PdfPig.Content.PageSize.A4).AddText("Tide report for the harbour", 12, New UglyToad.PdfPig.Core.PdfPoint(50, 700), font)
        System.IO.File.WriteAllBytes(Path.Combine(Folder, "report.pdf"), builder.Build())
        ' The port is picked before anything is derived from it. Host, Root and the server all use
        ' the same number.
        Dim port As Integer = Servers.FreePort()
        Host = "127.0.0.1:" & port
        Root = "http://" & Host & "/"
        ' The server is started last, after every file has been copied or written, so the first
        ' request already sees the complete site.
        Server = Servers.Http(Folder, port)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The server is stopped before the delete so the folder is no longer being served when it
        ' is removed.
        Servers.Stop(Server)
        Directory.Delete(Folder, True)
    End Sub

End Class

''' <summary>
''' Crawls as the program runs them: clsWorkerCrawler on its own thread (clsCrawler, clsGetURL,
''' clsHTML, clsExtract, clsRobots, clsLinks, clsOtherFileTypes), started from the main window, the
''' set-up panel or the command line. Each test runs in a working folder of its own.
''' </summary>
Public Class CrawlTests
    Implements IClassFixture(Of CrawlSite), IDisposable

    ''' <summary>
    ''' The class fixture gives every test in this class the same CrawlSite instance. It is built
    ''' once and disposed after the last test.
    ''' </summary>
    Private ReadOnly Site As CrawlSite
    ''' <summary>
    ''' xUnit creates a new instance of the class for each test, so each test gets its own Work
    ''' folder and its own database reset.
    ''' </summary>
    Private ReadOnly Work As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
    ''' <summary>
    ''' The current directory is captured here because the constructor changes it for the whole
    ''' process, and Dispose must put it back.
    ''' </summary>
    Private ReadOnly Before As String = Directory.GetCurrentDirectory()

    Public Sub New(ByVal site As CrawlSite)
        Me.Site = site
        ' The database is reset before each test so that sites and tblIndex rows from earlier
        ' tests cannot appear in Stored or Row.
        TestDb.Reset()
        ' The downloads folder is created in advance. The document test later asserts that it is
        ' empty once the crawl has finished with the downloaded files.
        Directory.CreateDirectory(Path.Combine(Work, "downloads"))
        ' The current directory points at Work, so anything the program writes relative to it
        ' stays inside this test's folder.
        Directory.SetCurrentDirectory(Work)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The old directory is restored first, so Work is no longer the current directory when it
        ' is deleted.
        Directory.SetCurrentDirectory(Before)
        Directory.Delete(Work, True)
    End Sub

    ''' <summary>
    ''' An active site rooted at the test site's index page that writes its maps to the working
    ''' folder; no robots, no exclusions, no delay.
    ''' </summary>
    Private Function NewCrawlSite(ByVal name As String) As Integer
        ' The @p0 to @p4 placeholders take the trailing arguments in order. A crawlinterval of 0
        ' means no delay between pages. The site map file name is the site name plus ".xml", so
        ' "Harbour" gives Harbour.xml in Work. The 30-character extract setting is what the
        ' "Welcome to the harbour Tides," values in the tests are checked against.
        Dim id As Integer = TestDb.NewSite(name)
        TestDb.Exec("UPDATE tblDefineSite SET rootsite = @p0, rootpage = @p1, active = 1, crawlinterval = 0, outputfolder = @p2, " & _
                    "sitemapfilename = @p3, start_of_extract = 1, length_of_extract = 30 WHERE recid = @p4", _
                    Site.Root, Site.Root & "index.html", Work, name & ".xml", id)
        Return id
    End Function

    ''' <summary>
    ''' Runs one site's crawl as runone does (all active sites as runall does for 0) and returns
    ''' the lines it shows, "True text" or "False text".
    ''' </summary>
    Private Shared Function Crawl(ByVal id As Integer) As List(Of String)
        Dim shown As New List(Of String)
        Dim worker As New clsWorkerCrawler(id)
        ' Each displayed line is recorded with its Boolean first, which converts to "True" or
        ' "False". This gives the "True URL: ..." form that Fetched filters on.
        AddHandler worker.OnDisplayWorker, Sub(text As String, state As Boolean) shown.Add(state & " " & text)
        worker.start()
        ' The loop polls every 50 ms for at most 60 seconds. The Assert then fails the test
        ' instead of letting a stuck crawl hang the run.
        Dim until As Date = Now.AddSeconds(60)
        While Not worker.IsCompleted AndAlso Now < until
            Threading.Thread.Sleep(50)
        End While
        Assert.True(worker.IsCompleted)
        Return shown
    End Function

    Private Shared Function Fetched(ByVal shown As List(Of String)) As String()
        ' "True URL: " is exactly 10 characters, so Substring(10) leaves only the fetched address.
        ' Lines marked False are dropped.
        Return shown.Where(Function(s) s.StartsWith("True URL: ")).Select(Function(s) s.Substring(10)).ToArray()
    End Function

    Private Shared Function Stored(ByVal id As Integer) As String()
        ' Sorting in the query gives a fixed order, so the result can be compared as a whole array
        ' with the output of Urls.
        Return TestDb.Query("SELECT url FROM tblIndex WHERE site_id = @p0 ORDER BY url", id).Rows.Cast(Of DataRow)().Select(Function(r) r("url").ToString()).ToArray()
    End Function

    Private Shared Function Row(ByVal id As Integer, ByVal url As String) As String
        Dim r As DataRow = TestDb.Query("SELECT pagetitle, metadescription, pageextract, folder FROM tblIndex WHERE site_id = @p0 AND url = @p1", id, url).Rows(0)
        ' The four columns are joined with "|". Tests either compare the whole string or split it
        ' and take one field, for example index 1 for the description.
        Return r("pagetitle") & "|" & r("metadescription") & "|" & r("pageextract") & "|" & r("folder")
    End Function

    Private Function Urls(ByVal ParamArray pages As String()) As String()
        ' Ordinal sorting makes the expected arrays order-sensitive and exact. For example
        ' "about.html" sorts before "index.html", and uppercase letters sort before lowercase
        ' ones.
        Return pages.Select(Function(p) Site.Root & p).OrderBy(Function(u) u, StringComparer.Ordinal).ToArray()
    End Function

    Private Shared Function MenuItem(ByVal main As frmMain, ByVal name As String) As ToolStripItem
        ' The item is looked up by name under the Crawling menu. The cast fails if that entry is
        ' not a menu item with a drop-down.
        Return CType(main.MainMenuStrip.Items("CrawlingToolStripMenuItem"), ToolStripMenuItem).DropDownItems(name)
    End Function

    ''' <summary>
    ''' The "Crawled pages" list as shown: "OK text" or "Error text".
    ''' </summary>
    Private Shared Function Lines(ByVal main As frmMain) As String()
        ' Each line is the trimmed status text plus the first sub-item, for example "OK Crawling
        ' started".
        Return Find(Of ListView)(main, "lstView").Items.Cast(Of ListViewItem)().Select(Function(i) i.Text.Trim() & " " & i.SubItems(1).Text).ToArray()
    End Function

    ''' <summary>
    ''' Lets the window work until its list shows the line and, if asked, the crawl has handed the
    ''' buttons back.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal main As frmMain, ByVal line As String, Optional ByVal finished As Boolean = True)
        ' The loop pumps the window's messages in 100 ms steps for up to 60 seconds. When finished
        ' is True, it also waits until cmdStartCrawl is enabled again, which shows the crawl has
        ' handed the buttons back.
        Dim until As Date = Now.AddSeconds(60)
        While Not (Lines(main).Contains(line) AndAlso (Not finished OrElse Find(Of Button)(main, "cmdStartCrawl").Enabled)) AndAlso Now < until
            Gui.Pump(100)
        End While
        ' If time ran out, this Assert reports the list as it stood.
        Assert.Contains(line, Lines(main))
    End Sub

    <Fact>
    Public Sub StartCrawlingAllCrawlsEveryActiveSiteAndBuildsItsMaps()
        Dim xmlSite As Integer = NewCrawlSite("Harbour")
        Dim htmlSite As Integer = NewCrawlSite("Harbour Summary")
        Dim idle As Integer = NewCrawlSite("Idle")
        ' active appears to control the XML map and activehtmlsitemap the HTML map. The assertions
        ' below show that a site with only the HTML map is still crawled, while a site with
        ' neither is skipped. metatagmap 'summary' makes that site's description come from another
        ' meta tag.
        TestDb.Exec("UPDATE tblDefineSite SET active = 0, activehtmlsitemap = 1, metatagmap = 'summary' WHERE recid = @p0", htmlSite)
        TestDb.Exec("UPDATE tblDefineSite SET active = 0 WHERE recid = @p0", idle)
        Dim main As frmMain = Gui.OpenMain()
        Try
            Find(Of Button)(main, "cmdStartCrawl").PerformClick()
            WaitFor(main, "OK Crawling Finished")

            Dim shown As String() = Lines(main)
            ' The first three lines must be the separator, the start line and the root page, in
            ' that order.
            Assert.Equal({"OK ----------------------------------------------------", "OK Crawling started", "OK URL: " & Site.Root & "index.html"}, shown.Take(3).ToArray())
            Assert.Contains("Error Error : " & Site.Root & "missing.html Page not found", shown)
            Assert.Contains("OK XML site map created : " & Work & "\Harbour.xml", shown)
            Assert.Contains("OK HTML site map created : " & Work & "\htmlsitemap_" & htmlSite & ".html", shown)
            Assert.True(Find(Of Button)(main, "cmdStartCrawl").Enabled)
            Assert.False(Find(Of Button)(main, "cmdStopCrawl").Enabled)
        Finally
            Gui.Close(main)
        End Try
        ' Seven pages are expected. private/plans.html is included because these sites do not use
        ' robots, and skip.html because nothing excludes it. missing.html is left out because a
        ' 404 is reported and not stored.
        Dim pages As String() = Urls("index.html", "about.html", "news/tide.html", "private/plans.html", "skip.html", "survey.doc", "report.pdf")
        Assert.Equal(pages, Stored(xmlSite))
        Assert.Equal(pages, Stored(htmlSite))
        Assert.Empty(Stored(idle))
        ' For a root-level page, the folder column holds Host. A page under news/ gets "News"
        ' instead (see the next rows).
        Assert.Equal("Harbour Home|Boats and tides of the harbour|Welcome to the harbour Tides,|" & Site.Host, Row(xmlSite, Site.Root & "index.html"))
        Assert.Equal("Harbour Home|A short summary of the harbour|Welcome to the harbour Tides,|" & Site.Host, Row(htmlSite, Site.Root & "index.html"))
        ' The tide page has no description, so its second field is empty.
        Assert.Equal("Tide Tables||High water at noon, low water|News", Row(xmlSite, Site.Root & "news/tide.html"))
        Assert.True(System.IO.File.Exists(Path.Combine(Work, "Harbour.xml")))
        Assert.True(System.IO.File.Exists(Path.Combine(Work, "htmlsitemap_" & htmlSite & ".html")))
        Assert.False(System.IO.File.Exists(Path.Combine(Work, "htmlsitemap_" & xmlSite & ".html")))
        Assert.False(System.IO.File.Exists(Path.Combine(Work, "Harbour Summary.xml")))
        Dim folders = TestDb.Query("SELECT folder FROM tblFolderAlias WHERE site_id = @p0 ORDER BY folder", xmlSite).Rows.Cast(Of DataRow)().Select(Function(r) r("folder").ToString())
        ' The crawl records one alias per folder: Host for the root, and capitalised names for the
        ' subfolders.
        Assert.Equal({Site.Host, "News", "Private"}, folders.ToArray())
        ' ToString on an unset last_crawled gives "", so an empty string marks a site that was
        ' never crawled.
        Dim crawled = TestDb.Query("SELECT recid, last_crawled FROM tblDefineSite").Rows.Cast(Of DataRow)().ToDictionary(Function(r) CInt(r("recid")), Function(r) r("last_crawled").ToString())
        Assert.NotEqual("", crawled(xmlSite))
        Assert.NotEqual("", crawled(htmlSite))
        Assert.Equal("", crawled(idle))
        ' The log and error files are named after the site's recid and written to Work.
        Assert.Contains("Page grabbed: " & Site.Root & "about.html (", System.IO.File.ReadAllText(Path.Combine(Work, "logging_" & xmlSite & ".txt")))
        Assert.Contains(Site.Root & "missing.html referenced from URL : " & Site.Root & "index.html", System.IO.File.ReadAllText(Path.Combine(Work, "error_" & xmlSite & ".txt")))
    End Sub

    <Fact>
    Public Sub SetUpPanelStartCrawlsOnlyThatSite()
        Dim other As Integer = NewCrawlSite("Harbour")
        Dim id As Integer = NewCrawlSite("Quay")
        Dim main As frmMain = Gui.OpenMain()
        Try
            Find(Of Button)(main, "cmdSiteManager").PerformClick()
            Dim sites As ListView = Find(Of ListView)(main, "lstSites")
            ' Selecting the row and then raising the protected OnDoubleClick through reflection
            ' opens the site's set-up panel, as a user's double-click would. Any message boxes
            ' raised on the way are answered.
            sites.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "Quay").Selected = True
            Gui.AnswerMessageBoxes(Sub() GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(sites, {EventArgs.Empty}))
            Find(Of Button)(main, "cmdStart").PerformClick()
            WaitFor(main, "OK Crawling Finished")
            Assert.Contains("OK XML site map created : " & Work & "\Quay.xml", Lines(main))

            ' The site opened again: "Display XML Site Map" shows the map's lines.
            Dim display As Button = Find(Of Button)(OpenSite(main, "Quay"), "cmdDisplaySiteMap")
            ' Button.PerformClick does nothing while the button cannot be selected, so its tab
            ' page is shown first.
            ShowTab(display)
            display.PerformClick()
            Dim map As String() = System.IO.File.ReadAllLines(Path.Combine(Work, "Quay.xml"))
            ' Only as many text box lines as the map has are compared, so any text after the map
            ' does not matter.
            Assert.Equal(map, Find(Of TextBox)(main, "txtResults").Lines.Take(map.Length).ToArray())
        Finally
            Gui.Close(main)
        End Try
        ' Quay is crawled in full, giving the same seven pages as the first test. Harbour was
        ' never started.
        Assert.Equal(7, Stored(id).Length)
        Assert.Empty(Stored(other))
    End Sub

    <Fact>
    Public Sub StopEndsTheRunningCrawlAndResetsTheButtons()
        Dim id As Integer = NewCrawlSite("Harbour")
        ' A crawlinterval of 1000, instead of the usual 0, keeps the crawl running long enough to
        ' be stopped part-way through.
        TestDb.Exec("UPDATE tblDefineSite SET crawlinterval = 1000 WHERE recid = @p0", id)
        Dim main As frmMain = Gui.OpenMain()
        Try
            MenuItem(main, "StartCrawlToolStripMenuItem").PerformClick()
            ' finished is False here, because the buttons stay swapped while the crawl runs.
            WaitFor(main, "OK URL: " & Site.Root & "index.html", False)
            Assert.False(Find(Of Button)(main, "cmdStartCrawl").Enabled)
            Assert.True(Find(Of Button)(main, "cmdStopCrawl").Enabled)

            MenuItem(main, "StopCrawlToolStripMenuItem").PerformClick()

            ' The buttons and menu items are checked without pumping messages, so Stop must reset
            ' them before returning.
            Assert.True(Find(Of Button)(main, "cmdStartCrawl").Enabled)
            Assert.False(Find(Of Button)(main, "cmdStopCrawl").Enabled)
            Assert.True(MenuItem(main, "StartCrawlToolStripMenuItem").Enabled)
            Assert.False(MenuItem(main, "StopCrawlToolStripMenuItem").Enabled)
            Dim shown As String() = Lines(main)
            ' After 2.5 seconds of pumping, the list must not have changed. This shows the stopped
            ' worker reports nothing more.
            Gui.Pump(2500)
            Assert.Equal(shown, Lines(main))
            Assert.DoesNotContain("OK Crawling Finished", shown)
        Finally
            Gui.Close(main)
        End Try
        ' Fewer than three stored pages and an unset last_crawled both show the crawl ended early.
        Assert.True(Stored(id).Length < 3)
        Assert.Equal("", TestDb.Query("SELECT last_crawled FROM tblDefineSite WHERE recid = @p0", id).Rows(0)(0).ToString())
    End Sub

    <Fact>
    Public Sub CrawlCommandCrawlsBuildsTheMapsAndEnds()
        Dim id As Integer = NewCrawlSite("Harbour")
        TestDb.Exec("UPDATE tblDefineSite SET activehtmlsitemap = 1 WHERE recid = @p0", id)
        ' The program with the tests' own settings; its libraries come from the tests' folder.
        System.IO.File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "valmerex.exe"), Path.Combine(Work, "valmerex.exe"))
        ' The executable and the tests' configuration file are copied side by side into Work, so
        ' the program started there reads the tests' settings.
        System.IO.File.Copy(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile, Path.Combine(Work, "valmerex.exe.config"))
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(Work, "valmerex.exe") & """ crawl")
        ' UseShellExecute must be False for standard error redirection and for setting
        ' EnvironmentVariables.
        info.UseShellExecute = False
        info.WorkingDirectory = Work
        info.RedirectStandardError = True
        ' MONO_PATH makes the program load its libraries from the tests' folder, since only the
        ' exe and its config were copied.
        info.EnvironmentVariables("MONO_PATH") = AppDomain.CurrentDomain.BaseDirectory
        Using program As Process = Process.Start(info)
            ' Standard error is read asynchronously before waiting for exit, so a full pipe cannot
            ' block the child process. Its text becomes the failure message if the exit code is
            ' not 0.
            Dim errors As Threading.Tasks.Task(Of String) = program.StandardError.ReadToEndAsync()
            Assert.True(program.WaitForExit(60000))
            Assert.True(program.ExitCode = 0, errors.Result)
        End Using
        Assert.Equal(7, Stored(id).Length)
        Assert.True(System.IO.File.Exists(Path.Combine(Work, "Harbour.xml")))
        Assert.True(System.IO.File.Exists(Path.Combine(Work, "htmlsitemap_" & id & ".html")))
        Assert.NotEqual("", TestDb.Query("SELECT last_crawled FROM tblDefineSite WHERE recid = @p0", id).Rows(0)(0).ToString())
    End Sub

    <Fact>
    Public Sub SiteWithoutRootPageIsReportedAndNothingStored()
        Dim id As Integer = NewCrawlSite("Harbour")
        ' Clearing rootpage makes the site invalid.
        TestDb.Exec("UPDATE tblDefineSite SET rootpage = '' WHERE recid = @p0", id)
        ' A site after it in a run of all sites is still crawled.
        Dim news As Integer = NewCrawlSite("News")
        TestDb.Exec("UPDATE tblDefineSite SET rootpage = @p1 WHERE recid = @p0", news, Site.Root & "news/tide.html")

        ' Crawl(0) runs every active site. The invalid site is reported first, and the News site
        ' after it is still crawled.
        Dim shown As List(Of String) = Crawl(0)

        Assert.Equal("False Site is not set up correctly - no root site or root page", shown(0))
        Assert.Equal(Urls("news/tide.html"), Fetched(shown))
        Assert.Empty(Stored(id))
        Assert.Equal(Urls("news/tide.html"), Stored(news))
    End Sub

    ''' <summary>
    ''' news/latest.html links tide.html, then its own folder, whose address begins tide.html's,
    ''' then tide.html with a session id after its first parameter; its description has an
    ''' apostrophe. The excluded folders end in a line break.
    ''' </summary>
    <Fact>
    Public Sub FolderLinksSessionIdsAndApostrophesAreCrawledAsWritten()
        Dim id As Integer = NewCrawlSite("News")
        ' The excluded folder is followed by a line break, as it would be after an edit in a
        ' multi-line text box.
        TestDb.Exec("UPDATE tblDefineSite SET rootpage = @p1, excludedirectories = @p2 WHERE recid = @p0", id, Site.Root & "news/latest.html", "/private/" & vbLf)

        Crawl(id)

        ' The folder link is stored as "news/". The link carrying a session id is stored as
        ' "news/tide.html?page=2", alongside plain tide.html.
        Assert.Equal(Urls("news/", "news/latest.html", "news/tide.html", "news/tide.html?page=2"), Stored(id))
        ' Split field 1 is the description, which must keep its apostrophe intact through the
        ' insert.
        Assert.Equal("The harbour's latest news", Row(id, Site.Root & "news/latest.html").Split("|"c)(1))
    End Sub

    <Fact>
    Public Sub AFailedPageAfterAGoodOneIsNotTakenForOk()
        Dim fetch As New clsGetURL("", "", "", False)
        ' A good fetch sets StatusCode to OK. The failed fetch that follows must replace it and
        ' not leave OK behind.
        Assert.NotEqual("", fetch.getPage(Site.Root & "index.html", "", "site map crawler", 0))
        Assert.Equal(Net.HttpStatusCode.OK, fetch.StatusCode)
        fetch.getPage(Site.Root & "missing.html", "", "site map crawler", 0)
        Assert.NotEqual(Net.HttpStatusCode.OK, fetch.StatusCode)
    End Sub

    <Fact>
    Public Sub ALongTitleIsCutBeforeItsQuotesAreDoubled()
        Dim id As Integer = NewCrawlSite("Harbour")
        ' Doubled, the quote would stand at characters 254 and 255 of the title.
        Call New clsLinksSiteMap().SaveLinks(Site.Root & "long.html", 100, id, New String("t"c, 253) & "'s tide tables", "", "", "")

        ' The stored title is 254 characters: the 253 "t"s and one apostrophe. This means it was
        ' cut to 254 first, and the apostrophe still reached the column intact.
        Assert.Equal(New String("t"c, 253) & "'", Row(id, Site.Root & "long.html").Split("|"c)(0))
    End Sub

    <Fact>
    Public Sub ClosingTheWindowStopsARunningCrawl()
        Dim id As Integer = NewCrawlSite("Harbour")
        TestDb.Exec("UPDATE tblDefineSite SET crawlinterval = 1000 WHERE recid = @p0", id)
        Dim main As frmMain = Gui.OpenMain()
        MenuItem(main, "StartCrawlToolStripMenuItem").PerformClick()
        WaitFor(main, "OK URL: " & Site.Root & "index.html", False)
        ' The running worker is read from the private _Worker field through reflection, so the
        ' test can check it once the window has gone.
        Dim worker As clsWorkerCrawler = CType(GetType(frmMain).GetField("_Worker", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(main), clsWorkerCrawler)

        ' Exit is clicked inside AnswerMessageBoxes so any confirmation box is answered. The
        ' worker must be completed by the time the click returns.
        Gui.AnswerMessageBoxes(Sub() Find(Of Button)(main, "cmdExit").PerformClick())

        Assert.True(worker.IsCompleted)
        Assert.True(Stored(id).Length < 3)
    End Sub

    <Fact>
    Public Sub LinkedPdfAndWordDocumentsAreIndexedWithTextAndTitle()
        Dim id As Integer = NewCrawlSite("Harbour")
        ' Extract start is 0 and length is 200, so document text is cut to 200 characters.
        TestDb.Exec("UPDATE tblDefineSite SET start_of_extract = 0, length_of_extract = 200 WHERE recid = @p0", id)

        Crawl(id)

        ' For the PDF, the title comes from the document information and the page text lands in
        ' the description field, leaving the extract empty.
        Assert.Equal("Harbour Report|Tide report for the harbour||" & Site.Host, Row(id, Site.Root & "report.pdf"))
        Dim doc As String() = Row(id, Site.Root & "survey.doc").Split("|"c)
        Assert.Equal("Harbour Survey Notes", doc(0))
        Assert.Contains("The first paragraph describes the northern pier.", doc(1))
        ' The Word document's text is longer than 200 characters, so the description is exactly
        ' the 200 set for this site.
        Assert.Equal(200, doc(1).Length)
        Assert.Equal({"", Site.Host}, doc.Skip(2).ToArray())
        ' Downloaded documents are removed once their text has been read.
        Assert.Empty(Directory.GetFiles(Path.Combine(Work, "downloads")))
    End Sub

    ''' <summary>
    ''' robots.txt disallows /private/; the index also links to ABOUT.html (a second spelling of
    ''' about.html), skip.html, news/, map.zip, report.pdf, missing.html and a page on another host.
    ''' Each exclusion box holds two lines, as Mono's text box (LF) or Windows' (CRLF) gives them.
    ''' </summary>
    <Fact>
    Public Sub RobotsExclusionsAndOutsideLinksAreNotFollowedAndA404IsReported()
        Dim id As Integer = NewCrawlSite("Harbour")
        ' Directory and file exclusions are separated by LF, and extensions by CRLF. Both line
        ' endings must split into two entries.
        TestDb.Exec("UPDATE tblDefineSite SET userobots = 1, excludedirectories = @p1, excludedfiles = @p2, excludefileextensions = @p3 WHERE recid = @p0", _
                    id, "/other/" & vbLf & "/news/", "other.html" & vbLf & "skip.html", "zip" & vbCrLf & "pdf")

        Dim shown As List(Of String) = Crawl(id)

        ' Fetch order is not checked, so the fetched list is sorted first. skip.html and
        ' missing.html are requested but not stored. ABOUT.html, news/, map.zip, report.pdf and
        ' private/ are never requested.
        Assert.Equal(Urls("index.html", "about.html", "skip.html", "missing.html", "survey.doc"), Fetched(shown).OrderBy(Function(u) u, StringComparer.Ordinal).ToArray())
        ' Only pages that were fetched, allowed and found are stored.
        Assert.Equal(Urls("index.html", "about.html", "survey.doc"), Stored(id))
        Assert.Contains("False Error : " & Site.Root & "missing.html Page not found", shown)
        Assert.Contains("True Crawling Finished for " & Site.Root & "index.html - please wait while files are created and saved", shown)
    End Sub

    <Fact>
    Public Sub ARobotsFileThatCanNotBeFetchedIsReported()
        Dim id As Integer = NewCrawlSite("Harbour")
        ' A free port with no server behind it makes the request for robots.txt fail.
        Dim nowhere As String = "http://127.0.0.1:" & Servers.FreePort() & "/"
        TestDb.Exec("UPDATE tblDefineSite SET userobots = 1, rootsite = @p1, rootpage = @p2 WHERE recid = @p0", id, nowhere, nowhere & "index.html")

        Dim shown As List(Of String) = Crawl(id)

        Assert.Contains(shown, Function(s) s.StartsWith("False Error : " & nowhere & "robots.txt "))
    End Sub

    <Fact>
    Public Sub WithoutRobotsAndCaseSensitiveEverySpellingIsFetched()
        Dim id As Integer = NewCrawlSite("Harbour")
        ' Without robots, private/plans.html is crawled. With casesensitive set, ABOUT.html is
        ' requested as its own URL.
        TestDb.Exec("UPDATE tblDefineSite SET userobots = 0, casesensitive = 1 WHERE recid = @p0", id)

        Dim shown As List(Of String) = Crawl(id)

        Assert.Contains(Site.Root & "private/plans.html", Fetched(shown))
        Assert.Contains(Site.Root & "private/plans.html", Stored(id))
        ' The server has no file under that spelling, so it is reported as not found.
        Assert.Contains("False Error : " & Site.Root & "ABOUT.html Page not found", shown)
    End Sub

End Class
