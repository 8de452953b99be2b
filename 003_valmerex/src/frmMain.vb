' The main window of a site-map crawler. It reads settings and command-line switches when
' constructed, then on load checks for a license or an evaluation period and probes the database
' by rewriting tblCheck. It then builds the tray icon and wires the child panels' events, and it
' switches between CtrlSiteManager, CtrlSiteSetUp, CtrlListView and CtrlInstructions by setting
' their Visible flags. Crawls run through the clsWorkerCrawler held in Worker, which is started
' from the buttons, a panel's crawl-once event or the one-minute scheduler tick. The worker's
' events flow back to toggle the crawl buttons, feed the scrolling list and, on completion, send
' an optional email configured in tblEmail.
#Region " Imports "
Imports System
Imports System.Threading
Imports System.Data
Imports IO = System.IO
Imports System.Xml
Imports System.Configuration
Imports System.Version
Imports System.Reflection
Imports System.Threading.Timer

#End Region

''' <summary>
''' Form state is shared across handlers through ShowForm, Worker and TrayIcon, so the order in
''' which Load, SizeChanged and the tray handlers run matters.
''' </summary>
Public Class frmMain

#Region " Declarations "

    ''' <summary>
    ''' Created only in Load's non-expired path, so it is Nothing after an expired evaluation; Load
    ''' also treats a non-Nothing value as proof that startup has already run.
    ''' </summary>
    Public WithEvents TrayIcon As NotifyIcon
    ''' <summary>
    ''' Replaced by each runall, runone or Crawl_Once call, and WithEvents moves the Handles
    ''' bindings to the new instance; it stays Nothing until the first crawl, which is why the stop
    ''' paths test it.
    ''' </summary>
    Private WithEvents Worker As clsWorkerCrawler
    ''' <summary>
    ''' Set only when the evaluation has expired or is invalid; it makes Load skip all remaining
    ''' setup and hide the panels.
    ''' </summary>
    Private EndApp As Boolean = False
    Private m_strConnect As String
    ''' <summary>
    ''' True while the window is shown normally and False once it has gone to the tray; it gates
    ''' every write to the crawl list and is exposed through ShowMessages.
    ''' </summary>
    Private ShowForm As Boolean
    Private intCount As Integer = 0

    ''' <summary>
    ''' Passed unchanged with the license path to EncryptedLicenseProvider.GetLicense.
    ''' </summary>
    Private Const LICENSE_PARAMETERS As String = "<LicenseParameters><RSAKeyValue><Modulus>zynyco6w1jNkKO64zMd0nwcdHM70uA+EAHV1lhpU+DOZF6zYXrWcngm0stvsloUTdQDpM9MUmjXbZJwAERakn3q/yYHZNCvteoVbaCuFqjZKuRihO5h6CUDfDB41ZH61z4R34meOaE+9ZfSXGzNOZ/QEjS32qkE/K7t3aAZffnM=</Modulus><Exponent>AQAB</Exponent></RSAKeyValue><DesignSignature>InWtBXOCK/J4d9em5LoV/efd4YOCJ5IPEL3jCas+6UKJYrZclqeVKaiv9r+DfUuUZjEwgpMD2SUwJsy9JJ6tuujKN47uk/ef4b995vA4ukQdKC4YBHM418oyYilmtFDllwKArBbZarlzB+zspQVL+Mg8mOg/ZGLTWW1KnCn3UXI=</DesignSignature><RuntimeSignature>ZlgXTrSI6dUP+plolH25rl8JWs1VeShkb/lPaACwGagO1vPfLJFr/tJgbJhLPd5LqXhUVX+9qo7gUms3kl3+WkbErNPy3XEji8i0tniCueAWg0nLAK1ZtrrdoOXzDDjIeb2gzKCWF3sTT1CJZaE2UsxRc6EvLKw5OAi+cY0Xhs4=</RuntimeSignature><KeyStrength>7</KeyStrength></LicenseParameters>"

    'License location
    Private Shared _dataDir As String = _
      System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
    ''' <summary>
    ''' GetLicense reads this path and LicenseInstallForm receives it, so a license installed
    ''' through the form is found by GetLicense on the next start.
    ''' </summary>
    Private Shared _licenseFile As String = _dataDir & "\LicensedApp\LicensedApp.lic"

#End Region

#Region " Main Processing ........"
    '-----------------------------------------------------------------------------
    Public Sub New()
        ' Globals and the uninstall switch are handled before InitializeComponent, so a /u run
        ' never builds the designer controls.
        MyBase.New()

        Dim strArgument As String
        Dim arguments() As String = System.Environment.GetCommandLineArgs()
        Dim strCode As String
        Dim strFolder As String
        Dim bootstrapperProcess As ProcessStartInfo

        ' Both the shared database connection and this form's own copy take the same
        ' Globals.connection value.
        Globals.databaseConnection = Globals.connection
        m_strConnect = Globals.connection

        'get logging state for error logging
        Globals.loggingState = LCase(ConfigurationManager.AppSettings("pg_ErrorLogging"))
        ' The comparison is case-insensitive because of LCase; any other value, or a missing
        ' setting, selects the non-SQL Server path.
        If LCase(ConfigurationManager.AppSettings("pg_databasesql")) = "true" Then
            Globals.isSQLServer = True
        Else
            Globals.isSQLServer = False
        End If


        'get any arguments
        For Each strArgument In arguments
            ' Each argument is split at '=' and the part before it is lower-cased to get the
            ' switch, so "/U=abc" matches "/u"; arguments without '=' are compared whole.
            Select Case strArgument.Split("="c)(0).ToLower
                Case "/u"
                    ' Only the text between the first and second '=' is kept, so "/u=A=B" yields
                    ' "A"; a bare "/u" has no element 1 and throws here.
                    strCode = strArgument.Split("="c)(1)
                    strFolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.System)
                    ' Runs msiexec from the system folder with /x and the given code, then closes
                    ' the form; End stops the process at once, so the loop and InitializeComponent
                    ' never run.
                    bootstrapperProcess = _
                        New ProcessStartInfo(strFolder & "\msiexec.exe", "/x " & strCode)
                    System.Diagnostics.Process.Start(bootstrapperProcess)
                    Me.Close()
                    System.Windows.Forms.Application.Exit()
                    End
            End Select
        Next

        Globals.attributeNumber = Globals.GetAttributeNumber

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    '-----------------------------------------------------------------------------

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim DownloadsDir As IO.DirectoryInfo
        Dim strDownloadsDir As String
        Dim objFiles As IO.FileInfo
        Dim iconFile As IO.FileInfo
        Dim objLicense As EncryptedLicense

        ' Mono raises Load again when ShowInTaskbar re-creates the window (the tray's Open); the
        ' start runs once.
        If TrayIcon IsNot Nothing Then Exit Sub

        ' error.txt lives in the current directory; Schedule's logging and clsEmail later write to
        ' the same path, so it is created here on the first run.
        If Not (IO.File.Exists(CurDir() & "\error.txt")) Then
            Dim logwriter As New clsLogToTextFile
            logwriter.Start(CurDir() & "\error.txt")
        End If

        ' GetLicense returns Nothing when no usable license is at _licenseFile, which leads to the
        ' install form and then to evaluation mode.
        Dim provider As EncryptedLicenseProvider = New EncryptedLicenseProvider
        'Are we already licensed?
        objLicense = provider.GetLicense(LICENSE_PARAMETERS, _licenseFile)

        If objLicense Is Nothing Then
            'NO license, so show LicenseInstallForm and collect license from user
            Dim installForm As LicenseInstallForm = New LicenseInstallForm
            ' The dialog returns the license the user installed, or Nothing if they closed it
            ' without one.
            objLicense = installForm.ShowDialog( _
                "valmerex", "www.sitemap-vendor.example", _licenseFile)
        End If

        If objLicense Is Nothing Then
            'if no License is returned then user did not purchase yet,
            'so run in Evaluation mode
            Dim monitor As EvaluationMonitor = New EvaluationMonitor( _
                "horses29")
            ' A run is refused from day 31 on, or whenever the monitor reports Invalid; for
            ' example, DaysInUse = 30 still passes and shows "day 30". Or evaluates both sides.
            If (monitor.DaysInUse > 30) Or (monitor.Invalid) Then
                'your trial period has expired so end the app.
                MessageBox.Show("Your evaluation has expired - http://www.sitemap-vendor.example/", "valmerex")
                ' Application.Exit does not stop this method, so EndApp is what makes the rest of
                ' Load skip setup and leave TrayIcon Nothing.
                System.Windows.Forms.Application.Exit()
                EndApp = True
                Me.Visible = False
                CtrlSiteSetUp.Visible = False
                CtrlInstructions.Visible = False
                CtrlSiteManager.Visible = False
            Else
                MessageBox.Show(String.Format( _
                "You are on day {0} of your 30 day evaluation", _
                monitor.DaysInUse), "valmerex")
                ' The running trial also sets registered, so the registered checks in
                ' Create_Site_Event and Delete_Site_Event pass during evaluation.
                Globals.registered = True
            End If
        Else
            Globals.registered = True
        End If

        If Not EndApp Then
            Dim strCheckDate As String
            Dim strCheckError As String

            'if this is an access database, check date once to determine any problems with
            'connection

            strCheckDate = ""
            strCheckError = ""
            ' A delete followed by an insert on tblCheck serves as a connection probe.
            ' dbHelper.errorMessage is read after each call, and a failure only shows a message
            ' while startup continues.
            strCheckDate = "DELETE FROM tblCheck"
            dbHelper.ExecuteSQL(strCheckDate)
            strCheckError = dbHelper.errorMessage
            If Not strCheckError = "" Then
                MessageBox.Show("Database error or connection problem, check connections", "Error")
            End If
            ' Now is turned into text using the current culture's date format before being placed
            ' in the SQL.
            strCheckDate = "INSERT INTO tblCheck (check1) VALUES ('" & Now & "')"
            dbHelper.ExecuteSQL(strCheckDate)
            strCheckError = dbHelper.errorMessage
            If Not strCheckError = "" Then
                MessageBox.Show("Database error or connection problem, check connections", "Error")
            End If

            ' From here on TrayIcon is set, so any later Load event leaves through the guard at
            ' the top.
            TrayIcon = New NotifyIcon
            ShowForm = True

            'begin tray code
            With TrayIcon
                .Visible = False
                .Icon = Me.Icon
                .Text = "Site Map Generator"
                ' IconMenu supplies the tray's right-click menu, whose Open and Exit items are
                ' handled by MenuOpen_Click and MenuExit_Click.
                .ContextMenu = IconMenu
            End With
            ' An Icon.ico in the current directory replaces the form icon for the tray; without it
            ' the form's own icon stays.
            iconFile = New IO.FileInfo(CurDir() & "\Icon.ico")
            If iconFile.Exists Then
                TrayIcon.Icon = New Drawing.Icon(CurDir() & "\Icon.ico")
            End If
            'END TRAY CODE

            'set initial screen settings
            CtrlSiteManager.Visible = False
            ' The first screen shows only the instructions panel.
            CtrlSiteSetUp.Visible = False
            CtrlListView.Visible = False
            CtrlInstructions.Visible = True

            'Set up event handlers for menu selections on forms
            AddHandler CtrlSiteManager.CreateSite, AddressOf Create_Site_Event
            ' These child-panel events are attached once per startup; the TrayIcon guard keeps a
            ' repeated Load from attaching them a second time.
            AddHandler CtrlSiteManager.SiteList, AddressOf Manage_Site_Event
            AddHandler CtrlSiteSetUp.CloseSiteSetUp, AddressOf SetUp_Close
            AddHandler CtrlSiteManager.DeleteSite, AddressOf Delete_Site_Event
            AddHandler CtrlSiteSetUp.EnableClicked, AddressOf Enable_Clicked
            AddHandler CtrlSiteSetUp.CrawlOnce, AddressOf Crawl_Once

            'Update schedule buttons
            cmdStopCrawl.Enabled = False
            ' Stop stays disabled until TurnOffButtons enables it when a worker reports that it
            ' has started.
            StopCrawlToolStripMenuItem.Enabled = False
            ' The scheduler timer runs only if clsDefineSite reports at least one scheduled site.
            StartStop()

            'Move to Tray
            If ConfigurationManager.AppSettings("pg_startintray") = "true" Then
                ' Minimizing raises SizeChanged, and because ShowForm is already True the window
                ' goes straight to the tray.
                MyBase.WindowState = FormWindowState.Minimized
            End If

            'end of procesing for the inhereted base, now go into main processing area
            Me.Text = "The Site Mapper, Version " & ConfigurationManager.AppSettings("pg_version")

            'list view properties
            'setup list view component
            CtrlSiteManager.lstSites.View = View.Details
            ' Eight columns are added in the same order as the seven sub-items DisplaySites adds
            ' after each site name.
            CtrlSiteManager.lstSites.Columns.Add("Site", 110, HorizontalAlignment.Left)
            CtrlSiteManager.lstSites.Columns.Add("XML Active", 70, HorizontalAlignment.Left)
            CtrlSiteManager.lstSites.Columns.Add("HTML Active", 75, HorizontalAlignment.Left)
            CtrlSiteManager.lstSites.Columns.Add("Scheduled", 65, HorizontalAlignment.Left)
            CtrlSiteManager.lstSites.Columns.Add("Use robots.txt", 80, HorizontalAlignment.Left)
            CtrlSiteManager.lstSites.Columns.Add("Last Crawled", 120, HorizontalAlignment.Left)
            CtrlSiteManager.lstSites.Columns.Add("Last FTP", 122, HorizontalAlignment.Left)
            CtrlSiteManager.lstSites.Columns.Add("Last Ping", 122, HorizontalAlignment.Left)
            CtrlSiteManager.lstSites.MultiSelect = False
            CtrlSiteManager.lstSites.Items.Clear()

            'Delete all files in DownLoads folder on start
            Try

                ' The downloads folder under the current directory is created or emptied at each
                ' start. Any error ends the cleanup silently and leaves the remaining files.
                strDownloadsDir = CurDir() & "\downloads\"
                DownloadsDir = New IO.DirectoryInfo(strDownloadsDir)
                If Not DownloadsDir.Exists Then
                    DownloadsDir.Create()
                Else
                    For Each objFiles In DownloadsDir.GetFiles("*.*")
                        objFiles.Delete()
                    Next
                End If

            Catch ex As Exception
            End Try
        Else
            ' This branch is reached only when the evaluation check above has set EndApp; it
            ' repeats the hide-and-exit steps.
            Me.Visible = False
            CtrlSiteSetUp.Visible = False
            CtrlInstructions.Visible = False
            CtrlSiteManager.Visible = False
            System.Windows.Forms.Application.Exit()
            EndApp = True
        End If

    End Sub

    Private Sub frmMain_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ' Acts only on the first minimize after the window was shown; clearing ShowForm makes
        ' later size changes ignored until MenuOpen_Click sets it again.
        If ShowForm And Me.WindowState = FormWindowState.Minimized Then
            ShowForm = False
            ' Turning off ShowInTaskbar re-creates the window, which can raise Load again; the
            ' guard at the top of Load handles that.
            Me.ShowInTaskbar = False
            TrayIcon.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Also handles a double-click on the tray icon. It restores the window and resets ShowForm so
    ''' the next minimize goes to the tray again.
    ''' </summary>
    Private Sub MenuOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuOpen.Click, TrayIcon.DoubleClick
        MyBase.WindowState = FormWindowState.Normal
        Me.ShowInTaskbar = True
        ShowForm = True
        TrayIcon.Visible = False
    End Sub

    Private Sub MenuExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuExit.Click
        TrayIcon.Visible = False
        ' End ends the process right after Close, so nothing queued after this runs.
        Me.Close()
        End
    End Sub

    Private Sub cmdSiteManager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSiteManager.Click
        SiteManager()
    End Sub

    ''' <summary>
    ''' Shows the site list and reloads it from the database each time.
    ''' </summary>
    Private Sub SiteManager()
        CtrlSiteSetUp.Visible = False
        CtrlSiteManager.Visible = True
        CtrlListView.Visible = False
        CtrlInstructions.Visible = False
        DisplaySites()
    End Sub

    Private Sub Create_Site_Event()
        If Globals.registered = False Then
            MessageBox.Show("Cannot create site in Trial version", "Trial version")
        Else
            Dim sc As New clsDefineSite
            sc.CreateSite()
        End If
        ' The list is refreshed whether or not a site was created.
        DisplaySites()
    End Sub

    ''' <summary>
    ''' The list is rebuilt from clsDefineSite.SiteDetails. Because the list is cleared first, each
    ''' item's index equals its row index, which the Items(intOuterIndex) lookups depend on; with no
    ''' rows the list stays empty.
    ''' </summary>
    Private Sub DisplaySites()
        Dim oSites As New clsDefineSite
        Dim rows As DataRowCollection
        Dim intOuterIndex As Integer

        CtrlSiteManager.lstSites.Items.Clear()
        rows = oSites.SiteDetails

        For intOuterIndex = 0 To rows.Count - 1
            'list view properties
            CtrlSiteManager.lstSites.Items.Add(rows(intOuterIndex).Item("sitename").ToString())

            'get active flag and convert true/false to readable yes/no 
            If rows(intOuterIndex).Item("active").ToString() = "1" Then
                ' Only the text "1" counts as Yes; any other stored value shows No.
                CtrlSiteManager.lstSites.Items(intOuterIndex).SubItems.Add("Yes")
            Else
                CtrlSiteManager.lstSites.Items(intOuterIndex).SubItems.Add("No")
            End If

            'get active html sitemap flag and convert true/false to readable yes/no 
            If rows(intOuterIndex).Item("activehtmlsitemap").ToString() = "1" Then
                CtrlSiteManager.lstSites.Items(intOuterIndex).SubItems.Add("Yes")
            Else
                CtrlSiteManager.lstSites.Items(intOuterIndex).SubItems.Add("No")
            End If


            'get enable schedule flag and convert true/false to readable yes/no 
            If CBool(rows(intOuterIndex).Item("enable_schedule").ToString()) Then
                ' Unlike the other flags, CBool accepts "True"/"False" or numeric text, so any
                ' nonzero number shows Yes, while other text throws.
                CtrlSiteManager.lstSites.Items(intOuterIndex).SubItems.Add("Yes")
            Else
                CtrlSiteManager.lstSites.Items(intOuterIndex).SubItems.Add("No")
            End If

            'get useRobots flag and convert true/false to readable yes/no 
            If rows(intOuterIndex).Item("userobots").ToString() = "1" Then
                CtrlSiteManager.lstSites.Items(intOuterIndex).SubItems.Add("Yes")
            Else
                CtrlSiteManager.lstSites.Items(intOuterIndex).SubItems.Add("No")
            End If

            'check values from database for last run, ftp and ping times
            If IsDBNull(rows(intOuterIndex).Item("last_crawled")) Then
                ' NULL timestamps become empty cells so every row keeps all eight columns aligned.
                CtrlSiteManager.lstSites.Items(intOuterIndex).SubItems.Add("")
            Else
                CtrlSiteManager.lstSites.Items(intOuterIndex).SubItems.Add(rows(intOuterIndex).Item("last_crawled").ToString())
            End If

            If IsDBNull(rows(intOuterIndex).Item("last_ftp")) Then
                CtrlSiteManager.lstSites.Items(intOuterIndex).SubItems.Add("")
            Else
                CtrlSiteManager.lstSites.Items(intOuterIndex).SubItems.Add(rows(intOuterIndex).Item("last_ftp").ToString())
            End If

            If IsDBNull(rows(intOuterIndex).Item("last_ping")) Then
                CtrlSiteManager.lstSites.Items(intOuterIndex).SubItems.Add("")
            Else
                CtrlSiteManager.lstSites.Items(intOuterIndex).SubItems.Add(rows(intOuterIndex).Item("last_ping").ToString())
            End If


        Next

        CtrlSiteManager.lstSites.Refresh()

    End Sub

    ''' <summary>
    ''' Raised by the setup panel when it closes; it returns to the site list without reloading it.
    ''' </summary>
    Private Sub SetUp_Close()
        CtrlSiteSetUp.Visible = False
        CtrlSiteManager.Visible = True
        CtrlListView.Visible = False
        CtrlInstructions.Visible = False
    End Sub

    Private Sub Manage_Site_Event(ByVal sitename As String)
        'Get current recid from sitename menu selection of manage sites
        'start up sitemanager form
        'pass in siterecord id from menu selection
        Dim site_id As Integer

        CtrlSiteManager.Visible = False
        CtrlSiteSetUp.Visible = True
        CtrlListView.Visible = False
        CtrlInstructions.Visible = False

        Dim oSite As New clsDefineSite
        ' The setup panel is given the record id looked up by site name.
        site_id = oSite.RecId(sitename)

        ' The labels must be filled before RefreshData, which the setup panel runs after receiving
        ' the site id and name.
        CtrlSiteSetUp.lblSiteRecid.Text = CStr(site_id)
        CtrlSiteSetUp.lblRecordName.Text = sitename

        CtrlSiteSetUp.RefreshData()

    End Sub

    Private Sub Delete_Site_Event(ByVal sitename As String)
        Dim oSite As clsDefineSite
        Dim oLinks As clsLinks
        Dim site_id As Integer

        If Globals.registered = False Then
            MessageBox.Show("Cannot delete site in Trial version", "Trial version")
        Else
            oSite = New clsDefineSite
            ' The id is read before DeleteSite so that the links can still be removed by site_id
            ' afterwards.
            site_id = oSite.RecId(sitename)
            oSite.DeleteSite(sitename, site_id)
            oLinks = New clsLinks
            oLinks.DeleteLinks(site_id)
        End If

        ' The list is reloaded even when deletion is refused.
        DisplaySites()

    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        GC.Collect()

        'Just incase the TrayIcon fails to be created at start up, its null, so set visible to be false will cause
        'an unhandled exception at app close.
        Try
            TrayIcon.Visible = False
        Catch
        End Try

        ' Worker is Nothing if no crawl was started in this session.
        If Worker IsNot Nothing Then
            Worker.Stop()
        End If

    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        ExitProg()
    End Sub

    ''' <summary>
    ''' Used by the Exit button and the Exit menu item.
    ''' </summary>
    Private Sub ExitProg()
        GC.Collect()
        TrayIcon.Visible = False

        ' If a sub is stop for a site during a download has occurred, need to set all not checked_out too
        ' must check as may have called exit without running any sites for first time since starting program
        If Worker IsNot Nothing Then
            Worker.Stop()
        End If
        ' Close raises FormClosed, which calls Worker.Stop once more.
        Me.Close()
    End Sub

    Private Sub StartStop()
        Dim sc As New clsDefineSite
        If sc.isScheduled Then
            ' 60000 ms is one minute; Schedule matches times to the minute, so each tick is one
            ' chance for a site whose time is that minute.
            TmrScheduler.Interval = 60000
            TmrScheduler.Start()
        Else
            TmrScheduler.Stop()
        End If
    End Sub

    Private Sub TmrMap_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TmrScheduler.Tick
        Dim objState As New clsInternetState
        ' Ticks are skipped while clsInternetState reports no connection, and a minute missed this
        ' way is not retried.
        If objState.state = True Then
            Schedule()
        End If

    End Sub

    ''' <summary>
    ''' Called once per timer tick. For each scheduled site it decides from the site's flags, time
    ''' and start date whether to start a crawl in this minute.
    ''' </summary>
    Private Sub Schedule()
        Dim site_id As Integer
        Dim boolDaily, boolMon, boolTue, boolWed, boolThu, boolFri, boolSat, boolSun, boolDateFrom, boolWeekly, boolMonthly As Boolean
        Dim dtmDateFrom As Date

        Dim intOuterIndex As Integer
        Dim dt As DataTable
        Dim strSQL As String
        Dim strError As String
        Dim strTimeFrom As String


        'Schedule processing
        intOuterIndex = 0
        strError = ""
        Dim oSitePage As New clsDefineSite

        'filter is passed in on "on" page from recid or sites from menu command
        'If no ID has been passed or site has been filtered out then we reply
        'false and ignore this sub, as it cannot be processed, as we do not
        'know which site to process
        'also not processed if no pages are visible
        If oSitePage.isScheduled Then

            ' Only sites with enable_schedule = 1 are loaded.
            strSQL = " SELECT recid, daily, weekly, monthly, mon, tue, wed, thu, fri, sat, sun, timefrom, datefrom FROM tbldefinesite WHERE enable_schedule = 1 "
            dt = dbHelper.DataTable(strSQL)
            strError = dbHelper.errorMessage

            If strError = "" Then
                If dt.Rows.Count > 0 Then
                    For intOuterIndex = 0 To dt.Rows.Count - 1
                        site_id = CInt(dt.Rows(intOuterIndex).Item("recid"))
                        boolDaily = CBool(dt.Rows(intOuterIndex).Item("daily"))
                        boolWeekly = CBool(dt.Rows(intOuterIndex).Item("weekly"))
                        boolMonthly = CBool(dt.Rows(intOuterIndex).Item("monthly"))
                        boolMon = CBool(dt.Rows(intOuterIndex).Item("mon"))
                        boolTue = CBool(dt.Rows(intOuterIndex).Item("tue"))
                        boolWed = CBool(dt.Rows(intOuterIndex).Item("wed"))
                        boolThu = CBool(dt.Rows(intOuterIndex).Item("thu"))
                        boolFri = CBool(dt.Rows(intOuterIndex).Item("fri"))
                        boolSat = CBool(dt.Rows(intOuterIndex).Item("sat"))
                        boolSun = CBool(dt.Rows(intOuterIndex).Item("sun"))
                        strTimeFrom = CStr(dt.Rows(intOuterIndex).Item("timefrom"))
                        dtmDateFrom = CDate(dt.Rows(intOuterIndex).Item("datefrom"))

                        Dim strHour As String = Now.Hour.ToString()
                        Dim strMinute As String = Now.Minute.ToString()
                        ' Zero-padding builds "HH:mm", so 9:05 becomes "09:05"; timefrom must be
                        ' stored in exactly this form, because the run checks compare the strings
                        ' for equality.
                        If Len(strHour) = 1 Then strHour = "0" & strHour
                        If Len(strMinute) = 1 Then strMinute = "0" & strMinute

                        Dim strCurrentTime As String = strHour & ":" & strMinute
                        Dim dtmTime As Date

                        ' Combines today's date with the stored time, so the start-date check
                        ' below also requires that time of day to have passed today.
                        dtmTime = CDate(Today & " " & strTimeFrom)

                        ' Both sides are evaluated because And is used; the site waits until
                        ' datefrom is reached and today's timefrom has passed.
                        If Today >= dtmDateFrom And Now >= dtmTime Then
                            boolDateFrom = True
                        Else
                            boolDateFrom = False
                        End If

                        If boolDateFrom = True Then
                            ' A daily run needs the daily flag, the flag for today's weekday and
                            ' the current minute equal to timefrom.
                            Select Case Now.DayOfWeek
                                Case DayOfWeek.Monday
                                    If boolDaily = True And boolMon = True And strTimeFrom = strCurrentTime Then
                                        'Schedule True
                                        runone(site_id)
                                    End If
                                Case DayOfWeek.Tuesday
                                    If boolDaily = True And boolTue = True And strTimeFrom = strCurrentTime Then
                                        'Schedule True
                                        runone(site_id)
                                    End If
                                Case DayOfWeek.Wednesday
                                    If boolDaily = True And boolWed = True And strTimeFrom = strCurrentTime Then
                                        'Schedule True
                                        runone(site_id)
                                    End If
                                Case DayOfWeek.Thursday
                                    If boolDaily = True And boolThu = True And strTimeFrom = strCurrentTime Then
                                        'Schedule True
                                        runone(site_id)
                                    End If
                                Case DayOfWeek.Friday
                                    If boolDaily = True And boolFri = True And strTimeFrom = strCurrentTime Then
                                        'Schedule True
                                        runone(site_id)
                                    End If
                                Case DayOfWeek.Saturday
                                    If boolDaily = True And boolSat = True And strTimeFrom = strCurrentTime Then
                                        'Schedule True
                                        runone(site_id)
                                    End If
                                Case DayOfWeek.Sunday
                                    If boolDaily = True And boolSun = True And strTimeFrom = strCurrentTime Then
                                        'Schedule True
                                        runone(site_id)
                                    End If
                            End Select

                            If boolWeekly = True Then
                                ' Weekly runs happen on datefrom's weekday; for example, a
                                ' datefrom that fell on a Wednesday means every Wednesday at
                                ' timefrom.
                                If Now.DayOfWeek = dtmDateFrom.DayOfWeek AndAlso strTimeFrom = strCurrentTime Then
                                    'Schedule True
                                    runone(site_id)
                                End If
                            End If

                            If boolMonthly = True Then
                                ' Monthly runs match datefrom's day of the month, so a datefrom on
                                ' the 31st fires only in months that have a 31st.
                                If Now.Day = dtmDateFrom.Day AndAlso strTimeFrom = strCurrentTime Then
                                    'Schedule True
                                    runone(site_id)
                                End If
                            End If
                        End If

                    Next
                End If

            Else
                ' loggingState was lower-cased in New, so any capitalization of "true" in the
                ' setting enables this.
                If Globals.loggingState = "true" Then
                    'begin logging for messages
                    Dim logTable As New clsLogTable
                    logTable.AddToTable("Error in getting configuration [frmMain, Schedule] ", strError)

                    Dim logwriter As New clsLogToTextFile
                    logwriter.AddText("Error in getting configuration [frmMain, Schedule] " & strError, CurDir() & "\error.txt")
                End If
            End If

        End If

    End Sub

    Private Sub cmdStartCrawl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStartCrawl.Click
        StartCrawl()
    End Sub

    Private Sub cmdStopCrawl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStopCrawl.Click
        cmdStartCrawl.Enabled = True
        cmdStopCrawl.Enabled = False
        StartCrawlToolStripMenuItem.Enabled = True
        StopCrawlToolStripMenuItem.Enabled = False

        ' Stop is enabled only after a worker has raised ThreadStarted, so Worker is set whenever
        ' this handler can be clicked.
        If Worker.IsCompleted = False Then
            Worker.Stop()
        End If

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub StartCrawl()
        ' RunAllIfConnected shows the site list, checks the connection and then calls runall.
        RunAllIfConnected()

    End Sub

    Private Sub RunAllIfConnected()
        Dim objState As clsInternetState

        CtrlSiteSetUp.Visible = False
        CtrlSiteManager.Visible = True
        CtrlListView.Visible = False
        CtrlInstructions.Visible = False

        objState = New clsInternetState
        If objState.state = False Then
            ' No crawl starts when clsInternetState reports no connection.
            MessageBox.Show("No internet connection" & vbCrLf & "This test may be disabled" & vbCrLf & "by setting 'checkforinternet' configuration setting" & vbCrLf & "in valmerex.config.exe file to 'false'", "Warning")
        Else
            runall()
        End If

    End Sub

    ''' <summary>
    ''' This can be raised from the worker's thread; TurnOffButtons marshals its UI changes through
    ''' Invoke.
    ''' </summary>
    Public Sub CrawlerEventStarted() Handles Worker.ThreadStarted

        TurnOffButtons()
        If Globals.loggingState = "true" Then
            Dim logTable As New clsLogTable
            logTable.AddToTable("Crawling Started [clsMain, CrawlerEventStarted]", "Crawling Started ")
        End If

    End Sub

    Public Sub CrawlerEventHandler() Handles Worker.ThreadComplete
        'Interrogate events to correct form
        If ShowForm = True Then
            CtrlListView.ScrollList_AddText("Crawling Finished", True)
            CtrlListView.ScrollList_AddText("----------------------------------------------------", True)
        End If
        Dim strTo, strFrom, strSMTP, strPassword, strUsername, strSubject, strSQL, strError, strBody As String
        Dim dt As DataTable


        'Crawler finished
        If Globals.loggingState = "true" Then
            Dim logTable As New clsLogTable
            logTable.AddToTable("Crawling finished [frmMain, CrawlerEventHandler]", "Crawling Finished")
        End If

        ' Buttons are re-enabled before the email is sent, so a slow SMTP call does not keep Start
        ' disabled.
        TurnOnButtons()

        'Reset the cursor
        Cursor.Current = Cursors.Default

        'send off email
        strSQL = " SELECT smtpservername, smtpusername, smtppassword, fromaddress, toaddress, emailsubject, sendemail, body FROM tblEmail WHERE recid = 1 "
        ' Email settings are kept in a single row with recid 1; an empty result has no Rows(0) and
        ' throws on the next line.
        dt = dbHelper.DataTable(strSQL)
        strError = dbHelper.errorMessage

        If strError = "" Then
            ' An email is sent only when sendemail is 1; errors are passed to clsEmail, which is
            ' given error.txt.
            If CInt(dt.Rows(0).Item("sendemail")) = 1 Then
                'get email details
                strSMTP = dt.Rows(0).Item("smtpservername").ToString()
                strUsername = dt.Rows(0).Item("smtpusername").ToString()
                strPassword = dt.Rows(0).Item("smtppassword").ToString()
                strFrom = dt.Rows(0).Item("fromaddress").ToString()
                strTo = dt.Rows(0).Item("toaddress").ToString()
                strBody = dt.Rows(0).Item("body").ToString()
                strSubject = dt.Rows(0).Item("emailsubject").ToString()

                'Send email
                Dim objEmail As New clsEmail(strSMTP, strUsername, strPassword, strTo, strFrom, strSubject, "", "", strBody, "", "", CurDir() & "\error.txt")
                objEmail.SendEmail()
            End If

        End If


    End Sub

    ''' <summary>
    ''' Each line reported by the worker is shown only while the window is visible; lines raised
    ''' while it sits in the tray are dropped.
    ''' </summary>
    Private Sub OnDisplay(ByVal URL As String, ByVal state As Boolean) Handles Worker.OnDisplayWorker
        If ShowForm = True Then
            CtrlListView.ScrollList_AddText(URL, state)
        End If
    End Sub

    Public Sub runall()

        intCount = 0
        ' Uses the parameterless constructor. The previous Worker, if any, is only replaced here
        ' and not stopped.
        Worker = New clsWorkerCrawler
        Worker.start()

    End Sub

    Public Sub runone(ByVal site_id As Integer)

        intCount = 0
        ' Builds a worker for one site; Schedule can call this more than once in one tick when
        ' several modes match, and each call replaces Worker.
        Worker = New clsWorkerCrawler(site_id)
        Worker.start()

    End Sub

    ''' <summary>
    ''' Raised by the setup panel's CrawlOnce event; it starts a worker for that site the same way
    ''' runone does, but leaves intCount unchanged.
    ''' </summary>
    Public Sub Crawl_Once(ByVal site_id As Integer)

        Worker = New clsWorkerCrawler(site_id)
        Worker.start()

    End Sub


#End Region

#Region " Menu Selection ........"
    '-----------------------------------------------------------------------------

    Private Sub cmdInstructions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInstructions.Click
        Instructions()
    End Sub

    Private Sub Instructions()
        CtrlSiteManager.Visible = False
        CtrlSiteSetUp.Visible = False
        CtrlListView.Visible = False
        CtrlInstructions.Visible = True
    End Sub

    Private Sub cmdLogListing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLogListing.Click
        Loggings()
    End Sub

    Private Sub cmdDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDetails.Click
        LogDetails()
    End Sub

    Private Sub Loggings()
        Dim objInst As New frmLogging
        objInst.ShowDialog()
    End Sub

    Private Sub LogDetails()
        Dim objLogDetails As New frmLoggingDetails
        objLogDetails.ShowDialog()
    End Sub

    Private Sub Enable_Clicked()
        ' Re-evaluates whether any site is scheduled after the setup panel toggles a site's
        ' schedule, then starts or stops the timer.
        StartStop()
    End Sub

    ''' <summary>
    ''' Reads and writes the same flag that SizeChanged and the tray handlers set.
    ''' </summary>
    Public Property ShowMessages() As Boolean
        Get
            Return ShowForm
        End Get
        Set(ByVal Value As Boolean)
            ShowForm = Value
        End Set
    End Property

    Private Sub TurnOffButtons()

        ' When called from the worker's thread, Invoke re-runs this method on the UI thread and
        ' waits for it to finish.
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf TurnOffButtons))
        Else
            CtrlSiteManager.Visible = False
            CtrlSiteSetUp.Visible = False
            CtrlListView.Visible = True
            cmdStartCrawl.Enabled = False
            cmdStopCrawl.Enabled = True
            StartCrawlToolStripMenuItem.Enabled = False
            StopCrawlToolStripMenuItem.Enabled = True
            If ShowForm = True Then
                ' The list is cleared for a new crawl only while the window is shown.
                CtrlListView.ScrollList_Clear()
                CtrlListView.ScrollList_AddText("----------------------------------------------------", True)
                CtrlListView.ScrollList_AddText("Crawling started", True)
            End If
        End If

    End Sub

    Private Sub TurnOnButtons()

        ' The same Invoke pattern as TurnOffButtons, so it is safe to call from ThreadComplete.
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf TurnOnButtons))
        Else
            cmdStartCrawl.Enabled = True
            cmdStopCrawl.Enabled = False
            StartCrawlToolStripMenuItem.Enabled = True
            StopCrawlToolStripMenuItem.Enabled = False
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim objTest As New frmTest
        objTest.ShowDialog()
    End Sub

    Private Sub cmdShowPages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShowPages.Click
        CtrlSiteManager.Visible = False
        CtrlSiteSetUp.Visible = False
        CtrlListView.Visible = True
        CtrlInstructions.Visible = False
    End Sub

    Private Sub cmdEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEmail.Click
        Dim objInst As New frmEmail
        objInst.ShowDialog()
    End Sub


#End Region

#Region " ToolStrip Selection ........"
    '-----------------------------------------------------------------------------
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        ExitProg()
    End Sub

    Private Sub LogListingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogListingsToolStripMenuItem.Click
        Loggings()
    End Sub

    Private Sub LogDetailsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogDetailsToolStripMenuItem.Click
        LogDetails()
    End Sub

    Private Sub SiteManagerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                                Handles SiteManagerToolStripMenuItem.Click
        SiteManager()
    End Sub

    Private Sub EmailSetupToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EmailSetupToolStripMenuItem.Click
        Dim Email As New frmEmail
        Email.ShowDialog()
    End Sub

    Private Sub HelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem.Click
        ' Uses the default form instance kept by My.Forms.
        My.Forms.frmHelp.ShowDialog()
    End Sub

    Private Sub StartToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartCrawlToolStripMenuItem.Click
        StartCrawl()
    End Sub

    Private Sub StopCrawlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopCrawlToolStripMenuItem.Click
        ' Reuses the button handler so the button and menu states change together.
        cmdStopCrawl_Click(sender, e)
    End Sub


#End Region
End Class
