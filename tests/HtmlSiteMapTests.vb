Imports System.Drawing
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports valmerex
Imports Xunit

''' <summary>
''' Tests the HTML site map from end to end. Each test builds a site in the test database with the
''' same five pages and its own temporary output folder. It sets options by SQL or through the
''' program's forms, then makes the map. Finally it checks the files written, the names registered
''' in tblfilenameshtml and the order of texts in the written HTML.
''' </summary>
Public Class HtmlSiteMapTests

    ''' <summary>
    ''' Pages as the crawl saves them: url, title, meta description, extract and folder.
    ''' </summary>
    Private Shared ReadOnly Pages As String()() = {
        New String() {"http://www.example.com/", "9 lives", "Front page", "", ""},
        New String() {"http://www.example.com/docs/b.html", "Beta & guide", "Second guide", "", "Docs"},
        New String() {"http://www.example.com/docs/a.html", "Alpha guide", "First guide", "", "Docs"},
        New String() {"http://www.example.com/downloads/s.html", "Setup file", "Installer", "", "Downloads"},
        New String() {"http://www.example.com/news/n.html", "Launch", "News item", "Today we launch", "News"}}

    ''' <summary>
    ''' A fresh site whose HTML map goes to its own empty folder as map.html, with no upload, and
    ''' whose pages are saved through the crawl's own calls.
    ''' </summary>
    Private Shared Function NewMapSite(ByVal folder As String) As Integer
        TestDb.Reset()
        Dim site As Integer = TestDb.NewSite()
        Directory.CreateDirectory(folder)
        ' The base name map.html is what multi-page layouts build their letter pages from
        ' (mapa.html, mapnos.html), and setting ftpsitemap to 0 keeps the map from being uploaded.
        TestDb.Exec("UPDATE tblDefineSite SET outputfolder = @p0, htmlsitemapfilename = 'map.html', ftpsitemap = 0 WHERE recid = @p1", folder, site)
        Dim links As New clsLinksSiteMap
        ' The front page has an empty folder, so it forms the unnamed category: it is listed as
        ' "=" in the alias dialog and headed "Main" once that name is set.
        For Each page As String() In Pages
            links.SaveLinks(page(0), 100, site, page(1), page(2), page(3), page(4))
            links.SaveLinksFolder(page(4), site)
        Next
        Return site
    End Function

    ''' <summary>
    ''' The path is unique, but the folder is not created here; NewMapSite creates it.
    ''' </summary>
    Private Shared Function NewFolder() As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
    End Function

    ''' <summary>
    ''' Makes the map as the crawl's HTML pass does (clear the file list, then create) and returns
    ''' the lines shown in the crawl list.
    ''' </summary>
    Private Shared Function CreateMap(ByVal site As Integer) As List(Of String)
        Dim shown As New List(Of String)
        ' The file list is cleared before creating, so Registered afterwards sees only the files
        ' written by this run.
        Call New clsFTP().DeleteHTMLFilesInTable(site)
        Dim map As New clsHTMLSiteMap
        ' The handler records the Boolean and the text joined by a space, so a successful run
        ' gives "True HTML site map created : " followed by the map path.
        AddHandler map.DisplayURL, Sub(text As String, state As Boolean) shown.Add(state & " " & text)
        map.CreateHTMLSiteMap(site)
        Return shown
    End Function

    Private Shared Function Registered(ByVal site As Integer) As String()
        ' The names are sorted so that tests can compare them with an expected array without
        ' depending on row order.
        Return TestDb.Query("SELECT filename FROM tblfilenameshtml WHERE site_id = @p0", site).Rows.Cast(Of DataRow)().Select(Function(r) r("filename").ToString()).OrderBy(Function(f) f).ToArray()
    End Function

    ''' <summary>
    ''' Each text must follow the one before it in the page; a text starting with "!" must be absent.
    ''' </summary>
    Private Shared Sub AssertInOrder(ByVal page As String, ByVal order As String)
        ' Each search starts one character past the previous match. A repeated text such as
        ' "<td>&nbsp;</td>" therefore has to occur again later in the page, not just once. A text
        ' that is missing gives -1, which is never greater than last, so the assertion fails.
        ' Texts marked "!" are checked against the whole page and do not move last.
        Dim last As Integer = -1
        For Each text As String In order.Split("|"c)
            If text.StartsWith("!") Then
                Assert.DoesNotContain(text.Substring(1), page)
            Else
                Dim at As Integer = page.IndexOf(text, last + 1, StringComparison.Ordinal)
                Assert.True(at > last, text & " out of order in " & page)
                last = at
            End If
        Next
    End Sub

    Private Shared Function Find(ByVal parent As Control, ByVal name As String) As Object
        ' The search takes in nested controls, and Single throws if the name matches no control or
        ' more than one. Returning Object lets callers use late binding for PerformClick, Checked
        ' or Text without a cast.
        Return parent.Controls.Find(name, True).Single()
    End Function

    ''' <summary>
    ''' Raises a control's own event (OnClick, OnDoubleClick) as a mouse click would.
    ''' </summary>
    Private Shared Sub Raise(ByVal control As Control, ByVal handler As String)
        ' GetMethod is called on Control, but Invoke dispatches virtually. An override such as a
        ' check box's OnClick, which toggles it, therefore runs just as it would for a real click.
        GetType(Control).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    Private Shared Function Controls(ByVal parent As Control) As IEnumerable(Of Control)
        ' Lists each control before its own children, depth first, so buttons nested inside panels
        ' of a dialog are found as well.
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Controls(c)))
    End Function

    ''' <summary>
    ''' Clicks an unticked check box or option button, which ticks it as a mouse click would.
    ''' </summary>
    Private Shared Sub Tick(ByVal box As Object)
        Raise(box, "OnClick")
        ' A check box that was already ticked would be unticked by the click, so this assertion
        ' also checks the precondition.
        Assert.True(box.Checked)
    End Sub

    ''' <summary>
    ''' Selects the row of a list with the given text and clicks it.
    ''' </summary>
    Private Shared Sub ClickRow(ByVal list As ListView, ByVal text As String)
        ' The row is selected before the click so that the list's click handler finds it selected.
        ' Single throws if no row or several rows have the text.
        list.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = text).Selected = True
        Raise(list, "OnClick")
    End Sub

    Private Shared Function Rows(ByVal list As ListView) As String()
        ' Each row is turned into "text=first subitem", for example "Table border width=2". Every
        ' item must therefore have at least one subitem.
        Return list.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & "=" & i.SubItems(1).Text).ToArray()
    End Function

    ''' <summary>
    ''' The name is bracketed because Step is a keyword in Visual Basic.
    ''' </summary>
    Private Shared Function [Step](ByVal formType As String, ByVal action As Action(Of Form)) As KeyValuePair(Of String, Action(Of Form))
        Return New KeyValuePair(Of String, Action(Of Form))(formType, action)
    End Function

    ''' <summary>
    ''' Runs open and, while it runs, hands each dialog named in steps, in turn, to its step as soon
    ''' as it is shown. A step may itself open the next dialog, so each step is watched for by a
    ''' timer of its own (a timer does not tick again while its own tick runs).
    ''' </summary>
    Private Shared Sub OnDialogs(ByVal open As Action, ByVal ParamArray steps As KeyValuePair(Of String, Action(Of Form))())
        ' Steps are taken in the order their dialogs are expected to appear. A dialog of the right
        ' type that appears out of turn is not handled.
        Dim pending As New Queue(Of KeyValuePair(Of String, Action(Of Form)))(steps)
        Dim timers As New List(Of Timer)
        ' An exception thrown inside a tick handler would surface in whichever message loop is
        ' running. It is kept here and thrown again after open returns.
        Dim failure As Exception = Nothing
        ' The lambda is declared first so that it can call itself to start the watcher for the
        ' following step.
        Dim watch As Action = Nothing
        watch = Sub()
                    Dim timer As New Timer()
                    timers.Add(timer)
                    timer.Interval = 100
                    AddHandler timer.Tick, Sub(sender As Object, e As EventArgs)
                                               ' Only the step at the head of the queue is looked
                                               ' for. Each timer stops before the next watcher
                                               ' starts, so only one timer is active at a time and
                                               ' Peek never meets an empty queue. Among visible
                                               ' forms of that type, the one opened last is taken.
                                               Dim form As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = pending.Peek().Key)
                                               If form Is Nothing Then Return
                                               timer.Stop()
                                               Dim action As Action(Of Form) = pending.Dequeue().Value
                                               ' The next watcher starts before the action runs.
                                               ' The action may open a modal dialog, which blocks
                                               ' inside its own message loop, and the new timer
                                               ' still ticks there.
                                               If pending.Count > 0 Then watch()
                                               Try
                                                   action(form)
                                               Catch ex As Exception
                                                   ' The dialog is cancelled and closed so that any
                                                   ' modal call that showed it returns, letting open
                                                   ' and the steps still waiting finish.
                                                   failure = New Exception(form.GetType().Name, ex)
                                                   form.DialogResult = DialogResult.Cancel
                                                   form.Close()
                                               End Try
                                           End Sub
                    timer.Start()
                End Sub
        ' Watching starts before open, because open itself may block on a modal dialog.
        If pending.Count > 0 Then watch()
        open()
        ' The pause gives dialogs that are not modal, and their timers, time to be found and
        ' handled before the timers are disposed.
        Gui.Pump(200)
        For Each timer As Timer In timers
            timer.Dispose()
        Next
        If failure IsNot Nothing Then Throw failure
        ' A step whose dialog never appeared stays in the queue and fails the test here.
        Assert.Empty(pending)
    End Sub

    ''' <summary>
    ''' Each row gives the layout, whether folders head their links, the link sort, the folder sort,
    ''' the files expected (the first one is read) and the texts expected in order. With folders,
    ''' pages go by folder initial: Docs and Downloads go to mapd and News to mapn, while the empty
    ''' folder goes to mapnos. Without folders, pages go by title initial: Alpha, Beta, Launch and
    ''' Setup go to a, b, l and s, and "9 lives" goes to mapnos. The HTML encodes "&amp;" as
    ''' "&amp;amp;".
    ''' </summary>
    <Theory>
    <InlineData("Default Vertical List", 1, "Alphabetic Sort A-Z", "Alphabetic Sort A-Z", "map.html", "9 lives|Docs<|Alpha guide|Beta &amp; guide|Downloads<|Setup file|News<|Launch")>
    <InlineData("Default Vertical List", 0, "Alphabetic Sort Z-A", "Alphabetic Sort A-Z", "map.html", "Setup file|Launch|Beta &amp; guide|Alpha guide|9 lives|!Docs<")>
    <InlineData("2-col vertical table", 1, "Alphabetic Sort A-Z", "Alphabetic Sort Z-A", "map.html", "News<|Launch|Downloads<|Setup file|Docs<|Alpha guide|Beta &amp; guide|9 lives")>
    <InlineData("Multi-page A-Z, 2-col", 1, "Alphabetic Sort Z-A", "Alphabetic Sort Z-A", "mapd.html,mapn.html,mapnos.html", "Downloads<|Setup file|Docs<|Beta &amp; guide|Alpha guide|!Launch")>
    <InlineData("Multi-page A-Z, 2-col", 0, "Alphabetic Sort A-Z", "Alphabetic Sort A-Z", "mapnos.html,mapa.html,mapb.html,mapl.html,maps.html", "<td valign=""top""><font face="""" size="""" color=""""></font></td>|9 lives|!Alpha guide")>
    <InlineData("Multi-page A-Z, vertical list", 1, "Alphabetic Sort A-Z", "Alphabetic Sort Z-A", "mapd.html,mapn.html,mapnos.html", "Downloads<|Setup file|Docs<|Alpha guide|Beta &amp; guide")>
    <InlineData("Multi-page A-Z, vertical list", 0, "Alphabetic Sort Z-A", "Alphabetic Sort A-Z", "mapa.html,mapb.html,mapl.html,mapnos.html,maps.html", "Alpha guide|!Docs<|!Beta &amp; guide")>
    Public Sub EachLayoutWritesItsPagesInOrderAndRegistersEveryOne(ByVal format As String, ByVal categories As Integer, ByVal sortLinks As String, ByVal sortCategories As String, ByVal files As String, ByVal order As String)
        Dim folder As String = NewFolder()
        Dim site As Integer = NewMapSite(folder)
        TestDb.Exec("UPDATE tblDefineSite SET formattype = @p0, categories = @p1, sortlinks = @p2, sortcategories = @p3, stylesheet = 'http://www.example.com/map.css' WHERE recid = @p4", _
                    format, categories, sortLinks, sortCategories, site)
        Dim names As String() = files.Split(","c)
        ' More than one expected file means a multi-page layout; single-page layouts write only
        ' map.html.
        Dim multiPage As Boolean = names.Length > 1
        ' A letter page left from an earlier map.
        If multiPage Then File.WriteAllText(Path.Combine(folder, "mapq.html"), "old")

        Dim shown As List(Of String) = CreateMap(site)

        ' Exactly one line is reported, even for multi-page layouts, and it names map.html joined
        ' to the folder with a backslash.
        Assert.Equal({"True HTML site map created : " & folder & "\map.html"}, shown.ToArray())
        Assert.Equal(names.OrderBy(Function(n) n).ToArray(), Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n).ToArray())
        ' The registered names are full paths, one per file written, including every letter page.
        Assert.Equal(names.Select(Function(n) folder & "\" & n).OrderBy(Function(f) f).ToArray(), Registered(site))
        Dim page As String = File.ReadAllText(Path.Combine(folder, names(0)))
        ' With no DOCTYPE option set, the page opens directly with the html and head tags.
        Assert.StartsWith("<html>" & vbCrLf & "<head>", page)
        Assert.Contains("<link rel=""stylesheet"" type=""text/css"" href=""http://www.example.com/map.css"" />", page)
        AssertInOrder(page, order)
        If multiPage Then
            ' The letter bar links exactly the letters that have a page, and "#" the "nos" page.
            For Each letter As Char In "abcdefghijklmnopqrstuvwxyz"
                If names.Contains("map" & letter & ".html") Then
                    Assert.Contains("<a href=""map" & letter & ".html"">&nbsp;" & Char.ToUpper(letter) & "&nbsp;</a>", page)
                Else
                    Assert.DoesNotContain("map" & letter & ".html", page)
                End If
            Next
            Assert.Contains("<a href=""mapnos.html"">&nbsp;#&nbsp;</a>", page)
        End If
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub NoPagesOrNoOutputFolderWriteAndRegisterNothing()
        ' With no pages the map is still reported, but nothing is written or registered.
        Dim folder As String = NewFolder()
        ' This site gets no pages, so the map has nothing to list.
        TestDb.Reset()
        Dim site As Integer = TestDb.NewSite()
        Directory.CreateDirectory(folder)
        TestDb.Exec("UPDATE tblDefineSite SET outputfolder = @p0, htmlsitemapfilename = 'map.html' WHERE recid = @p1", folder, site)
        Assert.Equal({"True HTML site map created : " & folder & "\map.html"}, CreateMap(site).ToArray())
        Assert.Empty(Directory.GetFiles(folder))
        Assert.Empty(Registered(site))

        ' With the output folder gone the writes fail and are logged, and nothing is registered.
        site = NewMapSite(folder)
        ' The pages have been saved, but the folder is removed before the map is made, so each
        ' write fails.
        Directory.Delete(folder)
        CreateMap(site)
        ' Making the map does not create the missing folder again.
        Assert.False(Directory.Exists(folder))
        Assert.Empty(Registered(site))
        Assert.NotEmpty(TestDb.Query("SELECT recid FROM tblLogText WHERE logtype = 'Error in saving text to sitemap [clsSiteMap, AddText]'").Rows)

        ' A site with no row keeps the default formats.
        Assert.Null(New clsFormat(site + 1).formatType)
        Assert.Equal(0, New clsOtherFormating(site + 1).TableCellPadding)
    End Sub

    ''' <summary>
    ''' An address shown unlinked in its CSS class stands in its span in the links cell.
    ''' </summary>
    <Theory>
    <InlineData("2-col vertical table", "map.html")>
    <InlineData("Multi-page A-Z, 2-col", "mapa.html")>
    Public Sub UnlinkedAddressWithCssOpensNoCellOfItsOwn(ByVal format As String, ByVal file As String)
        Dim folder As String = NewFolder()
        Dim site As Integer = NewMapSite(folder)
        ' The address is shown (url = 1) but not as a link (urlhyperlink = 0), and it is wrapped
        ' in the CSS class addr.
        TestDb.Exec("UPDATE tblDefineSite SET formattype = @p0, categories = 0, url = 1, urlhyperlink = 0, usecssurl = 1, cssurl = 'addr' WHERE recid = @p1", format, site)

        CreateMap(site)

        Dim page As String = System.IO.File.ReadAllText(Path.Combine(folder, file))
        ' The span holds the address on a line of its own, with CRLF on both sides.
        Assert.Contains("<span class=""addr"">" & vbCrLf & "http://www.example.com/docs/a.html" & vbCrLf & "</span>", page)
        ' Every opening cell tag, with or without attributes, must have a closing tag. The span
        ' therefore sits inside the links cell instead of opening a cell of its own.
        Assert.Equal(Regex.Matches(page, "<td").Count, Regex.Matches(page, "</td>").Count)
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub SetUpPanelChoicesAndTemplateShowInTheMapItsButtonMakes()
        Dim folder As String = NewFolder()
        Dim site As Integer = NewMapSite(folder)
        ' The template marks where the map goes with an HTML comment; the map's table must replace
        ' it.
        Dim template As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".htm")
        File.WriteAllText(template, "<html><body><h1>Our site</h1>" & vbCrLf & "<!--  VALMEREX -->" & vbCrLf & "<p>Footer</p></body></html>")
        TestDb.Exec("UPDATE tblDefineSite SET template = @p0 WHERE recid = @p1", template, site)
        Dim main As frmMain = Gui.OpenMain()
        Try
            ' The site list is opened and the test site is double-clicked to load its settings
            ' into the panel, and then the HTML site map tab is selected.
            Find(main, "cmdSiteManager").PerformClick()
            Dim sites As ListView = Find(main, "lstSites")
            sites.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "Test Site").Selected = True
            Raise(sites, "OnDoubleClick")
            Find(main, "Results").SelectedTab = Find(main, "TabHTMLSiteMap")
            ' Description and URL shown, the URL as the link; the title is always shown.
            Tick(Find(main, "chkDescription"))
            Tick(Find(main, "chkURL"))
            Tick(Find(main, "radURLHyperLink"))
            Dim layout As ComboBox = Find(main, "txtLayout")
            ' Focusing the combo before the change and another control after it follows what a
            ' user does. The pause then lets the queued focus and selection messages run before
            ' the button is clicked.
            layout.Focus()
            layout.SelectedIndex = 2
            Find(main, "cmbSortOrder").Focus()
            Gui.Pump(200)

            ' The confirmation box is answered and recorded, so the click does not block the test.
            Gui.AnswerMessageBoxes(Sub() Find(main, "cmdMakeHTMLSiteMap").PerformClick())

            ' Exactly one message is shown, so making the map raised no error box.
            Assert.Equal({"Message: HTML Site map created for 'Test Site'"}, Gui.Messages.ToArray())
        Finally
            ' Closing the main window in Finally keeps a failed assertion from leaving it open for
            ' later tests.
            Gui.Close(main)
        End Try
        ' The layout forces folders on, so there is a page per folder letter.
        Dim names As String() = {"mapd.html", "mapn.html", "mapnos.html"}
        Assert.Equal(names.Select(Function(n) folder & "\" & n).ToArray(), Registered(site))
        ' Each page is the template with the map's table in place of its marker.
        Dim page As String = File.ReadAllText(Path.Combine(folder, "mapd.html"))
        ' The template text before the marker is kept as it is, and the map's table follows
        ' straight after it.
        Assert.StartsWith("<html><body><h1>Our site</h1>" & vbCrLf & "<table", page)
        ' The template supplies the rest of the page, so the map adds no head section of its own
        ' and the marker is removed.
        AssertInOrder(page, "</table>|<p>Footer</p></body></html>|!<head>|!VALMEREX")
        ' Only the URL is a link; title and description are plain text.
        Dim links = Regex.Matches(page, "<a href=""([^""]+)"">\s*(.*?)\s*</a>", RegexOptions.Singleline).Cast(Of Match)().Where(Function(m) Not m.Groups(1).Value.StartsWith("map"))
        ' Only the Docs and Downloads pages are on mapd. Their link text is the address, in folder
        ' order and then title order.
        Assert.Equal({"http://www.example.com/docs/a.html", "http://www.example.com/docs/b.html", "http://www.example.com/downloads/s.html"}, links.Select(Function(m) m.Groups(2).Value).ToArray())
        AssertInOrder(page, "Docs<|Alpha guide|First guide|Beta &amp; guide|Second guide|Downloads<|Setup file|Installer")
        ' Extracts are not ticked in the panel, so the News extract does not appear.
        Assert.DoesNotContain("Today we launch", File.ReadAllText(Path.Combine(folder, "mapn.html")))
        Directory.Delete(folder, True)
        File.Delete(template)
    End Sub

    <Fact>
    Public Sub FontsAndOtherFormatingDialogsChangeTheNextMap()
        Dim folder As String = NewFolder()
        Dim site As Integer = NewMapSite(folder)
        ' Folders and extracts are both on, so folder headings, the unnamed category name and the
        ' extract ellipsis appear in the map made at the end.
        TestDb.Exec("UPDATE tblDefineSite SET categories = 1, extracts = 1 WHERE recid = @p0", site)
        Dim fonts As String() = TestDb.Query("SELECT fontname FROM tblfontlist ORDER BY fontname").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToArray()

        Dim layout As New frmFormatLayout(site)
        layout.Show()
        Try
            Dim list As ListView = Find(layout, "lstFormat")
            OnDialogs(Sub() ClickRow(list, "Title"),
                      [Step]("frmChangeLayout", Sub(f)
                                                   Dim choice As CheckedListBox = Find(f, "chkFonts")
                                                   ' The dialog lists the fonts of tblfontlist sorted
                                                   ' by name. Arial and Verdana must both be in that
                                                   ' table, or IndexOf gives -1 and the check fails.
                                                   Assert.Equal(fonts, choice.Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray())
                                                   choice.SetItemChecked(Array.IndexOf(fonts, "Arial"), True)
                                                   choice.SetItemChecked(Array.IndexOf(fonts, "Verdana"), True)
                                                   Find(f, "txtSize").Text = "4"
                                                   ' The colour 0x12, 0x34, 0x56 shows later as
                                                   ' COLOR=#123456.
                                                   f.GetType().GetProperty("colorDialog", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f).Color = Color.FromArgb(&H12, &H34, &H56)
                                                   Find(f, "cmdChangeColor").PerformClick()
                                                   Find(f, "cmdUpdate").PerformClick()
                                                   f.Close()
                                               End Sub),
                      [Step]("DialogForm", Sub(f) Controls(f).OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick()))
            OnDialogs(Sub() ClickRow(list, "Folder"),
                      [Step]("frmChangeLayout", Sub(f)
                                                   Tick(Find(f, "chkCssStyle"))
                                                   Find(f, "txtCss").Text = "folderhead"
                                                   Find(f, "cmdUpdate").PerformClick()
                                                   f.Close()
                                               End Sub))
            ' The chosen fonts are joined by commas, followed by SIZE and COLOR, in the row for
            ' Title.
            Assert.Equal({"Title=FONT=Arial,Verdana SIZE=4 COLOR=#123456", "Folder=folderhead"}, Rows(list).Where(Function(r) r.StartsWith("Title") OrElse r.StartsWith("Folder")).ToArray())
        Finally
            layout.Close()
        End Try

        Dim other As New frmOtherFormating(site)
        other.Show()
        Try
            Dim list As ListView = Find(other, "lstFormat")
            ' Each entry gives the row label, the dialog it opens and the value typed. Every one
            ' of these dialogs, text dialogs included, has its input box named txtSize.
            Dim values As String()() = {
                New String() {"Table border width", "frmChangeSize", "2"},
                New String() {"Table cell width", "frmChangeSize", "4"},
                New String() {"Table cell spacing", "frmChangeSize", "3"},
                New String() {"Blank lines between links", "frmChangeSize", "1"},
                New String() {"Blank lines between categories", "frmChangeSize", "2"},
                New String() {"Category name for unnamed categories", "frmChangeText", "Main"},
                New String() {"WC3 DOCTYPE declaration", "frmChangeTextArea", "<!DOCTYPE html>" & vbCrLf & "<html lang=""en"">" & vbCrLf}}
            For Each value As String() In values
                OnDialogs(Sub() ClickRow(list, value(0)),
                          [Step](value(1), Sub(f)
                                               Find(f, "txtSize").Text = value(2)
                                               Find(f, "cmdChange").PerformClick()
                                           End Sub))
            Next
            ' Clicking a Boolean row flips it, so both rows read True afterwards.
            ClickRow(list, "Include WC3 declaration")
            ClickRow(list, "Display ... after content sample")
            Assert.Equal({"Blank lines between links=1", "Blank lines between categories=2", "Include WC3 declaration=True", "Category name for unnamed categories=Main", _
                          "Table border width=2", "Table cell width=4", "Table cell spacing=3", "Display ... after content sample=True"}, _
                         Rows(list).Where(Function(r) Not r.StartsWith("meta") AndAlso Not r.StartsWith("Content") AndAlso Not r.StartsWith("WC3")).ToArray())
        Finally
            other.Close()
        End Try

        CreateMap(site)

        Dim page As String = File.ReadAllText(Path.Combine(folder, "map.html"))
        ' The DOCTYPE text, including its html tag, replaces the default start of the page, and
        ' the map's head section follows directly.
        Assert.StartsWith("<!DOCTYPE html>" & vbCrLf & "<html lang=""en"">" & vbCrLf & "<head>", page)
        ' The three numbers set in the dialogs land as border 2, cellspacing 3 and cellpadding 4;
        ' the value typed for "Table cell width" becomes cellpadding.
        Assert.Contains("<table border=""2""  cellspacing=""3""  cellpadding=""4"" >", page)
        ' The name "Main" heads the empty folder, and the CSS class set for Folder is used for
        ' every folder heading.
        Assert.Contains("<td valign=""top"" class=""folderhead"">Main</td>", page)
        Assert.Contains("<td valign=""top"" class=""folderhead"">Docs</td>", page)
        Assert.Contains("<font face=""Arial,Verdana"" size=""4"" color=""#123456"">Alpha guide</font>", page)
        ' With the ellipsis option on, the extract is followed by a non-breaking space and four
        ' dots.
        Assert.Contains(">Today we launch&nbsp;....</font>", page)
        ' One blank row after each of the 5 pages and two before each of the 3 later folders.
        Assert.Equal(5 + 2 * 3, Regex.Matches(page, "<tr>\s*<td>&nbsp;</td>\s*</tr>").Count)
        ' After "9 lives" come its one blank row and then the two blank rows before Docs, three in
        ' all.
        AssertInOrder(page, "folderhead"">Main<|9 lives|<td>&nbsp;</td>|<td>&nbsp;</td>|<td>&nbsp;</td>|folderhead"">Docs<")
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' The size dialog only warns about text that is no number; the database refuses it, as SQL
    ''' Server refuses the conversion, and the list goes on showing the stored value. An emptied
    ''' box is 0, as SQL Server converts empty text, and the map is made with it.
    ''' </summary>
    <Fact>
    Public Sub TextInANumberOptionIsRefusedByTheDatabase()
        Dim folder As String = NewFolder()
        Dim site As Integer = NewMapSite(folder)
        ' The border starts at 2, so a refused change can be seen by the row still showing 2.
        TestDb.Exec("UPDATE tblDefineSite SET tableborderwidth = 2 WHERE recid = @p0", site)
        Dim other As New frmOtherFormating(site)
        other.Show()
        Try
            Dim list As ListView = Find(other, "lstFormat")
            Dim before As String() = Rows(list)
            Assert.Contains("Table border width=2", before)
            ' The dialog step runs inside AnswerMessageBoxes, so an error box is closed and
            ' recorded instead of blocking. Each call clears the messages first, so later checks
            ' only see messages from the latest change.
            Dim change As Action(Of String) = Sub(value) Gui.AnswerMessageBoxes(Sub() OnDialogs(Sub() ClickRow(list, "Table border width"),
                                                                                               [Step]("frmChangeSize", Sub(f)
                                                                                                                           Find(f, "txtSize").Text = value
                                                                                                                           Find(f, "cmdChange").PerformClick()
                                                                                                                       End Sub)))
            change("abc")
            Assert.Contains(Gui.Messages, Function(m) m.StartsWith("Error in update: ") AndAlso m.Contains("Conversion failed when converting the nvarchar value 'abc' to data type int."))
            ' After the refused update the list still shows every stored value.
            Assert.Equal(before, Rows(list))
            change("")
            Assert.DoesNotContain(Gui.Messages, Function(m) m.StartsWith("Error in update: "))
            ' Only the border row changes, from 2 to 0, and every other row is unchanged.
            Assert.Equal(before.Select(Function(r) If(r = "Table border width=2", "Table border width=0", r)), Rows(list))
        Finally
            other.Close()
        End Try
        ' The stored value is 0, so the empty text was saved and not refused.
        Assert.Equal(0, TestDb.Query("SELECT tableborderwidth FROM tblDefineSite WHERE recid = @p0", site).Rows(0)(0))
        CreateMap(site)
        Assert.Contains("<table border=""0"" ", File.ReadAllText(Path.Combine(folder, "map.html")))
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub FolderAliasGivenInItsDialogHeadsTheNextMap()
        Dim folder As String = NewFolder()
        Dim site As Integer = NewMapSite(folder)
        ' In this multi-page layout with folders, pages go to letter pages by folder initial, so
        ' an alias can move a folder to another letter page.
        TestDb.Exec("UPDATE tblDefineSite SET formattype = 'Multi-page A-Z, vertical list', categories = 1 WHERE recid = @p0", site)

        Dim aliases As New frmFolderAlias(site)
        aliases.Show()
        Try
            Dim list As ListView = Find(aliases, "lstFolders")
            ' The empty folder is listed first with an empty name, and no folder has an alias yet.
            Assert.Equal({"=", "Docs=", "Downloads=", "News="}, Rows(list))
            OnDialogs(Sub() ClickRow(list, "Docs"),
                      [Step]("frmChangeAlias", Sub(f)
                                                   Dim name As TextBox = Find(f, "txtNewFolderName")
                                                   ' A folder that has no alias opens the dialog with
                                                   ' an empty box.
                                                   Assert.Equal("", name.Text)
                                                   name.Text = "Guides"
                                                   Find(f, "cmdChange").PerformClick()
                                                   Find(f, "cmdClose").PerformClick()
                                               End Sub))
            Assert.Equal({"=", "Docs=Guides", "Downloads=", "News="}, Rows(list))
        Finally
            aliases.Close()
        End Try

        CreateMap(site)

        ' The alias is the heading and picks the letter page.
        Assert.Equal({"mapd.html", "mapg.html", "mapn.html", "mapnos.html"}, Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n).ToArray())
        AssertInOrder(File.ReadAllText(Path.Combine(folder, "mapg.html")), "Guides<|Alpha guide|Beta &amp; guide|!Docs<")
        ' The check for "Guide" is case-sensitive, so it finds the Guides heading but not the
        ' lower-case titles of other pages.
        AssertInOrder(File.ReadAllText(Path.Combine(folder, "mapd.html")), "Downloads<|Setup file|!Guide")
        Directory.Delete(folder, True)
    End Sub

End Class
