' Handles the site set-up control's buttons, hyperlink radio choices, layout choice and field
' checks. Each handler reads the current site's record id from a label or text box and writes
' straight to tbldefinesite, through dbHelper or the FTP and sitemap classes. The four hyperlink
' radio handlers together aim to keep exactly one of titlehyperlink, descriptionhyperlink,
' urlhyperlink and extracthyperlink at 1 and the rest at 0. They then call RefreshData and
' UpdateBindings so the bound controls show the stored row. The Validating handlers only warn with
' message boxes and never set e.Cancel, so the user can always leave the field.
Partial Public Class ctrlSiteSetUp
    Inherits System.Windows.Forms.UserControl

    Public Delegate Sub EnableClickedEventHandler()
    Public Delegate Sub CrawlOnceEventHandler(ByVal site_id As Integer)
    Public Delegate Sub CloseSiteSetUpEventHandler()

    Private Sub cmdXMLSiteMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdXMLSiteMap.Click
        Dim objFTP As clsFTP
        Dim objSite As New clsDefineSite
        Dim objXMLSiteMap As clsXMLSiteMap
        Dim strError As String = ""

        ' The wait cursor is put back only at the end of this handler, after both steps and their
        ' message boxes.
        Cursor.Current = Cursors.WaitCursor

        'first delete files from table
        objFTP = New clsFTP
        ' Convert.ToInt16 throws on label text that isn't a number or lies outside -32768 to
        ' 32767, e.g. 40000. The site's XML file rows are cleared first, and an error here is
        ' shown but does not stop the sitemap from being built.
        objFTP.DeleteXMLFilesInTable(Convert.ToInt16(lblSiteRecid.Text))
        strError = objFTP.ErrorMessage
        If strError <> "" Then
            MessageBox.Show("Error in deleting from table " & strError, "Message")
        End If

        ' Next create sitemap
        objXMLSiteMap = New clsXMLSiteMap
        ' The sitemap class reports failure through getError rather than an exception, and an
        ' empty string means success.
        objXMLSiteMap.CreateXMLSiteMap(Convert.ToInt16(lblSiteRecid.Text))
        strError = objXMLSiteMap.getError()
        ' The site name is looked up whatever the outcome, so both messages can name the site.
        Dim strSiteName As String = objSite.SiteName(Convert.ToInt16(lblSiteRecid.Text))
        If strError = "" Then
            MessageBox.Show("XML Site map created for '" & strSiteName & "'", "Message")
        Else

            MessageBox.Show("Error in creating site map for '" & strSiteName & "' - " & strError, "Message")
        End If

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub cmdAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdvanced.Click
        ' The text box string goes to the Integer parameter by implicit conversion. ShowDialog
        ' blocks until the advanced form closes, and nothing is read back from it here.
        Dim frm As New frmAdvanced(txtRecId.Text)
        frm.ShowDialog()
    End Sub

    Private Sub dtTime_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dtTime.Validating
        Dim strMsg As String
        Dim ds As DataTable
        Dim strTime As String
        strTime = dtTime.Text
        ' Single quotes are doubled so the displayed time can sit inside a SQL string literal. The
        ' match is on the exact text dtTime shows.
        Dim strSql As String = " SELECT timefrom FROM tbldefinesite WHERE timefrom = '" & strTime.Replace("'", "''") & "'"
        ds = dbHelper.DataTable(strSql)
        ' When the query reports a database error, strMsg is set and no warning is shown at all.
        strMsg = dbHelper.errorMessage

        If strMsg = "" Then
            If ds.Rows.Count > 0 Then
                ' Only a warning: e.Cancel stays False, so the chosen time is kept and focus moves
                ' on.
                MessageBox.Show("This time has already been used in another schedule - choose a slightly different time", "Error")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Makes the description the single hyperlink source by writing 0, 1, 0, 0 to title,
    ''' description, url and extract. Each UPDATE runs on its own, so if one fails its message shows
    ''' the SQL and the rest still run. That can leave the four flags with more than one, or none,
    ''' set to 1.
    ''' </summary>
    Private Sub radDescriptionHyperLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radDescriptionHyperLink.Click
        Dim intRows As Integer
        Dim intRecId As Integer
        Dim strErr As String = ""
        ' Non-numeric text or a value above 32767 throws here, before any update runs.
        intRecId = Convert.ToInt16(txtRecId.Text)
        Dim strSql As String = "UPDATE tbldefinesite SET titlehyperlink = 0 WHERE recid = " & intRecId
        intRows = dbHelper.ExecuteSQL(strSql)
        strErr = dbHelper.errorMessage
        If strErr <> "" Then
            MsgBox(strErr & " " & strSql)
        End If

        strSql = "UPDATE tbldefinesite SET descriptionhyperlink = 1 WHERE recid = " & intRecId
        intRows = dbHelper.ExecuteSQL(strSql)
        strErr = dbHelper.errorMessage
        If strErr <> "" Then
            MsgBox(strErr & " " & strSql)
        End If

        strSql = "UPDATE tbldefinesite SET urlhyperlink = 0 WHERE recid = " & intRecId
        intRows = dbHelper.ExecuteSQL(strSql)
        strErr = dbHelper.errorMessage
        If strErr <> "" Then
            MsgBox(strErr & " " & strSql)
        End If

        strSql = "UPDATE tbldefinesite SET extracthyperlink = 0 WHERE recid = " & intRecId
        intRows = dbHelper.ExecuteSQL(strSql)
        strErr = dbHelper.errorMessage
        If strErr <> "" Then
            MsgBox(strErr & " " & strSql)
        End If
        ' Reloads the row and rebinds the controls so the radio buttons reflect what was actually
        ' stored.
        RefreshData()
        UpdateBindings()

    End Sub

    ''' <summary>
    ''' Same four-update pattern as the description handler, here writing 1 only to
    ''' extracthyperlink.
    ''' </summary>
    Private Sub radExtractHyperLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radExtractHyperLink.Click
        Dim intRows As Integer
        Dim intRecId As Integer
        Dim strErr As String = ""
        intRecId = Convert.ToInt16(txtRecId.Text)
        Dim strSql As String = "UPDATE tbldefinesite SET titlehyperlink = 0 WHERE recid = " & intRecId
        intRows = dbHelper.ExecuteSQL(strSql)
        strErr = dbHelper.errorMessage
        If strErr <> "" Then
            MsgBox(strErr & " " & strSql)
        End If

        strSql = "UPDATE tbldefinesite SET descriptionhyperlink = 0 WHERE recid = " & intRecId
        intRows = dbHelper.ExecuteSQL(strSql)
        strErr = dbHelper.errorMessage
        If strErr <> "" Then
            MsgBox(strErr & " " & strSql)
        End If

        strSql = "UPDATE tbldefinesite SET urlhyperlink = 0 WHERE recid = " & intRecId
        intRows = dbHelper.ExecuteSQL(strSql)
        strErr = dbHelper.errorMessage
        If strErr <> "" Then
            MsgBox(strErr & " " & strSql)
        End If

        strSql = "UPDATE tbldefinesite SET extracthyperlink = 1 WHERE recid = " & intRecId
        intRows = dbHelper.ExecuteSQL(strSql)
        strErr = dbHelper.errorMessage
        If strErr <> "" Then
            MsgBox(strErr & " " & strSql)
        End If
        RefreshData()
        UpdateBindings()

    End Sub

    ''' <summary>
    ''' Same four-update pattern, with 1 written only to titlehyperlink.
    ''' </summary>
    Private Sub radTitleHyperLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radTitleHyperLink.Click
        Dim intRows As Integer
        Dim intRecId As Integer
        Dim strErr As String = ""
        intRecId = Convert.ToInt16(txtRecId.Text)
        Dim strSql As String = "UPDATE tbldefinesite SET titlehyperlink = 1 WHERE recid = " & intRecId
        intRows = dbHelper.ExecuteSQL(strSql)
        strErr = dbHelper.errorMessage
        If strErr <> "" Then
            MsgBox(strErr & " " & strSql)
        End If

        strSql = "UPDATE tbldefinesite SET descriptionhyperlink = 0 WHERE recid = " & intRecId
        intRows = dbHelper.ExecuteSQL(strSql)
        strErr = dbHelper.errorMessage
        If strErr <> "" Then
            MsgBox(strErr & " " & strSql)
        End If

        strSql = "UPDATE tbldefinesite SET urlhyperlink = 0 WHERE recid = " & intRecId
        intRows = dbHelper.ExecuteSQL(strSql)
        strErr = dbHelper.errorMessage
        If strErr <> "" Then
            MsgBox(strErr & " " & strSql)
        End If

        strSql = "UPDATE tbldefinesite SET extracthyperlink = 0 WHERE recid = " & intRecId
        intRows = dbHelper.ExecuteSQL(strSql)
        strErr = dbHelper.errorMessage
        If strErr <> "" Then
            MsgBox(strErr & " " & strSql)
        End If
        RefreshData()
        UpdateBindings()

    End Sub

    ''' <summary>
    ''' Same four-update pattern, with 1 written only to urlhyperlink.
    ''' </summary>
    Private Sub radURLHyperLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radURLHyperLink.Click
        Dim intRows As Integer
        Dim intRecId As Integer
        Dim strErr As String = ""
        intRecId = Convert.ToInt16(txtRecId.Text)
        Dim strSql As String = "UPDATE tbldefinesite SET titlehyperlink = 0 WHERE recid = " & intRecId
        intRows = dbHelper.ExecuteSQL(strSql)
        strErr = dbHelper.errorMessage
        If strErr <> "" Then
            MsgBox(strErr & " " & strSql)
        End If

        strSql = "UPDATE tbldefinesite SET descriptionhyperlink = 0 WHERE recid = " & intRecId
        intRows = dbHelper.ExecuteSQL(strSql)
        strErr = dbHelper.errorMessage
        If strErr <> "" Then
            MsgBox(strErr & " " & strSql)
        End If

        strSql = "UPDATE tbldefinesite SET urlhyperlink = 1 WHERE recid = " & intRecId
        intRows = dbHelper.ExecuteSQL(strSql)
        strErr = dbHelper.errorMessage
        If strErr <> "" Then
            MsgBox(strErr & " " & strSql)
        End If

        strSql = "UPDATE tbldefinesite SET extracthyperlink = 0 WHERE recid = " & intRecId
        intRows = dbHelper.ExecuteSQL(strSql)
        strErr = dbHelper.errorMessage
        If strErr <> "" Then
            MsgBox(strErr & " " & strSql)
        End If
        RefreshData()
        UpdateBindings()

    End Sub

    ''' <summary>
    ''' Runs whenever the layout text changes, including changes made in code, and rebuilds the
    ''' dependent controls each time.
    ''' </summary>
    Private Sub txtLayout_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLayout.TextChanged
        Dim strNewValue As String = ""

        ' First make in invisible
        lblFolderDescription.Visible = False

        ' Reset the combination of the txtSortCategories
        txtSortCategories.Items.Clear()
        ' Clearing and re-adding the two sort orders drops any selected item, and Sorted = True
        ' then keeps the list alphabetical.
        txtSortCategories.Items.Add(Globals.sortorder.strA_Z)
        txtSortCategories.Items.Add(Globals.sortorder.strZ_A)
        txtSortCategories.Sorted = True

        'Next retrieve the format selected
        strNewValue = txtLayout.Text

        ' Each format is tested in its own If, so text matching none of the four names gets only
        ' the reset above.
        If strNewValue = Globals.formatTypeNames.strFormatType0 Then
            chkCategories.Enabled = True
            chkCategories.Visible = True
            lblFolderDescription.Visible = False
        End If
        If strNewValue = Globals.formatTypeNames.strFormatType1 Then
            ' Format types 1 and 2 require categories. The box is ticked, 1 is saved to the
            ' categories column as Int32 at once, and the box is locked so it can't be unticked.
            chkCategories.Checked = True
            SaveChanges("categories", "System.Int32", "1")
            chkCategories.Enabled = False
            txtSortCategories.Enabled = True
            txtSortCategories.Visible = True
            lblSortCategories.Visible = True
            lblFolderDescription.Visible = True
            lblFolderDescription.Text = "Folders are always displayed"
        End If
        If strNewValue = Globals.formatTypeNames.strFormatType2 Then
            chkCategories.Checked = True
            SaveChanges("categories", "System.Int32", "1")
            chkCategories.Enabled = False
            txtSortCategories.Enabled = True
            txtSortCategories.Visible = True
            lblSortCategories.Visible = True
            lblFolderDescription.Visible = True
            lblFolderDescription.Text = "Folders are always displayed"
        End If
        ' Types 0 and 3 re-enable the box but never hide the sort list and its label, so those
        ' stay visible if a type 1 or 2 layout was picked before.
        If strNewValue = Globals.formatTypeNames.strFormatType3 Then
            chkCategories.Enabled = True
            chkCategories.Visible = True
            lblFolderDescription.Visible = False
        End If
    End Sub

    Private Sub txtRootSite_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtRootSite.Validating
        Dim strTest As String
        Dim intPosn As Integer
        strTest = txtRootSite.Text

        ' Test #1
        intPosn = InStr(strTest, "www")
        ' InStr returns the 1-based position of a match, or 0 when there is none.
        If intPosn = 0 Then
            MessageBox.Show("Are you sure that there is no www in the domain name for root site url", "Confirm", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
        End If

        ' Test #2
        intPosn = InStr(strTest, "http://")
        If intPosn = 0 Then
            MessageBox.Show("Are you sure that there is no http:// in the domain name for root site url", "Confirm", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
        End If

    End Sub

    Private Sub txtRootPage_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtRootPage.Validating
        Dim strTest As String
        Dim intPosn As Integer
        strTest = txtRootPage.Text

        ' Test #1
        intPosn = InStr(strTest, "www")
        If intPosn = 0 Then
            MessageBox.Show("Are you sure that there is no www in the domain name for root page url", "Confirm", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
        End If

        ' Test #2
        intPosn = InStr(strTest, "http://")
        If intPosn = 0 Then
            MessageBox.Show("Are you sure that there is no http:// in the domain name for root page url", "Caution", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
        End If

        ' Test #3
        If Trim(txtRootPage.Text) = Trim(txtRootSite.Text) Then
            MessageBox.Show("Root site and root page should not be the same", "Caution", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
        End If

        ' Test #4
        Dim strExtension As String
        ' An empty root page has already gone through the three tests above before this early
        ' exit.
        Dim strRootPage As String = txtRootPage.Text
        Select Case strRootPage
            Case ""
                Exit Sub ' Do not bother testing for a ext if there is no text entered. Can't test for ext in this situation
        End Select
        Dim intCounter As Integer
        intCounter = InStrRev(strRootPage, ".")
        ' With no dot at all, no warning is shown.
        If intCounter = 0 Then
            ' do nothing after all we need a file extension
        Else
            strExtension = Mid(strRootPage, intCounter)
            ' Three or four letters after the dot, as in .htm, .html or .aspx.
            If Len(strExtension) = 4 Or Len(strExtension) = 5 Then
                ' do nothing as this is usually correct unless site is a script generated one in which page, a.html?6347&63h=1661
            Else
                MessageBox.Show("Have you entered a file extenstion for the root page url", "Caution", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            End If
        End If
    End Sub

End Class
