Imports System.Globalization
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports valmerex
Imports Xunit

''' <summary>
''' Drives 003's main window in a test: controls are found by their designer names, clicks go
''' through the controls' own Click handling, modal forms are looked at while they are open.
''' </summary>
Public Module MainWindow

    ''' <summary>
    ''' Runs the test in a fresh working folder (the program keeps downloads\ and error.txt there).
    ''' </summary>
    Public Sub InFolder(ByVal test As Action(Of String))
        ' A GUID-named folder under the temp path gives each test its own downloads\ and
        ' error.txt. Files left by an earlier test cannot affect the next one.
        Dim work As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(work)
        Dim old As String = Directory.GetCurrentDirectory()
        Directory.SetCurrentDirectory(work)
        Try
            test(work)
        Finally
            ' The old working folder is restored first, so the recursive delete does not remove
            ' the current directory. Both steps run even when the test throws.
            Directory.SetCurrentDirectory(old)
            Directory.Delete(work, True)
        End Try
    End Sub

    Public Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        ' Searches every level below parent (the True argument) and takes the first match. An
        ' unknown name gives an empty array, so indexing throws. A control of another type fails
        ' the cast. Either way a mistyped designer name stops the test at once.
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' A mouse click's Click event (check boxes and radio buttons change as they do when clicked).
    ''' </summary>
    Public Sub ClickOn(ByVal target As Control)
        ' OnClick is protected, so it is reached through reflection. Invoke dispatches to the
        ' control's own override. CheckBox and RadioButton use that override to toggle or select
        ' themselves, so the state changes as it would on a real click before the Click handlers
        ' run.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {EventArgs.Empty})
        Gui.Pump(100)
    End Sub

    ''' <summary>
    ''' Opens the site manager from the main window and returns its list.
    ''' </summary>
    Public Function SiteManager(ByVal main As frmMain) As ListView
        ' The site manager is a panel inside the main window, not a separate form. After the
        ' button is pressed, its list is therefore looked up under main.
        Find(Of Button)(main, "cmdSiteManager").PerformClick()
        Gui.Pump(100)
        Return Find(Of ListView)(main, "lstSites")
    End Function

    ''' <summary>
    ''' The list's rows as "site|xml|html|scheduled|robots|crawled|ftp|ping".
    ''' </summary>
    Public Function Rows(ByVal list As ListView) As String()
        ' Each row joins every sub-item's text with '|'. The first sub-item is the item's own
        ' text. An item "Kept" whose seven other columns read No, No, No, No and three empty cells
        ' becomes "Kept|No|No|No|No|||", with eight fields for the list's eight columns.
        Return list.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
    End Function

    Public Sub SelectSite(ByVal list As ListView, ByVal name As String)
        ' Every item is assigned, selected when its text matches and cleared otherwise, so nothing
        ' stays selected from an earlier call. A name that matches no row leaves the list with no
        ' selection.
        For Each item As ListViewItem In list.Items
            item.Selected = (item.Text = name)
        Next
    End Sub

    ''' <summary>
    ''' Opens the site's set-up panel as a double-click in the site manager does.
    ''' </summary>
    Public Function OpenSite(ByVal main As frmMain, ByVal name As String) As ctrlSiteSetUp
        ' The site manager is opened first, so OpenSite works whichever panel main is showing at
        ' the time.
        Dim list As ListView = SiteManager(main)
        SelectSite(list, name)
        ' ListView has no public way to raise a double-click. The protected OnDoubleClick is
        ' therefore invoked by reflection, and the list's handler then acts on the row SelectSite
        ' has just selected.
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(list, {EventArgs.Empty})
        Gui.Pump(200)
        ' The set-up panel is looked up under main by its designer name after the pump. Callers
        ' receive the panel that the double-click made current.
        Return Find(Of ctrlSiteSetUp)(main, "CtrlSiteSetUp")
    End Function

    ''' <summary>
    ''' Brings the tab holding the control to the front.
    ''' </summary>
    Public Sub ShowTab(ByVal target As Control)
        ' Climbs from the control's parent until it reaches a TabPage. For a control that sits on
        ' no tab page, page becomes Nothing at the top of the tree, and the next Parent access
        ' throws.
        Dim page As Control = target.Parent
        While Not TypeOf page Is TabPage
            page = page.Parent
        End While
        ' The page's parent is taken to be its TabControl. Making the page the selected tab makes
        ' its controls visible, and a hidden control cannot take focus, which TypeInto and the
        ' focus calls in the tests rely on.
        CType(page.Parent, TabControl).SelectedTab = CType(page, TabPage)
        Gui.Pump(100)
    End Sub

    ''' <summary>
    ''' Types into a box and moves on to the next one, answering the messages shown meanwhile.
    ''' </summary>
    Public Sub TypeInto(ByVal box As Control, ByVal text As String, ByVal nextBox As Control)
        ' The sequence is: focus the box, set Text, then focus nextBox. Moving focus away is what
        ' makes the box's leave and validation handlers run, and the program checks and saves the
        ' value there. Setting Text with no change of focus would not run them. Any boxes those
        ' handlers show are answered and recorded by Gui.AnswerMessageBoxes.
        Gui.AnswerMessageBoxes(Sub()
                                   box.Focus()
                                   Gui.Pump(100)
                                   box.Text = text
                                   nextBox.Focus()
                                   Gui.Pump(200)
                               End Sub)
    End Sub

    ''' <summary>
    ''' Runs open, which shows a modal form of type T (with that caption when one is given); while
    ''' that form is shown, look runs on it and the form is then closed. A failure inside look is
    ''' thrown once open has returned.
    ''' </summary>
    Public Sub WhileShown(Of T As Form)(ByVal open As Action, ByVal look As Action(Of T), Optional ByVal caption As String = Nothing)
        ' failure and seen are captured by the Tick handler. They carry results out of the modal
        ' form's message loop and back to the test once open returns.
        Dim failure As Exception = Nothing
        Dim seen As Boolean = False
        ' A Windows Forms timer raises Tick on the UI thread through the message loop. It
        ' therefore keeps ticking while open is blocked in the modal form's own loop, which is the
        ' only way look gets to run on the open form.
        Using timer As New Timer()
            timer.Interval = 100
            AddHandler timer.Tick, Sub()
                                       ' Only visible forms of type T are counted. When a caption
                                       ' is given, the form's Text must match it too. With T as
                                       ' Form, the caption is what tells a dialog apart from the
                                       ' main window.
                                       Dim shown As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso (caption Is Nothing OrElse f.Text = caption))
                                       ' Once seen is set, any further tick returns at once, so
                                       ' look runs at most one time. Ticks that arrive while no
                                       ' such form is open yet simply wait for the next one.
                                       If shown Is Nothing Or seen Then Return
                                       seen = True
                                       ' The timer is stopped before look runs. look may itself
                                       ' press buttons, pump messages or open message boxes, and
                                       ' more ticks could otherwise reach this handler in the
                                       ' middle of it.
                                       timer.Stop()
                                       Try
                                           look(shown)
                                       Catch ex As Exception
                                           ' The exception is stored instead of thrown. Thrown
                                           ' from a Tick handler, it would surface inside the
                                           ' modal loop rather than in the test; it is rethrown at
                                           ' the end once open has returned.
                                           failure = ex
                                       End Try
                                       ' look may already have closed the form, for instance by
                                       ' pressing OK, Open or Close. Closing it here only when it
                                       ' is not disposed avoids an ObjectDisposedException, and
                                       ' ensures open can return whatever look did.
                                       If Not shown.IsDisposed Then shown.Close()
                                   End Sub
            timer.Start()
            open()
        End Using
        ' If the form never appeared, open returned with seen still False, and the test fails with
        ' the expected type's name.
        Assert.True(seen, GetType(T).Name & " was not shown")
        ' The new exception keeps look's message and carries the original as InnerException. Its
        ' stack trace therefore still points into look.
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>
    ''' Runs an action, answering Yes to each message box it shows; returns "caption: text" of each.
    ''' </summary>
    Public Function AnswerYes(ByVal action As Action) As List(Of String)
        Dim asked As New List(Of String)
        Using timer As New Timer()
            timer.Interval = 100
            AddHandler timer.Tick, Sub()
                                       ' Message boxes are recognised by the runtime type name
                                       ' MessageBoxForm. ToArray takes a copy first, because
                                       ' pressing Yes closes the box and changes
                                       ' Application.OpenForms while the loop is running.
                                       For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToArray()
                                           ' A box's Text is its caption. The message body is read
                                           ' from the non-public field msgbox_text. Each entry is
                                           ' therefore recorded as "caption: text", for example
                                           ' "Delete: Are you sure?".
                                           asked.Add(box.Text & ": " & CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                                           ' The Yes button is matched with any '&' mnemonic
                                           ' marker removed, so "&Yes" also counts. A box with no
                                           ' Yes button makes First throw inside the tick handler.
                                           box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick()
                                       Next
                                   End Sub
            timer.Start()
            ' The action runs while the timer answers boxes every 100 ms, so a box that blocks the
            ' action is answered within about one tick. The following Pump gives the timer further
            ' ticks for a box that appears as the action ends.
            action()
            Gui.Pump(300)
        End Using
        Return asked
    End Function

    ''' <summary>
    ''' What a window manager does when the user minimises a window: the window is asked to
    ''' minimise and is marked hidden (_NET_WM_STATE_HIDDEN), which Mono reads as minimised.
    ''' </summary>
    Public Sub Minimise(ByVal form As Form)
        form.WindowState = FormWindowState.Minimized
        ' Hwnd is not a public type, so the handle is turned into Mono's window record by
        ' reflection. WholeWindow is the X window that a window manager sets its state properties
        ' on.
        Dim hwnd As Object = Type.GetType("System.Windows.Forms.Hwnd, System.Windows.Forms").GetMethod("ObjectFromHandle").Invoke(Nothing, {form.Handle})
        Dim window As IntPtr = CType(hwnd.GetType().GetProperty("WholeWindow").GetValue(hwnd), IntPtr)
        ' A separate X connection is opened for this one change. IntPtr.Zero means Xlib takes the
        ' display from the DISPLAY environment variable. XCloseDisplay flushes the queued request
        ' to the X server before closing.
        Dim display As IntPtr = XOpenDisplay(IntPtr.Zero)
        ' Replaces the _NET_WM_STATE property with a single item holding _NET_WM_STATE_HIDDEN. In
        ' the call, 4 is the standard ATOM type, format 32 means each item is one long, mode 0 is
        ' PropModeReplace, and the count is 1.
        XChangeProperty(display, window, XInternAtom(display, "_NET_WM_STATE", False), New IntPtr(4), 32, 0, {XInternAtom(display, "_NET_WM_STATE_HIDDEN", False)}, 1)
        XCloseDisplay(display)
        ' The pump gives Mono time to read the new state and the form time to react, before the
        ' test checks the tray icon and the taskbar flag.
        Gui.Pump(300)
    End Sub

    ''' <summary>
    ''' Xlib entry points used only by Minimise, loaded from libX11 at the first call.
    ''' </summary>
    <DllImport("libX11")>
    Private Function XOpenDisplay(ByVal name As IntPtr) As IntPtr
    End Function

    <DllImport("libX11")>
    Private Function XInternAtom(ByVal display As IntPtr, ByVal name As String, ByVal onlyIfExists As Boolean) As IntPtr
    End Function

    ''' <summary>
    ''' data is marshalled as an array of pointer-sized values. This matches Xlib's rule that
    ''' format-32 property data is passed as one long per item.
    ''' </summary>
    <DllImport("libX11")>
    Private Function XChangeProperty(ByVal display As IntPtr, ByVal window As IntPtr, ByVal [property] As IntPtr, ByVal type As IntPtr, ByVal format As Integer, ByVal mode As Integer, ByVal data As IntPtr(), ByVal count As Integer) As Integer
    End Function

    <DllImport("libX11")>
    Private Function XCloseDisplay(ByVal display As IntPtr) As Integer
    End Function

End Module

Public Class WindowTests

    Private Shared Function SiteValue(ByVal site As Integer, ByVal column As String) As Object
        ' The column name is joined into the SQL text, while the site id goes in as @p0. A site
        ' that does not exist has no row, so Rows(0) throws.
        Return TestDb.Query("SELECT " & column & " FROM tblDefineSite WHERE recid = @p0", site).Rows(0)(0)
    End Function

    Private Shared Function Count(ByVal sql As String, ByVal site As Integer) As Integer
        ' Counts the rows a query returns, with site bound to @p0.
        Return TestDb.Query(sql, site).Rows.Count
    End Function

    <Fact>
    Public Sub NewSiteIsListedOnceAndDeleteAsksThenRemovesItWithItsLinks()
        TestDb.Reset()
        Dim kept As Integer = TestDb.NewSite("Kept")
        ' Kept gets one tblIndex link so the test can show later that deleting another site leaves
        ' Kept's link in place.
        Call New clsLinks().SaveLinks("http://www.example.com/kept.html", 10, kept)
        MainWindow.InFolder(Sub(work)
                                Dim main As frmMain = Gui.OpenMain()
                                Try
                                    Dim list As ListView = MainWindow.SiteManager(main)
                                    Dim cmdNew As Button = MainWindow.Find(Of Button)(main, "cmdNew")
                                    ' The first press of New creates "New Site" without showing
                                    ' any box. The list then shows it next to Kept with No in the
                                    ' four flag columns and empty last three columns.
                                    Gui.AnswerMessageBoxes(Sub() cmdNew.PerformClick())
                                    Assert.Empty(Gui.Messages)
                                    Assert.Equal({"Kept|No|No|No|No|||", "New Site|No|No|No|No|||"}, MainWindow.Rows(list))
                                    ' A second press is refused because a site called "New Site"
                                    ' already exists. Only the warning appears, and the list still
                                    ' has two rows.
                                    Gui.AnswerMessageBoxes(Sub() cmdNew.PerformClick())
                                    Assert.Equal({"Warning: 'New Site' already exists" & vbCrLf & "To add another new site, rename 'New Site'"}, Gui.Messages.ToArray())
                                    Assert.Equal(2, MainWindow.Rows(list).Length)

                                    ' The id is looked up by name in the database, so a link can
                                    ' be attached to the site that is about to be deleted.
                                    Dim site As Integer = New clsDefineSite().RecId("New Site")
                                    Call New clsLinks().SaveLinks("http://www.example.com/new.html", 10, site)
                                    MainWindow.SelectSite(list, "New Site")
                                    ' Delete asks one confirming question. AnswerYes presses Yes
                                    ' and returns the box's caption and text. The checks that
                                    ' follow show the site row and its tblIndex links are gone,
                                    ' while Kept and its single link remain.
                                    Assert.Equal({"Delete: Are you sure?"}, MainWindow.AnswerYes(Sub() MainWindow.Find(Of Button)(main, "cmdDelete").PerformClick()).ToArray())
                                    Assert.Equal({"Kept|No|No|No|No|||"}, MainWindow.Rows(list))
                                    Assert.Equal(0, Count("SELECT recid FROM tblDefineSite WHERE recid = @p0", site))
                                    Assert.Equal(0, Count("SELECT recid FROM tblIndex WHERE site_id = @p0", site))
                                    Assert.Equal(1, Count("SELECT recid FROM tblIndex WHERE site_id = @p0", kept))
                                Finally
                                    Gui.Close(main)
                                End Try
                            End Sub)
    End Sub

    <Fact>
    Public Sub TrialGateRefusesNewAndDeleteWhenNotRegistered()
        TestDb.Reset()
        TestDb.NewSite("Kept")
        MainWindow.InFolder(Sub(work)
                                Dim main As frmMain = Gui.OpenMain()
                                ' The evaluation sets registered; only a start without it meets the gate.
                                Globals.registered = False
                                Try
                                    Dim list As ListView = MainWindow.SiteManager(main)
                                    Gui.AnswerMessageBoxes(Sub() MainWindow.Find(Of Button)(main, "cmdNew").PerformClick())
                                    ' With registered off, New shows only the trial refusal and
                                    ' creates nothing. Delete of the selected site is refused the
                                    ' same way, and the list still holds Kept alone.
                                    Assert.Equal({"Trial version: Cannot create site in Trial version"}, Gui.Messages.ToArray())
                                    MainWindow.SelectSite(list, "Kept")
                                    Gui.AnswerMessageBoxes(Sub() MainWindow.Find(Of Button)(main, "cmdDelete").PerformClick())
                                    Assert.Equal({"Trial version: Cannot delete site in Trial version"}, Gui.Messages.ToArray())
                                    Assert.Equal({"Kept|No|No|No|No|||"}, MainWindow.Rows(list))
                                Finally
                                    Globals.registered = True
                                    Gui.Close(main)
                                End Try
                            End Sub)
    End Sub

    <Fact>
    Public Sub SetUpPanelShowsTheStoredValuesAndSavesEachEdit()
        TestDb.Reset()
        Dim site As Integer = TestDb.NewSite("Panel Site")
        ' Sets one value for each tab's fields at once. Dates are stored as month/day/year text,
        ' so '07/04/2023' must appear as 4 July 2023 and '01/02/2030' as 2 January 2030 in the
        ' pickers below.
        TestDb.Exec("UPDATE tblDefineSite SET rootsite = 'http://www.example.com', rootpage = 'http://www.example.com/index.htm', crawlinterval = 300, " & _
                    "sitemapfilename = 'map.xml', changefrequency = 'weekly', filelastmod = 'Use this time', datelastmod = '07/04/2023', priority = 0.3, " & _
                    "sortlinks = 'Alphabetic Sort Z-A', title = 1, titlehyperlink = 1, host = 'ftp.example.com', port = 2121, " & _
                    "weekly = 1, timefrom = '06:30', datefrom = '01/02/2030' WHERE recid = @p0", site)
        ' The template is a real .htm file in the temp folder, so the file dialog is given an
        ' existing path to open. It is deleted in the Finally.
        Dim template As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".htm")
        File.WriteAllText(template, "<html></html>")
        MainWindow.InFolder(Sub(work)
                                Dim main As frmMain = Gui.OpenMain()
                                Try
                                    Dim panel As ctrlSiteSetUp = MainWindow.OpenSite(main, "Panel Site")
                                    Dim tabs As TabControl = MainWindow.Find(Of TabControl)(panel, "Results")
                                    Dim box As Func(Of String, Control) = Function(name) MainWindow.Find(Of Control)(panel, name)
                                    ' Checked is read through late binding on Object. That way one
                                    ' helper serves both CheckBox and RadioButton, which share no
                                    ' base type that declares Checked.
                                    Dim ticked As Func(Of String, Boolean) = Function(name) CType(box(name), Object).Checked
                                    Dim day As Func(Of String, Date) = Function(name) CType(box(name), DateTimePicker).Value.Date

                                    ' Each tab shows the stored values.
                                    Assert.Equal("Panel Site", box("txtSiteName").Text)
                                    Assert.Equal("http://www.example.com", box("txtRootSite").Text)
                                    Assert.Equal("300", box("txtCrawlInterval").Text)
                                    Assert.Equal("map.xml", box("txtXMLSiteMapFileName").Text)
                                    Assert.Equal("weekly", box("txtChangeFrequency").Text)
                                    Assert.Equal("Use this time", box("txtFileLastMod").Text)
                                    Assert.Equal(New Date(2023, 7, 4), day("dtPicker"))
                                    Assert.Equal("0.3", box("txtPriority").Text)
                                    Assert.Equal("Alphabetic Sort Z-A", box("cmbSortOrder").Text)
                                    Assert.True(ticked("chkTitle"))
                                    Assert.True(ticked("radTitleHyperLink"))
                                    Assert.Equal("ftp.example.com", box("txtHost").Text)
                                    Assert.Equal("2121", box("txtPort").Text)
                                    Assert.True(ticked("radWeekly"))
                                    ' The time picker holds a full date and time, so only its hour
                                    ' and minute are compared with the stored '06:30'.
                                    Assert.Equal("06:30", CType(box("dtTime"), DateTimePicker).Value.ToString("HH:mm"))
                                    Assert.Equal(New Date(2030, 1, 2), day("dtDate"))

                                    ' A bound field and a bound check box are saved when left.
                                    MainWindow.TypeInto(box("txtRootPage"), "http://www.example.com/start.htm", box("txtExcludeDirectories"))
                                    Assert.Empty(Gui.Messages)
                                    ' The robots box is on another tab, so that tab is brought
                                    ' forward, the box is focused, and it is clicked. Its value is
                                    ' checked only after the next TypeInto has moved focus away,
                                    ' since this bound box saves when it is left.
                                    MainWindow.ShowTab(box("chkUseRobots"))
                                    box("chkUseRobots").Focus()
                                    MainWindow.ClickOn(box("chkUseRobots"))
                                    MainWindow.TypeInto(box("txtExcludeDirectories"), "/private/", box("txtSiteName"))
                                    Assert.Equal("http://www.example.com/start.htm", SiteValue(site, "rootpage"))
                                    Assert.Equal(1, CInt(SiteValue(site, "userobots")))
                                    Assert.Equal("/private/", SiteValue(site, "excludedirectories"))

                                    ' Check boxes and radio buttons that save at once.
                                    MainWindow.ShowTab(box("chkTitle"))
                                    ' chkTitle goes from stored 1 to 0. Selecting radURLHyperLink
                                    ' clears radTitleHyperLink in the same group. That gives title
                                    ' 0, urlhyperlink 1 and titlehyperlink 0.
                                    MainWindow.ClickOn(box("chkTitle"))
                                    MainWindow.ClickOn(box("radURLHyperLink"))
                                    Assert.Equal(0, CInt(SiteValue(site, "title")))
                                    Assert.Equal(1, CInt(SiteValue(site, "urlhyperlink")))
                                    Assert.Equal(0, CInt(SiteValue(site, "titlehyperlink")))

                                    ' Folder >> and File >> save the picked folder and file.
                                    MainWindow.ShowTab(box("cmdFolder"))
                                    ' The folder dialog is picked out by its caption. Its first
                                    ' root node is selected and OK pressed. The assertion shows
                                    ' that node stands for the Desktop folder.
                                    MainWindow.WhileShown(Of Form)(Sub() CType(box("cmdFolder"), Button).PerformClick(), _
                                                                   Sub(dialog)
                                                                       Dim tree As TreeView = dialog.Controls.OfType(Of TreeView)().Single()
                                                                       tree.SelectedNode = tree.Nodes(0)
                                                                       dialog.Controls.OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick()
                                                                   End Sub, "Browse For Folder")
                                    Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), SiteValue(site, "outputfolder"))
                                    MainWindow.ShowTab(box("butTemplateFile"))
                                    MainWindow.WhileShown(Of Form)(Sub() CType(box("butTemplateFile"), Button).PerformClick(), _
                                                                   Sub(dialog)
                                                                       ' Of the dialog's combo boxes, the editable one is
                                                                       ' the file name box, which is not a DropDownList.
                                                                       ' The template's full path is typed there and Open
                                                                       ' is pressed.
                                                                       dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = template
                                                                       dialog.Controls.OfType(Of Button)().Single(Function(b) b.Text = "Open").PerformClick()
                                                                   End Sub, "Select the template file")
                                    Assert.Equal(template, SiteValue(site, "template"))

                                    ' Advanced ... keeps the excluded files.
                                    MainWindow.ShowTab(box("cmdAdvanced"))
                                    ' frmAdvanced is matched by type alone. Save shows one
                                    ' "Updated" box, which is answered. Exit closes the form
                                    ' itself, so WhileShown finds it already closed.
                                    MainWindow.WhileShown(Of frmAdvanced)(Sub() CType(box("cmdAdvanced"), Button).PerformClick(), _
                                                                          Sub(advanced)
                                                                              MainWindow.Find(Of TextBox)(advanced, "txtExcludedFiles").Text = "http://www.example.com/old.htm"
                                                                              Gui.AnswerMessageBoxes(Sub() MainWindow.Find(Of Button)(advanced, "cmdSave").PerformClick())
                                                                              Assert.Equal({"Updates: Updated"}, Gui.Messages.ToArray())
                                                                              MainWindow.Find(Of Button)(advanced, "cmdExit").PerformClick()
                                                                          End Sub)
                                    Assert.Equal("http://www.example.com/old.htm", SiteValue(site, "excludedfiles"))

                                    ' Next and Back move between the tabs, Close goes back to the manager.
                                    tabs.SelectedIndex = 0
                                    CType(box("cmdNext"), Button).PerformClick()
                                    CType(box("cmdNext"), Button).PerformClick()
                                    Assert.Equal(2, tabs.SelectedIndex)
                                    CType(box("cmdBack"), Button).PerformClick()
                                    Assert.Equal(1, tabs.SelectedIndex)
                                    ' Close may show messages, and these are answered. Afterwards
                                    ' the set-up panel is hidden and the site manager panel is
                                    ' shown again.
                                    Gui.AnswerMessageBoxes(Sub() CType(box("cmdClose"), Button).PerformClick())
                                    Assert.False(panel.Visible)
                                    Assert.True(MainWindow.Find(Of Control)(main, "CtrlSiteManager").Visible)
                                Finally
                                    Gui.Close(main)
                                    File.Delete(template)
                                End Try
                            End Sub)
    End Sub

    <Fact>
    Public Sub ValidatorsRefuseBadInputWithTheirMessages()
        TestDb.Reset()
        Dim site As Integer = TestDb.NewSite("Checked Site")
        MainWindow.InFolder(Sub(work)
                                Dim main As frmMain = Gui.OpenMain()
                                Try
                                    Dim panel As ctrlSiteSetUp = MainWindow.OpenSite(main, "Checked Site")
                                    Dim box As Func(Of String, Control) = Function(name) MainWindow.Find(Of Control)(panel, name)
                                    MainWindow.TypeInto(box("txtRootSite"), "example.com", box("txtRootPage"))
                                    Assert.Equal({"Confirm: Are you sure that there is no www in the domain name for root site url", _
                                                  "Confirm: Are you sure that there is no http:// in the domain name for root site url"}, Gui.Messages.ToArray())
                                    ' The same text in the root page box repeats both checks for
                                    ' the page. It adds a third caution because it now equals the
                                    ' root site.
                                    MainWindow.TypeInto(box("txtRootPage"), "example.com", box("txtExcludeDirectories"))
                                    Assert.Equal({"Confirm: Are you sure that there is no www in the domain name for root page url", _
                                                  "Caution: Are you sure that there is no http:// in the domain name for root page url", _
                                                  "Caution: Root site and root page should not be the same"}, Gui.Messages.ToArray())

                                    ' Port and priority show their message; a good value is then saved.
                                    MainWindow.ShowTab(box("txtPort"))
                                    ' The port box is checked when left. "-1" gets the number
                                    ' message, while "2121" passes without a box and is saved.
                                    MainWindow.TypeInto(box("txtPort"), "-1", box("txtHost"))
                                    Assert.Equal({"valmerex: Please enter a number for the port"}, Gui.Messages.ToArray())
                                    MainWindow.TypeInto(box("txtPort"), "2121", box("txtHost"))
                                    Assert.Empty(Gui.Messages)
                                    Assert.Equal(2121, CInt(SiteValue(site, "port")))
                                    MainWindow.ShowTab(box("txtPriority"))
                                    ' The priority check allows 0 to 1. "5" is refused, and "0.5"
                                    ' is saved and compared as a Single.
                                    MainWindow.TypeInto(box("txtPriority"), "5", box("txtChangeFrequency"))
                                    Assert.Equal({"valmerex: Please enter a number in the format 0 to 1"}, Gui.Messages.ToArray())
                                    MainWindow.TypeInto(box("txtPriority"), "0.5", box("txtChangeFrequency"))
                                    Assert.Empty(Gui.Messages)
                                    Assert.Equal(0.5F, CSng(SiteValue(site, "priority")))
                                Finally
                                    Gui.Close(main)
                                End Try
                            End Sub)
    End Sub

    <Fact>
    Public Sub LastModifiedDatePickerShowsOnlyForUseThisTime()
        TestDb.Reset()
        TestDb.NewSite()
        MainWindow.InFolder(Sub(work)
                                Dim main As frmMain = Gui.OpenMain()
                                Try
                                    Dim panel As ctrlSiteSetUp = MainWindow.OpenSite(main, "Test Site")
                                    Dim choice As ComboBox = MainWindow.Find(Of ComboBox)(panel, "txtFileLastMod")
                                    Dim picker As DateTimePicker = MainWindow.Find(Of DateTimePicker)(panel, "dtPicker")
                                    MainWindow.ShowTab(choice)
                                    ' A new site starts at "None", with the picker hidden. Only
                                    ' "Use this time" shows it, and switching to "Use current
                                    ' time" hides it again.
                                    Assert.Equal("None", choice.Text)
                                    Assert.False(picker.Visible)
                                    choice.SelectedItem = "Use this time"
                                    Assert.True(picker.Visible)
                                    choice.SelectedItem = "Use current time"
                                    Assert.False(picker.Visible)
                                Finally
                                    Gui.Close(main)
                                End Try
                            End Sub)
    End Sub

    <Fact>
    Public Sub DatesSavedByThePanelShowAgainWhenTheSiteIsReopened()
        TestDb.Reset()
        Dim site As Integer = TestDb.NewSite()
        TestDb.Exec("UPDATE tblDefineSite SET filelastmod = 'Use this time' WHERE recid = @p0", site)
        MainWindow.InFolder(Sub(work)
                                Dim main As frmMain = Gui.OpenMain()
                                Try
                                    Dim panel As ctrlSiteSetUp = MainWindow.OpenSite(main, "Test Site")
                                    Dim lastmod As DateTimePicker = MainWindow.Find(Of DateTimePicker)(panel, "dtPicker")
                                    Dim from As DateTimePicker = MainWindow.Find(Of DateTimePicker)(panel, "dtDate")
                                    MainWindow.ShowTab(lastmod)
                                    ' Each picker is focused, given a value and then left by
                                    ' focusing another control, because the panel saves dates when
                                    ' they are left. Dates are stored month first, so 6 May 2024
                                    ' becomes "05/06/2024".
                                    lastmod.Focus()
                                    lastmod.Value = New Date(2024, 5, 6)
                                    MainWindow.Find(Of Control)(panel, "txtPriority").Focus()
                                    MainWindow.ShowTab(from)
                                    from.Focus()
                                    from.Value = New Date(2031, 3, 4)
                                    MainWindow.Find(Of Control)(panel, "chkMonday").Focus()
                                    Gui.Pump(200)
                                    Assert.Equal("05/06/2024", SiteValue(site, "datelastmod"))
                                    Assert.Equal("03/04/2031", SiteValue(site, "datefrom"))

                                    Gui.AnswerMessageBoxes(Sub() MainWindow.Find(Of Button)(panel, "cmdClose").PerformClick())
                                    ' After Close and reopening, the pickers found before are read
                                    ' again. The test therefore relies on reopening reload the
                                    ' stored dates into those same controls.
                                    panel = MainWindow.OpenSite(main, "Test Site")
                                    Assert.Equal(New Date(2024, 5, 6), lastmod.Value.Date)
                                    Assert.Equal(New Date(2031, 3, 4), from.Value.Date)
                                Finally
                                    Gui.Close(main)
                                End Try
                            End Sub)
    End Sub

    <Fact>
    Public Sub EnablingTheScheduleStoresTimeAndDateAndStartsTheMinuteTimer()
        TestDb.Reset()
        Dim site As Integer = TestDb.NewSite()
        MainWindow.InFolder(Sub(work)
                                Dim main As frmMain = Gui.OpenMain()
                                Try
                                    ' The scheduler timer is a private field of frmMain, reached
                                    ' by reflection. Its name follows the underscore-prefixed
                                    ' backing field that Visual Basic uses for a WithEvents
                                    ' member.
                                    Dim timer As Timer = CType(GetType(frmMain).GetField("_TmrScheduler", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(main), Timer)
                                    Assert.False(timer.Enabled)
                                    Dim panel As ctrlSiteSetUp = MainWindow.OpenSite(main, "Test Site")
                                    Dim enable As CheckBox = MainWindow.Find(Of CheckBox)(panel, "chkEnable")
                                    MainWindow.ShowTab(enable)
                                    ' Time and date are set before the box is ticked, because
                                    ' enabling the schedule stores the values shown at that
                                    ' moment: 21:05 as "21:05" and 4 March 2031 as "03/04/2031".
                                    MainWindow.Find(Of DateTimePicker)(panel, "dtTime").Value = Date.Today.AddHours(21).AddMinutes(5)
                                    MainWindow.Find(Of DateTimePicker)(panel, "dtDate").Value = New Date(2031, 3, 4)
                                    ' Ticking Enable saves the schedule and starts the scheduler
                                    ' timer with a one-minute interval. The site's fourth column
                                    ' in the manager list then reads Yes.
                                    Gui.AnswerMessageBoxes(Sub() MainWindow.ClickOn(enable))
                                    Assert.Equal(1, CInt(SiteValue(site, "enable_schedule")))
                                    Assert.Equal("21:05", SiteValue(site, "timefrom"))
                                    Assert.Equal("03/04/2031", SiteValue(site, "datefrom"))
                                    Assert.True(timer.Enabled)
                                    Assert.Equal(60000, timer.Interval)
                                    Assert.Equal({"Test Site|No|No|Yes|No|||"}, MainWindow.Rows(MainWindow.SiteManager(main)))

                                    panel = MainWindow.OpenSite(main, "Test Site")
                                    ' Clicking the same box again unticks it. enable_schedule goes
                                    ' back to 0 and the timer stops.
                                    Gui.AnswerMessageBoxes(Sub() MainWindow.ClickOn(enable))
                                    Assert.Equal(0, CInt(SiteValue(site, "enable_schedule")))
                                    Assert.False(timer.Enabled)
                                Finally
                                    Gui.Close(main)
                                End Try
                            End Sub)
    End Sub

    ''' <summary>
    ''' Stores the site's schedule (start time this minute, unless minutesLate), lets frmMain's
    ''' minute timer tick once and tells whether the tick crawled the site.
    ''' </summary>
    Private Shared Function CrawledOnTick(ByVal main As frmMain, ByVal site As Integer, ByVal flags As String, ByVal from As Date, Optional ByVal minutesLate As Integer = 0) As Boolean
        Dim minute As String
        ' Each pass clears the log, notes the current minute, stores the schedule and runs one
        ' tick. If the clock moves into the next minute before the pass ends, the tick may have
        ' compared against either minute, so the whole pass is repeated.
        Do
            TestDb.Exec("DELETE FROM tblLogText")
            minute = Now.ToString("HH:mm")
            ' All period and weekday flags are zeroed first, and the caller's flags are appended
            ' after them, so only the flags the caller names are on. The start time is now minus
            ' minutesLate; with 1 the stored minute is already past. The date is written month
            ' first in the invariant culture, as the panel stores it.
            TestDb.Exec("UPDATE tblDefineSite SET enable_schedule = 1, daily = 0, weekly = 0, monthly = 0, mon = 0, tue = 0, wed = 0, thu = 0, fri = 0, sat = 0, sun = 0, " & _
                        flags & ", timefrom = @p0, datefrom = @p1 WHERE recid = @p2", _
                        Now.AddMinutes(-minutesLate).ToString("HH:mm"), from.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), site)
            ' TmrMap_Tick is called directly by reflection with a Nothing sender, rather than
            ' waiting up to a minute for the real timer.
            GetType(frmMain).GetMethod("TmrMap_Tick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, {Nothing, EventArgs.Empty})
            Gui.Pump(700)
            ' A tick that ran into the next minute is tried again.
        Loop Until Now.ToString("HH:mm") = minute
        Dim logs As Func(Of String()) = Function() TestDb.Query("SELECT logtype FROM tblLogText").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToArray()
        ' A tick that did not log "Crawling Started" counts as not crawled, and False is returned
        ' without any waiting.
        If Not logs().Any(Function(l) l.StartsWith("Crawling Started")) Then Return False
        ' Once a crawl has started, the test waits up to 20 seconds for "Crawling finished", so it
        ' does not run into the next call. True is returned even if that wait runs out.
        Dim until As Date = Now.AddSeconds(20)
        While Not logs().Any(Function(l) l.StartsWith("Crawling finished")) And Now < until
            Gui.Pump(200)
        End While
        Return True
    End Function

    <Fact>
    Public Sub DailyWeeklyAndMonthlyDecideWhenTheTimerCrawlsTheSite()
        TestDb.Reset()
        Dim site As Integer = TestDb.NewSite()
        ' DayOfWeek runs from 0 for Sunday to 6 for Saturday, so indexing this array gives the
        ' weekday column name. otherDay is tomorrow's column.
        Dim today As String = {"sun", "mon", "tue", "wed", "thu", "fri", "sat"}(Date.Today.DayOfWeek)
        Dim otherDay As String = {"sun", "mon", "tue", "wed", "thu", "fri", "sat"}(Date.Today.AddDays(1).DayOfWeek)
        Dim sameDayEarlierMonth As Date = Date.Today.AddMonths(-1)
        ' AddMonths is repeated until the day of the month equals today's. For a day such as the
        ' 15th, one step back to the previous month's 15th is enough.
        While sameDayEarlierMonth.Day <> Date.Today.Day
            sameDayEarlierMonth = sameDayEarlierMonth.AddMonths(-1)
        End While
        MainWindow.InFolder(Sub(work)
                                Dim main As frmMain = Gui.OpenMain()
                                Try
                                    ' Daily on today's weekday runs; another weekday, another minute or a later start date does not.
                                    ' Weekly runs on datefrom's weekday, monthly on datefrom's day of the month.
                                    Dim crawled As Boolean() = {CrawledOnTick(main, site, "daily = 1, " & today & " = 1", Date.Today), _
                                                                CrawledOnTick(main, site, "daily = 1, " & otherDay & " = 1", Date.Today), _
                                                                CrawledOnTick(main, site, "daily = 1, " & today & " = 1", Date.Today, 1), _
                                                                CrawledOnTick(main, site, "daily = 1, " & today & " = 1", Date.Today.AddDays(1)), _
                                                                CrawledOnTick(main, site, "weekly = 1", Date.Today.AddDays(-7)), _
                                                                CrawledOnTick(main, site, "weekly = 1", Date.Today.AddDays(-1)), _
                                                                CrawledOnTick(main, site, "monthly = 1", sameDayEarlierMonth), _
                                                                CrawledOnTick(main, site, "monthly = 1", Date.Today.AddDays(-1))}
                                    Assert.Equal({True, False, False, False, True, False, True, False}, crawled)
                                Finally
                                    Gui.Close(main)
                                End Try
                            End Sub)
    End Sub

    <Fact>
    Public Sub LogDetailsMovesFirstPreviousNextAndLast()
        TestDb.Reset()
        ' Three log rows are written with rising logwhen values. The details form opens on the
        ' newest one, t3, as "1 of 3", and Next moves toward older rows.
        For Each row As String() In {({"t1", "one", "20261201 10:00:00"}), ({"t2", "two", "20261202 10:00:00"}), ({"t3", "three", "20261203 10:00:00"})}
            TestDb.Exec("INSERT INTO tblLogText (logtype, logtext, logwhen) VALUES (@p0, @p1, @p2)", row(0), row(1), row(2))
        Next
        MainWindow.InFolder(Sub(work)
                                Dim main As frmMain = Gui.OpenMain()
                                Try
                                    MainWindow.WhileShown(Of frmLoggingDetails)(Sub() MainWindow.Find(Of Button)(main, "cmdDetails").PerformClick(), _
                                                                                Sub(details)
                                                                                    Dim shown As Func(Of String) = Function() MainWindow.Find(Of Label)(details, "lblPosition").Text & " " & _
                                                                                                                              MainWindow.Find(Of TextBox)(details, "lblLogText").Text & " " & _
                                                                                                                              MainWindow.Find(Of TextBox)(details, "lblLogWhen").Text
                                                                                    Dim press As Action(Of String) = Sub(name) MainWindow.Find(Of Button)(details, name).PerformClick()
                                                                                    Assert.Equal("1 of 3 three 20261203 10:00:00", shown())
                                                                                    ' On the first record Previous is disabled, and on
                                                                                    ' the last record Next is. The position label counts
                                                                                    ' from 1.
                                                                                    Assert.False(MainWindow.Find(Of Button)(details, "ButtonPrevious").Enabled)
                                                                                    press("ButtonNext")
                                                                                    Assert.Equal("2 of 3 two 20261202 10:00:00", shown())
                                                                                    press("Buttonlast")
                                                                                    Assert.Equal("3 of 3 one 20261201 10:00:00", shown())
                                                                                    Assert.False(MainWindow.Find(Of Button)(details, "ButtonNext").Enabled)
                                                                                    press("ButtonPrevious")
                                                                                    Assert.Equal("2 of 3 two 20261202 10:00:00", shown())
                                                                                    press("ButtonFirst")
                                                                                    Assert.Equal("1 of 3 three 20261203 10:00:00", shown())
                                                                                    press("cmdClose")
                                                                                End Sub)
                                Finally
                                    Gui.Close(main)
                                End Try
                            End Sub)
    End Sub

    <Fact>
    Public Sub InstructionsAndHelpOpenMinimisingGoesToTheTrayAndExitEnds()
        MainWindow.InFolder(Sub(work)
                                Dim main As frmMain = Gui.OpenMain()
                                Try
                                    ' The site manager is shown first, so the test can see
                                    ' Instructions replace it.
                                    MainWindow.SiteManager(main)
                                    MainWindow.Find(Of Button)(main, "cmdInstructions").PerformClick()
                                    Assert.True(MainWindow.Find(Of Control)(main, "CtrlInstructions").Visible)
                                    Assert.False(MainWindow.Find(Of Control)(main, "CtrlSiteManager").Visible)
                                    ' The Help item is found by name anywhere in the menu strip.
                                    ' Clicking it opens frmHelp modally, which is why it runs
                                    ' inside WhileShown.
                                    Dim help As ToolStripItem = main.MainMenuStrip.Items.Find("HelpToolStripMenuItem", True).Single()
                                    MainWindow.WhileShown(Of frmHelp)(Sub() help.PerformClick(), _
                                                                      Sub(shown)
                                                                          Assert.Equal("http://www.webvendor.example", MainWindow.Find(Of LinkLabel)(shown, "lblWebSite").Text)
                                                                          MainWindow.Find(Of Button)(shown, "cmdClose").PerformClick()
                                                                      End Sub)

                                    MainWindow.Minimise(main)
                                    ' After minimising, the window sits only in the tray. It
                                    ' leaves the taskbar and stops showing messages.
                                    Assert.True(main.TrayIcon.Visible)
                                    Assert.False(main.ShowInTaskbar)
                                    Assert.False(main.ShowMessages)
                                    ' The tray's Open brings the window back without starting it again.
                                    Dim tray As NotifyIcon = main.TrayIcon
                                    ' Open is taken from the tray icon's context menu by its text.
                                    ' It must raise no box, and the list must still have 8
                                    ' columns, the count its rows use.
                                    Gui.AnswerMessageBoxes(Sub() tray.ContextMenu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Open").PerformClick())
                                    Assert.Empty(Gui.Messages)
                                    Assert.Equal(8, MainWindow.Find(Of ListView)(main, "lstSites").Columns.Count)
                                    Assert.False(tray.Visible)
                                    Assert.True(main.ShowInTaskbar)
                                    Assert.True(main.ShowMessages)

                                    ' Exit may ask before ending, and any box is answered. Exiting
                                    ' disposes the main window, which is why the Finally closes it
                                    ' only when it is still alive.
                                    Gui.AnswerMessageBoxes(Sub() MainWindow.Find(Of Button)(main, "cmdExit").PerformClick())
                                    Assert.True(main.IsDisposed)
                                Finally
                                    If Not main.IsDisposed Then Gui.Close(main)
                                End Try
                            End Sub)
    End Sub

End Class
