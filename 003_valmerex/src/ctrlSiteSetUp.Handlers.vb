' Handles the site setup control's events: most checkbox clicks save one 0/1 column of the
' tbldefinesite row whose recid is in txtRecId, and the buttons work on the site whose recid is in
' lblSiteRecid. Saving goes through dbhelper.executeSQL, and dbhelper.errorMessage is read
' straight after each call, so that message is the shared state that reports failures. The site
' map, validation, HTML generation, FTP and ping buttons hand the recid to clsDefineSite, clsFTP,
' clsHTMLSiteMap and clsPing, then show the outcome in message boxes. Navigation buttons move
' through the Results tab control, and small helpers show or hide labels, text boxes and status
' panels. Crawling, enabling the schedule and closing are passed to the hosting form as the events
' CrawlOnce, EnableClicked and CloseSiteSetUp.
#Region "Option Statements"
Option Explicit On 
#End Region

Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Environment

Partial Public Class ctrlSiteSetUp
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Saves the Monday flag as soon as the box is clicked. The SQL is built from the checkbox
    ''' state and the record id, run through dbhelper, and any error message is shown together with
    ''' the statement that failed. The other day, title, description, url, extract, enable, passive
    ''' and categories handlers below follow this same pattern with a different column.
    ''' </summary>
    Private Sub chkMonday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMonday.Click

        'save to database
        Dim sqlM As String
        Dim errM As String = ""
        Dim SQLerr As String
        Dim RecCount As Integer

        ' Convert.ToInt16 throws a FormatException on empty or non-numeric text and an
        ' OverflowException outside -32768..32767, so nothing is written in those cases. The Short
        ' result is then widened to Integer.
        Dim RecId As Integer = Convert.ToInt16(txtRecId.Text)
        Dim MondayValue As String

        ' CheckState is an enum that converts implicitly to Boolean: Unchecked (0) gives False,
        ' while Checked (1) and Indeterminate (2) both give True and write "1".
        If chkMonday.CheckState Then
            MondayValue = "1"
            ' Ticking any day also selects the daily schedule option. Unticking leaves the radio
            ' buttons as they are.
            radDaily.Checked = True
        Else
            MondayValue = "0"
        End If

        ' For example, a ticked box with RecId 12 gives "UPDATE tbldefinesite SET mon = 1 WHERE
        ' recid = 12". RecId is a number here, so it needs no quoting.
        sqlM = "UPDATE tbldefinesite SET mon = " & MondayValue & " WHERE recid = " & CType(RecId, String)
        ' RecCount holds the value executeSQL returns, but nothing below reads it; only
        ' errorMessage decides whether the user is told anything.
        RecCount = dbhelper.executeSQL(sqlM)

        ' Read immediately after the call so the message belongs to this statement and not to a
        ' later one.
        errM = dbhelper.errorMessage

        If errM <> "" Then
            ' The failing SQL text is appended so the user sees exactly which column and recid the
            ' update targeted.
            SQLerr = errM & " " & sqlM
            MsgBox(SQLerr)
        End If

    End Sub


    ''' <summary>
    ''' Same as Monday but writes column tue. Ticking it also selects radDaily.
    ''' </summary>
    Private Sub chkTuesday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTuesday.Click
        'save to database
        Dim sqlT As String
        Dim errT As String = ""
        Dim SQLerr As String
        Dim RecCount As Integer

        Dim RecId As Integer = Convert.ToInt16(txtRecId.Text)
        Dim TuesdayValue As String

        If chkTuesday.CheckState Then
            TuesdayValue = "1"
            radDaily.Checked = True
        Else
            TuesdayValue = "0"
        End If

        sqlT = "UPDATE tbldefinesite SET tue = " & TuesdayValue & " WHERE recid = " & CType(RecId, String)
        RecCount = dbhelper.executeSQL(sqlT)

        errT = dbhelper.errorMessage

        If errT <> "" Then
            SQLerr = errT & " " & sqlT
            MsgBox(SQLerr)
        End If

    End Sub

    ''' <summary>
    ''' Same as Monday but writes column wed. Ticking it also selects radDaily.
    ''' </summary>
    Private Sub chkWednesday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWednesday.Click
        'save to database
        Dim sqlW As String
        Dim errW As String = ""
        Dim SQLerr As String
        Dim RecCount As Integer

        Dim RecId As Integer = Convert.ToInt16(txtRecId.Text)
        Dim WednesdayValue As String

        If chkWednesday.CheckState Then
            WednesdayValue = "1"
            radDaily.Checked = True
        Else
            WednesdayValue = "0"
        End If

        sqlW = "UPDATE tbldefinesite SET wed = " & WednesdayValue & " WHERE recid = " & CType(RecId, String)
        RecCount = dbhelper.executeSQL(sqlW)

        errW = dbhelper.errorMessage

        If errW <> "" Then
            SQLerr = errW & " " & sqlW
            MsgBox(SQLerr)
        End If

    End Sub

    ''' <summary>
    ''' Same as Monday but writes column thu. Ticking it also selects radDaily.
    ''' </summary>
    Private Sub chkThursday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkThursday.Click
        'save to database
        Dim sqlTh As String
        Dim errTh As String = ""
        Dim SQLerr As String
        Dim RecCount As Integer

        Dim RecId As Integer = Convert.ToInt16(txtRecId.Text)
        Dim ThursdayValue As String
        If chkThursday.CheckState Then
            ThursdayValue = "1"
            radDaily.Checked = True
        Else
            ThursdayValue = "0"
        End If

        sqlTh = "UPDATE tbldefinesite SET thu = " & ThursdayValue & " WHERE recid = " & CType(RecId, String)
        RecCount = dbhelper.executeSQL(sqlTh)

        errTh = dbhelper.errorMessage

        If errTh <> "" Then
            SQLerr = errTh & " " & sqlTh
            MsgBox(SQLerr)
        End If

    End Sub

    ''' <summary>
    ''' Same as Monday but writes column fri. Ticking it also selects radDaily.
    ''' </summary>
    Private Sub chkFriday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFriday.Click
        'save to database
        Dim sqlF As String
        Dim errF As String = ""
        Dim SQLerr As String
        Dim RecCount As Integer
        Dim RecId As Integer = Convert.ToInt16(txtRecId.Text)
        Dim FridayValue As String

        If chkFriday.CheckState Then
            FridayValue = "1"
            radDaily.Checked = True
        Else
            FridayValue = "0"
        End If

        sqlF = "UPDATE tbldefinesite SET fri = " & FridayValue & " WHERE recid = " & CType(RecId, String)
        RecCount = dbhelper.executeSQL(sqlF)

        errF = dbhelper.errorMessage

        If errF <> "" Then
            SQLerr = errF & " " & sqlF
            MsgBox(SQLerr)
        End If
    End Sub

    ''' <summary>
    ''' Same as Monday but writes column sat. Ticking it also selects radDaily.
    ''' </summary>
    Private Sub chkSaturday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSaturday.Click
        'save to database
        Dim sqlSa As String
        Dim errSa As String = ""
        Dim SQLerr As String
        Dim RecCount As Integer
        Dim RecId As Integer = Convert.ToInt16(txtRecId.Text)
        Dim SaturdayValue As String

        If chkSaturday.CheckState Then
            SaturdayValue = "1"
            radDaily.Checked = True
        Else
            SaturdayValue = "0"
        End If

        sqlSa = "UPDATE tbldefinesite SET sat = " & SaturdayValue & " WHERE recid = " & CType(RecId, String)
        RecCount = dbhelper.executeSQL(sqlSa)

        errSa = dbhelper.errorMessage

        If errSa <> "" Then
            SQLerr = errSa & " " & sqlSa
            MsgBox(SQLerr)
        End If

    End Sub

    ''' <summary>
    ''' Same as Monday but writes column sun. Ticking it also selects radDaily.
    ''' </summary>
    Private Sub chkSunday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSunday.Click
        'save to database
        Dim sqlSu As String
        Dim errSu As String = ""
        Dim SQLerr As String
        Dim RecCount As Integer
        Dim RecId As Integer = Convert.ToInt16(txtRecId.Text)
        Dim SundayValue As String

        If chkSunday.CheckState Then
            SundayValue = "1"
            radDaily.Checked = True
        Else
            SundayValue = "0"
        End If

        sqlSu = "UPDATE tbldefinesite SET sun = " & SundayValue & " WHERE recid = " & CType(RecId, String)
        RecCount = dbhelper.executeSQL(sqlSu)

        errSu = dbhelper.errorMessage

        If errSu <> "" Then
            SQLerr = errSu & " " & sqlSu
            MsgBox(SQLerr)
        End If

    End Sub

    ''' <summary>
    ''' Saves the title flag to column title. Unlike the day boxes, it leaves the schedule radio
    ''' buttons alone.
    ''' </summary>
    Private Sub chkTitle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTitle.Click

        'save to database
        Dim sqlTitle As String
        Dim errTitle As String = ""
        Dim SQLerr As String
        Dim RecCount As Integer
        Dim RecId As Integer = Convert.ToInt16(txtRecId.Text)
        Dim TitleValue As String

        If chkTitle.CheckState Then
            TitleValue = "1"
        Else
            TitleValue = "0"
        End If

        sqlTitle = "UPDATE tbldefinesite SET title = " & TitleValue & " WHERE recid = " & CType(RecId, String)
        RecCount = dbhelper.executeSQL(sqlTitle)

        errTitle = dbhelper.errorMessage

        If errTitle <> "" Then
            SQLerr = errTitle & " " & sqlTitle
            MsgBox(SQLerr)
        End If

    End Sub

    ''' <summary>
    ''' Saves the description flag to column description, using the same build, execute and report
    ''' steps.
    ''' </summary>
    Private Sub chkDescription_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDescription.Click

        'save to database
        Dim sqlDescription As String
        Dim errDescription As String = ""
        Dim SQLerr As String
        Dim RecCount As Integer
        Dim RecId As Integer = Convert.ToInt16(txtRecId.Text)
        Dim DescriptionValue As String

        If chkDescription.CheckState Then
            DescriptionValue = "1"
        Else
            DescriptionValue = "0"
        End If

        sqlDescription = "UPDATE tbldefinesite SET description = " & DescriptionValue & " WHERE recid = " & CType(RecId, String)
        RecCount = dbhelper.executeSQL(sqlDescription)

        errDescription = dbhelper.errorMessage

        If errDescription <> "" Then
            SQLerr = errDescription & " " & sqlDescription
            MsgBox(SQLerr)
        End If

    End Sub

    ''' <summary>
    ''' Saves the url flag to column url.
    ''' </summary>
    Private Sub chkURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkURL.Click

        'save to database
        Dim sqlURL As String
        Dim errURL As String = ""
        Dim SQLerr As String
        Dim RecCount As Integer
        Dim RecId As Integer = Convert.ToInt16(txtRecId.Text)
        Dim URLValue As String

        If chkURL.CheckState Then
            URLValue = "1"
        Else
            URLValue = "0"
        End If

        sqlURL = "UPDATE tbldefinesite SET url = " & URLValue & " WHERE recid = " & CType(RecId, String)
        RecCount = dbhelper.executeSQL(sqlURL)

        errURL = dbhelper.errorMessage

        If errURL <> "" Then
            SQLerr = errURL & " " & sqlURL
            MsgBox(SQLerr)
        End If

    End Sub


    ''' <summary>
    ''' Saves the extract flag. Note that the column written is extracts, in the plural.
    ''' </summary>
    Private Sub chkExtract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExtract.Click

        'save to database
        Dim sqlExtract As String
        Dim errExtract As String = ""
        Dim SQLerr As String
        Dim RecCount As Integer
        Dim RecId As Integer = Convert.ToInt16(txtRecId.Text)
        Dim ExtractValue As String

        If chkExtract.CheckState Then
            ExtractValue = "1"
        Else
            ExtractValue = "0"
        End If

        sqlExtract = "UPDATE tbldefinesite SET extracts = " & ExtractValue & " WHERE recid = " & CType(RecId, String)
        RecCount = dbhelper.executeSQL(sqlExtract)

        errExtract = dbhelper.errorMessage

        If errExtract <> "" Then
            SQLerr = errExtract & " " & sqlExtract
            MsgBox(SQLerr)
        End If

    End Sub

    ''' <summary>
    ''' Saves enable_schedule, then in a second statement stores the current start time and date
    ''' shown in dtTime and dtDate. Only after both statements does it notify the host form.
    ''' </summary>
    Private Sub chkEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnable.Click

        'save to database
        Dim sqlEnable As String
        Dim errEnable As String = ""
        Dim SQLerr As String
        Dim RecCount As Integer
        Dim RecId As Integer = Convert.ToInt16(txtRecId.Text)
        Dim EnableValue As String

        If chkEnable.CheckState Then
            EnableValue = "1"
        Else
            EnableValue = "0"
        End If

        sqlEnable = "UPDATE tbldefinesite SET enable_schedule = " & EnableValue & " WHERE recid = " & CType(RecId, String)
        RecCount = dbhelper.executeSQL(sqlEnable)

        errEnable = dbhelper.errorMessage

        If errEnable <> "" Then
            SQLerr = errEnable & " " & sqlEnable
            MsgBox(SQLerr)
        End If

        ' The second update runs even if the first one reported an error. Single quotes in the
        ' picker text are doubled so they stay inside the SQL string literals, e.g. a time text of
        ' 10:30 gives timefrom = '10:30'.
        sqlEnable = "UPDATE tbldefinesite SET timefrom = '" & dtTime.Text.Replace("'", "''") & "' , datefrom = '" & dtDate.Text.Replace("'", "''") & "' WHERE recid = " & CType(RecId, String)
        RecCount = dbhelper.executeSQL(sqlEnable)

        errEnable = dbhelper.errorMessage

        If errEnable <> "" Then
            SQLerr = errEnable & " " & sqlEnable
            MsgBox(SQLerr)
        End If

        ' Raised after both updates, so a handler on the host form can reload enable_schedule,
        ' timefrom and datefrom from the table.
        RaiseEvent EnableClicked()

    End Sub

    ''' <summary>
    ''' Enables or disables all seven weekday checkboxes together, which lets a caller lock the day
    ''' choice with one call.
    ''' </summary>
    Private Sub SetCheckBoxes(ByVal state As Boolean)
        chkMonday.Enabled = state
        chkTuesday.Enabled = state
        chkWednesday.Enabled = state
        chkThursday.Enabled = state
        chkFriday.Enabled = state
        chkSaturday.Enabled = state
        chkSunday.Enabled = state
    End Sub

    Private Sub TabSchedule_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabSchedule.Click
        'required as dtDate gets nothing when it goes to the Setup Xml files node 
        'so reload the original saved value
        RefreshData()

        UpdateBindings()

    End Sub

    Private Sub cmdCN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Calls Show on the page at index 3 of Results. Indexes are zero based, so this is the
        ' fourth page.
        Results.TabPages(3).Show()
    End Sub

    Private Sub cmdCP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Calls Show on the page at index 1 of Results, which is the second page.
        Results.TabPages(1).Show()
    End Sub

    Private Sub cmdDisplaySiteMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDisplaySiteMap.Click
        DisplayMap()
    End Sub

    ''' <summary>
    ''' Loads the map file for the current site into txtResults, one array element per line, joined
    ''' with CRLF.
    ''' </summary>
    Private Sub DisplayMap()
        Dim siteMapReader As clsReadFile = Nothing
        Dim lastLineIndex As Integer
        Dim objDefineSite As New clsDefineSite
        Dim FileNameSiteMap As String
        Dim theFile() As String

        ' CType converts the label text to Integer; non-numeric text throws before any file is
        ' opened.
        FileNameSiteMap = objDefineSite.MapFileName(CType(lblSiteRecid.Text, Integer))

        siteMapReader = New clsReadFile(FileNameSiteMap)
        txtResults.Text = ""
        theFile = siteMapReader.getFile()
        lastLineIndex = theFile.GetUpperBound(0)

        ' Only an array with an upper bound above 0, that is two or more lines, is displayed. An
        ' upper bound of 0 (one line) or -1 (no lines) takes the "File is empty" branch.
        If lastLineIndex > 0 Then
            txtResults.Text = String.Join(vbCrLf, theFile)
        Else
            txtResults.Text = "File is empty"
        End If

    End Sub

    ''' <summary>
    ''' Validates the XML site map file on disk for the current site.
    ''' </summary>
    Private Sub cmdXMLValidate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdXMLValidate.Click
        Dim objDefineSite As New clsDefineSite
        Dim SiteMapFileName As String
        Dim FolderName As String
        Dim validationResult As String

        SiteMapFileName = objDefineSite.SiteMapFileName(CType(lblSiteRecid.Text, Integer))
        FolderName = objDefineSite.OutputFolder(CType(lblSiteRecid.Text, Integer))

        Dim objValidateXML As New clsValidateXML()
        validationResult = ""
        ' The full path is OutputFolder, a backslash, then SiteMapFileName. An empty string back
        ' from validateXML means the file passed; any other text is shown as the reason it failed.
        validationResult = objValidateXML.validateXML(FolderName & "\" & SiteMapFileName)

        If validationResult = "" Then
            MessageBox.Show("Validate OK", "XML validation")
        Else
            MessageBox.Show(validationResult, "XML validation")
        End If

    End Sub

    Private Sub ValidationEventHandler(ByVal sender As Object, ByVal args As Xml.Schema.ValidationEventArgs)

    End Sub

    Private Sub chkNotify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNotify.Click

        ' CheckState is passed to a Boolean parameter, so both Checked and Indeterminate show the
        ' site map labels. Unlike most checkboxes here, this handler writes nothing to the
        ' database.
        setNotify(chkNotify.CheckState)

    End Sub

    ''' <summary>
    ''' Shows or hides the two site map labels together, so they are never out of step with each
    ''' other.
    ''' </summary>
    Private Sub setNotify(ByVal state As Boolean)
        If state Then
            lblSiteMap.Visible = True
            lblSiteMapFolder.Visible = True
        Else
            lblSiteMap.Visible = False
            lblSiteMapFolder.Visible = False
        End If
    End Sub

    Private Sub txtSiteName_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSiteName.LostFocus
        ' Keeps the record name label in step with the site name once the user leaves the box.
        lblRecordName.Text = txtSiteName.Text
    End Sub

    ''' <summary>
    ''' Normalises the remote FTP folder so it both starts and ends with "/". For example,
    ''' "pub/maps" becomes "/pub/maps/", while "/" is left unchanged.
    ''' </summary>
    Private Sub txtRemotePath_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRemotePath.LostFocus

        ' The check uses > 0, so it warns only about a backslash after the first character; a
        ' leading backslash gives no warning. The text is not changed by this check.
        If txtRemotePath.Text.IndexOf("\") > 0 Then
            MessageBox.Show("Folder separator should be / character", "Warning")
        End If

        If txtRemotePath.Text <> "" Then
            If txtRemotePath.Text.Length > 0 Then
                If txtRemotePath.Text.Substring(0, 1) <> "/" Then
                    txtRemotePath.Text = "/" & txtRemotePath.Text
                End If

                ' This runs after the leading slash may have been added, so Length is at least 1
                ' and Substring cannot go out of range.
                If txtRemotePath.Text.Substring(txtRemotePath.Text.Length - 1, 1) <> "/" Then
                    txtRemotePath.Text = txtRemotePath.Text & "/"
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Switching to the FTP tab, clicking Results, or leaving the file name or root site box each
    ''' rebuild the site map location label.
    ''' </summary>
    Private Sub TabFTP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabFTP.Click
        updateSiteMapLabel()
    End Sub

    Private Sub Results_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Results.Click
        updateSiteMapLabel()
    End Sub

    Private Sub txtXMLSiteMapFileName_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtXMLSiteMapFileName.LostFocus
        updateSiteMapLabel()
    End Sub

    Private Sub txtRootSite_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRootSite.LostFocus
        updateSiteMapLabel()
    End Sub

    ''' <summary>
    ''' Shows or hides the sort categories box according to the categories flag that clsDefineSite
    ''' returns for the site in lblSiteRecid.
    ''' </summary>
    Private Sub displaySortCategories()

        Dim state As Boolean
        Dim objDefineSite As New clsDefineSite

        state = objDefineSite.GetCategories(Convert.ToInt16(lblSiteRecid.Text))

        txtSortCategories.Visible = state
        lblSortCategories.Visible = state

    End Sub

    ''' <summary>
    ''' Reads the stored notify flag and applies it through setNotify, the same routine the
    ''' chkNotify click uses.
    ''' </summary>
    Private Sub displayNotify()
        Dim objDefineSite As New clsDefineSite
        Dim state As Boolean

        state = objDefineSite.GetNotify(Convert.ToInt16(lblSiteRecid.Text))
        setNotify(state)
    End Sub

    ''' <summary>
    ''' Reads the stored FTP flag and uses it to show or hide the HTML remote path box.
    ''' </summary>
    Private Sub displayFTP()
        Dim objDefineSite As New clsDefineSite
        Dim state As Boolean

        state = objDefineSite.GetFTP(Convert.ToInt16(lblSiteRecid.Text))
        setHTMLRemotePath(state)
    End Sub


    ''' <summary>
    ''' Sets the label to the root site with exactly one "/" before the site map file name. For
    ''' example, "abc" with "map.xml" gives "abc/map.xml", "abc/" gives the same result, and an
    ''' empty root gives just "map.xml".
    ''' </summary>
    Private Sub updateSiteMapLabel()
        Dim objDefineSite As New clsDefineSite
        Dim filename As String
        Dim Result As String

        filename = objDefineSite.SiteMapFileName(Convert.ToInt16(lblSiteRecid.Text))
        Result = ""

        If Me.txtRootSite.Text <> "" Then
            If Me.txtRootSite.Text.Substring(Me.txtRootSite.Text.Length - 1, 1) <> "/" Then
                Result = Me.txtRootSite.Text & "/"
            Else
                Result = Me.txtRootSite.Text
            End If
        End If

        lblSiteMapFolder.Text = Result & filename

    End Sub

    ''' <summary>
    ''' Saves the FTP passive mode flag to column usepassive. The FTP buttons read
    ''' chkUsePassive.Checked directly, so they use the box's current state whether or not this save
    ''' succeeded.
    ''' </summary>
    Private Sub chkUsePassive_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUsePassive.Click
        'save to database
        Dim sqlPassive As String
        Dim errPassive As String = ""
        Dim SQLerr As String
        Dim RecCount As Integer

        Dim RecId As Integer = Convert.ToInt16(txtRecId.Text)
        Dim PassiveValue As String

        If chkUsePassive.CheckState Then
            PassiveValue = "1"
        Else
            PassiveValue = "0"
        End If

        sqlPassive = "UPDATE tbldefinesite SET usepassive = " & PassiveValue & " WHERE recid = " & CType(RecId, String)
        RecCount = dbhelper.executeSQL(sqlPassive)

        errPassive = dbhelper.errorMessage

        If errPassive <> "" Then
            SQLerr = errPassive & " " & sqlPassive
            MsgBox(SQLerr)
        End If

    End Sub
    Private Sub chkCategories_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCategories.Click

        ' The sort category controls are shown or hidden before the save runs, so they change even
        ' when the update fails.
        setCategories(chkCategories.CheckState)
        'save to database
        Dim sqlCategories As String
        Dim errCategories As String = ""
        Dim SQLerr As String
        Dim RecCount As Integer

        Dim RecId As Integer = Convert.ToInt16(txtRecId.Text)
        Dim CategoriesValue As String

        If chkCategories.CheckState Then
            CategoriesValue = "1"
        Else
            CategoriesValue = "0"
        End If

        ' Writes column categories. displaySortCategories later reads this same flag back through
        ' clsDefineSite.GetCategories.
        sqlCategories = "UPDATE tbldefinesite SET categories = " & CategoriesValue & " WHERE recid = " & CType(RecId, String)
        RecCount = dbhelper.executeSQL(sqlCategories)

        errCategories = dbhelper.errorMessage

        If errCategories <> "" Then
            SQLerr = errCategories & " " & sqlCategories
            MsgBox(SQLerr)
        End If

    End Sub

    Private Sub setCategories(ByVal state As Boolean)
        If state Then
            lblSortCategories.Visible = True
            txtSortCategories.Visible = True
        Else
            lblSortCategories.Visible = False
            txtSortCategories.Visible = False
        End If
    End Sub

    Private Sub cmdFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFormat.Click
        ' Opens the layout dialog modally for the current site. The handler waits here until the
        ' dialog closes.
        Dim formatLayout As New frmFormatLayout(Convert.ToInt16(lblSiteRecid.Text))
        formatLayout.ShowDialog()
    End Sub

    Private Sub cmdOtherFormating_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOtherFormating.Click
        ' Opens the other formatting dialog modally for the current site.
        Dim otherFormating As New frmOtherFormating(Convert.ToInt16(lblSiteRecid.Text))
        otherFormating.ShowDialog()
    End Sub

    ''' <summary>
    ''' Lets the user pick an HTML template file, then stores the chosen path straight away.
    ''' </summary>
    Private Sub butTemplateFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butTemplateFile.Click

        Dim openFile As New OpenFileDialog
        With openFile
            .InitialDirectory = CurDir()
            .Filter = "htm files (*.htm)|*.htm|html files (*.html)|*.html|All files (*.*)|*.*"
            ' FilterIndex is 1-based, so 3 selects "All files (*.*)" as the default filter.
            .FilterIndex = 3
            ' RestoreDirectory puts the process's current directory back after the dialog closes,
            ' so CurDir is the same the next time this opens.
            .RestoreDirectory = True
            .Title = "Select the template file"
        End With

        If openFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.txtTemplateFile.Text = openFile.FileName
            ' The field name, its .NET type name and the path are passed to SaveChanges. Nothing
            ' is saved if the dialog is cancelled.
            SaveChanges("template", "System.String", Me.txtTemplateFile.Text)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the HTML site map for the current site.
    ''' </summary>
    Private Sub cmdMakeHTMLSiteMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMakeHTMLSiteMap.Click

        Dim dbDefineSite As New clsDefineSite
        Dim siteName As String

        Cursor.Current = Cursors.WaitCursor

        Dim objFTP As New clsFTP
        ' The site's existing HTML file name rows are cleared first. If clearing reports an error,
        ' the user is told, but generation still goes ahead.
        objFTP.DeleteHTMLFilesInTable(Convert.ToInt16(lblSiteRecid.Text))

        Dim checkErr As String = objFTP.ErrorMessage
        If checkErr <> "" Then
            MessageBox.Show("Error in deleting from table " & checkErr, "Message")
        End If

        Dim HTMLSiteMap As New clsHTMLSiteMap
        HTMLSiteMap.CreateHTMLSiteMap(Convert.ToInt16(lblSiteRecid.Text))

        siteName = dbDefineSite.SiteName(Convert.ToInt16(lblSiteRecid.Text))
        ' This confirmation is shown after CreateHTMLSiteMap returns, without checking any result
        ' from it.
        MessageBox.Show("HTML Site map created for '" & siteName & "'", "Message")
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Uploads every XML site map file listed in tblfilenamesxml for the site to the FTP host
    ''' entered on the form.
    ''' </summary>
    Private Sub cmdFTPSiteMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFTPSiteMap.Click

        Dim SiteID As Integer
        Dim objDefineSite As clsDefineSite
        Dim dt As DataTable
        Dim SQLfiles As String
        Dim objFTP As clsFTP
        Dim i As Integer
        Dim resultStr As String
        Dim resultErr As String
        Dim fileToBeUploaded As String

        SiteID = Convert.ToInt16(lblSiteRecid.Text)
        objDefineSite = New clsDefineSite
        resultErr = ""

        Cursor.Current = Cursors.WaitCursor
        objFTP = New clsFTP

        ' With no host entered, the database is not queried and nothing is uploaded.
        If txtHost.Text = "" Then
            MessageBox.Show("Host name not entered", "FTP Upload")
        Else

            SQLfiles = " SELECT filename FROM tblfilenamesxml WHERE site_id = " & CType(SiteID, String)
            dt = dbHelper.DataTable(SQLfiles)

            If dt.Rows.Count > 0 Then
                ' The connection settings are reassigned from the form on every pass, so each file
                ' uses the same host, folder, login and passive mode.
                For i = 0 To dt.Rows.Count - 1

                    objFTP.ftpHost = txtHost.Text
                    objFTP.ftpPort = txtPort.Text
                    objFTP.HostDirectory = txtRemotePath.Text
                    objFTP.Username = txtUserName.Text
                    objFTP.Password = txtPassword.Text
                    objFTP.Domain = txtDomain.Text
                    objFTP.PassiveMode = chkUsePassive.Checked
                    objFTP.BandWidthReduction = 100 'so no delay added

                    ' A NULL or empty filename is not uploaded. It is counted as the error "No
                    ' local filename found" instead.
                    If IsDBNull(dt.Rows(i)("filename")) Then
                        fileToBeUploaded = ""
                    Else
                        fileToBeUploaded = dt.Rows(i)("filename").ToString
                    End If

                    If fileToBeUploaded = "" Then
                        resultStr = "No local filename found"

                    Else
                        ' Each file is checked before upload. The messages give the limits as 10
                        ' Mbytes and 50,000 lines, and failing either check leaves the whole
                        ' handler at once, so later files are skipped and UpdateLastFTP is not
                        ' called.
                        Dim fileCheck As New clsCheckFile(fileToBeUploaded)
                        If fileCheck.isFileSize = False Then
                            MessageBox.Show("Error - XML Site map file size is more than 10Mbytes, FTP aborted", "Error")
                            Exit Sub
                        End If

                        If fileCheck.isNoOfLines = False Then
                            MessageBox.Show("Error - Number of lines in XML site map file is more than 50,000, FTP aborted", "Error")
                            Exit Sub
                        End If

                        objFTP.FullLocalFilename = fileToBeUploaded
                        resultStr = objFTP.UploadFile

                    End If
                    ' Only the most recent non-empty result is kept. With errors on files 1 and 3,
                    ' only file 3's message is shown at the end.
                    If resultStr <> "" Then
                        resultErr = resultStr
                    End If

                Next i

                ' The last FTP time is recorded only when no file produced an error message.
                If resultErr = "" Then
                    MessageBox.Show("Uploaded with no errors", "FTP Upload")
                    objDefineSite.UpdateLastFTP(SiteID)
                Else
                    MessageBox.Show(resultErr, "FTP Upload")
                End If

            Else
                MessageBox.Show("No file found for upload", "FTP Upload")
            End If
        End If

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub cmdSetUpPingURLs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetUpPingURLs.Click
        Dim setUpPingForm As New frmPing
        setUpPingForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Submits the site's URL to the configured search engines, but only when clsInternetState
    ''' reports a connection.
    ''' </summary>
    Private Sub cmdPingSearchURLs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPingSearchURLs.Click
        Dim ping As clsPing
        Dim objDefineSite As clsDefineSite

        Dim intState As New clsInternetState
        Dim MapIsInternetAvailable As Boolean
        MapIsInternetAvailable = intState.state

        ' The message names the configuration setting that turns this connection check off.
        If MapIsInternetAvailable = False Then
            MessageBox.Show("No internet connection" & vbCrLf & "This test may be disabled" & vbCrLf _
            & "by setting 'checkforinternet' configuration setting" & vbCrLf & "in valmerex.config.exe file to 'false'", "Warning")
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        ping = New clsPing
        ' The success message and UpdateLastPing follow PingAll without checking any result from
        ' it.
        ping.PingAll(Convert.ToInt16(lblSiteRecid.Text))
        MessageBox.Show("URL has been submitted to search engines", "Search engine submission")

        objDefineSite = New clsDefineSite
        objDefineSite.UpdateLastPing(Convert.ToInt16(lblSiteRecid.Text))

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Shows the HTML remote path box only when the stored FTP flag (see displayFTP) is set.
    ''' </summary>
    Private Sub setHTMLRemotePath(ByVal state As Boolean)
        If state Then
            txtHTMLRemotePath.Visible = True
        Else
            txtHTMLRemotePath.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Works like the XML upload but reads tblfilenameshtml and uploads to txtHTMLRemotePath. It
    ''' runs no file size or line count checks before each upload.
    ''' </summary>
    Private Sub cmdFTPHTMLSiteMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFTPHTMLSiteMap.Click

        Dim SiteID As Integer
        Dim objDefineSite As clsDefineSite
        Dim dt As DataTable
        Dim SQLfiles As String
        Dim objFTP As clsFTP
        Dim i As Integer
        Dim resultStr As String
        Dim resultErr As String
        Dim fileToBeUploaded As String

        SiteID = Convert.ToInt16(lblSiteRecid.Text)
        objDefineSite = New clsDefineSite
        resultErr = ""

        Cursor.Current = Cursors.WaitCursor
        objFTP = New clsFTP

        If txtHost.Text = "" Then
            MessageBox.Show("Host name not entered", "FTP Upload")
        Else

            SQLfiles = " SELECT filename FROM tblfilenameshtml WHERE site_id = " & CType(SiteID, String)
            dt = dbHelper.DataTable(SQLfiles)

            If dt.Rows.Count > 0 Then
                For i = 0 To dt.Rows.Count - 1

                    objFTP.ftpHost = txtHost.Text
                    objFTP.ftpPort = txtPort.Text
                    objFTP.HostDirectory = txtHTMLRemotePath.Text
                    objFTP.Username = txtUserName.Text
                    objFTP.Password = txtPassword.Text
                    objFTP.Domain = txtDomain.Text
                    objFTP.PassiveMode = chkUsePassive.Checked
                    objFTP.BandWidthReduction = 100 'so no delay added

                    If IsDBNull(dt.Rows(i)("filename")) Then
                        fileToBeUploaded = ""
                    Else
                        fileToBeUploaded = dt.Rows(i)("filename").ToString
                    End If

                    If fileToBeUploaded = "" Then
                        resultStr = "No local filename found"

                    Else
                        objFTP.FullLocalFilename = fileToBeUploaded
                        resultStr = objFTP.UploadFile

                    End If
                    If resultStr <> "" Then
                        resultErr = resultStr
                    End If

                Next i

                If resultErr = "" Then
                    MessageBox.Show("Uploaded with no errors", "FTP Upload")
                    objDefineSite.UpdateLastFTP(SiteID)
                Else
                    MessageBox.Show(resultErr, "FTP Upload Error")
                End If
            Else
                ' An empty file list here usually means the HTML site map has not been generated
                ' into a folder yet. The message includes the site_id to help find the missing
                ' rows.
                MessageBox.Show("No filename found for ftp, site_id : " & CType(SiteID, String) & " check folder where site map is to be saved", "FTP Upload")
            End If
        End If

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub cmdFolderAlias_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFolderAlias.Click

        ' Opens the folder alias dialog modally for the current site.
        Dim folderAlias As New frmFolderAlias(Convert.ToInt16(lblSiteRecid.Text))

        folderAlias.ShowDialog()

    End Sub

    ''' <summary>
    ''' Passes the site's recid to the host form, which starts a single crawl. CInt accepts the full
    ''' Integer range, unlike the ToInt16 conversions elsewhere in this control.
    ''' </summary>
    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click

        Dim start As Integer
        start = CInt(lblSiteRecid.Text)

        RaiseEvent CrawlOnce(start)

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' Leaves closing the control to whichever form handles CloseSiteSetUp.
        RaiseEvent CloseSiteSetUp()
    End Sub

    Private Sub cmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        ' SelectedIndex runs from 0 to TabCount - 1, so this test always passes and the previous
        ' tab is selected. ControlBack disables the button on tab 0, so it cannot be pressed there
        ' to ask for index -1.
        If Not Results.SelectedIndex = Results.TabCount Then
            Results.SelectTab(Results.SelectedIndex - 1)
        End If
    End Sub

    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        ' DeselectTab makes the tab that follows the given index the current one, which moves the
        ' wizard forward by one page.
        Results.DeselectTab(Results.SelectedIndex)

    End Sub

    Private Sub Results_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Results.SelectedIndexChanged
        ' Any tab change, whether by click, Back or Next, refreshes the Back button state.
        ControlBack()
    End Sub

    Private Sub ControlBack()
        If Results.SelectedIndex = 0 Then
            cmdBack.Enabled = False
        Else
            cmdBack.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Switches the XML status panels between green and red. Nothing is written to the database
    ''' here.
    ''' </summary>
    Private Sub chkXMLActive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkXMLActive.Click
        If chkXMLActive.Checked Then
            XMLActiveIcon(True)
        Else
            XMLActiveIcon(False)
        End If
    End Sub

    ''' <summary>
    ''' Exactly one of the two XML panels is visible after any call.
    ''' </summary>
    Private Sub XMLActiveIcon(ByVal state As Boolean)
        If state Then
            pnlXMLGreen.Visible = True
            pnlXMLRed.Visible = False
        Else
            pnlXMLRed.Visible = True
            pnlXMLGreen.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Switches the HTML status panels between green and red. Nothing is written to the database
    ''' here.
    ''' </summary>
    Private Sub chkHTMLActive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHTMLActive.Click
        If chkHTMLActive.Checked Then
            HTMLActiveIcon(True)
        Else
            HTMLActiveIcon(False)
        End If
    End Sub

    ''' <summary>
    ''' Exactly one of the two HTML panels is visible after any call.
    ''' </summary>
    Private Sub HTMLActiveIcon(ByVal state As Boolean)
        If state Then
            pnlHTMLGreen.Visible = True
            pnlHTMLRed.Visible = False
        Else
            pnlHTMLGreen.Visible = False
            pnlHTMLRed.Visible = True
        End If
    End Sub

End Class
