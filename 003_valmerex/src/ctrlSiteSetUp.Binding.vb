Option Strict Off
Option Explicit On 
Imports System.Data.SqlClient
Imports System.Data
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions

Partial Public Class ctrlSiteSetUp
    Inherits System.Windows.Forms.UserControl

#Region "EVENTS/DELEGATES"
#End Region

#Region "Properties for child forms"
#End Region


    Private Sub ctrlSiteSetUp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_strConnect = connection
        databaseConnection = m_strConnect

        ' WriteXML leaves the changefreq tag out only for the exact text "not specified"; every
        ' other entry is written into the sitemap as it is.
        txtChangeFrequency.Items.Add("not specified")
        txtChangeFrequency.Items.Add("always")
        txtChangeFrequency.Items.Add("hourly")
        txtChangeFrequency.Items.Add("daily")
        txtChangeFrequency.Items.Add("weekly")
        txtChangeFrequency.Items.Add("monthly")
        txtChangeFrequency.Items.Add("yearly")
        txtChangeFrequency.Items.Add("never")

        ' SaveXML's Select Case and txtFileLastMod_TextChanged match these three strings exactly,
        ' so renaming one changes behaviour in both places.
        txtFileLastMod.Items.Add("None")
        txtFileLastMod.Items.Add("Use current time")
        txtFileLastMod.Items.Add("Use this time")

        ' dtTime is bound by Text, so timefrom receives the picker's formatted text, such as
        ' 14:30.
        dtTime.Format = DateTimePickerFormat.Custom
        dtTime.CustomFormat = "HH:mm"
        dtTime.ShowUpDown = True
        dtTime.AllowDrop = True
        ' The date pickers read back the month/day/year text that ColumnChanged stores.
        dtDate.Format = DateTimePickerFormat.Custom
        ' Two-digit month and day, as in 03/05/2024, still parse under the "M/d/yyyy" pattern that
        ' SaveXML uses.
        dtDate.CustomFormat = "MM/dd/yyyy"
        dtPicker.Format = DateTimePickerFormat.Custom
        dtPicker.CustomFormat = "MM/dd/yyyy"

        Try

            Dim data As DataTable
            Dim strError As String
            Dim strSQL As String
            strError = ""
            strSQL = "SELECT recid, description FROM tblFormatType ORDER BY recid"

            data = dbHelper.DataTable(strSQL)
            strError = dbHelper.errorMessage
            ' A failed query is only reported, and loading goes on to bind txtLayout and fill the
            ' other lists.
            If strError <> "" Then
                MsgBox(strError & " " & strSQL)
            End If

            ' Names are shown and recid is the value member, but UpdateBindings binds formattype
            ' to the box's Text, which is the shown description.
            txtLayout.DataSource = data
            txtLayout.DisplayMember = "description"
            txtLayout.ValueMember = "recid"

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        cmbSortOrder.Items.Add(sortorder.strA_Z)
        cmbSortOrder.Items.Add(sortorder.strZ_A)
        ' With Sorted set, the list order follows the text of the two entries, not the order in
        ' which they are added.
        cmbSortOrder.Sorted = True

        txtSortCategories.Items.Add(sortorder.strA_Z)
        txtSortCategories.Items.Add(sortorder.strZ_A)
        txtSortCategories.Sorted = True

        ControlBack()

        Dim toolTip1 As New ToolTip()
        Dim toolTip2 As New ToolTip()
        Dim toolTip3 As New ToolTip()
        Dim toolTip4 As New ToolTip()

        toolTip1.SetToolTip(Me.txtSiteName, "A unique descriptive name for the site")
        toolTip2.SetToolTip(Me.txtRootSite, "The root url of the site e.g. http://www.mysite.com")
        toolTip3.SetToolTip(Me.txtRootPage, "The page where crawling will start")

        toolTip4.SetToolTip(Me.txtExcludeDirectories, "Folders to be excluded e.g. /folder/")


    End Sub
    ''' <summary>
    ''' Reloads the site whose recid is in lblSiteRecid and assigns it to Sites, which rebinds every
    ''' control. The notify setting and the two active icons are then set from clsDefineSite.
    ''' </summary>
    Public Sub RefreshData()

        Dim dtDefineSite As DataTable
        Dim strSQL As String

        ' CInt makes sure only a whole number is joined into the SQL, and it throws when
        ' lblSiteRecid holds anything else.
        strSQL = "SELECT * FROM tblDefineSite WHERE recid = " & CInt(lblSiteRecid.Text)

        dtDefineSite = dbHelper.DataTable(strSQL)
        m_strError = dbHelper.errorMessage

        ' On a failed load the previous table stays bound, and the label, categories and notify
        ' display below are still refreshed.
        If m_strError <> "" Then

            MsgBox(m_strError)

        Else
            Me.Sites = dtDefineSite

            Dim objDefineSite As New clsDefineSite
            If objDefineSite.isNotify = True Then
                ' do not disable email
                Me.setNotify(False)
            Else
                ' we want to disable email
                Me.setNotify(True)
            End If

            ' The icons come from what clsDefineSite reports for this recid, not from the state of
            ' the check boxes.
            If objDefineSite.isXMLSiteMapActive(CInt(Me.lblSiteRecid.Text)) = True Then
                Me.XMLActiveIcon(True)

            Else
                Me.XMLActiveIcon(False)

            End If

            If objDefineSite.isHTMLSiteMapActive(CInt(Me.lblSiteRecid.Text)) = True Then
                Me.HTMLActiveIcon(True)
            Else
                Me.HTMLActiveIcon(False)
            End If
        End If

        updateSiteMapLabel()
        displaySortCategories()
        displayNotify()

    End Sub

    Public Property Sites() As DataTable
        Get

            Return m_sites

        End Get
        Set(ByVal Value As DataTable)
            ' The table being replaced stops saving: a binding removed from a control may still
            ' write the control's text into it, which would save (and encrypt) the value again.
            If m_sites IsNot Nothing Then RemoveHandler m_sites.ColumnChanged, AddressOf ColumnChanged
            ' Assigning Nothing is allowed: UpdateBindings only clears the bindings, and
            ' AddHandler's failure on a null table is swallowed by the Try.
            m_sites = Value

            ' Bindings are rebuilt before the handler is attached, so values exchanged while the
            ' new bindings are added are never saved.
            UpdateBindings()

            Try
                AddHandler m_sites.ColumnChanged, AddressOf ColumnChanged
            Catch ex As Exception

            End Try

        End Set
    End Property

    ''' <summary>
    ''' Clears every binding before adding any, because binding the same property of a control twice
    ''' throws. A control added to the list below also belongs in the list that clears.
    ''' </summary>
    Protected Sub UpdateBindings()

        txtRecId.DataBindings.Clear()

        txtSiteName.DataBindings.Clear()
        txtRootSite.DataBindings.Clear()
        txtRootPage.DataBindings.Clear()
        txtExcludeDirectories.DataBindings.Clear()

        chkXMLActive.DataBindings.Clear()
        chkHTMLActive.DataBindings.Clear()
        chkUseRobots.DataBindings.Clear()
        chkGoogleAnalytics.DataBindings.Clear()
        txtExcludeFileExt.DataBindings.Clear()

        txtCrawlInterval.DataBindings.Clear()

        txtOutputFolder.DataBindings.Clear()
        txtXMLSiteMapFileName.DataBindings.Clear()
        txtHTMLSiteMapFileName.DataBindings.Clear()
        txtChangeFrequency.DataBindings.Clear()
        txtFileLastMod.DataBindings.Clear()

        dtPicker.DataBindings.Clear()
        txtPriority.DataBindings.Clear()

        chkUseGZIP.DataBindings.Clear()
        chkCaseSensitive.DataBindings.Clear()

        txtHost.DataBindings.Clear()
        txtPort.DataBindings.Clear()
        txtRemotePath.DataBindings.Clear()
        txtUserName.DataBindings.Clear()
        txtPassword.DataBindings.Clear()
        txtDomain.DataBindings.Clear()

        chkFTPSiteMap.DataBindings.Clear()
        chkNotify.DataBindings.Clear()
        chkUsePassive.DataBindings.Clear()
        txtHTMLRemotePath.DataBindings.Clear()

        chkEnable.DataBindings.Clear()
        radDaily.DataBindings.Clear()
        radWeekly.DataBindings.Clear()
        radMonthly.DataBindings.Clear()

        chkMonday.DataBindings.Clear()
        chkTuesday.DataBindings.Clear()
        chkWednesday.DataBindings.Clear()
        chkThursday.DataBindings.Clear()
        chkFriday.DataBindings.Clear()
        chkSaturday.DataBindings.Clear()
        chkSunday.DataBindings.Clear()

        dtTime.DataBindings.Clear()
        dtDate.DataBindings.Clear()

        chkTitle.DataBindings.Clear()
        chkDescription.DataBindings.Clear()
        chkURL.DataBindings.Clear()
        chkExtract.DataBindings.Clear()

        radTitleHyperLink.DataBindings.Clear()
        radDescriptionHyperLink.DataBindings.Clear()
        radExtractHyperLink.DataBindings.Clear()
        radURLHyperLink.DataBindings.Clear()

        txtLayout.DataBindings.Clear()
        cmbSortOrder.DataBindings.Clear()
        txtSortCategories.DataBindings.Clear()

        chkCategories.DataBindings.Clear()
        txtTemplateFile.DataBindings.Clear()
        txtStyleSheet.DataBindings.Clear()

        txtWindows_Username.DataBindings.Clear()
        txtWindows_Password.DataBindings.Clear()
        txtWindows_Domain.DataBindings.Clear()
        chkWindowsAuth.DataBindings.Clear()

        ' With no table, the controls are left unbound and keep whatever text they last showed.
        If m_sites Is Nothing = False Then

            ' txtRecId holds the recid that SaveChanges and the three schedule radio handlers use
            ' in their WHERE clauses.
            txtRecId.DataBindings.Add("Text", m_sites, "recid")

            txtSiteName.DataBindings.Add("Text", m_sites, "sitename")
            txtRootSite.DataBindings.Add("Text", m_sites, "rootsite")
            txtRootPage.DataBindings.Add("Text", m_sites, "rootpage")
            txtExcludeDirectories.DataBindings.Add("Text", m_sites, "excludedirectories")

            chkXMLActive.DataBindings.Add("Checked", m_sites, "active")
            chkHTMLActive.DataBindings.Add("Checked", m_sites, "activehtmlsitemap")
            chkUseRobots.DataBindings.Add("Checked", m_sites, "userobots")
            chkGoogleAnalytics.DataBindings.Add("Checked", m_sites, "googleanalytics")
            txtExcludeFileExt.DataBindings.Add("Text", m_sites, "excludefileextensions")

            txtCrawlInterval.DataBindings.Add("Text", m_sites, "crawlinterval")

            txtOutputFolder.DataBindings.Add("Text", m_sites, "outputfolder")
            txtXMLSiteMapFileName.DataBindings.Add("Text", m_sites, "sitemapfilename")
            txtHTMLSiteMapFileName.DataBindings.Add("Text", m_sites, "htmlsitemapfilename")
            txtChangeFrequency.DataBindings.Add("Text", m_sites, "changefrequency")
            txtFileLastMod.DataBindings.Add("Text", m_sites, "filelastmod")

            txtPriority.DataBindings.Add("Text", m_sites, "priority")

            ' Whatever text comes back through this binding, ColumnChanged stores the date from
            ' dtPicker.Value instead.
            dtPicker.DataBindings.Add("Text", m_sites, "datelastmod")
            chkUseGZIP.DataBindings.Add("Checked", m_sites, "usegzip")
            chkCaseSensitive.DataBindings.Add("Checked", m_sites, "casesensitive")

            txtHost.DataBindings.Add("Text", m_sites, "host")
            txtPort.DataBindings.Add("Text", m_sites, "port")
            txtRemotePath.DataBindings.Add("Text", m_sites, "remotepath")
            txtUserName.DataBindings.Add("Text", m_sites, "name")
            ' The box shows pw as stored; after an edit, that is the hex text clsCrypt produced,
            ' reloaded by RefreshData.
            txtPassword.DataBindings.Add("Text", m_sites, "pw")
            txtDomain.DataBindings.Add("Text", m_sites, "ftpdomain")
            chkUsePassive.DataBindings.Add("Checked", m_sites, "usepassive")
            chkFTPSiteMap.DataBindings.Add("Checked", m_sites, "ftpsitemap")

            chkNotify.DataBindings.Add("Checked", m_sites, "notify")
            txtHTMLRemotePath.DataBindings.Add("Text", m_sites, "htmlremotepath")

            chkEnable.DataBindings.Add("Checked", m_sites, "enable_schedule")
            ' The three radio buttons are bound here, and their Click handlers also write all
            ' three columns directly.
            radDaily.DataBindings.Add("Checked", m_sites, "daily")
            radWeekly.DataBindings.Add("Checked", m_sites, "weekly")
            radMonthly.DataBindings.Add("Checked", m_sites, "monthly")

            chkMonday.DataBindings.Add("Checked", m_sites, "mon")
            chkTuesday.DataBindings.Add("Checked", m_sites, "tue")
            chkWednesday.DataBindings.Add("Checked", m_sites, "wed")
            chkThursday.DataBindings.Add("Checked", m_sites, "thu")
            chkFriday.DataBindings.Add("Checked", m_sites, "fri")
            chkSaturday.DataBindings.Add("Checked", m_sites, "sat")
            chkSunday.DataBindings.Add("Checked", m_sites, "sun")

            dtTime.DataBindings.Add("Text", m_sites, "timefrom")
            dtDate.DataBindings.Add("Text", m_sites, "datefrom")

            chkTitle.DataBindings.Add("Checked", m_sites, "title")
            chkDescription.DataBindings.Add("Checked", m_sites, "description")
            chkURL.DataBindings.Add("Checked", m_sites, "url")
            chkExtract.DataBindings.Add("Checked", m_sites, "extracts")

            radTitleHyperLink.DataBindings.Add("Checked", m_sites, "titlehyperlink")
            radDescriptionHyperLink.DataBindings.Add("Checked", m_sites, "descriptionhyperlink")
            radURLHyperLink.DataBindings.Add("Checked", m_sites, "urlhyperlink")
            radExtractHyperLink.DataBindings.Add("Checked", m_sites, "extracthyperlink")

            ' txtLayout binds Text, so formattype receives the description shown in the list
            ' rather than the recid value member.
            txtLayout.DataBindings.Add("Text", m_sites, "formattype")
            cmbSortOrder.DataBindings.Add("Text", m_sites, "sortlinks")
            txtSortCategories.DataBindings.Add("Text", m_sites, "sortcategories")

            chkCategories.DataBindings.Add("Checked", m_sites, "categories")
            txtTemplateFile.DataBindings.Add("Text", m_sites, "template")
            txtStyleSheet.DataBindings.Add("Text", m_sites, "stylesheet")

            txtWindows_Username.DataBindings.Add("text", m_sites, "windows_username")
            txtWindows_Password.DataBindings.Add("text", m_sites, "windows_password")
            txtWindows_Domain.DataBindings.Add("text", m_sites, "windows_domain")
            chkWindowsAuth.DataBindings.Add("Checked", m_sites, "windowsauth")

        End If

    End Sub

    ''' <summary>
    ''' Saves each single column edit straight to tblDefineSite, so the DataTable itself is never
    ''' written back by an adapter.
    ''' </summary>
    Protected Sub ColumnChanged(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        ' A bound box that hands back the stored value unchanged saves nothing (Mono's binding writes
        ' back on every validation): a password would be encrypted again.
        If e.Row.HasVersion(DataRowVersion.Original) AndAlso Object.Equals(e.Row(e.Column, DataRowVersion.Original), e.ProposedValue) Then Exit Sub
        ' Accepting the change makes the new value the Original one. When validation hands back
        ' the same value again, the check above drops it: a saved pw reloads as hex, and the hex
        ' coming back is not encrypted again.
        e.Row.AcceptChanges()

        Dim strColumn As String = e.Column.ColumnName
        Dim strProposedValue As String
        Dim strType As String
        strType = e.Column.DataType.ToString
        strProposedValue = e.ProposedValue

        ' The date is rebuilt from the picker as MM/dd/yyyy: 5 March 2024 gives day "5" → "05" and
        ' month "3" → "03", so "03/05/2024".
        If strColumn = "datelastmod" Then
            Dim day, month As String
            day = dtPicker.Value.Day.ToString
            month = dtPicker.Value.Month.ToString

            If Len(day) = 1 Then
                day = "0" & day
            End If
            If Len(month) = 1 Then
                month = "0" & month
            End If
            strProposedValue = month & "/" & day & "/" & dtPicker.Value.Year
        End If


        ' Same rebuilding for the schedule start date, taken from dtDate.
        If strColumn = "datefrom" Then
            Dim day, month As String
            day = dtDate.Value.Day.ToString
            month = dtDate.Value.Month.ToString

            If Len(day) = 1 Then
                day = "0" & day
            End If
            If Len(month) = 1 Then
                month = "0" & month
            End If
            strProposedValue = month & "/" & day & "/" & dtDate.Value.Year

        End If

        ' The column's .NET type name decides in SaveChanges whether the value is quoted,
        ' encrypted or written as a date.
        SaveChanges(strColumn, strType, strProposedValue)

    End Sub
    ''' <summary>
    ''' Writes one column of the current site by recid. Password columns are encrypted first and
    ''' then reloaded, other text is trimmed, numbers are unquoted, and dates use the delimiter of
    ''' the database in use.
    ''' </summary>
    Private Sub SaveChanges(ByVal column As String, ByVal type As String, ByVal proposedvalue As String)
        If m_sites Is Nothing Then
            Exit Sub
        End If

        Dim intRowsAffected As Integer
        Dim strError As String
        Dim strSQL As String

        Dim intUID As Integer
        ' txtRecId must hold a whole number from -32768 to 32767; otherwise Convert.ToInt16
        ' throws.
        intUID = Convert.ToInt16(Me.txtRecId.Text)

        Dim objCrypt As clsCrypt

        ' Only String, Int32, Int16, Single and DateTime columns are written here; a column of any
        ' other type is not stored.
        Select Case type
            Case "System.String"

                ' windows_password is matched in any letter case, pw only in lower case; an empty
                ' value stays empty after Encrypt.
                If column.ToLower = "windows_password" Or column = "pw" Then
                    objCrypt = New clsCrypt(proposedvalue)
                    proposedvalue = objCrypt.Encrypt()

                    strSQL = ""
                    strSQL = strSQL & " UPDATE tblDefineSite "
                    strSQL = strSQL & " SET "
                    ' Quotes are doubled after encryption, and hex text has none, so the cipher
                    ' text is stored unchanged.
                    strSQL = strSQL & column & "='" & Replace(proposedvalue, "'", "''") & "' "
                    strSQL = strSQL & " WHERE recid = " & intUID

                    intRowsAffected = dbHelper.ExecuteSQL(strSQL)

                    strError = dbHelper.errorMessage
                    If strError <> "" Then
                        MsgBox(strError & " " & strSQL)
                    End If

                    ' The reload shows the stored cipher text in the box. Its Sites setter already
                    ' rebinds, so the next call rebuilds the same bindings once more.
                    RefreshData()

                    UpdateBindings()

                Else
                    'replace single (') quote with double quote (''). This is necessary so that a quote does not crash the insert command
                    strSQL = ""
                    strSQL = strSQL & " UPDATE tblDefineSite "
                    strSQL = strSQL & " SET "
                    ' Only the database copy is trimmed; the bound row keeps the untrimmed text
                    ' until the next RefreshData.
                    strSQL = strSQL & column & "='" & Replace(Trim(proposedvalue), "'", "''") & "' "
                    strSQL = strSQL & " WHERE recid = " & intUID

                    intRowsAffected = dbHelper.ExecuteSQL(strSQL)
                    strError = dbHelper.errorMessage
                    If strError <> "" Then
                        MsgBox(strError & " " & strSQL)
                    End If
                End If


            Case "System.Int32"
                strSQL = ""
                strSQL = strSQL & " UPDATE tblDefineSite "
                strSQL = strSQL & " SET "
                ' The value is placed unquoted as text, so priority 0.5 becomes "priority=0.5".
                strSQL = strSQL & column & "=" & proposedvalue
                strSQL = strSQL & " WHERE recid = " & intUID

                intRowsAffected = dbHelper.ExecuteSQL(strSQL)
                strError = dbHelper.errorMessage
                If strError <> "" Then
                    MsgBox(strError & " " & strSQL)
                End If

            Case "System.Int16"
                strSQL = ""
                strSQL = strSQL & " UPDATE tblDefineSite "
                strSQL = strSQL & " SET "
                strSQL = strSQL & column & "=" & proposedvalue
                strSQL = strSQL & " WHERE recid = " & intUID

                intRowsAffected = dbHelper.ExecuteSQL(strSQL)
                strError = dbHelper.errorMessage
                If strError <> "" Then
                    MsgBox(strError & " " & strSQL)
                End If

            Case "System.Single"
                strSQL = ""
                strSQL = strSQL & " UPDATE tblDefineSite "
                strSQL = strSQL & " SET "
                strSQL = strSQL & column & "=" & proposedvalue
                strSQL = strSQL & " WHERE recid = " & intUID

                intRowsAffected = dbHelper.ExecuteSQL(strSQL)
                strError = dbHelper.errorMessage
                If strError <> "" Then
                    MsgBox(strError & " " & strSQL)
                End If

            Case "System.DateTime"

                ' Access and SQL Server need different date delimiters
                If isSQLServer Then
                    strSQL = ""
                    strSQL = strSQL & " UPDATE tblDefineSite "
                    strSQL = strSQL & " SET "
                    ' The SQL Server form keeps the spaces inside the quotes around the MM/dd/yyyy
                    ' text.
                    strSQL = strSQL & column & "= ' " & proposedvalue & " '  "
                    strSQL = strSQL & " WHERE recid = " & intUID
                Else
                    strSQL = ""
                    strSQL = strSQL & " UPDATE tblDefineSite "
                    strSQL = strSQL & " SET "
                    ' Access takes the same text between # signs, as in #03/05/2024#.
                    strSQL = strSQL & column & "= #" & proposedvalue & "#  "
                    strSQL = strSQL & " WHERE recid = " & intUID
                End If

                intRowsAffected = dbHelper.ExecuteSQL(strSQL)
                strError = dbHelper.errorMessage
                If strError <> "" Then
                    MsgBox(strError & " " & strSQL)
                End If

        End Select


    End Sub

    ''' <summary>
    ''' Saves the chosen folder at once and reloads the row, because setting Text in code does not
    ''' go through the binding's validation. A cancelled dialog changes nothing.
    ''' </summary>
    Private Sub cmdFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFolder.Click

        Dim fbd As New FolderBrowserDialog

        fbd.Description = "Select an output folder"

        If fbd.ShowDialog() = DialogResult.OK Then

            txtOutputFolder.Text = fbd.SelectedPath

            SaveChanges("outputfolder", "System.String", txtOutputFolder.Text)

            RefreshData()

        End If

    End Sub

    Private Sub txtPriority_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPriority.LostFocus

        If Me.txtPriority.Text <> "" Then

            Dim toCheck As String = Me.txtPriority.Text
            ' Non-empty text must pass the pattern and then lie from 0 to 1: "0.8" passes, "1.5"
            ' fails the range, "abc" fails the pattern.
            Dim regex As New Regex("^\d*.{1}\d*$", RegexOptions.IgnoreCase)
            Dim validated As Boolean = True

            ' first ensure that what's being parsed are pure digits
            If Not regex.IsMatch(Me.txtPriority.Text) Then
                validated = False
            Else
                ' second, ensure that the parsed string can actually be parsed to a number
                ' without the overflow problem
                Try
                    If Convert.ToSingle(Me.txtPriority.Text) > 1 Or Convert.ToSingle(Me.txtPriority.Text) < 0 Then
                        validated = False
                    End If
                Catch
                    validated = False
                End Try
            End If

            ' A rejected value clears the box and sends focus back to it; an empty box is never
            ' checked.
            If Not validated Then
                MsgBox("Please enter a number in the format 0 to 1")
                Me.txtPriority.Text = ""
                Me.txtPriority.Focus()
            End If

        End If


    End Sub

  
    Private Sub txtPort_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPort.LostFocus

        If Me.txtPort.Text <> "" Then

            ' Only digits pass, so "21" is kept and "21a" is cleared with a message.
            Dim regex As New Regex("^\d*$", RegexOptions.IgnoreCase)
            Dim validated As Boolean = True

            ' first ensure that what's being parsed are pure digits
            If Not regex.IsMatch(Me.txtPort.Text) Then
                validated = False
            Else
                ' second, ensure that the parsed string can actually be parsed to a number
                ' without the overflow problem
                Try
                    If Convert.ToSingle(Me.txtPort.Text) < 0 Then
                        validated = False
                    End If
                Catch
                    validated = False
                End Try
            End If

            If Not validated Then
                MsgBox("Please enter a number for the port")
                Me.txtPort.Text = ""
                Me.txtPort.Focus()
            End If

        End If


    End Sub

    ''' <summary>
    ''' Tests the login with the values now in the boxes, not the saved row, so settings can be
    ''' tried before they are stored. The port is passed as its text.
    ''' </summary>
    Private Sub cmdTestFTP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTestFTP.Click

        Cursor.Current = Cursors.WaitCursor

        Dim bSuccess As Boolean
        Dim objFTP As New clsFTP

        objFTP.ftpHost = Me.txtHost.Text
        objFTP.ftpPort = Me.txtPort.Text

        objFTP.HostDirectory = Me.txtRemotePath.Text
        objFTP.Username = Me.txtUserName.Text

        objFTP.Password = Me.txtPassword.Text
        objFTP.Domain = Me.txtDomain.Text

        objFTP.PassiveMode = chkUsePassive.Checked

        bSuccess = objFTP.CheckLogin
        If bSuccess = False Then
            ' On failure, clsFTP.ErrorMessage is shown with the message.
            MessageBox.Show("Unable to log in " & objFTP.ErrorMessage, "FTP Message")
        Else
            MessageBox.Show("Connection OK", "FTP Message")
        End If

        Cursor.Current = Cursors.Default


    End Sub

    ''' <summary>
    ''' The date picker is shown only for "Use this time", the one choice for which SaveXML reads
    ''' the stored date. Because binding sets this text too, the picker follows the stored choice
    ''' when a site loads; any other text leaves it as it was.
    ''' </summary>
    Private Sub txtFileLastMod_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileLastMod.TextChanged
        Select Case txtFileLastMod.Text
            Case "None"

                dtPicker.Visible = False
            Case "Use current time"

                dtPicker.Visible = False
            Case "Use this time"

                dtPicker.Visible = True
        End Select

    End Sub

    ''' <summary>
    ''' Makes daily the only active schedule by writing all three flags, one UPDATE each. A failed
    ''' UPDATE is shown, and the ones after it still run.
    ''' </summary>
    Private Sub radDaily_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radDaily.Click
        Dim strError As String
        Dim strSQL As String
        Dim sid As Integer
        Dim intRowsAffected As Integer

        strError = ""

        ' True is passed only from the daily handler; the weekly and monthly handlers pass False.
        SetCheckBoxes(True)
        ' Same range as SaveChanges: recids outside -32768 to 32767 make Convert.ToInt16 throw.
        sid = Convert.ToInt16(Me.txtRecId.Text)

        strSQL = "UPDATE tbldefinesite SET daily = 1 " & _
                 "WHERE recid = " & sid
        intRowsAffected = dbHelper.ExecuteSQL(strSQL)
        strError = dbHelper.errorMessage
        If strError <> "" Then
            MsgBox(strError & " " & strSQL)
        End If

        ' set all the others to 0
        strSQL = "UPDATE tbldefinesite SET weekly = 0 " & _
                 "WHERE recid = " & sid
        intRowsAffected = dbHelper.ExecuteSQL(strSQL)
        strError = dbHelper.errorMessage
        If strError <> "" Then
            MsgBox(strError & " " & strSQL)
        End If

        strSQL = "UPDATE tbldefinesite SET monthly = 0 " & _
                 "WHERE recid = " & sid
        intRowsAffected = dbHelper.ExecuteSQL(strSQL)
        strError = dbHelper.errorMessage
        If strError <> "" Then
            MsgBox(strError & " " & strSQL)
        End If

        ' Reloading brings the flags written here back into the radio and check box bindings.
        RefreshData()
        UpdateBindings()

    End Sub

    ''' <summary>
    ''' Sets monthly to 1 and daily and weekly to 0, in the same three-step way as radDaily_Click.
    ''' </summary>
    Private Sub radMonthly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radMonthly.Click
        Dim strError As String
        Dim strSQL As String
        Dim sid As Integer
        Dim intRowsAffected As Integer

        strError = ""

        SetCheckBoxes(False)
        sid = Convert.ToInt16(Me.txtRecId.Text)

        strSQL = "UPDATE tbldefinesite SET daily = 0 " & _
                 "WHERE recid = " & sid
        intRowsAffected = dbHelper.ExecuteSQL(strSQL)
        strError = dbHelper.errorMessage
        If strError <> "" Then
            MsgBox(strError & " " & strSQL)
        End If

        strSQL = "UPDATE tbldefinesite SET weekly = 0 " & _
                 "WHERE recid = " & sid
        intRowsAffected = dbHelper.ExecuteSQL(strSQL)
        strError = dbHelper.errorMessage
        If strError <> "" Then
            MsgBox(strError & " " & strSQL)
        End If

        strSQL = "UPDATE tbldefinesite SET monthly = 1 " & _
                 "WHERE recid = " & sid
        intRowsAffected = dbHelper.ExecuteSQL(strSQL)
        strError = dbHelper.errorMessage
        If strError <> "" Then
            MsgBox(strError & " " & strSQL)
        End If

        RefreshData()
        UpdateBindings()

    End Sub

    ''' <summary>
    ''' Sets weekly to 1 and daily and monthly to 0, then reloads the row as the other two handlers
    ''' do.
    ''' </summary>
    Private Sub radWeekly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radWeekly.Click
        Dim strError As String
        Dim strSQL As String
        Dim sid As Integer
        Dim intRowsAffected As Integer

        strError = ""

        SetCheckBoxes(False)
        sid = Convert.ToInt16(Me.txtRecId.Text)

        strSQL = "UPDATE tbldefinesite SET daily = 0 " & _
                 "WHERE recid = " & sid
        intRowsAffected = dbHelper.ExecuteSQL(strSQL)
        strError = dbHelper.errorMessage
        If strError <> "" Then
            MsgBox(strError & " " & strSQL)
        End If

        strSQL = "UPDATE tbldefinesite SET weekly = 1 " & _
                 "WHERE recid = " & sid
        intRowsAffected = dbHelper.ExecuteSQL(strSQL)
        strError = dbHelper.errorMessage
        If strError <> "" Then
            MsgBox(strError & " " & strSQL)
        End If

        strSQL = "UPDATE tbldefinesite SET monthly = 0 " & _
                 "WHERE recid = " & sid
        intRowsAffected = dbHelper.ExecuteSQL(strSQL)
        strError = dbHelper.errorMessage
        If strError <> "" Then
            MsgBox(strError & " " & strSQL)
        End If

        RefreshData()
        UpdateBindings()

    End Sub

End Class
