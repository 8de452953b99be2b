Partial Public Class ctrlSiteSetUp
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents txtStyleSheet As System.Windows.Forms.TextBox
    Friend WithEvents txtTemplateFile As System.Windows.Forms.TextBox
    Friend WithEvents butTemplateFile As System.Windows.Forms.Button
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdMakeHTMLSiteMap As System.Windows.Forms.Button
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents TabXMLSiteMap As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents txtChangeFrequency As System.Windows.Forms.ComboBox
    Friend WithEvents dtPicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtPriority As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtFileLastMod As System.Windows.Forms.ComboBox
    Friend WithEvents Priority As System.Windows.Forms.Label
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdFTPSiteMap As System.Windows.Forms.Button
    Friend WithEvents cmdPingSearchURLs As System.Windows.Forms.Button
    Friend WithEvents cmdSetUpPingURLs As System.Windows.Forms.Button
    Friend WithEvents chkFTPSiteMap As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblSiteMapFolder As System.Windows.Forms.Label
    Friend WithEvents lblSiteMap As System.Windows.Forms.Label
    Friend WithEvents chkNotify As System.Windows.Forms.CheckBox
    Friend WithEvents txtHTMLRemotePath As System.Windows.Forms.TextBox
    Friend WithEvents cmdFTPHTMLSiteMap As System.Windows.Forms.Button
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents cmdFolderAlias As System.Windows.Forms.Button
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents cmdBack As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents cmdStart As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents pnlHTMLRed As System.Windows.Forms.Panel
    Friend WithEvents pnlHTMLGreen As System.Windows.Forms.Panel
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents pnlXMLGreen As System.Windows.Forms.Panel
    Friend WithEvents pnlXMLRed As System.Windows.Forms.Panel
    Friend WithEvents GroupBox17 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdXMLSiteMap As System.Windows.Forms.Button
    Friend WithEvents GroupBox18 As System.Windows.Forms.GroupBox
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents chkCaseSensitive As System.Windows.Forms.CheckBox
    Friend WithEvents cmdAdvanced As System.Windows.Forms.Button
    Friend WithEvents radExtractHyperLink As System.Windows.Forms.RadioButton
    Friend WithEvents radURLHyperLink As System.Windows.Forms.RadioButton
    Friend WithEvents radDescriptionHyperLink As System.Windows.Forms.RadioButton
    Friend WithEvents radTitleHyperLink As System.Windows.Forms.RadioButton
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents lblFolderDescription As System.Windows.Forms.Label
    Friend WithEvents GroupBox19 As System.Windows.Forms.GroupBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents txtWindows_Username As System.Windows.Forms.TextBox
    Friend WithEvents txtWindows_Domain As System.Windows.Forms.TextBox
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents txtWindows_Password As System.Windows.Forms.TextBox
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents chkWindowsAuth As System.Windows.Forms.CheckBox
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents txtDomain As System.Windows.Forms.TextBox
    Friend WithEvents lblDomain As System.Windows.Forms.Label
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents chkGoogleAnalytics As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseGZIP As System.Windows.Forms.CheckBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
#End Region

End Class
