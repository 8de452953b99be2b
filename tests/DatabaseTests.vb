Imports System.Globalization
Imports System.Windows.Forms
Imports valmerex
Imports Xunit

''' <summary>
''' 003's statements against the SQL Server stand-in, as the main window, the log forms and the
''' ping grid send them.
''' </summary>
Public Class DatabaseTests

    <Fact>
    Public Sub StartPassesTheWriteTestAndTheSiteManagerListsTheSites()
        TestDb.Reset()
        ' Beta is created before Alpha. The site manager still lists Alpha first, so the list is
        ' ordered by name and not by creation.
        Dim beta As Integer = TestDb.NewSite("Beta")
        Dim alpha As Integer = TestDb.NewSite("Alpha")
        ' Alpha is active, scheduled, uses robots, and has crawl and ping times.
        TestDb.Exec("UPDATE tblDefineSite SET active = 1, enable_schedule = 1, timefrom = '23:59', datefrom = '01/01/2030', userobots = 1, last_crawled = '12/01/2026 10:00:00', last_ping = '12/02/2026 11:00:00' WHERE recid = @p0", alpha)
        ' Beta has only the HTML map and an FTP time.
        TestDb.Exec("UPDATE tblDefineSite SET activehtmlsitemap = 1, last_ftp = '12/03/2026 12:00:00' WHERE recid = @p0", beta)
        MainWindow.InFolder(Sub(work)
                                Dim main As frmMain = Gui.OpenMain()
                                Try
                                    ' Opening the main window runs a write test. It must not show
                                    ' a database error.
                                    Assert.DoesNotContain(Gui.Messages, Function(m) m.Contains("Database error"))
                                    Dim check As DataTable = TestDb.Query("SELECT check1 FROM tblCheck")
                                    Assert.Equal(1, check.Rows.Count)
                                    ' The write test leaves exactly one tblCheck row, stamped
                                    ' within two minutes of now.
                                    Assert.True(Math.Abs((CDate(check.Rows(0)(0)) - Now).TotalMinutes) < 2)
                                    ' The fields are name, active, HTML map, schedule, robots,
                                    ' last crawled, last FTP and last ping. Flags show as Yes or
                                    ' No, and unset times show as empty fields.
                                    Assert.Equal({"Alpha|Yes|No|Yes|Yes|12/01/2026 10:00:00||12/02/2026 11:00:00", _
                                                  "Beta|No|Yes|No|No||12/03/2026 12:00:00|"}, MainWindow.Rows(MainWindow.SiteManager(main)))
                                Finally
                                    Gui.Close(main)
                                End Try
                            End Sub)
    End Sub

    <Fact>
    Public Sub LogTableRowsAreListedNewestFirstAndClearEmptiesThem()
        TestDb.Reset()
        ' The older row is written directly in the "yyyyMMdd HH:mm:ss" form. AddToTable must store
        ' the newer row in the same form for ParseExact to succeed.
        TestDb.Exec("INSERT INTO tblLogText (logtype, logtext, logwhen) VALUES ('Older', 'first', '20000101 10:00:00')")
        Dim log As New clsLogTable
        ' The apostrophe in the text checks that quoting works. ErrorMessage must be empty
        ' afterwards.
        log.AddToTable("Newer", "it's second")
        Assert.Equal("", log.ErrorMessage)
        Dim written As Date = Date.ParseExact(TestDb.Query("SELECT logwhen FROM tblLogText WHERE logtype = 'Newer'").Rows(0)(0).ToString(), "yyyyMMdd HH:mm:ss", CultureInfo.InvariantCulture)
        Assert.True(Math.Abs((written - Now).TotalMinutes) < 2)
        MainWindow.InFolder(Sub(work)
                                Dim main As frmMain = Gui.OpenMain()
                                Try
                                    MainWindow.WhileShown(Of frmLogging)(Sub() MainWindow.Find(Of Button)(main, "cmdLogListing").PerformClick(), _
                                                                         Sub(listing)
                                                                             Dim grid As DataGrid = MainWindow.Find(Of DataGrid)(listing, "dgLoggings")
                                                                             ' Row 0 is the newer entry, so listing is newest
                                                                             ' first. Column 0 holds the text and column 1 the
                                                                             ' type.
                                                                             Assert.Equal("it's second", grid(0, 0))
                                                                             Assert.Equal("Newer", grid(0, 1))
                                                                             Assert.Equal("first", grid(1, 0))
                                                                             ' Clear empties the grid's table here, and the
                                                                             ' tblLogText table too (checked after the window
                                                                             ' closes).
                                                                             MainWindow.Find(Of Button)(listing, "cmdClear").PerformClick()
                                                                             Assert.Equal(0, CType(grid.DataSource, DataTable).Rows.Count)
                                                                         End Sub)
                                Finally
                                    Gui.Close(main)
                                End Try
                            End Sub)
        Assert.Equal(0, TestDb.Query("SELECT recid FROM tblLogText").Rows.Count)
    End Sub

    <Fact>
    Public Sub PingGridEditsAreSavedWhenTheFormCloses()
        TestDb.Reset()
        ' Without a name, NewSite creates "Test Site", which the panel and the later checks look
        ' up.
        TestDb.NewSite()
        ' The seeded ping rows are saved here so the Finally block can put them back.
        Dim before As DataTable = TestDb.Query("SELECT recid, name, url FROM tblping ORDER BY name")
        MainWindow.InFolder(Sub(work)
                                Dim main As frmMain = Gui.OpenMain()
                                Try
                                    Dim panel As ctrlSiteSetUp = MainWindow.OpenSite(main, "Test Site")
                                    Dim open As Button = MainWindow.Find(Of Button)(panel, "cmdSetUpPingURLs")
                                    MainWindow.ShowTab(open)
                                    MainWindow.WhileShown(Of frmPing)(Sub() open.PerformClick(), _
                                                                      Sub(ping)
                                                                          Dim grid As DataGridView = MainWindow.Find(Of DataGridView)(ping, "dgPing")
                                                                          Dim table As DataTable = CType(grid.DataSource, DataTable)
                                                                          ' The first row is edited, the second deleted with the Delete key, a row added.
                                                                          grid.Rows(0).Cells(1).Value = True
                                                                          grid.Rows(0).Cells(3).Value = "http://127.0.0.1/ping?sitemap="
                                                                          grid.Rows(1).Selected = True
                                                                          ' ProcessDeleteKey is protected, so reflection is
                                                                          ' used to delete the selected row as the Delete key
                                                                          ' would.
                                                                          GetType(DataGridView).GetMethod("ProcessDeleteKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {Keys.Delete})
                                                                          table.Rows.Add(Nothing, 0, "Added", "http://127.0.0.1/added?sitemap=")
                                                                          ' Moving the current cell to another row ends the
                                                                          ' edit in progress before the form is closed.
                                                                          grid.CurrentCell = grid.Rows(1).Cells(2)
                                                                          MainWindow.Find(Of Button)(ping, "cmdClose").PerformClick()
                                                                      End Sub)
                                Finally
                                    Gui.Close(main)
                                End Try
                            End Sub)
        Dim after As DataTable = TestDb.Query("SELECT recid, ping, name, url FROM tblping ORDER BY name")
        Try
            ' Two rows remain: the added one, and the first seed row, which was edited. The other
            ' seed row was deleted.
            Assert.Equal(2, after.Rows.Count)
            Assert.Equal("Added", after.Rows(0)("name"))
            ' The edited row keeps its recid, so it was updated in place and not re-inserted.
            Assert.Equal(before.Rows(0)("recid"), after.Rows(1)("recid"))
            Assert.True(CBool(after.Rows(1)("ping")))
            Assert.Equal("http://127.0.0.1/ping?sitemap=", after.Rows(1)("url"))
        Finally
            ' The seed rows go back as they were.
            TestDb.Exec("DELETE FROM tblping")
            For Each row As DataRow In before.Rows
                TestDb.Exec("INSERT INTO tblping (ping, name, url) VALUES (0, @p0, @p1)", row("name"), row("url"))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub PingGridThatCouldNotBeReadIsReportedAndStillCloses()
        TestDb.Reset()
        ' Renaming the table makes the form's read fail. The Finally block renames it back
        ' whatever happens.
        TestDb.Exec("ALTER TABLE tblping RENAME TO tblping_away")
        Try
            Dim ping As New frmPing
            Gui.AnswerMessageBoxes(Sub() ping.Show())
            Assert.Contains(Gui.Messages, Function(m) m.StartsWith("Error: Error in displaying ping data"))
            Gui.Close(ping)
            ' Even after the read error, closing must dispose the form.
            Assert.True(ping.IsDisposed)
        Finally
            TestDb.Exec("ALTER TABLE tblping_away RENAME TO tblping")
        End Try
    End Sub

    <Fact>
    Public Sub RefusedStatementComesBackAsErrorMessageAndTheNextStillWorks()
        TestDb.Reset()
        TestDb.NewSite()
        ' A failed statement returns 0 affected rows and puts the database's message, naming the
        ' table, in errorMessage.
        Assert.Equal(0, dbHelper.ExecuteSQL("UPDATE tblNoSuchTable SET x = 1"))
        Assert.Contains("tblNoSuchTable", dbHelper.errorMessage)
        Dim refused As DataTable = dbHelper.DataTable("SELECT nosuchcolumn FROM tblDefineSite")
        Assert.Contains("nosuchcolumn", dbHelper.errorMessage)
        ' A refused query gives an empty table instead of Nothing.
        Assert.Equal(0, refused.Rows.Count)
        Dim sites As DataTable = dbHelper.DataTable("SELECT sitename FROM tblDefineSite")
        ' A successful call clears errorMessage, so an earlier error does not linger.
        Assert.Equal("", dbHelper.errorMessage)
        Assert.Equal("Test Site", sites.Rows(0)("sitename"))
    End Sub

End Class
