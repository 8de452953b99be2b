Partial Class ctrlSiteSetUp
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlSiteSetUp))
        Me.Results = New System.Windows.Forms.TabControl
        Me.TabWeb = New System.Windows.Forms.TabPage
        Me.cmdAdvanced = New System.Windows.Forms.Button
        Me.GroupBox16 = New System.Windows.Forms.GroupBox
        Me.Label50 = New System.Windows.Forms.Label
        Me.chkGoogleAnalytics = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.chkXMLActive = New System.Windows.Forms.CheckBox
        Me.chkHTMLActive = New System.Windows.Forms.CheckBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.chkUseRobots = New System.Windows.Forms.CheckBox
        Me.Label37 = New System.Windows.Forms.Label
        Me.GroupBox11 = New System.Windows.Forms.GroupBox
        Me.Label41 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.txtSiteName = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtRootSite = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtRootPage = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtExcludeDirectories = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TabCrawl = New System.Windows.Forms.TabPage
        Me.GroupBox19 = New System.Windows.Forms.GroupBox
        Me.Label49 = New System.Windows.Forms.Label
        Me.Label48 = New System.Windows.Forms.Label
        Me.chkWindowsAuth = New System.Windows.Forms.CheckBox
        Me.Label47 = New System.Windows.Forms.Label
        Me.txtWindows_Domain = New System.Windows.Forms.TextBox
        Me.Label46 = New System.Windows.Forms.Label
        Me.txtWindows_Password = New System.Windows.Forms.TextBox
        Me.Label44 = New System.Windows.Forms.Label
        Me.txtWindows_Username = New System.Windows.Forms.TextBox
        Me.GroupBox18 = New System.Windows.Forms.GroupBox
        Me.chkCaseSensitive = New System.Windows.Forms.CheckBox
        Me.Label45 = New System.Windows.Forms.Label
        Me.GroupBox12 = New System.Windows.Forms.GroupBox
        Me.Label43 = New System.Windows.Forms.Label
        Me.Label42 = New System.Windows.Forms.Label
        Me.txtOutputFolder = New System.Windows.Forms.TextBox
        Me.Label38 = New System.Windows.Forms.Label
        Me.txtExcludeFileExt = New System.Windows.Forms.TextBox
        Me.txtHTMLSiteMapFileName = New System.Windows.Forms.TextBox
        Me.lblExcludeFileExtentions = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.lblCrawlInterval = New System.Windows.Forms.Label
        Me.txtCrawlInterval = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.cmdFolder = New System.Windows.Forms.Button
        Me.txtXMLSiteMapFileName = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.TabXMLSiteMap = New System.Windows.Forms.TabPage
        Me.GroupBox17 = New System.Windows.Forms.GroupBox
        Me.cmdXMLSiteMap = New System.Windows.Forms.Button
        Me.GroupBox13 = New System.Windows.Forms.GroupBox
        Me.txtChangeFrequency = New System.Windows.Forms.ComboBox
        Me.dtPicker = New System.Windows.Forms.DateTimePicker
        Me.txtPriority = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.txtFileLastMod = New System.Windows.Forms.ComboBox
        Me.Priority = New System.Windows.Forms.Label
        Me.TabHTMLSiteMap = New System.Windows.Forms.TabPage
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.cmdFolderAlias = New System.Windows.Forms.Button
        Me.cmdMakeHTMLSiteMap = New System.Windows.Forms.Button
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.Label39 = New System.Windows.Forms.Label
        Me.txtStyleSheet = New System.Windows.Forms.TextBox
        Me.txtTemplateFile = New System.Windows.Forms.TextBox
        Me.butTemplateFile = New System.Windows.Forms.Button
        Me.Label36 = New System.Windows.Forms.Label
        Me.Label35 = New System.Windows.Forms.Label
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.cmdFormat = New System.Windows.Forms.Button
        Me.cmdOtherFormating = New System.Windows.Forms.Button
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.lblFolderDescription = New System.Windows.Forms.Label
        Me.lblSortCategories = New System.Windows.Forms.Label
        Me.txtSortCategories = New System.Windows.Forms.ComboBox
        Me.Label31 = New System.Windows.Forms.Label
        Me.chkCategories = New System.Windows.Forms.CheckBox
        Me.lblLayout = New System.Windows.Forms.Label
        Me.txtLayout = New System.Windows.Forms.ComboBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Label29 = New System.Windows.Forms.Label
        Me.radExtractHyperLink = New System.Windows.Forms.RadioButton
        Me.radURLHyperLink = New System.Windows.Forms.RadioButton
        Me.radDescriptionHyperLink = New System.Windows.Forms.RadioButton
        Me.radTitleHyperLink = New System.Windows.Forms.RadioButton
        Me.Label34 = New System.Windows.Forms.Label
        Me.cmbSortOrder = New System.Windows.Forms.ComboBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.chkExtract = New System.Windows.Forms.CheckBox
        Me.chkURL = New System.Windows.Forms.CheckBox
        Me.chkDescription = New System.Windows.Forms.CheckBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.chkTitle = New System.Windows.Forms.CheckBox
        Me.TabFTP = New System.Windows.Forms.TabPage
        Me.Label40 = New System.Windows.Forms.Label
        Me.GroupBox15 = New System.Windows.Forms.GroupBox
        Me.cmdFTPHTMLSiteMap = New System.Windows.Forms.Button
        Me.cmdFTPSiteMap = New System.Windows.Forms.Button
        Me.cmdPingSearchURLs = New System.Windows.Forms.Button
        Me.cmdSetUpPingURLs = New System.Windows.Forms.Button
        Me.chkFTPSiteMap = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblSiteMapFolder = New System.Windows.Forms.Label
        Me.lblSiteMap = New System.Windows.Forms.Label
        Me.chkNotify = New System.Windows.Forms.CheckBox
        Me.GroupBox14 = New System.Windows.Forms.GroupBox
        Me.lblDomain = New System.Windows.Forms.Label
        Me.txtDomain = New System.Windows.Forms.TextBox
        Me.Label30 = New System.Windows.Forms.Label
        Me.txtHost = New System.Windows.Forms.TextBox
        Me.txtHTMLRemotePath = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtPort = New System.Windows.Forms.TextBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.txtRemotePath = New System.Windows.Forms.TextBox
        Me.chkUsePassive = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmdTestFTP = New System.Windows.Forms.Button
        Me.TabSchedule = New System.Windows.Forms.TabPage
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.dtDate = New System.Windows.Forms.DateTimePicker
        Me.dtTime = New System.Windows.Forms.DateTimePicker
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkEnable = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.radMonthly = New System.Windows.Forms.RadioButton
        Me.radWeekly = New System.Windows.Forms.RadioButton
        Me.radDaily = New System.Windows.Forms.RadioButton
        Me.chkSunday = New System.Windows.Forms.CheckBox
        Me.chkSaturday = New System.Windows.Forms.CheckBox
        Me.chkFriday = New System.Windows.Forms.CheckBox
        Me.chkThursday = New System.Windows.Forms.CheckBox
        Me.chkWednesday = New System.Windows.Forms.CheckBox
        Me.chkTuesday = New System.Windows.Forms.CheckBox
        Me.chkMonday = New System.Windows.Forms.CheckBox
        Me.TabResults = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.cmdXMLValidate = New System.Windows.Forms.Button
        Me.cmdDisplaySiteMap = New System.Windows.Forms.Button
        Me.txtResults = New System.Windows.Forms.TextBox
        Me.txtRecId = New System.Windows.Forms.Label
        Me.lblRecordName = New System.Windows.Forms.Label
        Me.lblSiteRecid = New System.Windows.Forms.Label
        Me.cmdBack = New System.Windows.Forms.Button
        Me.cmdNext = New System.Windows.Forms.Button
        Me.cmdStart = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.Label32 = New System.Windows.Forms.Label
        Me.pnlHTMLRed = New System.Windows.Forms.Panel
        Me.pnlHTMLGreen = New System.Windows.Forms.Panel
        Me.Label33 = New System.Windows.Forms.Label
        Me.pnlXMLGreen = New System.Windows.Forms.Panel
        Me.pnlXMLRed = New System.Windows.Forms.Panel
        Me.chkUseGZIP = New System.Windows.Forms.CheckBox
        Me.Results.SuspendLayout()
        Me.TabWeb.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.TabCrawl.SuspendLayout()
        Me.GroupBox19.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.TabXMLSiteMap.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.TabHTMLSiteMap.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabFTP.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.TabSchedule.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabResults.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Results
        '
        Me.Results.Controls.Add(Me.TabWeb)
        Me.Results.Controls.Add(Me.TabCrawl)
        Me.Results.Controls.Add(Me.TabXMLSiteMap)
        Me.Results.Controls.Add(Me.TabHTMLSiteMap)
        Me.Results.Controls.Add(Me.TabFTP)
        Me.Results.Controls.Add(Me.TabSchedule)
        Me.Results.Controls.Add(Me.TabResults)
        Me.Results.Location = New System.Drawing.Point(16, 49)
        Me.Results.Name = "Results"
        Me.Results.SelectedIndex = 0
        Me.Results.Size = New System.Drawing.Size(695, 384)
        Me.Results.TabIndex = 0
        '
        'TabWeb
        '
        Me.TabWeb.Controls.Add(Me.cmdAdvanced)
        Me.TabWeb.Controls.Add(Me.GroupBox16)
        Me.TabWeb.Controls.Add(Me.GroupBox11)
        Me.TabWeb.Controls.Add(Me.GroupBox9)
        Me.TabWeb.Location = New System.Drawing.Point(4, 22)
        Me.TabWeb.Name = "TabWeb"
        Me.TabWeb.Size = New System.Drawing.Size(687, 358)
        Me.TabWeb.TabIndex = 0
        Me.TabWeb.Text = "1. Web settings"
        Me.TabWeb.UseVisualStyleBackColor = True
        '
        'cmdAdvanced
        '
        Me.cmdAdvanced.Location = New System.Drawing.Point(545, 229)
        Me.cmdAdvanced.Name = "cmdAdvanced"
        Me.cmdAdvanced.Size = New System.Drawing.Size(114, 27)
        Me.cmdAdvanced.TabIndex = 49
        Me.cmdAdvanced.Text = "Advanced ..."
        Me.cmdAdvanced.UseVisualStyleBackColor = True
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.Label50)
        Me.GroupBox16.Controls.Add(Me.chkGoogleAnalytics)
        Me.GroupBox16.Controls.Add(Me.Label4)
        Me.GroupBox16.Controls.Add(Me.chkXMLActive)
        Me.GroupBox16.Controls.Add(Me.chkHTMLActive)
        Me.GroupBox16.Controls.Add(Me.Label12)
        Me.GroupBox16.Controls.Add(Me.chkUseRobots)
        Me.GroupBox16.Controls.Add(Me.Label37)
        Me.GroupBox16.Location = New System.Drawing.Point(17, 14)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(154, 175)
        Me.GroupBox16.TabIndex = 48
        Me.GroupBox16.TabStop = False
        '
        'Label50
        '
        Me.Label50.Location = New System.Drawing.Point(2, 112)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(125, 16)
        Me.Label50.TabIndex = 47
        Me.Label50.Text = "Check Google Analytics"
        Me.Label50.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkGoogleAnalytics
        '
        Me.chkGoogleAnalytics.Location = New System.Drawing.Point(131, 114)
        Me.chkGoogleAnalytics.Name = "chkGoogleAnalytics"
        Me.chkGoogleAnalytics.Size = New System.Drawing.Size(15, 14)
        Me.chkGoogleAnalytics.TabIndex = 46
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(15, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(113, 14)
        Me.Label4.TabIndex = 29
        Me.Label4.Text = "Create XML site map"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkXMLActive
        '
        Me.chkXMLActive.Location = New System.Drawing.Point(133, 23)
        Me.chkXMLActive.Name = "chkXMLActive"
        Me.chkXMLActive.Size = New System.Drawing.Size(15, 14)
        Me.chkXMLActive.TabIndex = 5
        '
        'chkHTMLActive
        '
        Me.chkHTMLActive.AutoSize = True
        Me.chkHTMLActive.Location = New System.Drawing.Point(133, 45)
        Me.chkHTMLActive.Name = "chkHTMLActive"
        Me.chkHTMLActive.Size = New System.Drawing.Size(15, 14)
        Me.chkHTMLActive.TabIndex = 44
        Me.chkHTMLActive.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(39, 77)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(88, 16)
        Me.Label12.TabIndex = 42
        Me.Label12.Text = "Use robots.txt"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkUseRobots
        '
        Me.chkUseRobots.Location = New System.Drawing.Point(132, 79)
        Me.chkUseRobots.Name = "chkUseRobots"
        Me.chkUseRobots.Size = New System.Drawing.Size(15, 14)
        Me.chkUseRobots.TabIndex = 41
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(15, 45)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(113, 13)
        Me.Label37.TabIndex = 45
        Me.Label37.Text = "Create HTML site map"
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.Label41)
        Me.GroupBox11.Controls.Add(Me.Label18)
        Me.GroupBox11.Controls.Add(Me.Label19)
        Me.GroupBox11.Controls.Add(Me.Label20)
        Me.GroupBox11.Controls.Add(Me.Label21)
        Me.GroupBox11.Controls.Add(Me.Label22)
        Me.GroupBox11.Location = New System.Drawing.Point(17, 196)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(504, 147)
        Me.GroupBox11.TabIndex = 47
        Me.GroupBox11.TabStop = False
        '
        'Label41
        '
        Me.Label41.Location = New System.Drawing.Point(25, 110)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(368, 16)
        Me.Label41.TabIndex = 44
        Me.Label41.Text = "The Create HTML box needs to be ticked to create an HTML site map"
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(25, 11)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(416, 16)
        Me.Label18.TabIndex = 37
        Me.Label18.Text = "Root site URL is the root level URL e.g. http://www.mysite.com"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(25, 28)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(424, 32)
        Me.Label19.TabIndex = 38
        Me.Label19.Text = "Start page URL is the page from where crawling is to start e.g. http://www.mysite" & _
            ".com/default.asp or http://www.mysite/pages/default.htm"
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(25, 60)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(440, 32)
        Me.Label20.TabIndex = 39
        Me.Label20.Text = "Exclude directories are those folders you want excluded.  Add one entry per line " & _
            "in the form /pages/ to exlcude the pages folder and all child folders."
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(25, 92)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(368, 16)
        Me.Label21.TabIndex = 40
        Me.Label21.Text = "The Create XML box needs to be ticked to create an XML site map"
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(25, 127)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(355, 16)
        Me.Label22.TabIndex = 43
        Me.Label22.Text = "Tick the robots check box for that the crawler follows the robots.txt file"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.txtSiteName)
        Me.GroupBox9.Controls.Add(Me.Label16)
        Me.GroupBox9.Controls.Add(Me.txtRootSite)
        Me.GroupBox9.Controls.Add(Me.Label1)
        Me.GroupBox9.Controls.Add(Me.txtRootPage)
        Me.GroupBox9.Controls.Add(Me.Label2)
        Me.GroupBox9.Controls.Add(Me.txtExcludeDirectories)
        Me.GroupBox9.Controls.Add(Me.Label3)
        Me.GroupBox9.Location = New System.Drawing.Point(177, 14)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(497, 175)
        Me.GroupBox9.TabIndex = 46
        Me.GroupBox9.TabStop = False
        '
        'txtSiteName
        '
        Me.txtSiteName.Location = New System.Drawing.Point(115, 15)
        Me.txtSiteName.Name = "txtSiteName"
        Me.txtSiteName.Size = New System.Drawing.Size(368, 20)
        Me.txtSiteName.TabIndex = 1
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(39, 15)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(72, 16)
        Me.Label16.TabIndex = 36
        Me.Label16.Text = "Site Name"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRootSite
        '
        Me.txtRootSite.Location = New System.Drawing.Point(115, 41)
        Me.txtRootSite.Name = "txtRootSite"
        Me.txtRootSite.Size = New System.Drawing.Size(368, 20)
        Me.txtRootSite.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(23, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "Root site URL"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRootPage
        '
        Me.txtRootPage.Location = New System.Drawing.Point(115, 71)
        Me.txtRootPage.Name = "txtRootPage"
        Me.txtRootPage.Size = New System.Drawing.Size(368, 20)
        Me.txtRootPage.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(23, 71)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "Start page url"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtExcludeDirectories
        '
        Me.txtExcludeDirectories.Location = New System.Drawing.Point(115, 98)
        Me.txtExcludeDirectories.Multiline = True
        Me.txtExcludeDirectories.Name = "txtExcludeDirectories"
        Me.txtExcludeDirectories.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtExcludeDirectories.Size = New System.Drawing.Size(368, 64)
        Me.txtExcludeDirectories.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(7, 99)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 16)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "Exclude directories"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TabCrawl
        '
        Me.TabCrawl.Controls.Add(Me.GroupBox19)
        Me.TabCrawl.Controls.Add(Me.GroupBox18)
        Me.TabCrawl.Controls.Add(Me.GroupBox12)
        Me.TabCrawl.Location = New System.Drawing.Point(4, 22)
        Me.TabCrawl.Name = "TabCrawl"
        Me.TabCrawl.Size = New System.Drawing.Size(687, 358)
        Me.TabCrawl.TabIndex = 1
        Me.TabCrawl.Text = "2. Crawl settings"
        Me.TabCrawl.UseVisualStyleBackColor = True
        '
        'GroupBox19
        '
        Me.GroupBox19.Controls.Add(Me.Label49)
        Me.GroupBox19.Controls.Add(Me.Label48)
        Me.GroupBox19.Controls.Add(Me.chkWindowsAuth)
        Me.GroupBox19.Controls.Add(Me.Label47)
        Me.GroupBox19.Controls.Add(Me.txtWindows_Domain)
        Me.GroupBox19.Controls.Add(Me.Label46)
        Me.GroupBox19.Controls.Add(Me.txtWindows_Password)
        Me.GroupBox19.Controls.Add(Me.Label44)
        Me.GroupBox19.Controls.Add(Me.txtWindows_Username)
        Me.GroupBox19.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.GroupBox19.Location = New System.Drawing.Point(22, 228)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Size = New System.Drawing.Size(643, 111)
        Me.GroupBox19.TabIndex = 70
        Me.GroupBox19.TabStop = False
        Me.GroupBox19.Text = "Windows Authentication Settings"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label49.Location = New System.Drawing.Point(8, 16)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(364, 13)
        Me.Label49.TabIndex = 8
        Me.Label49.Text = "Use this when you have a Windows server and a password protected folder"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label48.Location = New System.Drawing.Point(275, 45)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(121, 26)
        Me.Label48.TabIndex = 7
        Me.Label48.Text = "Tick to allow the use of " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Windows authentication"
        Me.Label48.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkWindowsAuth
        '
        Me.chkWindowsAuth.AutoSize = True
        Me.chkWindowsAuth.Location = New System.Drawing.Point(401, 52)
        Me.chkWindowsAuth.Name = "chkWindowsAuth"
        Me.chkWindowsAuth.Size = New System.Drawing.Size(15, 14)
        Me.chkWindowsAuth.TabIndex = 6
        Me.chkWindowsAuth.UseVisualStyleBackColor = True
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label47.Location = New System.Drawing.Point(446, 75)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(43, 13)
        Me.Label47.TabIndex = 5
        Me.Label47.Text = "Domain"
        Me.Label47.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtWindows_Domain
        '
        Me.txtWindows_Domain.Location = New System.Drawing.Point(500, 72)
        Me.txtWindows_Domain.Name = "txtWindows_Domain"
        Me.txtWindows_Domain.Size = New System.Drawing.Size(124, 20)
        Me.txtWindows_Domain.TabIndex = 4
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label46.Location = New System.Drawing.Point(436, 49)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(53, 13)
        Me.Label46.TabIndex = 3
        Me.Label46.Text = "Password"
        Me.Label46.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtWindows_Password
        '
        Me.txtWindows_Password.Location = New System.Drawing.Point(500, 45)
        Me.txtWindows_Password.Name = "txtWindows_Password"
        Me.txtWindows_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtWindows_Password.Size = New System.Drawing.Size(124, 20)
        Me.txtWindows_Password.TabIndex = 2
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label44.Location = New System.Drawing.Point(436, 22)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(55, 13)
        Me.Label44.TabIndex = 1
        Me.Label44.Text = "Username"
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtWindows_Username
        '
        Me.txtWindows_Username.Location = New System.Drawing.Point(500, 19)
        Me.txtWindows_Username.Name = "txtWindows_Username"
        Me.txtWindows_Username.Size = New System.Drawing.Size(124, 20)
        Me.txtWindows_Username.TabIndex = 0
        '
        'GroupBox18
        '
        Me.GroupBox18.Controls.Add(Me.chkCaseSensitive)
        Me.GroupBox18.Controls.Add(Me.Label45)
        Me.GroupBox18.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.GroupBox18.Location = New System.Drawing.Point(22, 156)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Size = New System.Drawing.Size(644, 66)
        Me.GroupBox18.TabIndex = 69
        Me.GroupBox18.TabStop = False
        Me.GroupBox18.Text = "Advanced crawl settings"
        '
        'chkCaseSensitive
        '
        Me.chkCaseSensitive.AutoSize = True
        Me.chkCaseSensitive.Location = New System.Drawing.Point(278, 23)
        Me.chkCaseSensitive.Name = "chkCaseSensitive"
        Me.chkCaseSensitive.Size = New System.Drawing.Size(15, 14)
        Me.chkCaseSensitive.TabIndex = 4
        Me.chkCaseSensitive.UseVisualStyleBackColor = True
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label45.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label45.Location = New System.Drawing.Point(102, 20)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(167, 26)
        Me.Label45.TabIndex = 3
        Me.Label45.Text = "Tick to make crawl case sensitive" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "as required for linux servers"
        Me.Label45.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.Label43)
        Me.GroupBox12.Controls.Add(Me.Label42)
        Me.GroupBox12.Controls.Add(Me.txtOutputFolder)
        Me.GroupBox12.Controls.Add(Me.Label38)
        Me.GroupBox12.Controls.Add(Me.txtExcludeFileExt)
        Me.GroupBox12.Controls.Add(Me.txtHTMLSiteMapFileName)
        Me.GroupBox12.Controls.Add(Me.lblExcludeFileExtentions)
        Me.GroupBox12.Controls.Add(Me.Label17)
        Me.GroupBox12.Controls.Add(Me.lblCrawlInterval)
        Me.GroupBox12.Controls.Add(Me.txtCrawlInterval)
        Me.GroupBox12.Controls.Add(Me.Label15)
        Me.GroupBox12.Controls.Add(Me.cmdFolder)
        Me.GroupBox12.Controls.Add(Me.txtXMLSiteMapFileName)
        Me.GroupBox12.Controls.Add(Me.Label13)
        Me.GroupBox12.Location = New System.Drawing.Point(22, 7)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(644, 143)
        Me.GroupBox12.TabIndex = 68
        Me.GroupBox12.TabStop = False
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(340, 112)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(133, 13)
        Me.Label43.TabIndex = 69
        Me.Label43.Text = "Normally use xml extension"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(340, 88)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(175, 13)
        Me.Label42.TabIndex = 68
        Me.Label42.Text = "Normally use .html or .htm extension"
        '
        'txtOutputFolder
        '
        Me.txtOutputFolder.Location = New System.Drawing.Point(174, 60)
        Me.txtOutputFolder.Name = "txtOutputFolder"
        Me.txtOutputFolder.Size = New System.Drawing.Size(331, 20)
        Me.txtOutputFolder.TabIndex = 15
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(46, 87)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(121, 13)
        Me.Label38.TabIndex = 67
        Me.Label38.Text = "HTML site map filename"
        '
        'txtExcludeFileExt
        '
        Me.txtExcludeFileExt.Location = New System.Drawing.Point(174, 13)
        Me.txtExcludeFileExt.Name = "txtExcludeFileExt"
        Me.txtExcludeFileExt.Size = New System.Drawing.Size(332, 20)
        Me.txtExcludeFileExt.TabIndex = 13
        '
        'txtHTMLSiteMapFileName
        '
        Me.txtHTMLSiteMapFileName.Location = New System.Drawing.Point(174, 84)
        Me.txtHTMLSiteMapFileName.Name = "txtHTMLSiteMapFileName"
        Me.txtHTMLSiteMapFileName.Size = New System.Drawing.Size(156, 20)
        Me.txtHTMLSiteMapFileName.TabIndex = 66
        '
        'lblExcludeFileExtentions
        '
        Me.lblExcludeFileExtentions.Location = New System.Drawing.Point(25, 13)
        Me.lblExcludeFileExtentions.Name = "lblExcludeFileExtentions"
        Me.lblExcludeFileExtentions.Size = New System.Drawing.Size(140, 16)
        Me.lblExcludeFileExtentions.TabIndex = 48
        Me.lblExcludeFileExtentions.Text = "Excluded file extentions"
        Me.lblExcludeFileExtentions.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(512, 10)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(112, 28)
        Me.Label17.TabIndex = 65
        Me.Label17.Text = "separate by space with no dot"
        '
        'lblCrawlInterval
        '
        Me.lblCrawlInterval.Location = New System.Drawing.Point(22, 37)
        Me.lblCrawlInterval.Name = "lblCrawlInterval"
        Me.lblCrawlInterval.Size = New System.Drawing.Size(144, 16)
        Me.lblCrawlInterval.TabIndex = 49
        Me.lblCrawlInterval.Text = "Crawling Interval (millisecs)"
        Me.lblCrawlInterval.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCrawlInterval
        '
        Me.txtCrawlInterval.Location = New System.Drawing.Point(174, 36)
        Me.txtCrawlInterval.Name = "txtCrawlInterval"
        Me.txtCrawlInterval.Size = New System.Drawing.Size(40, 20)
        Me.txtCrawlInterval.TabIndex = 14
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(54, 62)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(112, 16)
        Me.Label15.TabIndex = 52
        Me.Label15.Text = "Map output folder"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdFolder
        '
        Me.cmdFolder.Location = New System.Drawing.Point(511, 58)
        Me.cmdFolder.Name = "cmdFolder"
        Me.cmdFolder.Size = New System.Drawing.Size(72, 24)
        Me.cmdFolder.TabIndex = 53
        Me.cmdFolder.Text = "Folder >>"
        '
        'txtXMLSiteMapFileName
        '
        Me.txtXMLSiteMapFileName.Location = New System.Drawing.Point(174, 109)
        Me.txtXMLSiteMapFileName.Name = "txtXMLSiteMapFileName"
        Me.txtXMLSiteMapFileName.Size = New System.Drawing.Size(156, 20)
        Me.txtXMLSiteMapFileName.TabIndex = 16
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(38, 110)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(128, 16)
        Me.Label13.TabIndex = 59
        Me.Label13.Text = "XML site map filename"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TabXMLSiteMap
        '
        Me.TabXMLSiteMap.Controls.Add(Me.GroupBox17)
        Me.TabXMLSiteMap.Controls.Add(Me.GroupBox13)
        Me.TabXMLSiteMap.Location = New System.Drawing.Point(4, 22)
        Me.TabXMLSiteMap.Name = "TabXMLSiteMap"
        Me.TabXMLSiteMap.Size = New System.Drawing.Size(687, 358)
        Me.TabXMLSiteMap.TabIndex = 6
        Me.TabXMLSiteMap.Text = "3. XML Site Map"
        Me.TabXMLSiteMap.UseVisualStyleBackColor = True
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.chkUseGZIP)
        Me.GroupBox17.Controls.Add(Me.cmdXMLSiteMap)
        Me.GroupBox17.Location = New System.Drawing.Point(38, 128)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(600, 101)
        Me.GroupBox17.TabIndex = 72
        Me.GroupBox17.TabStop = False
        '
        'cmdXMLSiteMap
        '
        Me.cmdXMLSiteMap.Image = My.Resources.Resources.green_tick_small
        Me.cmdXMLSiteMap.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdXMLSiteMap.Location = New System.Drawing.Point(225, 25)
        Me.cmdXMLSiteMap.Name = "cmdXMLSiteMap"
        Me.cmdXMLSiteMap.Size = New System.Drawing.Size(136, 24)
        Me.cmdXMLSiteMap.TabIndex = 0
        Me.cmdXMLSiteMap.Text = "Make XML Site Map"
        Me.cmdXMLSiteMap.UseVisualStyleBackColor = True
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.txtChangeFrequency)
        Me.GroupBox13.Controls.Add(Me.dtPicker)
        Me.GroupBox13.Controls.Add(Me.txtPriority)
        Me.GroupBox13.Controls.Add(Me.Label11)
        Me.GroupBox13.Controls.Add(Me.Label14)
        Me.GroupBox13.Controls.Add(Me.txtFileLastMod)
        Me.GroupBox13.Controls.Add(Me.Priority)
        Me.GroupBox13.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.GroupBox13.Location = New System.Drawing.Point(38, 7)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(600, 109)
        Me.GroupBox13.TabIndex = 71
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Settings"
        '
        'txtChangeFrequency
        '
        Me.txtChangeFrequency.Location = New System.Drawing.Point(236, 23)
        Me.txtChangeFrequency.Name = "txtChangeFrequency"
        Me.txtChangeFrequency.Size = New System.Drawing.Size(112, 21)
        Me.txtChangeFrequency.TabIndex = 64
        '
        'dtPicker
        '
        Me.dtPicker.Location = New System.Drawing.Point(356, 47)
        Me.dtPicker.Name = "dtPicker"
        Me.dtPicker.Size = New System.Drawing.Size(120, 20)
        Me.dtPicker.TabIndex = 66
        '
        'txtPriority
        '
        Me.txtPriority.Location = New System.Drawing.Point(236, 71)
        Me.txtPriority.Name = "txtPriority"
        Me.txtPriority.Size = New System.Drawing.Size(60, 20)
        Me.txtPriority.TabIndex = 67
        '
        'Label11
        '
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(132, 49)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(96, 16)
        Me.Label11.TabIndex = 70
        Me.Label11.Text = "File last modified"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(124, 25)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(104, 16)
        Me.Label14.TabIndex = 68
        Me.Label14.Text = "Change Frequency"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtFileLastMod
        '
        Me.txtFileLastMod.Location = New System.Drawing.Point(236, 47)
        Me.txtFileLastMod.Name = "txtFileLastMod"
        Me.txtFileLastMod.Size = New System.Drawing.Size(112, 21)
        Me.txtFileLastMod.TabIndex = 65
        '
        'Priority
        '
        Me.Priority.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Priority.Location = New System.Drawing.Point(164, 72)
        Me.Priority.Name = "Priority"
        Me.Priority.Size = New System.Drawing.Size(64, 16)
        Me.Priority.TabIndex = 69
        Me.Priority.Text = "Priority"
        Me.Priority.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TabHTMLSiteMap
        '
        Me.TabHTMLSiteMap.Controls.Add(Me.GroupBox10)
        Me.TabHTMLSiteMap.Controls.Add(Me.GroupBox7)
        Me.TabHTMLSiteMap.Controls.Add(Me.GroupBox8)
        Me.TabHTMLSiteMap.Controls.Add(Me.GroupBox6)
        Me.TabHTMLSiteMap.Controls.Add(Me.GroupBox5)
        Me.TabHTMLSiteMap.Location = New System.Drawing.Point(4, 22)
        Me.TabHTMLSiteMap.Name = "TabHTMLSiteMap"
        Me.TabHTMLSiteMap.Padding = New System.Windows.Forms.Padding(3)
        Me.TabHTMLSiteMap.Size = New System.Drawing.Size(687, 358)
        Me.TabHTMLSiteMap.TabIndex = 5
        Me.TabHTMLSiteMap.Text = "4. HTML Site Map"
        Me.TabHTMLSiteMap.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.cmdFolderAlias)
        Me.GroupBox10.Controls.Add(Me.cmdMakeHTMLSiteMap)
        Me.GroupBox10.Location = New System.Drawing.Point(491, 245)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(177, 103)
        Me.GroupBox10.TabIndex = 13
        Me.GroupBox10.TabStop = False
        '
        'cmdFolderAlias
        '
        Me.cmdFolderAlias.Location = New System.Drawing.Point(20, 19)
        Me.cmdFolderAlias.Name = "cmdFolderAlias"
        Me.cmdFolderAlias.Size = New System.Drawing.Size(136, 23)
        Me.cmdFolderAlias.TabIndex = 3
        Me.cmdFolderAlias.Text = "Folder Alias ..."
        Me.cmdFolderAlias.UseVisualStyleBackColor = True
        '
        'cmdMakeHTMLSiteMap
        '
        Me.cmdMakeHTMLSiteMap.Image = CType(resources.GetObject("cmdMakeHTMLSiteMap.Image"), System.Drawing.Image)
        Me.cmdMakeHTMLSiteMap.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdMakeHTMLSiteMap.Location = New System.Drawing.Point(20, 61)
        Me.cmdMakeHTMLSiteMap.Name = "cmdMakeHTMLSiteMap"
        Me.cmdMakeHTMLSiteMap.Size = New System.Drawing.Size(136, 24)
        Me.cmdMakeHTMLSiteMap.TabIndex = 2
        Me.cmdMakeHTMLSiteMap.Text = "   Make HTML Site Map"
        Me.cmdMakeHTMLSiteMap.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label39)
        Me.GroupBox7.Controls.Add(Me.txtStyleSheet)
        Me.GroupBox7.Controls.Add(Me.txtTemplateFile)
        Me.GroupBox7.Controls.Add(Me.butTemplateFile)
        Me.GroupBox7.Controls.Add(Me.Label36)
        Me.GroupBox7.Controls.Add(Me.Label35)
        Me.GroupBox7.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.GroupBox7.Location = New System.Drawing.Point(26, 245)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(455, 103)
        Me.GroupBox7.TabIndex = 12
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Template"
        '
        'Label39
        '
        Me.Label39.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label39.Location = New System.Drawing.Point(112, 66)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(296, 32)
        Me.Label39.TabIndex = 45
        Me.Label39.Text = "Stylesheet is not required when you are using a template, as it is assumed the sty" & _
            "lesheet is in the template"
        '
        'txtStyleSheet
        '
        Me.txtStyleSheet.Location = New System.Drawing.Point(115, 43)
        Me.txtStyleSheet.Name = "txtStyleSheet"
        Me.txtStyleSheet.Size = New System.Drawing.Size(268, 20)
        Me.txtStyleSheet.TabIndex = 44
        '
        'txtTemplateFile
        '
        Me.txtTemplateFile.Location = New System.Drawing.Point(117, 14)
        Me.txtTemplateFile.Name = "txtTemplateFile"
        Me.txtTemplateFile.Size = New System.Drawing.Size(266, 20)
        Me.txtTemplateFile.TabIndex = 43
        '
        'butTemplateFile
        '
        Me.butTemplateFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.butTemplateFile.Location = New System.Drawing.Point(392, 13)
        Me.butTemplateFile.Name = "butTemplateFile"
        Me.butTemplateFile.Size = New System.Drawing.Size(52, 20)
        Me.butTemplateFile.TabIndex = 42
        Me.butTemplateFile.Text = "File >>"
        Me.butTemplateFile.UseVisualStyleBackColor = True
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label36.Location = New System.Drawing.Point(30, 46)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(81, 13)
        Me.Label36.TabIndex = 41
        Me.Label36.Text = "Stylesheet URL"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label35.Location = New System.Drawing.Point(44, 17)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(67, 13)
        Me.Label35.TabIndex = 40
        Me.Label35.Text = "Template file"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.cmdFormat)
        Me.GroupBox8.Controls.Add(Me.cmdOtherFormating)
        Me.GroupBox8.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.GroupBox8.Location = New System.Drawing.Point(380, 137)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(288, 102)
        Me.GroupBox8.TabIndex = 11
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Format"
        '
        'cmdFormat
        '
        Me.cmdFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFormat.Location = New System.Drawing.Point(80, 20)
        Me.cmdFormat.Name = "cmdFormat"
        Me.cmdFormat.Size = New System.Drawing.Size(136, 24)
        Me.cmdFormat.TabIndex = 9
        Me.cmdFormat.Text = "Fonts, Colors etc ..."
        Me.cmdFormat.UseVisualStyleBackColor = True
        '
        'cmdOtherFormating
        '
        Me.cmdOtherFormating.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOtherFormating.Location = New System.Drawing.Point(80, 65)
        Me.cmdOtherFormating.Name = "cmdOtherFormating"
        Me.cmdOtherFormating.Size = New System.Drawing.Size(136, 24)
        Me.cmdOtherFormating.TabIndex = 10
        Me.cmdOtherFormating.Text = "Other formating ..."
        Me.cmdOtherFormating.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.lblFolderDescription)
        Me.GroupBox6.Controls.Add(Me.lblSortCategories)
        Me.GroupBox6.Controls.Add(Me.txtSortCategories)
        Me.GroupBox6.Controls.Add(Me.Label31)
        Me.GroupBox6.Controls.Add(Me.chkCategories)
        Me.GroupBox6.Controls.Add(Me.lblLayout)
        Me.GroupBox6.Controls.Add(Me.txtLayout)
        Me.GroupBox6.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.GroupBox6.Location = New System.Drawing.Point(26, 136)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(336, 103)
        Me.GroupBox6.TabIndex = 3
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Layout"
        '
        'lblFolderDescription
        '
        Me.lblFolderDescription.AutoSize = True
        Me.lblFolderDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFolderDescription.Location = New System.Drawing.Point(131, 22)
        Me.lblFolderDescription.Name = "lblFolderDescription"
        Me.lblFolderDescription.Size = New System.Drawing.Size(99, 13)
        Me.lblFolderDescription.TabIndex = 9
        Me.lblFolderDescription.Text = "lblFolderDescription"
        '
        'lblSortCategories
        '
        Me.lblSortCategories.AutoSize = True
        Me.lblSortCategories.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSortCategories.Location = New System.Drawing.Point(45, 71)
        Me.lblSortCategories.Name = "lblSortCategories"
        Me.lblSortCategories.Size = New System.Drawing.Size(60, 13)
        Me.lblSortCategories.TabIndex = 8
        Me.lblSortCategories.Text = "Sort folders"
        Me.lblSortCategories.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSortCategories
        '
        Me.txtSortCategories.FormattingEnabled = True
        Me.txtSortCategories.Location = New System.Drawing.Point(109, 69)
        Me.txtSortCategories.Name = "txtSortCategories"
        Me.txtSortCategories.Size = New System.Drawing.Size(206, 21)
        Me.txtSortCategories.TabIndex = 7
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label31.Location = New System.Drawing.Point(31, 21)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(75, 13)
        Me.Label31.TabIndex = 5
        Me.Label31.Text = "Display folders"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkCategories
        '
        Me.chkCategories.AutoSize = True
        Me.chkCategories.Location = New System.Drawing.Point(111, 21)
        Me.chkCategories.Name = "chkCategories"
        Me.chkCategories.Size = New System.Drawing.Size(15, 14)
        Me.chkCategories.TabIndex = 4
        Me.chkCategories.UseVisualStyleBackColor = True
        '
        'lblLayout
        '
        Me.lblLayout.AutoSize = True
        Me.lblLayout.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLayout.Location = New System.Drawing.Point(65, 44)
        Me.lblLayout.Name = "lblLayout"
        Me.lblLayout.Size = New System.Drawing.Size(39, 13)
        Me.lblLayout.TabIndex = 3
        Me.lblLayout.Text = "Layout"
        Me.lblLayout.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtLayout
        '
        Me.txtLayout.FormattingEnabled = True
        Me.txtLayout.Location = New System.Drawing.Point(108, 41)
        Me.txtLayout.Name = "txtLayout"
        Me.txtLayout.Size = New System.Drawing.Size(206, 21)
        Me.txtLayout.TabIndex = 2
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label29)
        Me.GroupBox5.Controls.Add(Me.radExtractHyperLink)
        Me.GroupBox5.Controls.Add(Me.radURLHyperLink)
        Me.GroupBox5.Controls.Add(Me.radDescriptionHyperLink)
        Me.GroupBox5.Controls.Add(Me.radTitleHyperLink)
        Me.GroupBox5.Controls.Add(Me.Label34)
        Me.GroupBox5.Controls.Add(Me.cmbSortOrder)
        Me.GroupBox5.Controls.Add(Me.Label28)
        Me.GroupBox5.Controls.Add(Me.Label27)
        Me.GroupBox5.Controls.Add(Me.Label26)
        Me.GroupBox5.Controls.Add(Me.Label25)
        Me.GroupBox5.Controls.Add(Me.chkExtract)
        Me.GroupBox5.Controls.Add(Me.chkURL)
        Me.GroupBox5.Controls.Add(Me.chkDescription)
        Me.GroupBox5.Controls.Add(Me.Label24)
        Me.GroupBox5.Controls.Add(Me.chkTitle)
        Me.GroupBox5.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.GroupBox5.Location = New System.Drawing.Point(26, 5)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(642, 126)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Elements"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label29.Location = New System.Drawing.Point(317, 16)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(83, 13)
        Me.Label29.TabIndex = 21
        Me.Label29.Text = "Choose http link"
        '
        'radExtractHyperLink
        '
        Me.radExtractHyperLink.AutoSize = True
        Me.radExtractHyperLink.Location = New System.Drawing.Point(346, 101)
        Me.radExtractHyperLink.Name = "radExtractHyperLink"
        Me.radExtractHyperLink.Size = New System.Drawing.Size(14, 13)
        Me.radExtractHyperLink.TabIndex = 20
        Me.radExtractHyperLink.UseVisualStyleBackColor = True
        '
        'radURLHyperLink
        '
        Me.radURLHyperLink.AutoSize = True
        Me.radURLHyperLink.Location = New System.Drawing.Point(346, 79)
        Me.radURLHyperLink.Name = "radURLHyperLink"
        Me.radURLHyperLink.Size = New System.Drawing.Size(14, 13)
        Me.radURLHyperLink.TabIndex = 19
        Me.radURLHyperLink.UseVisualStyleBackColor = True
        '
        'radDescriptionHyperLink
        '
        Me.radDescriptionHyperLink.AutoSize = True
        Me.radDescriptionHyperLink.Location = New System.Drawing.Point(346, 57)
        Me.radDescriptionHyperLink.Name = "radDescriptionHyperLink"
        Me.radDescriptionHyperLink.Size = New System.Drawing.Size(14, 13)
        Me.radDescriptionHyperLink.TabIndex = 18
        Me.radDescriptionHyperLink.UseVisualStyleBackColor = True
        '
        'radTitleHyperLink
        '
        Me.radTitleHyperLink.AutoSize = True
        Me.radTitleHyperLink.Location = New System.Drawing.Point(346, 34)
        Me.radTitleHyperLink.Name = "radTitleHyperLink"
        Me.radTitleHyperLink.Size = New System.Drawing.Size(14, 13)
        Me.radTitleHyperLink.TabIndex = 17
        Me.radTitleHyperLink.UseVisualStyleBackColor = True
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label34.Location = New System.Drawing.Point(464, 16)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(50, 13)
        Me.Label34.TabIndex = 16
        Me.Label34.Text = "Sort links"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbSortOrder
        '
        Me.cmbSortOrder.FormattingEnabled = True
        Me.cmbSortOrder.Location = New System.Drawing.Point(465, 34)
        Me.cmbSortOrder.Name = "cmbSortOrder"
        Me.cmbSortOrder.Size = New System.Drawing.Size(161, 21)
        Me.cmbSortOrder.TabIndex = 15
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label28.Location = New System.Drawing.Point(6, 31)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(205, 13)
        Me.Label28.TabIndex = 2
        Me.Label28.Text = "Choose the elements you want to display :"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label27.Location = New System.Drawing.Point(224, 101)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(40, 13)
        Me.Label27.TabIndex = 11
        Me.Label27.Text = "Extract"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label26.Location = New System.Drawing.Point(235, 77)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(29, 13)
        Me.Label26.TabIndex = 10
        Me.Label26.Text = "URL"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label25.Location = New System.Drawing.Point(204, 55)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(60, 13)
        Me.Label25.TabIndex = 9
        Me.Label25.Text = "Description"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkExtract
        '
        Me.chkExtract.AutoSize = True
        Me.chkExtract.Location = New System.Drawing.Point(270, 100)
        Me.chkExtract.Name = "chkExtract"
        Me.chkExtract.Size = New System.Drawing.Size(15, 14)
        Me.chkExtract.TabIndex = 4
        Me.chkExtract.UseVisualStyleBackColor = True
        '
        'chkURL
        '
        Me.chkURL.AutoSize = True
        Me.chkURL.Location = New System.Drawing.Point(270, 77)
        Me.chkURL.Name = "chkURL"
        Me.chkURL.Size = New System.Drawing.Size(15, 14)
        Me.chkURL.TabIndex = 3
        Me.chkURL.UseVisualStyleBackColor = True
        '
        'chkDescription
        '
        Me.chkDescription.AutoSize = True
        Me.chkDescription.Location = New System.Drawing.Point(270, 55)
        Me.chkDescription.Name = "chkDescription"
        Me.chkDescription.Size = New System.Drawing.Size(15, 14)
        Me.chkDescription.TabIndex = 2
        Me.chkDescription.UseVisualStyleBackColor = True
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label24.Location = New System.Drawing.Point(237, 33)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(27, 13)
        Me.Label24.TabIndex = 1
        Me.Label24.Text = "Title"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkTitle
        '
        Me.chkTitle.AutoSize = True
        Me.chkTitle.Enabled = False
        Me.chkTitle.Location = New System.Drawing.Point(270, 33)
        Me.chkTitle.Name = "chkTitle"
        Me.chkTitle.Size = New System.Drawing.Size(15, 14)
        Me.chkTitle.TabIndex = 0
        Me.chkTitle.UseVisualStyleBackColor = True
        '
        'TabFTP
        '
        Me.TabFTP.Controls.Add(Me.Label40)
        Me.TabFTP.Controls.Add(Me.GroupBox15)
        Me.TabFTP.Controls.Add(Me.GroupBox14)
        Me.TabFTP.Location = New System.Drawing.Point(4, 22)
        Me.TabFTP.Name = "TabFTP"
        Me.TabFTP.Size = New System.Drawing.Size(687, 358)
        Me.TabFTP.TabIndex = 2
        Me.TabFTP.Text = "5. FTP settings"
        Me.TabFTP.UseVisualStyleBackColor = True
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(25, 12)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(420, 13)
        Me.Label40.TabIndex = 97
        Me.Label40.Text = "Fill in the FTP settings if you want your maps to be automatically uploaded to yo" & _
            "ur server"
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.cmdFTPHTMLSiteMap)
        Me.GroupBox15.Controls.Add(Me.cmdFTPSiteMap)
        Me.GroupBox15.Controls.Add(Me.cmdPingSearchURLs)
        Me.GroupBox15.Controls.Add(Me.cmdSetUpPingURLs)
        Me.GroupBox15.Controls.Add(Me.chkFTPSiteMap)
        Me.GroupBox15.Controls.Add(Me.Label5)
        Me.GroupBox15.Controls.Add(Me.lblSiteMapFolder)
        Me.GroupBox15.Controls.Add(Me.lblSiteMap)
        Me.GroupBox15.Controls.Add(Me.chkNotify)
        Me.GroupBox15.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.GroupBox15.Location = New System.Drawing.Point(22, 230)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(635, 117)
        Me.GroupBox15.TabIndex = 96
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Other settings"
        '
        'cmdFTPHTMLSiteMap
        '
        Me.cmdFTPHTMLSiteMap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFTPHTMLSiteMap.Location = New System.Drawing.Point(337, 46)
        Me.cmdFTPHTMLSiteMap.Name = "cmdFTPHTMLSiteMap"
        Me.cmdFTPHTMLSiteMap.Size = New System.Drawing.Size(132, 24)
        Me.cmdFTPHTMLSiteMap.TabIndex = 98
        Me.cmdFTPHTMLSiteMap.Text = "FTP HTML Site Map >>"
        Me.cmdFTPHTMLSiteMap.UseVisualStyleBackColor = True
        '
        'cmdFTPSiteMap
        '
        Me.cmdFTPSiteMap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFTPSiteMap.Location = New System.Drawing.Point(338, 15)
        Me.cmdFTPSiteMap.Name = "cmdFTPSiteMap"
        Me.cmdFTPSiteMap.Size = New System.Drawing.Size(132, 24)
        Me.cmdFTPSiteMap.TabIndex = 92
        Me.cmdFTPSiteMap.Text = "FTP XML Site Map >>"
        '
        'cmdPingSearchURLs
        '
        Me.cmdPingSearchURLs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPingSearchURLs.Location = New System.Drawing.Point(491, 46)
        Me.cmdPingSearchURLs.Name = "cmdPingSearchURLs"
        Me.cmdPingSearchURLs.Size = New System.Drawing.Size(132, 24)
        Me.cmdPingSearchURLs.TabIndex = 95
        Me.cmdPingSearchURLs.Text = "Ping Search URLs >>"
        Me.cmdPingSearchURLs.UseVisualStyleBackColor = True
        '
        'cmdSetUpPingURLs
        '
        Me.cmdSetUpPingURLs.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSetUpPingURLs.Location = New System.Drawing.Point(491, 15)
        Me.cmdSetUpPingURLs.Name = "cmdSetUpPingURLs"
        Me.cmdSetUpPingURLs.Size = New System.Drawing.Size(132, 24)
        Me.cmdSetUpPingURLs.TabIndex = 94
        Me.cmdSetUpPingURLs.Text = "Set Up Ping URLs ..."
        Me.cmdSetUpPingURLs.UseVisualStyleBackColor = True
        '
        'chkFTPSiteMap
        '
        Me.chkFTPSiteMap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkFTPSiteMap.Location = New System.Drawing.Point(10, 23)
        Me.chkFTPSiteMap.Name = "chkFTPSiteMap"
        Me.chkFTPSiteMap.Size = New System.Drawing.Size(272, 16)
        Me.chkFTPSiteMap.TabIndex = 88
        Me.chkFTPSiteMap.Text = "Automatically FTP site maps when created"
        '
        'Label5
        '
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(25, 46)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(220, 16)
        Me.Label5.TabIndex = 90
        Me.Label5.Text = "Notify (ping) search URLs on completion"
        '
        'lblSiteMapFolder
        '
        Me.lblSiteMapFolder.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblSiteMapFolder.Location = New System.Drawing.Point(14, 84)
        Me.lblSiteMapFolder.Name = "lblSiteMapFolder"
        Me.lblSiteMapFolder.Size = New System.Drawing.Size(320, 16)
        Me.lblSiteMapFolder.TabIndex = 93
        '
        'lblSiteMap
        '
        Me.lblSiteMap.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSiteMap.Location = New System.Drawing.Point(8, 64)
        Me.lblSiteMap.Name = "lblSiteMap"
        Me.lblSiteMap.Size = New System.Drawing.Size(206, 17)
        Me.lblSiteMap.TabIndex = 91
        Me.lblSiteMap.Text = "Full URL of XML site map on server :"
        Me.lblSiteMap.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkNotify
        '
        Me.chkNotify.Location = New System.Drawing.Point(9, 45)
        Me.chkNotify.Name = "chkNotify"
        Me.chkNotify.Size = New System.Drawing.Size(16, 16)
        Me.chkNotify.TabIndex = 89
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.lblDomain)
        Me.GroupBox14.Controls.Add(Me.txtDomain)
        Me.GroupBox14.Controls.Add(Me.Label30)
        Me.GroupBox14.Controls.Add(Me.txtHost)
        Me.GroupBox14.Controls.Add(Me.txtHTMLRemotePath)
        Me.GroupBox14.Controls.Add(Me.Label10)
        Me.GroupBox14.Controls.Add(Me.txtPort)
        Me.GroupBox14.Controls.Add(Me.Label23)
        Me.GroupBox14.Controls.Add(Me.txtRemotePath)
        Me.GroupBox14.Controls.Add(Me.chkUsePassive)
        Me.GroupBox14.Controls.Add(Me.Label9)
        Me.GroupBox14.Controls.Add(Me.Label8)
        Me.GroupBox14.Controls.Add(Me.txtUserName)
        Me.GroupBox14.Controls.Add(Me.txtPassword)
        Me.GroupBox14.Controls.Add(Me.Label7)
        Me.GroupBox14.Controls.Add(Me.Label6)
        Me.GroupBox14.Controls.Add(Me.cmdTestFTP)
        Me.GroupBox14.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.GroupBox14.Location = New System.Drawing.Point(22, 31)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(636, 193)
        Me.GroupBox14.TabIndex = 72
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "FTP Set up"
        '
        'lblDomain
        '
        Me.lblDomain.AutoSize = True
        Me.lblDomain.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDomain.Location = New System.Drawing.Point(61, 170)
        Me.lblDomain.Name = "lblDomain"
        Me.lblDomain.Size = New System.Drawing.Size(131, 13)
        Me.lblDomain.TabIndex = 100
        Me.lblDomain.Text = "FTP Domain (if applicable)"
        Me.lblDomain.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDomain
        '
        Me.txtDomain.Location = New System.Drawing.Point(201, 167)
        Me.txtDomain.Name = "txtDomain"
        Me.txtDomain.Size = New System.Drawing.Size(100, 20)
        Me.txtDomain.TabIndex = 99
        '
        'Label30
        '
        Me.Label30.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label30.Location = New System.Drawing.Point(8, 93)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(184, 19)
        Me.Label30.TabIndex = 98
        Me.Label30.Text = "Remote folder for HTML Site Map"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtHost
        '
        Me.txtHost.Location = New System.Drawing.Point(201, 17)
        Me.txtHost.Name = "txtHost"
        Me.txtHost.Size = New System.Drawing.Size(192, 20)
        Me.txtHost.TabIndex = 6
        '
        'txtHTMLRemotePath
        '
        Me.txtHTMLRemotePath.Location = New System.Drawing.Point(201, 91)
        Me.txtHTMLRemotePath.Name = "txtHTMLRemotePath"
        Me.txtHTMLRemotePath.Size = New System.Drawing.Size(192, 20)
        Me.txtHTMLRemotePath.TabIndex = 97
        '
        'Label10
        '
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(128, 18)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(64, 16)
        Me.Label10.TabIndex = 41
        Me.Label10.Text = "FTP Host"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(201, 41)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(45, 20)
        Me.txtPort.TabIndex = 7
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label23.Location = New System.Drawing.Point(469, 167)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(96, 13)
        Me.Label23.TabIndex = 69
        Me.Label23.Text = "Use Passive Mode"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRemotePath
        '
        Me.txtRemotePath.Location = New System.Drawing.Point(201, 65)
        Me.txtRemotePath.Name = "txtRemotePath"
        Me.txtRemotePath.Size = New System.Drawing.Size(192, 20)
        Me.txtRemotePath.TabIndex = 8
        '
        'chkUsePassive
        '
        Me.chkUsePassive.AutoSize = True
        Me.chkUsePassive.Location = New System.Drawing.Point(571, 169)
        Me.chkUsePassive.Name = "chkUsePassive"
        Me.chkUsePassive.Size = New System.Drawing.Size(15, 14)
        Me.chkUsePassive.TabIndex = 68
        Me.chkUsePassive.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(128, 43)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 16)
        Me.Label9.TabIndex = 44
        Me.Label9.Text = "Port No"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(22, 68)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(170, 16)
        Me.Label8.TabIndex = 45
        Me.Label8.Text = "Remote folder for XML Site Map"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(201, 117)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(160, 20)
        Me.txtUserName.TabIndex = 9
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(201, 141)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(160, 20)
        Me.txtPassword.TabIndex = 10
        Me.txtPassword.Text = "TextBox2"
        '
        'Label7
        '
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(102, 119)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(90, 16)
        Me.Label7.TabIndex = 48
        Me.Label7.Text = "FTP Username"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(112, 143)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(80, 16)
        Me.Label6.TabIndex = 49
        Me.Label6.Text = "FTP Password"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdTestFTP
        '
        Me.cmdTestFTP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTestFTP.Location = New System.Drawing.Point(409, 17)
        Me.cmdTestFTP.Name = "cmdTestFTP"
        Me.cmdTestFTP.Size = New System.Drawing.Size(144, 24)
        Me.cmdTestFTP.TabIndex = 52
        Me.cmdTestFTP.Text = "Test FTP Connection >>"
        '
        'TabSchedule
        '
        Me.TabSchedule.Controls.Add(Me.GroupBox4)
        Me.TabSchedule.Controls.Add(Me.GroupBox2)
        Me.TabSchedule.Controls.Add(Me.GroupBox1)
        Me.TabSchedule.Location = New System.Drawing.Point(4, 22)
        Me.TabSchedule.Name = "TabSchedule"
        Me.TabSchedule.Size = New System.Drawing.Size(687, 358)
        Me.TabSchedule.TabIndex = 3
        Me.TabSchedule.Text = "6. Scheduler"
        Me.TabSchedule.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.dtDate)
        Me.GroupBox4.Controls.Add(Me.dtTime)
        Me.GroupBox4.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.GroupBox4.Location = New System.Drawing.Point(124, 220)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(296, 48)
        Me.GroupBox4.TabIndex = 7
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Start from"
        '
        'dtDate
        '
        Me.dtDate.Location = New System.Drawing.Point(136, 16)
        Me.dtDate.Name = "dtDate"
        Me.dtDate.Size = New System.Drawing.Size(120, 20)
        Me.dtDate.TabIndex = 33
        '
        'dtTime
        '
        Me.dtTime.Location = New System.Drawing.Point(32, 16)
        Me.dtTime.Name = "dtTime"
        Me.dtTime.Size = New System.Drawing.Size(88, 20)
        Me.dtTime.TabIndex = 32
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkEnable)
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.GroupBox2.Location = New System.Drawing.Point(124, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(296, 48)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Enable / disable schedule"
        '
        'chkEnable
        '
        Me.chkEnable.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkEnable.Location = New System.Drawing.Point(24, 24)
        Me.chkEnable.Name = "chkEnable"
        Me.chkEnable.Size = New System.Drawing.Size(128, 16)
        Me.chkEnable.TabIndex = 0
        Me.chkEnable.Text = "Enable for this site"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.radMonthly)
        Me.GroupBox1.Controls.Add(Me.radWeekly)
        Me.GroupBox1.Controls.Add(Me.radDaily)
        Me.GroupBox1.Controls.Add(Me.chkSunday)
        Me.GroupBox1.Controls.Add(Me.chkSaturday)
        Me.GroupBox1.Controls.Add(Me.chkFriday)
        Me.GroupBox1.Controls.Add(Me.chkThursday)
        Me.GroupBox1.Controls.Add(Me.chkWednesday)
        Me.GroupBox1.Controls.Add(Me.chkTuesday)
        Me.GroupBox1.Controls.Add(Me.chkMonday)
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.GroupBox1.Location = New System.Drawing.Point(124, 68)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(296, 144)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Run this event"
        '
        'radMonthly
        '
        Me.radMonthly.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radMonthly.Location = New System.Drawing.Point(16, 112)
        Me.radMonthly.Name = "radMonthly"
        Me.radMonthly.Size = New System.Drawing.Size(64, 16)
        Me.radMonthly.TabIndex = 31
        Me.radMonthly.Text = "Monthly"
        '
        'radWeekly
        '
        Me.radWeekly.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radWeekly.Location = New System.Drawing.Point(16, 88)
        Me.radWeekly.Name = "radWeekly"
        Me.radWeekly.Size = New System.Drawing.Size(64, 16)
        Me.radWeekly.TabIndex = 30
        Me.radWeekly.Text = "Weekly"
        '
        'radDaily
        '
        Me.radDaily.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radDaily.Location = New System.Drawing.Point(16, 16)
        Me.radDaily.Name = "radDaily"
        Me.radDaily.Size = New System.Drawing.Size(48, 16)
        Me.radDaily.TabIndex = 22
        Me.radDaily.Text = "Daily"
        '
        'chkSunday
        '
        Me.chkSunday.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSunday.Location = New System.Drawing.Point(208, 32)
        Me.chkSunday.Name = "chkSunday"
        Me.chkSunday.Size = New System.Drawing.Size(64, 16)
        Me.chkSunday.TabIndex = 29
        Me.chkSunday.Text = "Sunday"
        '
        'chkSaturday
        '
        Me.chkSaturday.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSaturday.Location = New System.Drawing.Point(120, 64)
        Me.chkSaturday.Name = "chkSaturday"
        Me.chkSaturday.Size = New System.Drawing.Size(72, 16)
        Me.chkSaturday.TabIndex = 28
        Me.chkSaturday.Text = "Saturday"
        '
        'chkFriday
        '
        Me.chkFriday.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkFriday.Location = New System.Drawing.Point(120, 48)
        Me.chkFriday.Name = "chkFriday"
        Me.chkFriday.Size = New System.Drawing.Size(64, 16)
        Me.chkFriday.TabIndex = 27
        Me.chkFriday.Text = "Friday"
        '
        'chkThursday
        '
        Me.chkThursday.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkThursday.Location = New System.Drawing.Point(120, 32)
        Me.chkThursday.Name = "chkThursday"
        Me.chkThursday.Size = New System.Drawing.Size(72, 16)
        Me.chkThursday.TabIndex = 26
        Me.chkThursday.Text = "Thurdsay"
        '
        'chkWednesday
        '
        Me.chkWednesday.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkWednesday.Location = New System.Drawing.Point(24, 64)
        Me.chkWednesday.Name = "chkWednesday"
        Me.chkWednesday.Size = New System.Drawing.Size(88, 16)
        Me.chkWednesday.TabIndex = 25
        Me.chkWednesday.Text = "Wednesday"
        '
        'chkTuesday
        '
        Me.chkTuesday.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTuesday.Location = New System.Drawing.Point(24, 48)
        Me.chkTuesday.Name = "chkTuesday"
        Me.chkTuesday.Size = New System.Drawing.Size(72, 16)
        Me.chkTuesday.TabIndex = 24
        Me.chkTuesday.Text = "Tuesday"
        '
        'chkMonday
        '
        Me.chkMonday.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMonday.Location = New System.Drawing.Point(24, 32)
        Me.chkMonday.Name = "chkMonday"
        Me.chkMonday.Size = New System.Drawing.Size(64, 16)
        Me.chkMonday.TabIndex = 23
        Me.chkMonday.Text = "Monday"
        '
        'TabResults
        '
        Me.TabResults.Controls.Add(Me.GroupBox3)
        Me.TabResults.Controls.Add(Me.txtResults)
        Me.TabResults.Location = New System.Drawing.Point(4, 22)
        Me.TabResults.Name = "TabResults"
        Me.TabResults.Size = New System.Drawing.Size(687, 358)
        Me.TabResults.TabIndex = 4
        Me.TabResults.Text = "7. Results"
        Me.TabResults.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmdXMLValidate)
        Me.GroupBox3.Controls.Add(Me.cmdDisplaySiteMap)
        Me.GroupBox3.Location = New System.Drawing.Point(75, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(520, 48)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        '
        'cmdXMLValidate
        '
        Me.cmdXMLValidate.Location = New System.Drawing.Point(160, 16)
        Me.cmdXMLValidate.Name = "cmdXMLValidate"
        Me.cmdXMLValidate.Size = New System.Drawing.Size(133, 24)
        Me.cmdXMLValidate.TabIndex = 3
        Me.cmdXMLValidate.Text = "Validate XML Site Map"
        '
        'cmdDisplaySiteMap
        '
        Me.cmdDisplaySiteMap.Location = New System.Drawing.Point(8, 16)
        Me.cmdDisplaySiteMap.Name = "cmdDisplaySiteMap"
        Me.cmdDisplaySiteMap.Size = New System.Drawing.Size(133, 24)
        Me.cmdDisplaySiteMap.TabIndex = 1
        Me.cmdDisplaySiteMap.Text = "Display XML Site Map"
        '
        'txtResults
        '
        Me.txtResults.Location = New System.Drawing.Point(75, 64)
        Me.txtResults.Multiline = True
        Me.txtResults.Name = "txtResults"
        Me.txtResults.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtResults.Size = New System.Drawing.Size(528, 224)
        Me.txtResults.TabIndex = 3
        '
        'txtRecId
        '
        Me.txtRecId.ForeColor = System.Drawing.SystemColors.Control
        Me.txtRecId.Location = New System.Drawing.Point(168, 8)
        Me.txtRecId.Name = "txtRecId"
        Me.txtRecId.Size = New System.Drawing.Size(40, 16)
        Me.txtRecId.TabIndex = 34
        '
        'lblRecordName
        '
        Me.lblRecordName.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRecordName.ForeColor = System.Drawing.Color.Blue
        Me.lblRecordName.Location = New System.Drawing.Point(375, 8)
        Me.lblRecordName.Name = "lblRecordName"
        Me.lblRecordName.Size = New System.Drawing.Size(343, 21)
        Me.lblRecordName.TabIndex = 2
        Me.lblRecordName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSiteRecid
        '
        Me.lblSiteRecid.Location = New System.Drawing.Point(278, 8)
        Me.lblSiteRecid.Name = "lblSiteRecid"
        Me.lblSiteRecid.Size = New System.Drawing.Size(72, 16)
        Me.lblSiteRecid.TabIndex = 35
        Me.lblSiteRecid.Visible = False
        '
        'cmdBack
        '
        Me.cmdBack.Location = New System.Drawing.Point(16, 4)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(75, 20)
        Me.cmdBack.TabIndex = 36
        Me.cmdBack.Text = "<- Back"
        Me.cmdBack.UseVisualStyleBackColor = True
        '
        'cmdNext
        '
        Me.cmdNext.Location = New System.Drawing.Point(99, 4)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(75, 20)
        Me.cmdNext.TabIndex = 37
        Me.cmdNext.Text = "Next ->"
        Me.cmdNext.UseVisualStyleBackColor = True
        '
        'cmdStart
        '
        Me.cmdStart.Image = CType(resources.GetObject("cmdStart.Image"), System.Drawing.Image)
        Me.cmdStart.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdStart.Location = New System.Drawing.Point(192, 4)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(89, 20)
        Me.cmdStart.TabIndex = 38
        Me.cmdStart.Text = "Start crawl"
        Me.cmdStart.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(292, 4)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 20)
        Me.cmdClose.TabIndex = 39
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(169, 30)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(115, 13)
        Me.Label32.TabIndex = 42
        Me.Label32.Text = "Creating XML Site map"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlHTMLRed
        '
        Me.pnlHTMLRed.BackColor = System.Drawing.Color.Transparent
        Me.pnlHTMLRed.BackgroundImage = CType(resources.GetObject("pnlHTMLRed.BackgroundImage"), System.Drawing.Image)
        Me.pnlHTMLRed.ForeColor = System.Drawing.Color.LawnGreen
        Me.pnlHTMLRed.Location = New System.Drawing.Point(149, 31)
        Me.pnlHTMLRed.Name = "pnlHTMLRed"
        Me.pnlHTMLRed.Size = New System.Drawing.Size(15, 15)
        Me.pnlHTMLRed.TabIndex = 43
        '
        'pnlHTMLGreen
        '
        Me.pnlHTMLGreen.BackColor = System.Drawing.Color.Transparent
        Me.pnlHTMLGreen.BackgroundImage = CType(resources.GetObject("pnlHTMLGreen.BackgroundImage"), System.Drawing.Image)
        Me.pnlHTMLGreen.ForeColor = System.Drawing.Color.LawnGreen
        Me.pnlHTMLGreen.Location = New System.Drawing.Point(148, 30)
        Me.pnlHTMLGreen.Name = "pnlHTMLGreen"
        Me.pnlHTMLGreen.Size = New System.Drawing.Size(15, 15)
        Me.pnlHTMLGreen.TabIndex = 44
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(17, 30)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(123, 13)
        Me.Label33.TabIndex = 45
        Me.Label33.Text = "Creating HTML Site map"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlXMLGreen
        '
        Me.pnlXMLGreen.BackColor = System.Drawing.Color.Transparent
        Me.pnlXMLGreen.BackgroundImage = CType(resources.GetObject("pnlXMLGreen.BackgroundImage"), System.Drawing.Image)
        Me.pnlXMLGreen.ForeColor = System.Drawing.Color.LawnGreen
        Me.pnlXMLGreen.Location = New System.Drawing.Point(292, 31)
        Me.pnlXMLGreen.Name = "pnlXMLGreen"
        Me.pnlXMLGreen.Size = New System.Drawing.Size(15, 15)
        Me.pnlXMLGreen.TabIndex = 47
        '
        'pnlXMLRed
        '
        Me.pnlXMLRed.BackColor = System.Drawing.Color.Transparent
        Me.pnlXMLRed.BackgroundImage = CType(resources.GetObject("pnlXMLRed.BackgroundImage"), System.Drawing.Image)
        Me.pnlXMLRed.ForeColor = System.Drawing.Color.LawnGreen
        Me.pnlXMLRed.Location = New System.Drawing.Point(291, 31)
        Me.pnlXMLRed.Name = "pnlXMLRed"
        Me.pnlXMLRed.Size = New System.Drawing.Size(15, 15)
        Me.pnlXMLRed.TabIndex = 46
        '
        'chkUseGZIP
        '
        Me.chkUseGZIP.AutoSize = True
        Me.chkUseGZIP.Location = New System.Drawing.Point(229, 69)
        Me.chkUseGZIP.Name = "chkUseGZIP"
        Me.chkUseGZIP.Size = New System.Drawing.Size(155, 17)
        Me.chkUseGZIP.TabIndex = 1
        Me.chkUseGZIP.Text = "Use gzip version of sitemap"
        Me.chkUseGZIP.UseVisualStyleBackColor = True
        '
        'ctrlSiteSetUp
        '
        Me.Controls.Add(Me.pnlXMLRed)
        Me.Controls.Add(Me.pnlXMLGreen)
        Me.Controls.Add(Me.pnlHTMLGreen)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.pnlHTMLRed)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdStart)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.cmdBack)
        Me.Controls.Add(Me.lblSiteRecid)
        Me.Controls.Add(Me.lblRecordName)
        Me.Controls.Add(Me.Results)
        Me.Controls.Add(Me.txtRecId)
        Me.Name = "ctrlSiteSetUp"
        Me.Size = New System.Drawing.Size(726, 440)
        Me.Results.ResumeLayout(False)
        Me.TabWeb.ResumeLayout(False)
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.TabCrawl.ResumeLayout(False)
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox19.PerformLayout()
        Me.GroupBox18.ResumeLayout(False)
        Me.GroupBox18.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.TabXMLSiteMap.ResumeLayout(False)
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.TabHTMLSiteMap.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabFTP.ResumeLayout(False)
        Me.TabFTP.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.TabSchedule.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TabResults.ResumeLayout(False)
        Me.TabResults.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
