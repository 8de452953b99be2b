Partial Class frmMain
     Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents cmdEmail As System.Windows.Forms.Button
    Friend WithEvents menuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CrawlingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StartCrawlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StopCrawlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LogListingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LogDetailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetUpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SiteManagerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EmailSetupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CtrlListView As valmerex.ctrlListView
    Private components As System.ComponentModel.IContainer
    Friend WithEvents pnlMenu As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents TmrScheduler As System.Windows.Forms.Timer
    Friend WithEvents cmdStartCrawl As System.Windows.Forms.Button
    Friend WithEvents cmdStopCrawl As System.Windows.Forms.Button
    Friend WithEvents CtrlInstructions As valmerex.ctrlInstructions
    Friend WithEvents cmdInstructions As System.Windows.Forms.Button
    Friend WithEvents cmdSiteManager As System.Windows.Forms.Button
    Friend WithEvents CtrlSiteManager As valmerex.ctrlSiteManager
    Friend WithEvents CtrlSiteSetUp As valmerex.ctrlSiteSetUp
    Friend WithEvents IconMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuOpen As System.Windows.Forms.MenuItem
    Friend WithEvents MenuExit As System.Windows.Forms.MenuItem
    Friend WithEvents cmdLogListing As System.Windows.Forms.Button
    Friend WithEvents ToolBar As System.Windows.Forms.ToolBar
    Friend WithEvents cmdShowPages As System.Windows.Forms.Button
    Friend WithEvents cmdDetails As System.Windows.Forms.Button

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.pnlMenu = New System.Windows.Forms.Panel()
        Me.cmdEmail = New System.Windows.Forms.Button()
        Me.cmdShowPages = New System.Windows.Forms.Button()
        Me.cmdDetails = New System.Windows.Forms.Button()
        Me.cmdLogListing = New System.Windows.Forms.Button()
        Me.cmdInstructions = New System.Windows.Forms.Button()
        Me.cmdStopCrawl = New System.Windows.Forms.Button()
        Me.cmdStartCrawl = New System.Windows.Forms.Button()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.cmdSiteManager = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.TmrScheduler = New System.Windows.Forms.Timer(Me.components)
        Me.IconMenu = New System.Windows.Forms.ContextMenu()
        Me.MenuOpen = New System.Windows.Forms.MenuItem()
        Me.MenuExit = New System.Windows.Forms.MenuItem()
        Me.ToolBar = New System.Windows.Forms.ToolBar()
        Me.menuStrip = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetUpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SiteManagerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EmailSetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CrawlingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartCrawlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StopCrawlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogListingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogDetailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CtrlInstructions = New valmerex.ctrlInstructions()
        Me.CtrlListView = New valmerex.ctrlListView()
        Me.CtrlSiteSetUp = New valmerex.ctrlSiteSetUp()
        Me.CtrlSiteManager = New valmerex.ctrlSiteManager()
        Me.pnlMenu.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.menuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMenu
        '
        Me.pnlMenu.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMenu.Controls.Add(Me.cmdEmail)
        Me.pnlMenu.Controls.Add(Me.cmdShowPages)
        Me.pnlMenu.Controls.Add(Me.cmdDetails)
        Me.pnlMenu.Controls.Add(Me.cmdLogListing)
        Me.pnlMenu.Controls.Add(Me.cmdInstructions)
        Me.pnlMenu.Controls.Add(Me.cmdStopCrawl)
        Me.pnlMenu.Controls.Add(Me.cmdStartCrawl)
        Me.pnlMenu.Controls.Add(Me.cmdExit)
        Me.pnlMenu.Controls.Add(Me.cmdSiteManager)
        Me.pnlMenu.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlMenu.Location = New System.Drawing.Point(0, 42)
        Me.pnlMenu.Name = "pnlMenu"
        Me.pnlMenu.Size = New System.Drawing.Size(96, 441)
        Me.pnlMenu.TabIndex = 2
        '
        'cmdEmail
        '
        Me.cmdEmail.Location = New System.Drawing.Point(8, 333)
        Me.cmdEmail.Name = "cmdEmail"
        Me.cmdEmail.Size = New System.Drawing.Size(80, 34)
        Me.cmdEmail.TabIndex = 10
        Me.cmdEmail.Text = "Email ...."
        Me.cmdEmail.UseVisualStyleBackColor = True
        '
        'cmdShowPages
        '
        Me.cmdShowPages.Location = New System.Drawing.Point(8, 157)
        Me.cmdShowPages.Name = "cmdShowPages"
        Me.cmdShowPages.Size = New System.Drawing.Size(80, 34)
        Me.cmdShowPages.TabIndex = 7
        Me.cmdShowPages.Text = "Crawled pages ..."
        Me.cmdShowPages.UseVisualStyleBackColor = True
        '
        'cmdDetails
        '
        Me.cmdDetails.Location = New System.Drawing.Point(8, 289)
        Me.cmdDetails.Name = "cmdDetails"
        Me.cmdDetails.Size = New System.Drawing.Size(80, 34)
        Me.cmdDetails.TabIndex = 6
        Me.cmdDetails.Text = "Log details ..."
        '
        'cmdLogListing
        '
        Me.cmdLogListing.Location = New System.Drawing.Point(8, 250)
        Me.cmdLogListing.Name = "cmdLogListing"
        Me.cmdLogListing.Size = New System.Drawing.Size(80, 34)
        Me.cmdLogListing.TabIndex = 5
        Me.cmdLogListing.Text = "Log listing ..."
        '
        'cmdInstructions
        '
        Me.cmdInstructions.Location = New System.Drawing.Point(8, 211)
        Me.cmdInstructions.Name = "cmdInstructions"
        Me.cmdInstructions.Size = New System.Drawing.Size(80, 34)
        Me.cmdInstructions.TabIndex = 4
        Me.cmdInstructions.Text = "Instructions"
        '
        'cmdStopCrawl
        '
        Me.cmdStopCrawl.BackColor = System.Drawing.SystemColors.Control
        Me.cmdStopCrawl.Location = New System.Drawing.Point(8, 118)
        Me.cmdStopCrawl.Name = "cmdStopCrawl"
        Me.cmdStopCrawl.Size = New System.Drawing.Size(80, 34)
        Me.cmdStopCrawl.TabIndex = 3
        Me.cmdStopCrawl.Text = "Stop crawling ..."
        Me.cmdStopCrawl.UseVisualStyleBackColor = False
        '
        'cmdStartCrawl
        '
        Me.cmdStartCrawl.BackColor = System.Drawing.SystemColors.Control
        Me.cmdStartCrawl.Location = New System.Drawing.Point(8, 79)
        Me.cmdStartCrawl.Name = "cmdStartCrawl"
        Me.cmdStartCrawl.Size = New System.Drawing.Size(80, 34)
        Me.cmdStartCrawl.TabIndex = 2
        Me.cmdStartCrawl.Text = "Start crawling all sites..."
        Me.cmdStartCrawl.UseVisualStyleBackColor = False
        '
        'cmdExit
        '
        Me.cmdExit.Location = New System.Drawing.Point(8, 374)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(80, 34)
        Me.cmdExit.TabIndex = 1
        Me.cmdExit.Text = "Exit"
        '
        'cmdSiteManager
        '
        Me.cmdSiteManager.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSiteManager.Location = New System.Drawing.Point(8, 31)
        Me.cmdSiteManager.Name = "cmdSiteManager"
        Me.cmdSiteManager.Size = New System.Drawing.Size(80, 34)
        Me.cmdSiteManager.TabIndex = 0
        Me.cmdSiteManager.Text = "Site Manager"
        Me.cmdSiteManager.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CtrlInstructions)
        Me.Panel1.Controls.Add(Me.CtrlListView)
        Me.Panel1.Controls.Add(Me.CtrlSiteSetUp)
        Me.Panel1.Controls.Add(Me.CtrlSiteManager)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(800, 441)
        Me.Panel1.TabIndex = 2
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.Panel1)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(96, 42)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(800, 441)
        Me.pnlMain.TabIndex = 3
        '
        'IconMenu
        '
        Me.IconMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuOpen, Me.MenuExit})
        '
        'MenuOpen
        '
        Me.MenuOpen.Index = 0
        Me.MenuOpen.Text = "Open"
        '
        'MenuExit
        '
        Me.MenuExit.Index = 1
        Me.MenuExit.Text = "Exit"
        '
        'ToolBar
        '
        Me.ToolBar.ButtonSize = New System.Drawing.Size(39, 12)
        Me.ToolBar.DropDownArrows = True
        Me.ToolBar.Location = New System.Drawing.Point(0, 24)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.ShowToolTips = True
        Me.ToolBar.Size = New System.Drawing.Size(896, 18)
        Me.ToolBar.TabIndex = 0
        '
        'menuStrip
        '
        Me.menuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.SetUpToolStripMenuItem, Me.CrawlingToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.menuStrip.Location = New System.Drawing.Point(0, 0)
        Me.menuStrip.Name = "menuStrip"
        Me.menuStrip.Size = New System.Drawing.Size(896, 24)
        Me.menuStrip.TabIndex = 0
        Me.menuStrip.Text = "Main menu"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.ShortcutKeyDisplayString = ""
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(35, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'SetUpToolStripMenuItem
        '
        Me.SetUpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SiteManagerToolStripMenuItem, Me.EmailSetupToolStripMenuItem})
        Me.SetUpToolStripMenuItem.Name = "SetUpToolStripMenuItem"
        Me.SetUpToolStripMenuItem.Size = New System.Drawing.Size(47, 20)
        Me.SetUpToolStripMenuItem.Text = "Setup"
        '
        'SiteManagerToolStripMenuItem
        '
        Me.SiteManagerToolStripMenuItem.Name = "SiteManagerToolStripMenuItem"
        Me.SiteManagerToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.SiteManagerToolStripMenuItem.Text = "Site manager ...."
        '
        'EmailSetupToolStripMenuItem
        '
        Me.EmailSetupToolStripMenuItem.Name = "EmailSetupToolStripMenuItem"
        Me.EmailSetupToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.EmailSetupToolStripMenuItem.Text = "Email setup ..."
        '
        'CrawlingToolStripMenuItem
        '
        Me.CrawlingToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StartCrawlToolStripMenuItem, Me.StopCrawlToolStripMenuItem})
        Me.CrawlingToolStripMenuItem.Name = "CrawlingToolStripMenuItem"
        Me.CrawlingToolStripMenuItem.Size = New System.Drawing.Size(60, 20)
        Me.CrawlingToolStripMenuItem.Text = "Crawling"
        '
        'StartCrawlToolStripMenuItem
        '
        Me.StartCrawlToolStripMenuItem.Name = "StartCrawlToolStripMenuItem"
        Me.StartCrawlToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.StartCrawlToolStripMenuItem.Text = "Start crawl ..."
        '
        'StopCrawlToolStripMenuItem
        '
        Me.StopCrawlToolStripMenuItem.Name = "StopCrawlToolStripMenuItem"
        Me.StopCrawlToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.StopCrawlToolStripMenuItem.Text = "Stop crawl ..."
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LogListingsToolStripMenuItem, Me.LogDetailsToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.ToolsToolStripMenuItem.Text = "Tools"
        '
        'LogListingsToolStripMenuItem
        '
        Me.LogListingsToolStripMenuItem.Name = "LogListingsToolStripMenuItem"
        Me.LogListingsToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.LogListingsToolStripMenuItem.Text = "Log listings..."
        '
        'LogDetailsToolStripMenuItem
        '
        Me.LogDetailsToolStripMenuItem.Name = "LogDetailsToolStripMenuItem"
        Me.LogDetailsToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.LogDetailsToolStripMenuItem.Text = "Log details..."
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'CtrlInstructions
        '
        Me.CtrlInstructions.Location = New System.Drawing.Point(3, 0)
        Me.CtrlInstructions.Name = "CtrlInstructions"
        Me.CtrlInstructions.Size = New System.Drawing.Size(798, 360)
        Me.CtrlInstructions.TabIndex = 3
        '
        'CtrlListView
        '
        Me.CtrlListView.Location = New System.Drawing.Point(6, 0)
        Me.CtrlListView.Name = "CtrlListView"
        Me.CtrlListView.Size = New System.Drawing.Size(782, 369)
        Me.CtrlListView.TabIndex = 4
        '
        'CtrlSiteSetUp
        '
        Me.CtrlSiteSetUp.Location = New System.Drawing.Point(6, -4)
        Me.CtrlSiteSetUp.Name = "CtrlSiteSetUp"
        Me.CtrlSiteSetUp.Sites = Nothing
        Me.CtrlSiteSetUp.Size = New System.Drawing.Size(728, 445)
        Me.CtrlSiteSetUp.TabIndex = 1
        '
        'CtrlSiteManager
        '
        Me.CtrlSiteManager.Location = New System.Drawing.Point(16, 16)
        Me.CtrlSiteManager.Name = "CtrlSiteManager"
        Me.CtrlSiteManager.Size = New System.Drawing.Size(781, 344)
        Me.CtrlSiteManager.TabIndex = 0
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(896, 483)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlMenu)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.menuStrip)
        Me.MainMenuStrip = Me.menuStrip
        Me.Name = "frmMain"
        Me.pnlMenu.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.menuStrip.ResumeLayout(False)
        Me.menuStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
