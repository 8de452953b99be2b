' Builds HTML site map pages for one site from its sorted page list, then uploads them by FTP when
' the site is set up for that. CreateHTMLSiteMap loads the site's format settings, file paths and
' rows, HTML-encodes the text columns, and hands the table to one of four layout writers chosen by
' the format type. Each writer streams markup into its files through AddText one chunk at a time,
' passes every file it starts to the FTP helper's SaveHTMLFilesToTable, and finishes each file
' through Template, which can wrap the output in a user template. The per-letter layouts split
' rows into a to z pages plus a catch-all page, and atozheaderByFolder builds the matching
' navigation bar. FTPHTMLSiteMap then reads the site's FTP settings and the filenames listed for
' it in tblfilenameshtml, uploads each one, and reports every result through the DisplayURL event.
Imports System.IO
Imports System.Net

''' <summary>
''' Holds state for one run. CreateHTMLSiteMap has to run first, because it sets the site id, both
''' paths and both format objects that every writer, Template and FTPHTMLSiteMap read.
''' </summary>
Public Class clsHTMLSiteMap

    ''' <summary>
    ''' Display settings for the current site, replaced on each CreateHTMLSiteMap call. Its template
    ''' path decides whether each page gets its own html, head and body wrapper or is merged into a
    ''' template file by Template.
    ''' </summary>
    Private format As clsFormat
    ''' <summary>
    ''' Second settings object for the same site. It holds the doctype, the table border, spacing
    ''' and padding (-1 leaves the attribute out), the name for rows without a folder, the
    ''' blank-line counts and the extract ellipsis switch.
    ''' </summary>
    Private formatother As clsOtherFormating
    ''' <summary>
    ''' The site being mapped. It keys both FTP queries and names the logging_&lt;id&gt;.txt and
    ''' error_&lt;id&gt;.txt files in the current directory.
    ''' </summary>
    Private m_intSite_id As Integer
    ''' <summary>
    ''' Output folder and base name joined with a backslash. The single-file layouts write here, and
    ''' the per-letter layouts derive each page's path from it with addLetterToFileName.
    ''' </summary>
    Private m_strHTMLSiteMapFilename As String
    ''' <summary>
    ''' Base name without the folder. The a to z bar links are built from this name, so the hrefs
    ''' inside the pages carry no local output folder.
    ''' </summary>
    Private m_strBaseHTMLSiteMapFilename As String
    ''' <summary>
    ''' Created once in the constructor and shared by every method for full-text logging, which only
    ''' happens when the pg_fulltextlogging app setting is true.
    ''' </summary>
    Private loggingText As clsLogToTextFile

    ''' <summary>
    ''' Progress report to the caller. state is True for a finished map or a successful upload and
    ''' False for an upload error. Each layout writer raises it once at its end, even when the map
    ''' had no rows.
    ''' </summary>
    Public Event DisplayURL(ByVal url As String, ByVal state As Boolean)

    Sub New()
        loggingText = New clsLogToTextFile
    End Sub

    ''' <summary>
    ''' Entry point for one site. Only the layout that matches format.formatType runs, and the
    ''' upload step runs after it whatever the outcome. If the format type matches none of the four
    ''' names, no page is written, but FTPHTMLSiteMap still uploads whatever filenames the table
    ''' lists for the site.
    ''' </summary>
    Public Sub CreateHTMLSiteMap(ByVal site_id As Integer)
        m_intSite_id = site_id
        ' Both settings objects are rebuilt here, so calling this again on the same instance for
        ' another site replaces all per-site state before any writing starts.
        format = New clsFormat(site_id)
        formatother = New clsOtherFormating(site_id)

        Dim defineSite As New clsDefineSite
        Dim strBaseSiteMapFilename As String = defineSite.HTMLSiteMapFileName(site_id)
        m_strBaseHTMLSiteMapFilename = strBaseSiteMapFilename
        Dim strPath As String = defineSite.OutputFolder(site_id)
        ' With folder C:\maps and base name sitemap.htm the full path is C:\maps\sitemap.htm. The
        ' base name alone is kept in the other field for the relative links.
        m_strHTMLSiteMapFilename = strPath & "\" & strBaseSiteMapFilename

        ' GetData receives the category, category-sort and link-sort settings. The writers start a
        ' new group each time the folder changes between consecutive rows, so the grouping seen in
        ' the output depends on the order of the rows this returns.
        Dim sortMap As New clsSorter(m_intSite_id)

        ' Each case fetches and encodes its own data, and only the matching case runs, so GetData
        ' is called once per run. Types 0 and 1 write one file. Types 2 and 3 write one page per
        ' letter and also get the type name, which they pass on to the header builder.
        Select Case format.formatType
            Case Globals.formatTypeNames.strFormatType0
                CreateFile0(HtmlEncodeMapText(sortMap.GetData(format.displayCategories, format.sortCategoriesType, format.sortLinks)), format.displayCategories, site_id)
            Case Globals.formatTypeNames.strFormatType1
                CreateFile1(HtmlEncodeMapText(sortMap.GetData(format.displayCategories, format.sortCategoriesType, format.sortLinks)), format.displayCategories, site_id)
            Case Globals.formatTypeNames.strFormatType2
                CreateFile2(HtmlEncodeMapText(sortMap.GetData(format.displayCategories, format.sortCategoriesType, format.sortLinks)), format.displayCategories, site_id, Globals.formatTypeNames.strFormatType2)
            Case Globals.formatTypeNames.strFormatType3
                CreateFile3(HtmlEncodeMapText(sortMap.GetData(format.displayCategories, format.sortCategoriesType, format.sortLinks)), format.displayCategories, site_id, Globals.formatTypeNames.strFormatType3)
        End Select
        ' Runs after the writer returns, so the local files have already been created or
        ' truncated. The method reads its own settings and does nothing unless the site's
        ' ftpsitemap flag is set.
        FTPHTMLSiteMap()
    End Sub

    ''' <summary>
    ''' Encodes the text columns in place and returns the same table, so every writer can paste
    ''' values into markup and into href attributes without escaping them again. For example, the
    ''' title Q&amp;A &lt;FAQ&gt; becomes Q&amp;amp;A &amp;lt;FAQ&amp;gt;. Letters are left
    ''' unchanged, so a value that starts with a letter still starts with it after encoding and
    ''' lands on the same a to z page.
    ''' </summary>
    Private Function HtmlEncodeMapText(ByVal map As DataTable) As DataTable
        ' Only these five columns are touched. site_id and any other columns keep their values.
        Dim columnNames() As String = {"url", "pagetitle", "metadescription", "pageextract", "folder"}
        For Each row As DataRow In map.Rows
            For Each columnName As String In columnNames
                ' Columns missing from the table are skipped. The type test passes over DBNull
                ' cells, which the writers later turn into empty strings with ToString.
                If map.Columns.Contains(columnName) AndAlso TypeOf row(columnName) Is String Then
                    ' WebUtility.HtmlEncode also turns double quotes into &quot;, so a quote
                    ' inside a url stays within the quoted href value the writers build. An
                    ' ampersand in a query string becomes &amp;, which is the form HTML expects
                    ' inside attributes.
                    row(columnName) = WebUtility.HtmlEncode(CStr(row(columnName)))
                End If
            Next
        Next
        ' The same DataTable instance comes back, so the caller's reference already sees the
        ' encoded values.
        Return map
    End Function

    ''' <summary>
    ''' Uploads the generated pages using the FTP settings stored for the site. Nothing happens
    ''' unless the settings query succeeds with exactly one row and ftpsitemap is true. Zero rows,
    ''' or several rows for the same site id, end the method without any event.
    ''' </summary>
    Private Sub FTPHTMLSiteMap()
        Dim bFTP, bUsePassive As Boolean

        Dim dt As DataTable
        Dim strSQL As String = ""
        Dim strErrorMessage As String = ""
        Dim ftpClient As New clsFTP
        Dim strHTMLFilename As String
        Dim strHost As String
        Dim strPw As String
        Dim strPort As String
        Dim strName As String
        Dim strRemotePath As String
        Dim strErrorText As String

        ' htmlremotepath is the column that becomes the upload directory below. The site id is an
        ' Integer, so the concatenated value is always a plain number.
        strSQL = " SELECT ftpsitemap, host, port, name, pw, remotepath, htmlremotepath, usepassive FROM tblDefineSite WHERE recid = " & m_intSite_id
        dt = dbHelper.DataTable(strSQL)
        ' The helper's error message is read right after the call, so it reflects this query. An
        ' empty message is the success signal tested below.
        strErrorMessage = dbHelper.errorMessage

        ' Each column below falls back to an empty string or False when it is NULL, so an
        ' incomplete settings row still reaches the flag check instead of failing on a conversion.
        If strErrorMessage = "" AndAlso dt.Rows.Count = 1 Then
            If IsDBNull(dt.Rows(0).Item("ftpsitemap")) Then
                bFTP = False
            Else
                ' CBool converts the stored value directly, so a numeric 0 or a False switches the
                ' upload off.
                bFTP = CBool(dt.Rows(0).Item("ftpsitemap"))
            End If

            If IsDBNull(dt.Rows(0).Item("host")) Then
                strHost = ""
            Else
                strHost = dt.Rows(0).Item("host").ToString
            End If

            If IsDBNull(dt.Rows(0).Item("port")) Then
                strPort = ""
            Else
                strPort = dt.Rows(0).Item("port").ToString
            End If

            If IsDBNull(dt.Rows(0).Item("name")) Then
                strName = ""
            Else
                strName = dt.Rows(0).Item("name").ToString
            End If

            If IsDBNull(dt.Rows(0).Item("pw")) Then
                strPw = ""
            Else
                strPw = dt.Rows(0).Item("pw").ToString
            End If

            If IsDBNull(dt.Rows(0).Item("htmlremotepath")) Then
                strRemotePath = ""
            Else
                strRemotePath = dt.Rows(0).Item("htmlremotepath").ToString
            End If

            If IsDBNull(dt.Rows(0).Item("usepassive")) Then
                bUsePassive = False
            Else
                ' usepassive is converted from its text form. Text such as True or 1 converts to a
                ' Boolean, while text CBool cannot read makes it throw.
                bUsePassive = CBool(dt.Rows(0).Item("usepassive").ToString)
            End If

            ' The flag alone decides whether anything is uploaded. Host, port, credentials and
            ' path may still be empty at this point and are passed through unchanged.
            If bFTP Then
                ' get filenames from tblFilenamesHTML

                strSQL = " SELECT filename FROM tblfilenameshtml WHERE site_id = " & m_intSite_id
                ' The settings were already copied into locals, so dt can be reused for the
                ' filename list.
                dt = dbHelper.DataTable(strSQL)

                ' An empty list ends the method without any event, so a site with uploads switched
                ' on but no listed files reports nothing.
                If dt.Rows.Count > 0 Then
                    Dim iRec As Integer

                    ' One upload per listed filename. A failure on one file is reported, and the
                    ' loop moves on to the next.
                    For iRec = 0 To dt.Rows.Count - 1
                        ' The same connection settings are assigned again on every pass.
                        ' BandWidthReduction is fixed at 100 for each upload.
                        ftpClient.ftpHost = strHost
                        ftpClient.ftpPort = strPort
                        ftpClient.HostDirectory = strRemotePath
                        ftpClient.Username = strName
                        ftpClient.Password = strPw
                        ftpClient.PassiveMode = bUsePassive
                        ftpClient.BandWidthReduction = 100

                        If IsDBNull(dt.Rows(iRec).Item("filename")) Then
                            strHTMLFilename = ""
                        Else
                            strHTMLFilename = dt.Rows(iRec).Item("filename").ToString
                        End If

                        ' An empty or NULL filename is never sent. It goes through the error
                        ' branch with its own message.
                        If strHTMLFilename = "" Then
                            strErrorText = "no local filename found"
                        Else
                            ftpClient.FullLocalFilename = strHTMLFilename
                            ' UploadFile returns an empty string on success and error text
                            ' otherwise. That string alone picks the branch below.
                            strErrorText = ftpClient.UploadFile()
                        End If

                        If strErrorText = "" Then
                            ' Both the success event and the error event carry the local filename
                            ' as it was stored in the table.
                            RaiseEvent DisplayURL("Site map uploaded with no errors : " & strHTMLFilename, True)
                            If Globals.loggingState = "true" Then
                                Dim log As New clsLogTable
                                log.AddToTable("Site map uploaded with no errors ", strHTMLFilename)
                            End If

                            Dim ds As New clsDefineSite
                            ' The last-FTP record is updated after every successful file, so a
                            ' site with three listed files that all upload updates it three times.
                            ds.UpdateLastFTP(m_intSite_id)

                            ' AppSettings returns Nothing for a missing key, and VB compares
                            ' Nothing as equal to an empty string. The extra log line is therefore
                            ' written only when the key exists and is set to true.
                            If System.Configuration.ConfigurationManager.AppSettings("pg_fulltextlogging") = "true" Then
                                loggingText.AddText("Site map uploaded with no errors " & strHTMLFilename, CurDir() & "\logging_" & m_intSite_id & ".txt")
                            End If

                        Else
                            ' The False state lets the caller show the failure differently. The
                            ' error text and the filename are joined with one space.
                            RaiseEvent DisplayURL("Error - Site map upload : " & strErrorText & " " & strHTMLFilename, False)
                            If Globals.loggingState = "true" Then
                                Dim log As New clsLogTable
                                log.AddToTable("Error - Site map upload", strErrorText & " " & strHTMLFilename)
                                Dim logError As New clsLogToTextFile
                                ' The error_<id>.txt line is written only when table logging is
                                ' on. The logging_<id>.txt line below depends on the app setting
                                ' instead.
                                logError.AddText("Error - Site map upload " & strErrorText & vbCrLf, CurDir() & "\error_" & m_intSite_id & ".txt")
                            End If
                            If System.Configuration.ConfigurationManager.AppSettings("pg_fulltextlogging") = "true" Then
                                loggingText.AddText("Error - Site map upload  " & strErrorText & " " & strHTMLFilename, CurDir() & "\logging_" & m_intSite_id & ".txt")
                            End If
                        End If
                    Next
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Per-letter layout in a single column. Each of the 27 possible pages (a to z plus nos) is
    ''' written only when the map has rows for it, the same test atozheaderByFolder uses to decide
    ''' which letters get links. On a page, a heading row opens each run of rows that share a folder
    ''' when displaycategories is set, and every shown field of a row gets its own table row.
    ''' siteToBeMapped is used only when recording each page with the FTP helper.
    ''' </summary>
    Private Sub CreateFile3(ByVal map As DataTable, ByVal displaycategories As Boolean, ByVal siteToBeMapped As Integer, ByVal formatType As String)
        Dim strsitemap As String = ""
        Dim firsttimethrough As Boolean = True
        Dim currentfoldername As String = ""
        Dim strstart As String
        Dim drFound() As DataRow
        ' Used here only to record each page's path through SaveHTMLFilesToTable. No upload
        ' happens in this method.
        Dim objFTP As clsFTP

        Dim iRow As Integer
        Dim iCell As Integer
        Dim iTmp As Integer

        Dim strQuery As String
        Dim iStart As Integer
        Dim strAtoZ As String

        ' New String(26) declares indices 0 to 26, so the initializer must list exactly 27 items.
        ' Index 26, nos, is the catch-all page for rows whose key starts with anything other than
        ' a to z.
        Dim alphabet() As String = New String(26) {"a", "b", "c", "d", "e", "f", "g", "h", "i", "j", "k", "l", "m", "n", "o", "p", _
                                "q", "r", "s", "t", "u", "v", "w", "x", "y", "z", "nos"}

        Dim objCreateFile As New clsCreateFile
        Dim dt As DataTable = Nothing

        Dim strAtoZHeader As String = ""

        objFTP = New clsFTP

        If Globals.loggingState = "true" Then
            Dim log As New clsLogTable
            log.AddToTable("Start creating site map [clsHTMLSiteMap, CreateFile1]", "Creating " & m_strHTMLSiteMapFilename)
        End If

        ' delete the existing a to z files
        For iCell = 0 To alphabet.Length - 1
            ' Old a-z and "nos" pages are removed first, so a letter with no rows in this run keeps
            ' no page from an earlier run.
            strAtoZ = objCreateFile.addLetterToFileName(m_strHTMLSiteMapFilename, alphabet(iCell))
            objCreateFile.deleteFile(strAtoZ)
        Next

        ' create page header
        ' - create blank table to store all the pages for the a to nos
        dt = CreateDataTable()

        ' Built once from the whole map and reused on every page, so all pages show the same bar.
        ' The base filename is passed rather than the full path, so the bar's links carry no
        ' output folder.
        strAtoZHeader = atozheaderByFolder(map, m_strBaseHTMLSiteMapFilename, displaycategories, formatType)

        ' create page body
        ' hard code the formatting to layout a to z down the left hand side
        ' displaying ALL the links for every page for each letter
        If map.Rows.Count > 0 Then

            ' One pass per entry of alphabet. The last pass is the catch-all page.
            For iCell = 0 To alphabet.Length - 1

                strQuery = ""
                strstart = ""

                ' The catch-all filter is every a to z test negated and joined with AND. A row
                ' lands on nos exactly when it matches none of the 26 letter pages, so each row
                ' appears on one page only.
                If iCell = alphabet.Length - 1 Then
                    ' displaycategories chooses the key: folder names when pages are grouped by
                    ' category, page titles otherwise. An empty folder matches no letter, so in
                    ' category mode every row without a folder goes to the nos page.
                    If displaycategories Then
                        For iStart = 0 To 25
                            strstart = strstart & " folder NOT LIKE '" & alphabet(iStart) & "%' AND "
                        Next
                    Else
                        For iStart = 0 To 25
                            strstart = strstart & " pagetitle NOT LIKE '" & alphabet(iStart) & "%' AND "
                        Next
                    End If
                    ' Each piece ends in " AND ", so the built string ends with one dangling AND.
                    ' Cutting the last four characters removes "AND " and leaves a trailing space:
                    ' "... folder NOT LIKE 'z%' AND " becomes "... folder NOT LIKE 'z%' ".
                    strQuery = Mid(strstart, 1, Len(strstart) - 4)
                Else
                    If displaycategories Then
                        ' The pattern is one letter followed by %, so "a%" matches any value that
                        ' starts with that letter. DataTable filters compare without regard to
                        ' case unless the table's CaseSensitive property is set, so titles
                        ' starting with A normally match as well.
                        strQuery = "folder LIKE '" & alphabet(iCell) & "%'"
                    Else
                        strQuery = "pagetitle LIKE '" & alphabet(iCell) & "%'"
                    End If
                End If

                ' select only the rows that match the LIKE statement above, in the map's order
                drFound = New DataView(map, strQuery, "", DataViewRowState.CurrentRows).ToTable().Select()

                ' if there are greater than 0 then display them
                If drFound.Length > 0 Then

                    ' dt is one schema table reused for every page. Clearing it here keeps rows
                    ' from the previous letter off this page.
                    dt.Clear()
                    ' Rows are copied in drFound's order, which is the map's order, so the sorting
                    ' done by GetData carries through to each page.
                    For Each dr As DataRow In drFound

                        Dim row As DataRow = dt.NewRow
                        ' Each matched row is copied into dt. A NULL description, extract or folder
                        ' is copied as an empty string.
                        row("site_id") = CType(dr.Item("site_id"), Integer)
                        ' site_id, url and pagetitle are cast directly instead of going through
                        ' ToString, so these three columns are expected to hold a value in every
                        ' row.
                        row("url") = CType(dr.Item("url"), String)
                        row("pagetitle") = CType(dr.Item("pagetitle"), String)
                        row("metadescription") = dr.Item("metadescription").ToString
                        row("pageextract") = dr.Item("pageextract").ToString
                        row("folder") = dr.Item("folder").ToString

                        dt.Rows.Add(row)
                    Next

                    ' clear each page just created
                    Try
                        strAtoZ = objCreateFile.addLetterToFileName(m_strHTMLSiteMapFilename, alphabet(iCell))
                        ' Opening with append=False creates the page as an empty file. Every later
                        ' write goes through AddText in append mode, so the page is built up from
                        ' this empty start.
                        Dim swDelete As New StreamWriter(strAtoZ, False)
                        swDelete.Close()
                        ' The page path is recorded only after the file was opened. If opening
                        ' throws, the Catch skips the recording, and the AddText calls below still
                        ' try to write the page.
                        objFTP.SaveHTMLFilesToTable(siteToBeMapped, strAtoZ)

                    Catch ex As Exception
                        ' Restoring the default cursor is the only handling here. The exception is
                        ' neither logged nor rethrown.
                        Cursor.Current = System.Windows.Forms.Cursors.Default
                    End Try

                    Dim strCacheFolder As String = ""
                    ' Reset per page, so the first heading on each letter page gets no blank rows
                    ' above it.
                    firsttimethrough = True
                    ' Also reset per page, so the first row on every page starts a new group and
                    ' gets a heading when categories are shown.
                    Dim strPrevFoldername As String = ""

                    ' An empty template path means the page is a complete HTML document. With a
                    ' template, only the table fragment is written, and Template merges it into
                    ' the template file afterwards.
                    If format.template = "" Then
                        strsitemap = ""

                        ' When the declaration is included, no separate <html> line is written
                        ' here, so whatever opens the document comes from WC3DocTypeDeclaration.
                        If formatother.IncludeWC3Declaration Then
                            strsitemap = strsitemap & formatother.WC3DocTypeDeclaration
                        Else
                            strsitemap = strsitemap & "<html>" & vbCrLf
                        End If

                        strsitemap = strsitemap & "<head>" & vbCrLf
                        ' Every page gets the same title, Site Map, whatever its letter.
                        strsitemap = strsitemap & "<title>Site Map</title>" & vbCrLf
                        If format.stylesheet <> "http://" And format.stylesheet <> "" Then
                            strsitemap = strsitemap & "<link rel=" & Chr(34) & "stylesheet" & Chr(34) & " type=" & Chr(34) & "text/css" & Chr(34) & " href=" & Chr(34) & format.stylesheet & Chr(34) & " />" & vbCrLf
                        End If
                        strsitemap = strsitemap & "</head>" & vbCrLf
                        strsitemap = strsitemap & "<body>" & vbCrLf
                        ' AddText writes with WriteLine, so each chunk ends with a line break in
                        ' the file.
                        AddText(strsitemap, strAtoZ)
                    End If

                    strsitemap = ""

                    Dim tableBorderWidth As String
                    Dim tableCellSpacing As String
                    Dim tableCellPadding As String

                    ' A value of -1 or lower leaves the attribute out, so the browser default
                    ' applies. Values of 0 and above are written out, so a border of 0 adds
                    ' border="0" and turns the border off explicitly.
                    If formatother.TableBorderWidth > -1 Then
                        tableBorderWidth = " border=" & Chr(34) & formatother.TableBorderWidth.ToString & Chr(34) & " "
                    Else
                        tableBorderWidth = ""
                    End If

                    If formatother.TableCellSpacing > -1 Then
                        tableCellSpacing = " cellspacing=" & Chr(34) & formatother.TableCellSpacing.ToString & Chr(34) & " "
                    Else
                        tableCellSpacing = ""
                    End If

                    If formatother.TableCellPadding > -1 Then
                        tableCellPadding = " cellpadding=" & Chr(34) & formatother.TableCellPadding.ToString & Chr(34) & " "
                    Else
                        tableCellPadding = ""
                    End If

                    ' The attribute strings carry their own spaces. A border of 1 and a padding of
                    ' 2, with spacing omitted, give <table border="1"  cellpadding="2" >, extra
                    ' spaces included.
                    strsitemap = strsitemap & "<table" & tableBorderWidth & tableCellSpacing & tableCellPadding & ">"
                    AddText(strsitemap, strAtoZ)
                    strsitemap = ""

                    ' The bar goes into one centred cell, styled either by the CSS class or by a
                    ' font tag with the a to z font, size and colour.
                    If format.useCssAtoZ Then
                        strsitemap = strsitemap & "<tr>" & vbCrLf
                        strsitemap = strsitemap & "<td align=" & Chr(34) & "center" & Chr(34) & " valign=" & Chr(34) & "top" & Chr(34) & " class=" & Chr(34) & format.cssAtoZ & Chr(34) & ">" & strAtoZHeader & "</td>" & vbCrLf
                        strsitemap = strsitemap & "</tr>" & vbCrLf
                    Else
                        strsitemap = strsitemap & "<tr>" & vbCrLf
                        strsitemap = strsitemap & "<td align=" & Chr(34) & "center" & Chr(34) & " valign=" & Chr(34) & "top" & Chr(34) & ">"
                        strsitemap = strsitemap & "<font face=" & Chr(34) & format.atozFont & Chr(34) & " size=" & Chr(34) & format.atozSize & Chr(34) & " color=" & Chr(34) & format.atozColor & Chr(34) & ">"
                        strsitemap = strsitemap & strAtoZHeader
                        strsitemap = strsitemap & "</font>"
                        strsitemap = strsitemap & "</td>" & vbCrLf
                        strsitemap = strsitemap & "</tr>" & vbCrLf
                    End If

                    ' An empty spacer row separates the letter bar from the first entry.
                    strsitemap = strsitemap & "<tr>" & vbCrLf
                    strsitemap = strsitemap & "<td align=" & Chr(34) & "center" & Chr(34) & ">&nbsp;</td>" & vbCrLf
                    strsitemap = strsitemap & "</tr>" & vbCrLf

                    AddText(strsitemap, strAtoZ)
                    strsitemap = ""

                    ' Rows are written as one table row per shown field, so a single page entry
                    ' can take up to four rows plus any blank rows configured after it.
                    For iRow = 0 To dt.Rows.Count - 1
                        ' Headings are written only in category mode. Otherwise this layout
                        ' ignores the folder column.
                        If displaycategories Then
                            ' dt's folder was copied with ToString, so a NULL folder is already an
                            ' empty string here and takes the unnamed-group name.
                            strCacheFolder = dt.Rows(iRow)("folder").ToString
                            If strCacheFolder = "" Then strCacheFolder = formatother.GroupNameForUnnamedGroups

                            ' A heading is written only when the folder differs from the previous
                            ' row's. Groups are therefore found by adjacency: rows of one folder
                            ' that are split by another folder produce two headings.
                            If strCacheFolder <> strPrevFoldername Then
                                currentfoldername = dt.Rows(iRow)("folder").ToString
                                If currentfoldername = "" Then currentfoldername = formatother.GroupNameForUnnamedGroups
                                ' This is false only when both the folder and
                                ' GroupNameForUnnamedGroups are empty. No heading is written then,
                                ' and firsttimethrough stays True, so no blank rows are added
                                ' before the next real heading.
                                If currentfoldername <> "" Then
                                    ' Blank rows go between groups, never above the first one.
                                    ' With BlankLinesBetweenGroups = 2 and three groups on a page,
                                    ' four blank rows are written in total.
                                    If formatother.BlankLinesBetweenGroups > 0 And Not firsttimethrough Then
                                        For iTmp = 1 To formatother.BlankLinesBetweenGroups
                                            strsitemap = strsitemap & "<tr>" & vbCrLf
                                            strsitemap = strsitemap & "<td>&nbsp;</td>" & vbCrLf
                                            strsitemap = strsitemap & "</tr>" & vbCrLf
                                        Next
                                    End If
                                    firsttimethrough = False
                                    ' Heading text was HTML-encoded earlier, so characters such as
                                    ' & in a folder name show literally in the browser.
                                    If format.useCssCategory Then
                                        strsitemap = strsitemap & "<tr>" & vbCrLf
                                        strsitemap = strsitemap & "<td valign=" & Chr(34) & "top" & Chr(34) & " class=" & Chr(34) & format.cssCategory & Chr(34) & ">"
                                        strsitemap = strsitemap & currentfoldername
                                        strsitemap = strsitemap & "</td>" & vbCrLf
                                        strsitemap = strsitemap & "</tr>" & vbCrLf
                                    Else
                                        strsitemap = strsitemap & "<tr>" & vbCrLf
                                        strsitemap = strsitemap & "<td valign=" & Chr(34) & "top" & Chr(34) & ">"
                                        strsitemap = strsitemap & "<font face=" & Chr(34) & format.categoryFont & Chr(34) & " size=" & Chr(34) & format.categorySize & Chr(34) & " color=" & Chr(34) & format.categoryColor & Chr(34) & ">"
                                        strsitemap = strsitemap & currentfoldername
                                        strsitemap = strsitemap & "</font>"
                                        strsitemap = strsitemap & "</td>" & vbCrLf
                                        strsitemap = strsitemap & "</tr>" & vbCrLf
                                    End If
                                End If
                            End If
                            ' Updated after every row in category mode, even when no heading was
                            ' written, so the comparison always uses the row just processed.
                            strPrevFoldername = strCacheFolder
                        End If

                        ' url & pagetitle & pageextract
                        If dt.Rows(iRow)("pagetitle").ToString <> "" Then
                            ' title decides whether the title is shown at all, and titleLink
                            ' decides whether it is wrapped in a link. The two blocks exclude each
                            ' other, so at most one title row is written, and with title off
                            ' nothing is written whatever titleLink says.
                            If format.title And format.titleLink Then
                                If format.useCssTitle Then
                                    strsitemap = strsitemap & "<tr>" & vbCrLf
                                    strsitemap = strsitemap & "<td valign=" & Chr(34) & "top" & Chr(34) & " class=" & Chr(34) & format.cssTitle & Chr(34) & ">"
                                    ' The href holds the url as encoded by HtmlEncodeMapText.
                                    strsitemap = strsitemap & "<a href=" & Chr(34) & dt.Rows(iRow)("url").ToString & Chr(34) & ">"
                                    strsitemap = strsitemap & dt.Rows(iRow)("pagetitle").ToString
                                    strsitemap = strsitemap & "</a>"
                                    strsitemap = strsitemap & "</td>" & vbCrLf
                                    strsitemap = strsitemap & "</tr>" & vbCrLf
                                Else
                                    strsitemap = strsitemap & "<tr>" & vbCrLf
                                    strsitemap = strsitemap & "<td valign=" & Chr(34) & "top" & Chr(34) & ">"
                                    strsitemap = strsitemap & "<font face=" & Chr(34) & format.titleFont & Chr(34) & " size=" & Chr(34) & format.titleSize & Chr(34) & " color=" & Chr(34) & format.titleColor & Chr(34) & ">"
                                    strsitemap = strsitemap & "<a href=" & Chr(34) & dt.Rows(iRow)("url").ToString & Chr(34) & ">"
                                    strsitemap = strsitemap & dt.Rows(iRow)("pagetitle").ToString
                                    strsitemap = strsitemap & "</a>"
                                    strsitemap = strsitemap & "</font>"
                                    strsitemap = strsitemap & "</td>" & vbCrLf
                                    strsitemap = strsitemap & "</tr>" & vbCrLf
                                End If
                            End If
                            If format.title And Not format.titleLink Then
                                If format.useCssTitle Then
                                    strsitemap = strsitemap & "<tr>" & vbCrLf
                                    strsitemap = strsitemap & "<td valign=" & Chr(34) & "top" & Chr(34) & " class=" & Chr(34) & format.cssTitle & Chr(34) & ">"
                                    strsitemap = strsitemap & dt.Rows(iRow)("pagetitle").ToString
                                    strsitemap = strsitemap & "</td>" & vbCrLf
                                    strsitemap = strsitemap & "</tr>" & vbCrLf
                                Else
                                    strsitemap = strsitemap & "<tr>" & vbCrLf
                                    strsitemap = strsitemap & "<td valign=" & Chr(34) & "top" & Chr(34) & ">" & vbCrLf
                                    strsitemap = strsitemap & "<font face=" & Chr(34) & format.titleFont & Chr(34) & " size=" & Chr(34) & format.titleSize & Chr(34) & " color=" & Chr(34) & format.titleColor & Chr(34) & ">"
                                    strsitemap = strsitemap & dt.Rows(iRow)("pagetitle").ToString
                                    strsitemap = strsitemap & "</font>"
                                    strsitemap = strsitemap & "</td>" & vbCrLf
                                    strsitemap = strsitemap & "</tr>" & vbCrLf
                                End If
                            End If
                        End If

                        ' The description follows the same pattern as the title, with its own
                        ' show, link, CSS and font settings. An empty description adds no row even
                        ' when descriptions are switched on.
                        If dt.Rows(iRow)("metadescription").ToString <> "" Then
                            If format.description And format.descriptionLink Then
                                If format.useCssDescription Then
                                    strsitemap = strsitemap & "<tr>" & vbCrLf
                                    strsitemap = strsitemap & "<td valign=" & Chr(34) & "top" & Chr(34) & " class=" & Chr(34) & format.cssDescription & Chr(34) & ">"
                                    strsitemap = strsitemap & "<a href=" & Chr(34) & dt.Rows(iRow)("url").ToString & Chr(34) & ">"
                                    strsitemap = strsitemap & dt.Rows(iRow)("metadescription").ToString
                                    strsitemap = strsitemap & "</a>"
                                    strsitemap = strsitemap & "</td>" & vbCrLf
                                    strsitemap = strsitemap & "</tr>" & vbCrLf
                                Else
                                    strsitemap = strsitemap & "<tr>" & vbCrLf
                                    strsitemap = strsitemap & "<td valign=" & Chr(34) & "top" & Chr(34) & ">"
                                    strsitemap = strsitemap & "<font face=" & Chr(34) & format.descriptionFont & Chr(34) & " size=" & Chr(34) & format.descriptionSize & Chr(34) & " color=" & Chr(34) & format.descriptionColor & Chr(34) & ">"
                                    strsitemap = strsitemap & "<a href=" & Chr(34) & dt.Rows(iRow)("url").ToString & Chr(34) & ">"
                                    strsitemap = strsitemap & dt.Rows(iRow)("metadescription").ToString
                                    strsitemap = strsitemap & "</a>"
                                    strsitemap = strsitemap & "</font>"
                                    strsitemap = strsitemap & "</td>" & vbCrLf
                                    strsitemap = strsitemap & "</tr>" & vbCrLf
                                End If
                            End If
                            If format.description And Not format.descriptionLink Then
                                If format.useCssDescription Then
                                    strsitemap = strsitemap & "<tr>" & vbCrLf
                                    strsitemap = strsitemap & "<td valign=" & Chr(34) & "top" & Chr(34) & " class=" & Chr(34) & format.cssDescription & Chr(34) & ">"
                                    strsitemap = strsitemap & dt.Rows(iRow)("metadescription").ToString
                                    strsitemap = strsitemap & "</td>" & vbCrLf
                                    strsitemap = strsitemap & "</tr>" & vbCrLf
                                Else
                                    strsitemap = strsitemap & "<tr>" & vbCrLf
                                    strsitemap = strsitemap & "<td valign=" & Chr(34) & "top" & Chr(34) & ">"
                                    strsitemap = strsitemap & "<font face=" & Chr(34) & format.descriptionFont & Chr(34) & " size=" & Chr(34) & format.descriptionSize & Chr(34) & " color=" & Chr(34) & format.descriptionColor & Chr(34) & ">"
                                    strsitemap = strsitemap & dt.Rows(iRow)("metadescription").ToString
                                    strsitemap = strsitemap & "</font>"
                                    strsitemap = strsitemap & "</td>" & vbCrLf
                                    strsitemap = strsitemap & "</tr>" & vbCrLf
                                End If
                            End If
                        End If

                        ' Extracts follow the same four-way choice. When DisplayEllipsis is on,
                        ' "&nbsp;...." is added inside the link or cell, so it shares the
                        ' extract's styling.
                        If dt.Rows(iRow)("pageextract").ToString <> "" Then
                            If format.extracts And format.extractLink Then
                                If format.useCssExtract Then
                                    strsitemap = strsitemap & "<tr>" & vbCrLf
                                    strsitemap = strsitemap & "<td valign=" & Chr(34) & "top" & Chr(34) & " class=" & Chr(34) & format.cssExtract & Chr(34) & ">"
                                    strsitemap = strsitemap & "<a href=" & Chr(34) & dt.Rows(iRow)("url").ToString & Chr(34) & ">"
                                    strsitemap = strsitemap & dt.Rows(iRow)("pageextract").ToString
                                    ' The ellipsis sits inside the anchor, so it is part of the
                                    ' clickable text.
                                    If formatother.DisplayEllipsis Then strsitemap = strsitemap & "&nbsp;...."
                                    strsitemap = strsitemap & "</a>"
                                    strsitemap = strsitemap & "</td>" & vbCrLf
                                    strsitemap = strsitemap & "</tr>" & vbCrLf
                                Else
                                    strsitemap = strsitemap & "<tr>" & vbCrLf
                                    strsitemap = strsitemap & "<td valign=" & Chr(34) & "top" & Chr(34) & ">"
                                    strsitemap = strsitemap & "<font face=" & Chr(34) & format.extractFont & Chr(34) & " size=" & Chr(34) & format.extractSize & Chr(34) & " color=" & Chr(34) & format.extractColor & Chr(34) & ">"
                                    strsitemap = strsitemap & "<a href=" & Chr(34) & dt.Rows(iRow)("url").ToString & Chr(34) & ">"
                                    strsitemap = strsitemap & dt.Rows(iRow)("pageextract").ToString
                                    If formatother.DisplayEllipsis Then strsitemap = strsitemap & "&nbsp;...."
                                    strsitemap = strsitemap & "</a>"
                                    strsitemap = strsitemap & "</font>"
                                    strsitemap = strsitemap & "</td>" & vbCrLf
                                    strsitemap = strsitemap & "</tr>" & vbCrLf
                                End If
                            End If
                            If format.extracts And Not format.extractLink Then
                                If format.useCssExtract Then
                                    strsitemap = strsitemap & "<tr>" & vbCrLf
                                    strsitemap = strsitemap & "<td valign=" & Chr(34) & "top" & Chr(34) & " class=" & Chr(34) & format.cssExtract & Chr(34) & ">"
                                    strsitemap = strsitemap & dt.Rows(iRow)("pageextract").ToString
                                    If formatother.DisplayEllipsis Then strsitemap = strsitemap & "&nbsp;...."
                                    strsitemap = strsitemap & "</td>" & vbCrLf
                                    strsitemap = strsitemap & "</tr>" & vbCrLf
                                Else
                                    strsitemap = strsitemap & "<tr>" & vbCrLf
                                    strsitemap = strsitemap & "<td valign=" & Chr(34) & "top" & Chr(34) & ">"
                                    strsitemap = strsitemap & "<font face=" & Chr(34) & format.extractFont & Chr(34) & " size=" & Chr(34) & format.extractSize & Chr(34) & " color=" & Chr(34) & format.extractColor & Chr(34) & ">"
                                    strsitemap = strsitemap & dt.Rows(iRow)("pageextract").ToString
                                    If formatother.DisplayEllipsis Then strsitemap = strsitemap & "&nbsp;...."
                                    strsitemap = strsitemap & "</font>"
                                    strsitemap = strsitemap & "</td>" & vbCrLf
                                    strsitemap = strsitemap & "</tr>" & vbCrLf
                                End If
                            End If
                        End If

                        ' The url row shows the address itself as its text. The href and the
                        ' visible text are the same encoded value.
                        If dt.Rows(iRow)("url").ToString <> "" Then
                            If format.url And format.urlLink Then
                                If format.useCssURL Then
                                    strsitemap = strsitemap & "<tr>" & vbCrLf
                                    strsitemap = strsitemap & "<td valign=" & Chr(34) & "top" & Chr(34) & " class=" & Chr(34) & format.cssURL & Chr(34) & ">"
                                    strsitemap = strsitemap & "<a href=" & Chr(34) & dt.Rows(iRow)("url").ToString & Chr(34) & ">"
                                    strsitemap = strsitemap & dt.Rows(iRow)("url").ToString
                                    strsitemap = strsitemap & "</a>"
                                    strsitemap = strsitemap & "</td>" & vbCrLf
                                    strsitemap = strsitemap & "</tr>" & vbCrLf
                                Else
                                    strsitemap = strsitemap & "<tr>" & vbCrLf
                                    strsitemap = strsitemap & "<td valign=" & Chr(34) & "top" & Chr(34) & ">"
                                    strsitemap = strsitemap & "<font face=" & Chr(34) & format.urlFont & Chr(34) & " size=" & Chr(34) & format.urlSize & Chr(34) & " color=" & Chr(34) & format.urlColor & Chr(34) & ">"
                                    strsitemap = strsitemap & "<a href=" & Chr(34) & dt.Rows(iRow)("url").ToString & Chr(34) & ">"
                                    strsitemap = strsitemap & dt.Rows(iRow)("url").ToString
                                    strsitemap = strsitemap & "</a>"
                                    strsitemap = strsitemap & "</font>"
                                    strsitemap = strsitemap & "</td>" & vbCrLf
                                    strsitemap = strsitemap & "</tr>" & vbCrLf
                                End If
                            End If
                            If format.url And Not format.urlLink Then
                                If format.useCssURL Then
                                    strsitemap = strsitemap & "<tr>" & vbCrLf
                                    strsitemap = strsitemap & "<td valign=" & Chr(34) & "top" & Chr(34) & " class=" & Chr(34) & format.cssURL & Chr(34) & ">"
                                    strsitemap = strsitemap & dt.Rows(iRow)("url").ToString
                                    strsitemap = strsitemap & "</td>" & vbCrLf
                                    strsitemap = strsitemap & "</tr>" & vbCrLf
                                Else
                                    strsitemap = strsitemap & "<tr>" & vbCrLf
                                    strsitemap = strsitemap & "<td valign=" & Chr(34) & "top" & Chr(34) & ">"
                                    strsitemap = strsitemap & "<font face=" & Chr(34) & format.urlFont & Chr(34) & " size=" & Chr(34) & format.urlSize & Chr(34) & " color=" & Chr(34) & format.urlColor & Chr(34) & ">"
                                    strsitemap = strsitemap & dt.Rows(iRow)("url").ToString
                                    strsitemap = strsitemap & "</font>"
                                    strsitemap = strsitemap & "</td>" & vbCrLf
                                    strsitemap = strsitemap & "</tr>" & vbCrLf
                                End If
                            End If
                        End If


                        ' BlankLinesBetweenLinks adds that many empty rows after every entry,
                        ' including the last one on the page.
                        If formatother.BlankLinesBetweenLinks > 0 Then
                            For iTmp = 1 To formatother.BlankLinesBetweenLinks
                                strsitemap = strsitemap & "<tr>" & vbCrLf
                                strsitemap = strsitemap & "<td>&nbsp;</td>" & vbCrLf
                                strsitemap = strsitemap & "</tr>" & vbCrLf
                            Next
                        End If

                        ' Each entry is written to disk as soon as it is built, so only one
                        ' entry's markup is held at a time. The file is reopened for every append.
                        AddText(strsitemap, strAtoZ)
                        strsitemap = ""

                    Next

                    strsitemap = ""
                    ' </table> is written even when no entry produced any rows, so the page always
                    ' closes the table it opened.
                    strsitemap = "</table>" & vbCrLf
                    AddText(strsitemap, strAtoZ)

                    ' The closing tags mirror the opening ones: they are written only when this
                    ' method also wrote the head and body.
                    If format.template = "" Then
                        strsitemap = ""
                        strsitemap = strsitemap & "</body>" & vbCrLf
                        strsitemap = strsitemap & "</html>"

                        AddText(strsitemap, strAtoZ)
                    End If


                    ' Called once per written page, after its markup is complete. With no template
                    ' set, Template leaves the file as it is.
                    Template(strAtoZ)

                End If
            Next

        End If

        ' Raised once after all letters, even when the map had no rows and no page was written.
        ' The message names the path without any letter added.
        RaiseEvent DisplayURL("HTML site map created : " & m_strHTMLSiteMapFilename, True)
        If Globals.loggingState = "true" Then
            Dim log As New clsLogTable
            log.AddToTable("End creating site map [clsHTMLSiteMap, CreateFile0]", "Finished creating " & m_strHTMLSiteMapFilename)
        End If

        ' Full-text logging goes to logging_<site id>.txt in the process's current directory,
        ' which need not be the output folder.
        If System.Configuration.ConfigurationManager.AppSettings("pg_fulltextlogging") = "true" Then
            Me.loggingText.AddText("HTML site map created :  " & Me.m_strHTMLSiteMapFilename, CurDir() & "\logging_" & m_intSite_id & ".txt")
        End If

    End Sub

    ''' <summary>
    ''' Per-letter layout in three columns. Each run of adjacent rows that share a folder becomes
    ''' one table row: the group name, a narrow spacer cell, and a cell with all of the group's
    ''' entries stacked with &lt;br/&gt; breaks. Letter selection, page creation, recording and
    ''' template handling work as in CreateFile3. Here every group gets a name cell whether or not
    ''' displaycategories is set; displaycategories only decides whether pages are split by folder
    ''' or by title.
    ''' </summary>
    Private Sub CreateFile2(ByVal map As DataTable, ByVal displaycategories As Boolean, ByVal siteToBeMapped As Integer, ByVal formatType As String)

        Dim strsitemap As String = ""
        Dim firsttimethrough As Boolean = True
        Dim strCategory As String = ""
        ' Width of the spacer column. It is written as width="10" into the middle cell of every
        ' group row and blank row.
        Dim cellwidth As String = "10"
        Dim currentfoldername As String = ""
        Dim strstart As String
        Dim drFound() As DataRow
        Dim objFTP As clsFTP

        Dim iRow As Integer
        Dim iRec As Integer
        Dim iCell As Integer
        Dim iTmp As Integer

        Dim strQuery As String
        Dim iStart As Integer
        Dim strAtoZ As String

        ' The same 27-entry list as in CreateFile3. Index 26 is the catch-all page.
        Dim alphabet() As String = New String(26) {"a", "b", "c", "d", "e", "f", "g", "h", "i", "j", "k", "l", "m", "n", "o", "p", _
                                "q", "r", "s", "t", "u", "v", "w", "x", "y", "z", "nos"}

        Dim objCreateFile As New clsCreateFile
        Dim dt As DataTable = Nothing

        Dim strAtoZHeader As String = ""

        objFTP = New clsFTP

        If Globals.loggingState = "true" Then
            Dim log As New clsLogTable
            log.AddToTable("Start creating site map [clsHTMLSiteMap, CreateFile1]", "Creating " & m_strHTMLSiteMapFilename)
        End If

        ' delete the existing a to z files
        For iCell = 0 To alphabet.Length - 1
            ' As in CreateFile3, a to z and "nos" are all deleted here.
            strAtoZ = objCreateFile.addLetterToFileName(m_strHTMLSiteMapFilename, alphabet(iCell))
            ' A letter that has no rows in this run is left with no page on disk.
            objCreateFile.deleteFile(strAtoZ)
        Next

        ' create page header
        ' - create blank table to store all the pages for the a to nos
        dt = CreateDataTable()

        ' The bar is built once from the full map. Pages are written only for letters that have
        ' rows, so every link in the bar points to a page this run creates.
        strAtoZHeader = atozheaderByFolder(map, m_strBaseHTMLSiteMapFilename, displaycategories, formatType)

        ' create page body
        ' hard code the formatting to layout a to z down the left hand side
        ' displaying ALL the links for every page for each letter
        If map.Rows.Count > 0 Then

            For iCell = 0 To alphabet.Length - 1

                strQuery = ""
                strstart = ""

                ' As in CreateFile3, the last index builds the negated filter for the catch-all
                ' page.
                If iCell = alphabet.Length - 1 Then
                    If displaycategories Then
                        For iStart = 0 To 25
                            strstart = strstart & " folder NOT LIKE '" & alphabet(iStart) & "%' AND "
                        Next
                    Else
                        For iStart = 0 To 25
                            strstart = strstart & " pagetitle NOT LIKE '" & alphabet(iStart) & "%' AND "
                        Next
                    End If
                    ' Dropping the last four characters removes the final "AND " from the chain of
                    ' 26 tests.
                    strQuery = Mid(strstart, 1, Len(strstart) - 4)
                Else
                    If displaycategories Then
                        strQuery = "folder LIKE '" & alphabet(iCell) & "%'"
                    Else
                        strQuery = "pagetitle LIKE '" & alphabet(iCell) & "%'"
                    End If
                End If

                ' select only the rows that match the LIKE statement above, in the map's order
                drFound = New DataView(map, strQuery, "", DataViewRowState.CurrentRows).ToTable().Select()

                ' if there are greater than 0 then display them
                If drFound.Length > 0 Then

                    ' The shared schema table is emptied per page. The group loop below reads only
                    ' dt, not map.
                    dt.Clear()
                    For Each dr As DataRow In drFound

                        Dim row As DataRow = dt.NewRow
                        ' A NULL description, extract or folder is copied as an empty string.
                        row("site_id") = CType(dr.Item("site_id"), Integer)
                        ' site_id, url and pagetitle are cast directly, so rows are expected to
                        ' carry values in these three columns.
                        row("url") = CType(dr.Item("url"), String)
                        row("pagetitle") = CType(dr.Item("pagetitle"), String)
                        row("metadescription") = dr.Item("metadescription").ToString
                        row("pageextract") = dr.Item("pageextract").ToString
                        row("folder") = dr.Item("folder").ToString

                        dt.Rows.Add(row)
                    Next

                    ' clear each page just created
                    Try
                        ' The page path is derived from the full output path, while the links in
                        ' the bar use the base name.
                        strAtoZ = objCreateFile.addLetterToFileName(m_strHTMLSiteMapFilename, alphabet(iCell))
                        Dim swDelete As New StreamWriter(strAtoZ, False)
                        swDelete.Close()
                        ' Each letter page is recorded separately, so the FTP step can list up to
                        ' 27 files for this layout.
                        objFTP.SaveHTMLFilesToTable(siteToBeMapped, strAtoZ)

                    Catch ex As Exception
                        Cursor.Current = System.Windows.Forms.Cursors.Default
                    End Try

                    Dim strCacheFolder As String = ""
                    ' Reset per page, so no blank rows appear before the first group on each
                    ' letter page.
                    firsttimethrough = True

                    ' As in CreateFile3, the page gets its own document wrapper only when no
                    ' template is set.
                    If format.template = "" Then
                        strsitemap = ""

                        If formatother.IncludeWC3Declaration Then
                            strsitemap = strsitemap & formatother.WC3DocTypeDeclaration
                        Else
                            strsitemap = strsitemap & "<html>" & vbCrLf
                        End If

                        strsitemap = strsitemap & "<head>" & vbCrLf
                        strsitemap = strsitemap & "<title>Site Map</title>" & vbCrLf
                        If format.stylesheet <> "http://" And format.stylesheet <> "" Then
                            strsitemap = strsitemap & "<link rel=" & Chr(34) & "stylesheet" & Chr(34) & " type=" & Chr(34) & "text/css" & Chr(34) & " href=" & Chr(34) & format.stylesheet & Chr(34) & " />" & vbCrLf
                        End If
                        strsitemap = strsitemap & "</head>" & vbCrLf
                        strsitemap = strsitemap & "<body>" & vbCrLf
                        AddText(strsitemap, strAtoZ)
                    End If

                    strsitemap = ""

                    Dim tableBorderWidth As String
                    Dim tableCellSpacing As String
                    Dim tableCellPadding As String

                    ' As in the other layouts, -1 or lower leaves out each table attribute.
                    If formatother.TableBorderWidth > -1 Then
                        tableBorderWidth = " border=" & Chr(34) & formatother.TableBorderWidth.ToString & Chr(34) & " "
                    Else
                        tableBorderWidth = ""
                    End If

                    If formatother.TableCellSpacing > -1 Then
                        tableCellSpacing = " cellspacing=" & Chr(34) & formatother.TableCellSpacing.ToString & Chr(34) & " "
                    Else
                        tableCellSpacing = ""
                    End If

                    If formatother.TableCellPadding > -1 Then
                        tableCellPadding = " cellpadding=" & Chr(34) & formatother.TableCellPadding.ToString & Chr(34) & " "
                    Else
                        tableCellPadding = ""
                    End If

                    strsitemap = strsitemap & "<table" & tableBorderWidth & tableCellSpacing & tableCellPadding & ">"
                    AddText(strsitemap, strAtoZ)
                    strsitemap = ""

                    If format.useCssAtoZ Then
                        strsitemap = strsitemap & "<tr>" & vbCrLf
                        ' colspan 3 makes the bar span the name, spacer and entries columns of the
                        ' group rows below.
                        strsitemap = strsitemap & "<td align=" & Chr(34) & "center" & Chr(34) & " colspan=" & Chr(34) & "3" & Chr(34) & " valign=" & Chr(34) & "top" & Chr(34) & " class=" & Chr(34) & format.cssAtoZ & Chr(34) & ">" & strAtoZHeader & "</td>" & vbCrLf
                        strsitemap = strsitemap & "</tr>" & vbCrLf
                    Else
                        strsitemap = strsitemap & "<tr>" & vbCrLf
                        strsitemap = strsitemap & "<td align=" & Chr(34) & "center" & Chr(34) & " colspan=" & Chr(34) & "3" & Chr(34) & " valign=" & Chr(34) & "top" & Chr(34) & ">"
                        strsitemap = strsitemap & "<font face=" & Chr(34) & format.atozFont & Chr(34) & " size=" & Chr(34) & format.atozSize & Chr(34) & " color=" & Chr(34) & format.atozColor & Chr(34) & ">"
                        strsitemap = strsitemap & strAtoZHeader
                        strsitemap = strsitemap & "</font>"
                        strsitemap = strsitemap & "</td>" & vbCrLf
                        strsitemap = strsitemap & "</tr>" & vbCrLf
                    End If

                    strsitemap = strsitemap & "<tr>" & vbCrLf
                    ' The spacer row also spans all three columns, keeping the table's column
                    ' count consistent.
                    strsitemap = strsitemap & "<td align=" & Chr(34) & "center" & Chr(34) & " colspan=" & Chr(34) & "3" & Chr(34) & ">&nbsp;</td>" & vbCrLf
                    strsitemap = strsitemap & "</tr>" & vbCrLf

                    AddText(strsitemap, strAtoZ)
                    strsitemap = ""

                    ' iRow is moved forward inside the loop, so each pass handles one whole group
                    ' rather than one row.
                    For iRow = 0 To dt.Rows.Count - 1
                        strCategory = dt.Rows(iRow)("folder").ToString
                        ' Rows without a folder take GroupNameForUnnamedGroups as their group
                        ' name, both for display and for the grouping comparison below.
                        If strCategory = "" Then strCategory = formatother.GroupNameForUnnamedGroups

                        ' check whether to insert blank lines before folder
                        If formatother.BlankLinesBetweenGroups > 0 And Not firsttimethrough Then
                            ' Blank rows here have three cells to match the group rows, the middle
                            ' one with the spacer width.
                            For iTmp = 1 To formatother.BlankLinesBetweenGroups
                                strsitemap = strsitemap & "<tr>" & vbCrLf
                                strsitemap = strsitemap & "<td>&nbsp;</td>" & vbCrLf
                                strsitemap = strsitemap & "<td width=" & Chr(34) & cellwidth & Chr(34) & ">&nbsp;</td>" & vbCrLf
                                strsitemap = strsitemap & "<td>&nbsp;</td>" & vbCrLf
                                strsitemap = strsitemap & "</tr>" & vbCrLf
                            Next
                        End If
                        ' Cleared after the first group, so blank rows appear only between groups.
                        firsttimethrough = False


                        ' folder row
                        If format.useCssCategory Then
                            ' The group name fills the first cell. The row is left open so the
                            ' entries cell can follow.
                            strsitemap = strsitemap & "<tr>" & vbCrLf
                            strsitemap = strsitemap & "<td valign=" & Chr(34) & "top" & Chr(34) & " class=" & Chr(34) & format.cssCategory & Chr(34) & ">" & vbCrLf
                            strsitemap = strsitemap & strCategory
                            strsitemap = strsitemap & "</td>" & vbCrLf
                            ' The spacer cell is written in both styling branches, keeping three
                            ' cells in every group row.
                            strsitemap = strsitemap & "<td width=" & Chr(34) & cellwidth & Chr(34) & ">&nbsp;</td>" & vbCrLf
                        Else
                            strsitemap = strsitemap & "<tr>" & vbCrLf
                            strsitemap = strsitemap & "<td valign=" & Chr(34) & "top" & Chr(34) & ">"
                            strsitemap = strsitemap & "<font face=" & Chr(34) & format.categoryFont & Chr(34) & " size=" & Chr(34) & format.categorySize & Chr(34) & " color=" & Chr(34) & format.categoryColor & Chr(34) & ">"
                            strsitemap = strsitemap & strCategory
                            strsitemap = strsitemap & "</font>"
                            strsitemap = strsitemap & "</td>" & vbCrLf
                            strsitemap = strsitemap & "<td width=" & Chr(34) & cellwidth & Chr(34) & ">&nbsp;</td>" & vbCrLf
                        End If

                        ' Opens the third cell, which receives every entry of the group and is
                        ' closed after the inner loop.
                        strsitemap = strsitemap & "<td valign=" & Chr(34) & "top" & Chr(34) & ">" & vbCrLf


                        ' url & pagetitle & pageextract
                        currentfoldername = strCategory

                        ' Scans forward from the group's first row and stops at the first row with
                        ' a different name. The first row always matches, because the group name
                        ' was taken from it.
                        For iRec = iRow To dt.Rows.Count - 1

                            strCategory = dt.Rows(iRec)("folder").ToString
                            If strCategory = "" Then strCategory = formatother.GroupNameForUnnamedGroups

                            ' Compared after the unnamed-group substitution. With a group name of
                            ' Other, a row with no folder and a row whose folder is Other fall
                            ' into the same group.
                            If strCategory = currentfoldername Then

                                ' Inside the entries cell, each shown field is a span or font
                                ' element followed by <br/>, not the separate table rows that
                                ' CreateFile3 writes.
                                If dt.Rows(iRec)("pagetitle").ToString <> "" Then
                                    If format.title And format.titleLink Then
                                        If format.useCssTitle Then
                                            strsitemap = strsitemap & "<span class=" & Chr(34) & format.cssTitle & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & "<a href=" & Chr(34) & dt.Rows(iRec)("url").ToString & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & dt.Rows(iRec)("pagetitle").ToString & vbCrLf
                                            strsitemap = strsitemap & "</a>" & vbCrLf
                                            strsitemap = strsitemap & "</span>" & vbCrLf
                                            strsitemap = strsitemap & "<br/>" & vbCrLf
                                        Else
                                            strsitemap = strsitemap & "<font face=" & Chr(34) & format.titleFont & Chr(34) & " size=" & Chr(34) & format.titleSize & Chr(34) & " color=" & Chr(34) & format.titleColor & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & "<a href=" & Chr(34) & dt.Rows(iRec)("url").ToString & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & dt.Rows(iRec)("pagetitle").ToString & vbCrLf
                                            strsitemap = strsitemap & "</a>" & vbCrLf
                                            strsitemap = strsitemap & "</font>" & vbCrLf
                                            strsitemap = strsitemap & "<br/>" & vbCrLf
                                        End If
                                    End If
                                    If format.title And Not format.titleLink Then
                                        If format.useCssTitle Then
                                            strsitemap = strsitemap & "<span class=" & Chr(34) & format.cssTitle & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & dt.Rows(iRec)("pagetitle").ToString & vbCrLf
                                            strsitemap = strsitemap & "</span>" & vbCrLf
                                            strsitemap = strsitemap & "<br/>" & vbCrLf
                                        Else
                                            strsitemap = strsitemap & "<font face=" & Chr(34) & format.titleFont & Chr(34) & " size=" & Chr(34) & format.titleSize & Chr(34) & " color=" & Chr(34) & format.titleColor & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & dt.Rows(iRec)("pagetitle").ToString & vbCrLf
                                            strsitemap = strsitemap & "</font>" & vbCrLf
                                            strsitemap = strsitemap & "<br/>" & vbCrLf
                                        End If
                                    End If

                                End If

                                ' The description uses the same show, link, CSS and font choices
                                ' as the title, and an empty description adds nothing.
                                If dt.Rows(iRec)("metadescription").ToString <> "" Then
                                    If format.description And format.descriptionLink Then
                                        If format.useCssDescription Then
                                            strsitemap = strsitemap & "<span class=" & Chr(34) & format.cssDescription & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & "<a href=" & Chr(34) & dt.Rows(iRec)("url").ToString & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & dt.Rows(iRec)("metadescription").ToString & vbCrLf
                                            strsitemap = strsitemap & "</a>" & vbCrLf
                                            strsitemap = strsitemap & "</span>" & vbCrLf
                                            strsitemap = strsitemap & "<br/>" & vbCrLf
                                        Else
                                            strsitemap = strsitemap & "<font face=" & Chr(34) & format.descriptionFont & Chr(34) & " size=" & Chr(34) & format.descriptionSize & Chr(34) & " color=" & Chr(34) & format.descriptionColor & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & "<a href=" & Chr(34) & dt.Rows(iRec)("url").ToString & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & dt.Rows(iRec)("metadescription").ToString & vbCrLf
                                            strsitemap = strsitemap & "</a>" & vbCrLf
                                            strsitemap = strsitemap & "</font>" & vbCrLf
                                            strsitemap = strsitemap & "<br/>" & vbCrLf
                                        End If
                                    End If
                                    If format.description And Not format.descriptionLink Then
                                        If format.useCssDescription Then
                                            strsitemap = strsitemap & "<span class=" & Chr(34) & format.cssDescription & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & dt.Rows(iRec)("metadescription").ToString
                                            strsitemap = strsitemap & "</span>" & vbCrLf
                                            strsitemap = strsitemap & "<br/>" & vbCrLf
                                        Else
                                            strsitemap = strsitemap & "<font face=" & Chr(34) & format.descriptionFont & Chr(34) & " size=" & Chr(34) & format.descriptionSize & Chr(34) & " color=" & Chr(34) & format.descriptionColor & Chr(34) & ">"
                                            strsitemap = strsitemap & dt.Rows(iRec)("metadescription").ToString
                                            strsitemap = strsitemap & "</font>"
                                            strsitemap = strsitemap & "<br/>" & vbCrLf
                                        End If
                                    End If

                                End If

                                If dt.Rows(iRec)("pageextract").ToString <> "" Then
                                    If format.extracts And format.extractLink Then
                                        If format.useCssExtract Then
                                            strsitemap = strsitemap & "<span class=" & Chr(34) & format.cssExtract & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & "<a href=" & Chr(34) & dt.Rows(iRec)("url").ToString & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & dt.Rows(iRec)("pageextract").ToString & vbCrLf
                                            ' The ellipsis is placed inside the anchor, so it can
                                            ' be clicked along with the extract text.
                                            If formatother.DisplayEllipsis Then strsitemap = strsitemap & "&nbsp;...."
                                            strsitemap = strsitemap & "</a>" & vbCrLf
                                            strsitemap = strsitemap & "</span>" & vbCrLf
                                            strsitemap = strsitemap & "<br/>" & vbCrLf
                                        Else
                                            strsitemap = strsitemap & "<font face=" & Chr(34) & format.extractFont & Chr(34) & " size=" & Chr(34) & format.extractSize & Chr(34) & " color=" & Chr(34) & format.extractColor & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & "<a href=" & Chr(34) & dt.Rows(iRec)("url").ToString & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & dt.Rows(iRec)("pageextract").ToString & vbCrLf
                                            If formatother.DisplayEllipsis Then strsitemap = strsitemap & "&nbsp;...."
                                            strsitemap = strsitemap & "</a>" & vbCrLf
                                            strsitemap = strsitemap & "</font>" & vbCrLf
                                            strsitemap = strsitemap & "<br/>" & vbCrLf
                                        End If
                                    End If
                                    If format.extracts And Not format.extractLink Then
                                        If format.useCssExtract Then
                                            strsitemap = strsitemap & "<span class=" & Chr(34) & format.cssExtract & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & dt.Rows(iRec)("pageextract").ToString & vbCrLf
                                            If formatother.DisplayEllipsis Then strsitemap = strsitemap & "&nbsp;...."
                                            strsitemap = strsitemap & "</span>" & vbCrLf
                                            strsitemap = strsitemap & "<br/>" & vbCrLf
                                        Else
                                            strsitemap = strsitemap & "<font face=" & Chr(34) & format.extractFont & Chr(34) & " size=" & Chr(34) & format.extractSize & Chr(34) & " color=" & Chr(34) & format.extractColor & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & dt.Rows(iRec)("pageextract").ToString & vbCrLf
                                            If formatother.DisplayEllipsis Then strsitemap = strsitemap & "&nbsp;...."
                                            strsitemap = strsitemap & "</font>" & vbCrLf
                                            strsitemap = strsitemap & "<br/>" & vbCrLf
                                        End If
                                    End If
                                End If

                                ' The url entry prints the encoded address, linked or plain
                                ' depending on urlLink.
                                If dt.Rows(iRec)("url").ToString <> "" Then
                                    If format.url And format.urlLink Then
                                        If format.useCssURL Then
                                            strsitemap = strsitemap & "<span class=" & Chr(34) & format.cssURL & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & "<a href=" & Chr(34) & dt.Rows(iRec)("url").ToString & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & dt.Rows(iRec)("url").ToString & vbCrLf
                                            strsitemap = strsitemap & "</a>" & vbCrLf
                                            strsitemap = strsitemap & "</span>" & vbCrLf
                                            strsitemap = strsitemap & "<br/>" & vbCrLf
                                        Else
                                            strsitemap = strsitemap & "<font face=" & Chr(34) & format.urlFont & Chr(34) & " size=" & Chr(34) & format.urlSize & Chr(34) & " color=" & Chr(34) & format.urlColor & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & "<a href=" & Chr(34) & dt.Rows(iRec)("url").ToString & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & dt.Rows(iRec)("url").ToString & vbCrLf
                                            strsitemap = strsitemap & "</a>" & vbCrLf
                                            strsitemap = strsitemap & "</font>" & vbCrLf
                                            strsitemap = strsitemap & "<br/>" & vbCrLf
                                        End If
                                    End If
                                    If format.url And Not format.urlLink Then
                                        If format.useCssURL Then
                                            strsitemap = strsitemap & "<span class=" & Chr(34) & format.cssURL & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & dt.Rows(iRec)("url").ToString & vbCrLf
                                            strsitemap = strsitemap & "</span>" & vbCrLf
                                            strsitemap = strsitemap & "<br/>" & vbCrLf
                                        Else
                                            strsitemap = strsitemap & "<font face=" & Chr(34) & format.urlFont & Chr(34) & " size=" & Chr(34) & format.urlSize & Chr(34) & " color=" & Chr(34) & format.urlColor & Chr(34) & ">" & vbCrLf
                                            strsitemap = strsitemap & dt.Rows(iRec)("url").ToString & vbCrLf
                                            strsitemap = strsitemap & "</font>" & vbCrLf
                                            strsitemap = strsitemap & "<br/>" & vbCrLf
                                        End If
                                    End If
                                End If


                                ' Blank lines between links are <br/> breaks inside the cell here,
                                ' not extra table rows.
                                If formatother.BlankLinesBetweenLinks > 0 Then
                                    For iTmp = 1 To formatother.BlankLinesBetweenLinks
                                        strsitemap = strsitemap & "<br/>" & vbCrLf

                                    Next
                                End If

                            Else
                                ' Leaves the inner loop with iRec on the first row of the next
                                ' group.
                                Exit For
                            End If
                        Next
                        ' Lets the outer Next land on iRec. With folders news, news, blog, the
                        ' group starts at iRow 0, the scan stops at iRec 2, iRow becomes 1 and
                        ' Next moves it to 2. When the scan runs off the end, iRec equals the row
                        ' count, so iRow becomes the last index and the outer loop ends.
                        iRow = iRec - 1
                        strsitemap = strsitemap & "</td>" & vbCrLf
                        strsitemap = strsitemap & "</tr>" & vbCrLf
                        ' Each group row is appended as one chunk, so a large group is built fully
                        ' in memory before it is written.
                        AddText(strsitemap, strAtoZ)
                        strsitemap = ""
                    Next

                    strsitemap = ""
                    strsitemap = "</table>" & vbCrLf
                    AddText(strsitemap, strAtoZ)

                    If format.template = "" Then
                        strsitemap = ""
                        strsitemap = strsitemap & "</body>" & vbCrLf
                        strsitemap = strsitemap & "</html>"

                        AddText(strsitemap, strAtoZ)
                    End If


                    ' Merges this letter page into the template, if one is set, once the page is
                    ' complete.
                    Template(strAtoZ)

                End If
            Next

        End If

        ' Raised once after all letters, whether or not any page was written.
        RaiseEvent DisplayURL("HTML site map created : " & m_strHTMLSiteMapFilename, True)
        If Globals.loggingState = "true" Then
            Dim log As New clsLogTable
            log.AddToTable("End creating site map [clsHTMLSiteMap, CreateFile1]", "Finished creating " & m_strHTMLSiteMapFilename)
        End If

        If System.Configuration.ConfigurationManager.AppSettings("pg_fulltextlogging") = "true" Then
            Me.loggingText.AddText("HTML site map created :  " & Me.m_strHTMLSiteMapFilename, CurDir() & "\logging_" & m_intSite_id & ".txt")
        End If

    End Sub

    ''' <summary>
    ''' Single-file layout in three columns. It writes the same group rows as CreateFile2 (name
    ''' cell, spacer, cell of stacked entries), but every row of the map goes into one page at the
    ''' full output path, with no a to z bar. A group is a run of adjacent rows that share a folder.
    ''' </summary>
    Private Sub CreateFile1(ByVal map As DataTable, ByVal displayCategories As Boolean, ByVal siteToBeMapped As Integer)

        Dim firsttimethrough As Boolean = True
        Dim mystr As String = ""
        Dim strCategory As String = ""
        Dim cellwidth As String = "10"

        Dim objFTP As New clsFTP
        Dim iRow As Integer
        Dim iRec As Integer
        Dim iTmp As Integer

        If Globals.loggingState = "true" Then
            Dim log As New clsLogTable
            log.AddToTable("Start creating site map [clsHTMLSiteMap, CreateFile1]", "Creating " & m_strHTMLSiteMapFilename)
        End If

        ' With no rows, the existing file at this path is neither truncated nor rewritten and is
        ' not recorded, yet the completion event and logs below still run.
        If map.Rows.Count > 0 Then

            Try
                ' Creates the page or empties it before the appends below. The path is recorded
                ' with the FTP helper only if this succeeds.
                Dim sw As New StreamWriter(m_strHTMLSiteMapFilename, False)
                sw.Close()
                objFTP.SaveHTMLFilesToTable(siteToBeMapped, m_strHTMLSiteMapFilename)

            Catch ex As Exception
                Cursor.Current = System.Windows.Forms.Cursors.Default
            End Try

            Dim currentfoldername As String = ""
            Dim strPrevFoldername As String = ""


            ' Without a template, the page gets its own doctype or <html> line, a head with the
            ' title and optional stylesheet, and a body.
            If format.template = "" Then
                mystr = ""

                If Me.formatother.IncludeWC3Declaration Then
                    mystr = mystr & Me.formatother.WC3DocTypeDeclaration
                Else
                    mystr = mystr & "<html>" & vbCrLf
                End If

                mystr = mystr & "<head>" & vbCrLf
                mystr = mystr & "<title>Site Map</title>" & vbCrLf
                If Me.format.stylesheet <> "http://" And Me.format.stylesheet <> "" Then
                    mystr = mystr & "<link rel=" & Chr(34) & "stylesheet" & Chr(34) & " type=" & Chr(34) & "text/css" & Chr(34) & " href=" & Chr(34) & format.stylesheet & Chr(34) & " />" & vbCrLf
                End If
                mystr = mystr & "</head>" & vbCrLf
                mystr = mystr & "<body>" & vbCrLf
                AddText(mystr, Me.m_strHTMLSiteMapFilename)
            End If

            mystr = ""

            Dim tableBorderWidth As String
            Dim tableCellSpacing As String
            Dim tableCellPadding As String

            If Me.formatother.TableBorderWidth > -1 Then
                tableBorderWidth = " border=" & Chr(34) & Me.formatother.TableBorderWidth.ToString & Chr(34) & " "
            Else
                tableBorderWidth = ""
            End If

            If Me.formatother.TableCellSpacing > -1 Then
                tableCellSpacing = " cellspacing=" & Chr(34) & Me.formatother.TableCellSpacing.ToString & Chr(34) & " "
            Else
                tableCellSpacing = ""
            End If

            If Me.formatother.TableCellPadding > -1 Then
                tableCellPadding = " cellpadding=" & Chr(34) & Me.formatother.TableCellPadding.ToString & Chr(34) & " "
            Else
                tableCellPadding = ""
            End If

            mystr = mystr & "<table" & tableBorderWidth & tableCellSpacing & tableCellPadding & ">"
            AddText(mystr, Me.m_strHTMLSiteMapFilename)
            mystr = ""

            ' iRow jumps to the end of each group inside the loop, so each pass writes one group
            ' row.
            For iRow = 0 To map.Rows.Count - 1

                ' map is the encoded table itself, read directly without copying rows into a
                ' schema table.
                strCategory = map.Rows(iRow)("folder").ToString

                ' Unnamed groups take GroupNameForUnnamedGroups. If that setting is also empty,
                ' the name cell stays empty but the group is still written.
                If strCategory = "" Then strCategory = Me.formatother.GroupNameForUnnamedGroups

                ' check whether to insert blank lines before folder
                If formatother.BlankLinesBetweenGroups > 0 And Not firsttimethrough Then
                    For iTmp = 1 To formatother.BlankLinesBetweenGroups
                        mystr = mystr & "<tr>" & vbCrLf
                        mystr = mystr & "<td>&nbsp;</td>" & vbCrLf
                        mystr = mystr & "<td width=" & Chr(34) & cellwidth & Chr(34) & ">&nbsp;</td>" & vbCrLf
                        mystr = mystr & "<td>&nbsp;</td>" & vbCrLf
                        mystr = mystr & "</tr>" & vbCrLf
                    Next
                End If
                ' Set after the first group, so the blank rows above appear only between groups.
                firsttimethrough = False

                ' folder row
                If format.useCssCategory Then
                    mystr = mystr & "<tr>" & vbCrLf
                    mystr = mystr & "<td valign=" & Chr(34) & "top" & Chr(34) & " class=" & Chr(34) & format.cssCategory & Chr(34) & ">" & vbCrLf
                    mystr = mystr & strCategory
                    mystr = mystr & "</td>" & vbCrLf
                    mystr = mystr & "<td width=" & Chr(34) & cellwidth & Chr(34) & ">&nbsp;</td>" & vbCrLf
                Else
                    mystr = mystr & "<tr>" & vbCrLf
                    mystr = mystr & "<td valign=" & Chr(34) & "top" & Chr(34) & ">"
                    mystr = mystr & "<font face=" & Chr(34) & format.categoryFont & Chr(34) & " size=" & Chr(34) & format.categorySize & Chr(34) & " color=" & Chr(34) & format.categoryColor & Chr(34) & ">"
                    mystr = mystr & strCategory
                    mystr = mystr & "</font>"
                    mystr = mystr & "</td>" & vbCrLf
                    mystr = mystr & "<td width=" & Chr(34) & cellwidth & Chr(34) & ">&nbsp;</td>" & vbCrLf
                End If

                ' The third cell collects every entry of the group and is closed after the inner
                ' loop.
                mystr = mystr & "<td valign=" & Chr(34) & "top" & Chr(34) & ">" & vbCrLf


                ' url & pagetitle & pageextract
                currentfoldername = strCategory

                ' Collects consecutive rows with the same group name, starting at the group's own
                ' first row.
                For iRec = iRow To map.Rows.Count - 1

                    strCategory = map.Rows(iRec)("folder").ToString
                    If strCategory = "" Then strCategory = Me.formatother.GroupNameForUnnamedGroups

                    ' The first row that does not match ends the group, even if its folder appears
                    ' again later. With folders a, b, a the page gets three group rows.
                    If strCategory = currentfoldername Then

                        If map.Rows(iRec)("pagetitle").ToString <> "" Then
                            If format.title And format.titleLink Then
                                If format.useCssTitle Then
                                    mystr = mystr & "<span class=" & Chr(34) & format.cssTitle & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & "<a href=" & Chr(34) & map.Rows(iRec)("url").ToString & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & map.Rows(iRec)("pagetitle").ToString & vbCrLf
                                    mystr = mystr & "</a>" & vbCrLf
                                    mystr = mystr & "</span>" & vbCrLf
                                    mystr = mystr & "<br/>" & vbCrLf
                                Else
                                    mystr = mystr & "<font face=" & Chr(34) & format.titleFont & Chr(34) & " size=" & Chr(34) & format.titleSize & Chr(34) & " color=" & Chr(34) & format.titleColor & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & "<a href=" & Chr(34) & map.Rows(iRec)("url").ToString & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & map.Rows(iRec)("pagetitle").ToString & vbCrLf
                                    mystr = mystr & "</a>" & vbCrLf
                                    mystr = mystr & "</font>" & vbCrLf
                                    mystr = mystr & "<br/>" & vbCrLf
                                End If
                            End If
                            If format.title And Not format.titleLink Then
                                If format.useCssTitle Then
                                    mystr = mystr & "<span class=" & Chr(34) & format.cssTitle & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & map.Rows(iRec)("pagetitle").ToString & vbCrLf
                                    mystr = mystr & "</span>" & vbCrLf
                                    mystr = mystr & "<br/>" & vbCrLf
                                Else
                                    mystr = mystr & "<font face=" & Chr(34) & format.titleFont & Chr(34) & " size=" & Chr(34) & format.titleSize & Chr(34) & " color=" & Chr(34) & format.titleColor & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & map.Rows(iRec)("pagetitle").ToString & vbCrLf
                                    mystr = mystr & "</font>" & vbCrLf
                                    mystr = mystr & "<br/>" & vbCrLf
                                End If
                            End If

                        End If

                        If map.Rows(iRec)("metadescription").ToString <> "" Then
                            If format.description And format.descriptionLink Then
                                If format.useCssDescription Then
                                    mystr = mystr & "<span class=" & Chr(34) & format.cssDescription & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & "<a href=" & Chr(34) & map.Rows(iRec)("url").ToString & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & map.Rows(iRec)("metadescription").ToString & vbCrLf
                                    mystr = mystr & "</a>" & vbCrLf
                                    mystr = mystr & "</span>" & vbCrLf
                                    mystr = mystr & "<br/>" & vbCrLf
                                Else
                                    mystr = mystr & "<font face=" & Chr(34) & format.descriptionFont & Chr(34) & " size=" & Chr(34) & format.descriptionSize & Chr(34) & " color=" & Chr(34) & format.descriptionColor & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & "<a href=" & Chr(34) & map.Rows(iRec)("url").ToString & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & map.Rows(iRec)("metadescription").ToString & vbCrLf
                                    mystr = mystr & "</a>" & vbCrLf
                                    mystr = mystr & "</font>" & vbCrLf
                                    mystr = mystr & "<br/>" & vbCrLf
                                End If
                            End If
                            If format.description And Not format.descriptionLink Then
                                If format.useCssDescription Then
                                    mystr = mystr & "<span class=" & Chr(34) & format.cssDescription & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & map.Rows(iRec)("metadescription").ToString
                                    mystr = mystr & "</span>" & vbCrLf
                                    mystr = mystr & "<br/>" & vbCrLf
                                Else
                                    mystr = mystr & "<font face=" & Chr(34) & format.descriptionFont & Chr(34) & " size=" & Chr(34) & format.descriptionSize & Chr(34) & " color=" & Chr(34) & format.descriptionColor & Chr(34) & ">"
                                    mystr = mystr & map.Rows(iRec)("metadescription").ToString
                                    mystr = mystr & "</font>"
                                    mystr = mystr & "<br/>" & vbCrLf
                                End If
                            End If

                        End If

                        If map.Rows(iRec)("pageextract").ToString <> "" Then
                            If format.extracts And format.extractLink Then
                                If format.useCssExtract Then
                                    mystr = mystr & "<span class=" & Chr(34) & format.cssExtract & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & "<a href=" & Chr(34) & map.Rows(iRec)("url").ToString & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & map.Rows(iRec)("pageextract").ToString & vbCrLf
                                    ' The ellipsis is placed inside the link, so it is clickable
                                    ' along with the extract.
                                    If formatother.DisplayEllipsis Then mystr = mystr & "&nbsp;...."
                                    mystr = mystr & "</a>" & vbCrLf
                                    mystr = mystr & "</span>" & vbCrLf
                                    mystr = mystr & "<br/>" & vbCrLf
                                Else
                                    mystr = mystr & "<font face=" & Chr(34) & format.extractFont & Chr(34) & " size=" & Chr(34) & format.extractSize & Chr(34) & " color=" & Chr(34) & format.extractColor & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & "<a href=" & Chr(34) & map.Rows(iRec)("url").ToString & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & map.Rows(iRec)("pageextract").ToString & vbCrLf
                                    If formatother.DisplayEllipsis Then mystr = mystr & "&nbsp;...."
                                    mystr = mystr & "</a>" & vbCrLf
                                    mystr = mystr & "</font>" & vbCrLf
                                    mystr = mystr & "<br/>" & vbCrLf
                                End If
                            End If
                            If format.extracts And Not format.extractLink Then
                                If format.useCssExtract Then
                                    mystr = mystr & "<span class=" & Chr(34) & format.cssExtract & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & map.Rows(iRec)("pageextract").ToString & vbCrLf
                                    If formatother.DisplayEllipsis Then mystr = mystr & "&nbsp;...."
                                    mystr = mystr & "</span>" & vbCrLf
                                    mystr = mystr & "<br/>" & vbCrLf
                                Else
                                    mystr = mystr & "<font face=" & Chr(34) & format.extractFont & Chr(34) & " size=" & Chr(34) & format.extractSize & Chr(34) & " color=" & Chr(34) & format.extractColor & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & map.Rows(iRec)("pageextract").ToString & vbCrLf
                                    If formatother.DisplayEllipsis Then mystr = mystr & "&nbsp;...."
                                    mystr = mystr & "</font>" & vbCrLf
                                    mystr = mystr & "<br/>" & vbCrLf
                                End If
                            End If
                        End If

                        If map.Rows(iRec)("url").ToString <> "" Then
                            If format.url And format.urlLink Then
                                If format.useCssURL Then
                                    mystr = mystr & "<span class=" & Chr(34) & format.cssURL & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & "<a href=" & Chr(34) & map.Rows(iRec)("url").ToString & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & map.Rows(iRec)("url").ToString & vbCrLf
                                    mystr = mystr & "</a>" & vbCrLf
                                    mystr = mystr & "</span>" & vbCrLf
                                    mystr = mystr & "<br/>" & vbCrLf
                                Else
                                    mystr = mystr & "<font face=" & Chr(34) & format.urlFont & Chr(34) & " size=" & Chr(34) & format.urlSize & Chr(34) & " color=" & Chr(34) & format.urlColor & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & "<a href=" & Chr(34) & map.Rows(iRec)("url").ToString & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & map.Rows(iRec)("url").ToString & vbCrLf
                                    mystr = mystr & "</a>" & vbCrLf
                                    mystr = mystr & "</font>" & vbCrLf
                                    mystr = mystr & "<br/>" & vbCrLf
                                End If
                            End If
                            If format.url And Not format.urlLink Then
                                If format.useCssURL Then
                                    mystr = mystr & "<span class=" & Chr(34) & format.cssURL & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & map.Rows(iRec)("url").ToString & vbCrLf
                                    mystr = mystr & "</span>" & vbCrLf
                                    mystr = mystr & "<br/>" & vbCrLf
                                Else
                                    mystr = mystr & "<font face=" & Chr(34) & format.urlFont & Chr(34) & " size=" & Chr(34) & format.urlSize & Chr(34) & " color=" & Chr(34) & format.urlColor & Chr(34) & ">" & vbCrLf
                                    mystr = mystr & map.Rows(iRec)("url").ToString & vbCrLf
                                    mystr = mystr & "</font>" & vbCrLf
                                    mystr = mystr & "<br/>" & vbCrLf
                                End If
                            End If
                        End If


                        ' <br/> breaks follow each entry, including the last one in the group, so
                        ' a group's cell also ends with these blank lines.
                        If formatother.BlankLinesBetweenLinks > 0 Then
                            For iTmp = 1 To formatother.BlankLinesBetweenLinks
                                mystr = mystr & "<br/>" & vbCrLf

                            Next
                        End If

                    Else
                        ' Stops the scan at the first row of the next group, with iRec pointing at
                        ' it.
                        Exit For
                    End If
                Next
                ' Puts iRow one before the first row of the next group, so the outer Next resumes
                ' there. When the scan ran to the end, iRec is the row count and the outer loop
                ' finishes.
                iRow = iRec - 1
                mystr = mystr & "</td>" & vbCrLf
                mystr = mystr & "</tr>" & vbCrLf
                ' Each group row is appended to the file as soon as it is complete.
                AddText(mystr, m_strHTMLSiteMapFilename)
                mystr = ""
            Next

            mystr = ""
            mystr = "</table>" & vbCrLf
            ' The closing table tag is written after the last group, whatever the number of
            ' groups.
            AddText(mystr, m_strHTMLSiteMapFilename)

            If format.template = "" Then
                mystr = ""
                mystr = mystr & "</body>" & vbCrLf
                mystr = mystr & "</html>"

                AddText(mystr, m_strHTMLSiteMapFilename)
            End If


            ' Runs once on the whole page, after the closing tags.
            Template(m_strHTMLSiteMapFilename)

        End If

        ' Raised even for an empty map, when no file was touched.
        RaiseEvent DisplayURL("HTML site map created : " & m_strHTMLSiteMapFilename, True)
        If Globals.loggingState = "true" Then
            Dim log As New clsLogTable
            log.AddToTable("End creating site map [clsHTMLSiteMap, CreateFile1]", "Finished creating " & m_strHTMLSiteMapFilename)
        End If

        If System.Configuration.ConfigurationManager.AppSettings("pg_fulltextlogging") = "true" Then
            Me.loggingText.AddText("HTML site map created :  " & Me.m_strHTMLSiteMapFilename, CurDir() & "\logging_" & m_intSite_id & ".txt")
        End If

    End Sub

    Private Sub CreateFile4(ByVal map As DataTable, ByVal displaycategories As Boolean, ByVal siteToBeMapped As Integer)
        Dim objFTP As New clsFTP
        Dim iRow As Integer
        Dim iRec As Integer

        Dim mystr As String = ""
        Dim strCategory As String = ""

        If Globals.loggingState = "true" Then
            Dim log As New clsLogTable
            log.AddToTable("Start creating site map [clsHTMLSiteMap, CreateFile0]", "Creating " & m_strHTMLSiteMapFilename)
        End If

        If map.Rows.Count > 0 Then

            Try
                Dim sw As New StreamWriter(m_strHTMLSiteMapFilename, False)
                sw.Close()
                objFTP.SaveHTMLFilesToTable(siteToBeMapped, m_strHTMLSiteMapFilename)

            Catch ex As Exception
                Cursor.Current = System.Windows.Forms.Cursors.Default
            End Try

            If format.template = "" Then
                mystr = ""

                If Me.formatother.IncludeWC3Declaration Then
                    mystr = mystr & Me.formatother.WC3DocTypeDeclaration
                Else
                    mystr = mystr & "<html>" & vbCrLf
                End If

                mystr = mystr & "<head>" & vbCrLf
                mystr = mystr & "<title>Site Map</title>" & vbCrLf
                If Me.format.stylesheet <> "http://" And Me.format.stylesheet <> "" Then
                    mystr = mystr & "<link rel=" & Chr(34) & "stylesheet" & Chr(34) & " type=" & Chr(34) & "text/css" & Chr(34) & " href=" & Chr(34) & format.stylesheet & Chr(34) & " />" & vbCrLf
                End If
                mystr = mystr & "</head>" & vbCrLf
                mystr = mystr & "<body>" & vbCrLf
                AddText(mystr, Me.m_strHTMLSiteMapFilename)
            End If


            For iRow = 0 To map.Rows.Count - 1

                strCategory = map.Rows(iRow)("folder").ToString

                If strCategory = "" Then strCategory = Me.formatother.GroupNameForUnnamedGroups

                If format.useCssCategory Then
                    mystr = mystr & "<span class=" & Chr(34) & format.cssCategory & Chr(34) & ">" & vbCrLf
                    mystr = mystr & strCategory
                    mystr = mystr & "</span>" & vbCrLf
                Else
                    mystr = mystr & "<font face=" & Chr(34) & format.categoryFont & Chr(34) & " size=" & Chr(34) & format.categorySize & Chr(34) & " color=" & Chr(34) & format.categoryColor & Chr(34) & ">"
                    mystr = mystr & strCategory
                    mystr = mystr & "</font>"
                End If


                ' url & pagetitle & pageextract
                For iRec = iRow To map.Rows.Count - 1

                    If map.Rows(iRec)("pagetitle").ToString <> "" Then
                        If format.title And format.titleLink Then
                            If format.useCssTitle Then
                                mystr = mystr & "<li>"
                                mystr = mystr & "<span class=" & Chr(34) & format.cssTitle & Chr(34) & ">" & vbCrLf
                                mystr = mystr & "<a href=" & Chr(34) & map.Rows(iRec)("url").ToString & Chr(34) & ">" & vbCrLf
                                mystr = mystr & map.Rows(iRec)("pagetitle").ToString & vbCrLf
                                mystr = mystr & "</a>" & vbCrLf
                                mystr = mystr & "</span>" & vbCrLf
                                mystr = mystr & "</li>" & vbCrLf
                            Else
                                mystr = mystr & "<li>"
                                mystr = mystr & "<font face=" & Chr(34) & format.titleFont & Chr(34) & " size=" & Chr(34) & format.titleSize & Chr(34) & " color=" & Chr(34) & format.titleColor & Chr(34) & ">" & vbCrLf
                                mystr = mystr & "<a href=" & Chr(34) & map.Rows(iRec)("url").ToString & Chr(34) & ">" & vbCrLf
                                mystr = mystr & map.Rows(iRec)("pagetitle").ToString & vbCrLf
                                mystr = mystr & "</a>" & vbCrLf
                                mystr = mystr & "</font>" & vbCrLf
                                mystr = mystr & "</li>" & vbCrLf
                            End If
                        End If
                        If format.title And Not format.titleLink Then
                            If format.useCssTitle Then
                                mystr = mystr & "<li>"
                                mystr = mystr & "<span class=" & Chr(34) & format.cssTitle & Chr(34) & ">" & vbCrLf
                                mystr = mystr & map.Rows(iRec)("pagetitle").ToString & vbCrLf
                                mystr = mystr & "</span>" & vbCrLf
                                mystr = mystr & "</li>" & vbCrLf
                            Else
                                mystr = mystr & "<li>"
                                mystr = mystr & "<font face=" & Chr(34) & format.titleFont & Chr(34) & " size=" & Chr(34) & format.titleSize & Chr(34) & " color=" & Chr(34) & format.titleColor & Chr(34) & ">" & vbCrLf
                                mystr = mystr & map.Rows(iRec)("pagetitle").ToString & vbCrLf
                                mystr = mystr & "</font>" & vbCrLf
                                mystr = mystr & "</li>" & vbCrLf
                            End If
                        End If

                    End If

                Next

                iRow = iRec - 1
                AddText(mystr, m_strHTMLSiteMapFilename)

                If format.template = "" Then
                    mystr = ""
                    mystr = mystr & "</body>" & vbCrLf
                    mystr = mystr & "</html>"

                    AddText(mystr, m_strHTMLSiteMapFilename)
                End If


                Template(m_strHTMLSiteMapFilename)

            Next

        End If

        RaiseEvent DisplayURL("HTML site map created : " & m_strHTMLSiteMapFilename, True)
        If Globals.loggingState = "true" Then
            Dim log As New clsLogTable
            log.AddToTable("End creating site map [clsHTMLSiteMap, CreateFile1]", "Finished creating " & m_strHTMLSiteMapFilename)
        End If

        If System.Configuration.ConfigurationManager.AppSettings("pg_fulltextlogging") = "true" Then
            Me.loggingText.AddText("HTML site map created :  " & Me.m_strHTMLSiteMapFilename, CurDir() & "\logging_" & m_intSite_id & ".txt")
        End If

    End Sub

    ''' <summary>
    ''' Single-file layout in one column. Every row of the map becomes up to four table rows (title,
    ''' description, extract, url) in one page, and a heading row opens each run of rows sharing a
    ''' folder when displayCategories is set. It writes to the same path as CreateFile1 and has no a
    ''' to z bar.
    ''' </summary>
    Private Sub CreateFile0(ByVal map As DataTable, ByVal displayCategories As Boolean, ByVal siteToBeMapped As Integer)

        Dim firsttimethrough As Boolean = True
        Dim mystr As String = ""
        Dim strCategory As String = ""

        Dim objFTP As New clsFTP
        Dim iRow As Integer
        Dim iTmp As Integer

        If Globals.loggingState = "true" Then
            Dim log As New clsLogTable
            log.AddToTable("Start creating site map [clsHTMLSiteMap, CreateFile0]", "Creating " & m_strHTMLSiteMapFilename)
        End If

        ' The same empty-map rule as CreateFile1: with no rows the old file stays untouched, while
        ' the completion event still fires.
        If map.Rows.Count > 0 Then

            Try
                ' Creates the page or empties it, and records it for upload only when that
                ' succeeds.
                Dim sw As New StreamWriter(m_strHTMLSiteMapFilename, False)
                sw.Close()
                objFTP.SaveHTMLFilesToTable(siteToBeMapped, m_strHTMLSiteMapFilename)

            Catch ex As Exception
                Cursor.Current = System.Windows.Forms.Cursors.Default
            End Try

            ' Holds the previous row's group name. Starting empty means the first row gets a
            ' heading unless its own group name is empty.
            Dim strcachefolder As String = ""
            Dim currentfoldername As String = ""

            If format.template = "" Then
                mystr = ""

                If Me.formatother.IncludeWC3Declaration Then
                    mystr = mystr & Me.formatother.WC3DocTypeDeclaration
                Else
                    mystr = mystr & "<html>" & vbCrLf
                End If

                mystr = mystr & "<head>" & vbCrLf
                mystr = mystr & "<title>Site Map</title>" & vbCrLf
                If Me.format.stylesheet <> "http://" And Me.format.stylesheet <> "" Then
                    mystr = mystr & "<link rel=" & Chr(34) & "stylesheet" & Chr(34) & " type=" & Chr(34) & "text/css" & Chr(34) & " href=" & Chr(34) & format.stylesheet & Chr(34) & " />" & vbCrLf
                End If
                mystr = mystr & "</head>" & vbCrLf
                mystr = mystr & "<body>" & vbCrLf
                AddText(mystr, Me.m_strHTMLSiteMapFilename)
            End If

            mystr = ""

            Dim tableBorderWidth As String
            Dim tableCellSpacing As String
            Dim tableCellPadding As String

            If Me.formatother.TableBorderWidth > -1 Then
                tableBorderWidth = " border=" & Chr(34) & Me.formatother.TableBorderWidth.ToString & Chr(34) & " "
            Else
                tableBorderWidth = ""
            End If

            If Me.formatother.TableCellSpacing > -1 Then
                tableCellSpacing = " cellspacing=" & Chr(34) & Me.formatother.TableCellSpacing.ToString & Chr(34) & " "
            Else
                tableCellSpacing = ""
            End If

            If Me.formatother.TableCellPadding > -1 Then
                tableCellPadding = " cellpadding=" & Chr(34) & Me.formatother.TableCellPadding.ToString & Chr(34) & " "
            Else
                tableCellPadding = ""
            End If

            mystr = mystr & "<table" & tableBorderWidth & tableCellSpacing & tableCellPadding & ">"
            AddText(mystr, Me.m_strHTMLSiteMapFilename)
            mystr = ""

            ' One pass per map row. Unlike the grouped layouts, iRow is never moved inside this
            ' loop.
            For iRow = 0 To map.Rows.Count - 1

                ' folder row
                If displayCategories Then

                    ' ToString turns a NULL folder into an empty string, which then takes the
                    ' unnamed-group name.
                    strCategory = map.Rows(iRow)("folder").ToString


                    If strCategory = "" Then strCategory = Me.formatother.GroupNameForUnnamedGroups

                    ' Only a change of group name from the previous row writes a heading, so the
                    ' row order decides how many headings appear.
                    If strCategory <> strcachefolder Then

                        strcachefolder = strCategory

                        currentfoldername = map.Rows(iRow)("folder").ToString

                        If currentfoldername = "" Then currentfoldername = Me.formatother.GroupNameForUnnamedGroups

                        ' This is false only when the folder and the unnamed-group name are both
                        ' empty. The heading is then skipped, and no blank rows are counted for
                        ' it.
                        If currentfoldername <> "" Then

                            ' check whether to insert blank lines before folder
                            If formatother.BlankLinesBetweenGroups > 0 And Not firsttimethrough Then
                                ' Blank rows before a heading have one cell, matching this
                                ' layout's single column. With BlankLinesBetweenGroups = 1 and
                                ' groups A, B and C, the page gets two blank rows.
                                For iTmp = 1 To formatother.BlankLinesBetweenGroups
                                    mystr = mystr & "<tr>" & vbCrLf
                                    mystr = mystr & "<td>&nbsp;</td>" & vbCrLf
                                    mystr = mystr & "</tr>" & vbCrLf
                                Next
                            End If
                            firsttimethrough = False

                            If format.useCssCategory Then
                                mystr = mystr & "<tr>" & vbCrLf
                                mystr = mystr & "<td valign=" & Chr(34) & "top" & Chr(34) & " class=" & Chr(34) & format.cssCategory & Chr(34) & ">"
                                mystr = mystr & currentfoldername
                                mystr = mystr & "</td>" & vbCrLf
                                mystr = mystr & "</tr>" & vbCrLf
                            Else
                                mystr = mystr & "<tr>" & vbCrLf
                                mystr = mystr & "<td valign=" & Chr(34) & "top" & Chr(34) & ">"
                                mystr = mystr & "<font face=" & Chr(34) & format.categoryFont & Chr(34) & " size=" & Chr(34) & format.categorySize & Chr(34) & " color=" & Chr(34) & format.categoryColor & Chr(34) & ">"
                                mystr = mystr & currentfoldername
                                mystr = mystr & "</font>"
                                mystr = mystr & "</td>" & vbCrLf
                                mystr = mystr & "</tr>" & vbCrLf
                            End If
                        End If

                    End If
                End If

                ' url & pagetitle & pageextract
                If map.Rows(iRow)("pagetitle").ToString <> "" Then
                    ' title off skips the title. Otherwise titleLink picks a linked or plain cell,
                    ' and useCssTitle picks class or font styling.
                    If format.title And format.titleLink Then
                        If format.useCssTitle Then
                            mystr = mystr & "<tr>" & vbCrLf
                            mystr = mystr & "<td valign=" & Chr(34) & "top" & Chr(34) & " class=" & Chr(34) & format.cssTitle & Chr(34) & ">"
                            mystr = mystr & "<a href=" & Chr(34) & map.Rows(iRow)("url").ToString & Chr(34) & ">"
                            mystr = mystr & map.Rows(iRow)("pagetitle").ToString
                            mystr = mystr & "</a>"
                            mystr = mystr & "</td>" & vbCrLf
                            mystr = mystr & "</tr>" & vbCrLf
                        Else
                            mystr = mystr & "<tr>" & vbCrLf
                            mystr = mystr & "<td valign=" & Chr(34) & "top" & Chr(34) & ">"
                            mystr = mystr & "<font face=" & Chr(34) & format.titleFont & Chr(34) & " size=" & Chr(34) & format.titleSize & Chr(34) & " color=" & Chr(34) & format.titleColor & Chr(34) & ">"
                            mystr = mystr & "<a href=" & Chr(34) & map.Rows(iRow)("url").ToString & Chr(34) & ">"
                            mystr = mystr & map.Rows(iRow)("pagetitle").ToString
                            mystr = mystr & "</a>"
                            mystr = mystr & "</font>"
                            mystr = mystr & "</td>" & vbCrLf
                            mystr = mystr & "</tr>" & vbCrLf
                        End If
                    End If
                    If format.title And Not format.titleLink Then
                        If format.useCssTitle Then
                            mystr = mystr & "<tr>" & vbCrLf
                            mystr = mystr & "<td valign=" & Chr(34) & "top" & Chr(34) & " class=" & Chr(34) & format.cssTitle & Chr(34) & ">"
                            mystr = mystr & map.Rows(iRow)("pagetitle").ToString
                            mystr = mystr & "</td>" & vbCrLf
                            mystr = mystr & "</tr>" & vbCrLf
                        Else
                            mystr = mystr & "<tr>" & vbCrLf
                            mystr = mystr & "<td valign=" & Chr(34) & "top" & Chr(34) & ">" & vbCrLf
                            mystr = mystr & "<font face=" & Chr(34) & format.titleFont & Chr(34) & " size=" & Chr(34) & format.titleSize & Chr(34) & " color=" & Chr(34) & format.titleColor & Chr(34) & ">"
                            mystr = mystr & map.Rows(iRow)("pagetitle").ToString
                            mystr = mystr & "</font>"
                            mystr = mystr & "</td>" & vbCrLf
                            mystr = mystr & "</tr>" & vbCrLf
                        End If
                    End If

                End If

                ' The description gets its own row, under the same show, link and styling rules,
                ' and only when it is not empty.
                If map.Rows(iRow)("metadescription").ToString <> "" Then
                    If format.description And format.descriptionLink Then
                        If format.useCssDescription Then
                            mystr = mystr & "<tr>" & vbCrLf
                            mystr = mystr & "<td valign=" & Chr(34) & "top" & Chr(34) & " class=" & Chr(34) & format.cssDescription & Chr(34) & ">"
                            mystr = mystr & "<a href=" & Chr(34) & map.Rows(iRow)("url").ToString & Chr(34) & ">"
                            mystr = mystr & map.Rows(iRow)("metadescription").ToString
                            mystr = mystr & "</a>"
                            mystr = mystr & "</td>" & vbCrLf
                            mystr = mystr & "</tr>" & vbCrLf
                        Else
                            mystr = mystr & "<tr>" & vbCrLf
                            mystr = mystr & "<td valign=" & Chr(34) & "top" & Chr(34) & ">"
                            mystr = mystr & "<font face=" & Chr(34) & format.descriptionFont & Chr(34) & " size=" & Chr(34) & format.descriptionSize & Chr(34) & " color=" & Chr(34) & format.descriptionColor & Chr(34) & ">"
                            mystr = mystr & "<a href=" & Chr(34) & map.Rows(iRow)("url").ToString & Chr(34) & ">"
                            mystr = mystr & map.Rows(iRow)("metadescription").ToString
                            mystr = mystr & "</a>"
                            mystr = mystr & "</font>"
                            mystr = mystr & "</td>" & vbCrLf
                            mystr = mystr & "</tr>" & vbCrLf
                        End If
                    End If
                    If format.description And Not format.descriptionLink Then
                        If format.useCssDescription Then
                            mystr = mystr & "<tr>" & vbCrLf
                            mystr = mystr & "<td valign=" & Chr(34) & "top" & Chr(34) & " class=" & Chr(34) & format.cssDescription & Chr(34) & ">"
                            mystr = mystr & map.Rows(iRow)("metadescription").ToString
                            mystr = mystr & "</td>" & vbCrLf
                            mystr = mystr & "</tr>" & vbCrLf
                        Else
                            mystr = mystr & "<tr>" & vbCrLf
                            mystr = mystr & "<td valign=" & Chr(34) & "top" & Chr(34) & ">"
                            mystr = mystr & "<font face=" & Chr(34) & format.descriptionFont & Chr(34) & " size=" & Chr(34) & format.descriptionSize & Chr(34) & " color=" & Chr(34) & format.descriptionColor & Chr(34) & ">"
                            mystr = mystr & map.Rows(iRow)("metadescription").ToString
                            mystr = mystr & "</font>"
                            mystr = mystr & "</td>" & vbCrLf
                            mystr = mystr & "</tr>" & vbCrLf
                        End If
                    End If
                End If

                ' Extracts take the same four-way choice and add the optional ellipsis inside the
                ' cell.
                If map.Rows(iRow)("pageextract").ToString <> "" Then
                    If format.extracts And format.extractLink Then
                        If format.useCssExtract Then
                            mystr = mystr & "<tr>" & vbCrLf
                            mystr = mystr & "<td valign=" & Chr(34) & "top" & Chr(34) & " class=" & Chr(34) & format.cssExtract & Chr(34) & ">"
                            mystr = mystr & "<a href=" & Chr(34) & map.Rows(iRow)("url").ToString & Chr(34) & ">"
                            mystr = mystr & map.Rows(iRow)("pageextract").ToString
                            If formatother.DisplayEllipsis Then mystr = mystr & "&nbsp;...."
                            mystr = mystr & "</a>"
                            mystr = mystr & "</td>" & vbCrLf
                            mystr = mystr & "</tr>" & vbCrLf
                        Else
                            mystr = mystr & "<tr>" & vbCrLf
                            mystr = mystr & "<td valign=" & Chr(34) & "top" & Chr(34) & ">"
                            mystr = mystr & "<font face=" & Chr(34) & format.extractFont & Chr(34) & " size=" & Chr(34) & format.extractSize & Chr(34) & " color=" & Chr(34) & format.extractColor & Chr(34) & ">"
                            mystr = mystr & "<a href=" & Chr(34) & map.Rows(iRow)("url").ToString & Chr(34) & ">"
                            mystr = mystr & map.Rows(iRow)("pageextract").ToString
                            If formatother.DisplayEllipsis Then mystr = mystr & "&nbsp;...."
                            mystr = mystr & "</a>"
                            mystr = mystr & "</font>"
                            mystr = mystr & "</td>" & vbCrLf
                            mystr = mystr & "</tr>" & vbCrLf
                        End If
                    End If
                    If format.extracts And Not format.extractLink Then
                        If format.useCssExtract Then
                            mystr = mystr & "<tr>" & vbCrLf
                            mystr = mystr & "<td valign=" & Chr(34) & "top" & Chr(34) & " class=" & Chr(34) & format.cssExtract & Chr(34) & ">"
                            mystr = mystr & map.Rows(iRow)("pageextract").ToString
                            If formatother.DisplayEllipsis Then mystr = mystr & "&nbsp;...."
                            mystr = mystr & "</td>" & vbCrLf
                            mystr = mystr & "</tr>" & vbCrLf
                        Else
                            mystr = mystr & "<tr>" & vbCrLf
                            mystr = mystr & "<td valign=" & Chr(34) & "top" & Chr(34) & ">"
                            mystr = mystr & "<font face=" & Chr(34) & format.extractFont & Chr(34) & " size=" & Chr(34) & format.extractSize & Chr(34) & " color=" & Chr(34) & format.extractColor & Chr(34) & ">"
                            mystr = mystr & map.Rows(iRow)("pageextract").ToString
                            If formatother.DisplayEllipsis Then mystr = mystr & "&nbsp;...."
                            mystr = mystr & "</font>"
                            mystr = mystr & "</td>" & vbCrLf
                            mystr = mystr & "</tr>" & vbCrLf
                        End If
                    End If
                End If

                ' The url row prints the encoded address, linked when urlLink is on.
                If map.Rows(iRow)("url").ToString <> "" Then
                    If format.url And format.urlLink Then
                        If format.useCssURL Then
                            mystr = mystr & "<tr>" & vbCrLf
                            mystr = mystr & "<td valign=" & Chr(34) & "top" & Chr(34) & " class=" & Chr(34) & format.cssURL & Chr(34) & ">"
                            mystr = mystr & "<a href=" & Chr(34) & map.Rows(iRow)("url").ToString & Chr(34) & ">"
                            mystr = mystr & map.Rows(iRow)("url").ToString
                            mystr = mystr & "</a>"
                            mystr = mystr & "</td>" & vbCrLf
                            mystr = mystr & "</tr>" & vbCrLf
                        Else
                            mystr = mystr & "<tr>" & vbCrLf
                            mystr = mystr & "<td valign=" & Chr(34) & "top" & Chr(34) & ">"
                            mystr = mystr & "<font face=" & Chr(34) & format.urlFont & Chr(34) & " size=" & Chr(34) & format.urlSize & Chr(34) & " color=" & Chr(34) & format.urlColor & Chr(34) & ">"
                            mystr = mystr & "<a href=" & Chr(34) & map.Rows(iRow)("url").ToString & Chr(34) & ">"
                            mystr = mystr & map.Rows(iRow)("url").ToString
                            mystr = mystr & "</a>"
                            mystr = mystr & "</font>"
                            mystr = mystr & "</td>" & vbCrLf
                            mystr = mystr & "</tr>" & vbCrLf
                        End If
                    End If
                    If format.url And Not format.urlLink Then
                        If format.useCssURL Then
                            mystr = mystr & "<tr>" & vbCrLf
                            mystr = mystr & "<td valign=" & Chr(34) & "top" & Chr(34) & " class=" & Chr(34) & format.cssURL & Chr(34) & ">"
                            mystr = mystr & map.Rows(iRow)("url").ToString
                            mystr = mystr & "</td>" & vbCrLf
                            mystr = mystr & "</tr>" & vbCrLf
                        Else
                            mystr = mystr & "<tr>" & vbCrLf
                            mystr = mystr & "<td valign=" & Chr(34) & "top" & Chr(34) & ">"
                            mystr = mystr & "<font face=" & Chr(34) & format.urlFont & Chr(34) & " size=" & Chr(34) & format.urlSize & Chr(34) & " color=" & Chr(34) & format.urlColor & Chr(34) & ">"
                            mystr = mystr & map.Rows(iRow)("url").ToString
                            mystr = mystr & "</font>"
                            mystr = mystr & "</td>" & vbCrLf
                            mystr = mystr & "</tr>" & vbCrLf
                        End If
                    End If
                End If

                ' Blank rows follow every entry, including the last one before the closing table
                ' tag.
                If formatother.BlankLinesBetweenLinks > 0 Then
                    For iTmp = 1 To formatother.BlankLinesBetweenLinks
                        mystr = mystr & "<tr>" & vbCrLf
                        mystr = mystr & "<td>&nbsp;</td>" & vbCrLf
                        mystr = mystr & "</tr>" & vbCrLf
                    Next
                End If

                ' Each row's markup is appended once it is complete, reopening the file for every
                ' row.
                AddText(mystr, m_strHTMLSiteMapFilename)
                mystr = ""
            Next

            mystr = ""
            mystr = "</table>" & vbCrLf
            AddText(mystr, Me.m_strHTMLSiteMapFilename)

            If format.template = "" Then
                mystr = ""
                mystr = mystr & "</body>" & vbCrLf
                mystr = mystr & "</html>"

                AddText(mystr, m_strHTMLSiteMapFilename)
            End If


            ' Merges the single page into the template when one is set.
            Template(m_strHTMLSiteMapFilename)

        End If

        RaiseEvent DisplayURL("HTML site map created : " & m_strHTMLSiteMapFilename, True)
        If Globals.loggingState = "true" Then
            Dim log As New clsLogTable
            log.AddToTable("End creating site map [clsHTMLSiteMap, CreateFile0]", "Finished creating " & m_strHTMLSiteMapFilename)
        End If

        If System.Configuration.ConfigurationManager.AppSettings("pg_fulltextlogging") = "true" Then
            Me.loggingText.AddText("HTML site map created :  " & Me.m_strHTMLSiteMapFilename, CurDir() & "\logging_" & m_intSite_id & ".txt")
        End If

    End Sub

    ''' <summary>
    ''' Appends one chunk and a line break to the file, opening and closing it on each call so
    ''' nothing stays open between calls. Append mode creates the file if it is missing. An
    ''' IOException drops this chunk and is logged when table logging is on, while the caller
    ''' carries on with its next chunks; other exception types are not caught here.
    ''' </summary>
    Private Sub AddText(ByVal in_text As String, ByVal strfilename As String)
        Dim strm As StreamWriter = Nothing
        Try
            ' True means append. The writers depend on this to build a page from many small chunks
            ' after emptying it once.
            strm = New StreamWriter(strfilename, True)
            strm.WriteLine(in_text)
            strm.Close()
        Catch e As IOException
            If Globals.loggingState = "true" Then
                Dim log As New clsLogTable
                log.AddToTable("Error in saving text to sitemap [clsSiteMap, AddText]", e.Message)
                Dim logError As New clsLogToTextFile
                ' The error file sits in the current directory and is named by site id, for
                ' example error_7.txt for site 7.
                logError.AddText("Error in saving text to sitemap [clsSiteMap, AddText] " & e.Message & vbCrLf, CurDir() & "\error_" & m_intSite_id & ".txt")
            End If
            Cursor.Current = System.Windows.Forms.Cursors.Default
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' When format.template names a file, rewrites strFilename as that template with the marker
    ''' comment replaced by the generated content. The template is read again for every page, so
    ''' each page of a per-letter layout is wrapped in the same template. Read failures are logged
    ''' when table logging is on and leave the generated file as written; failures while saving are
    ''' ignored.
    ''' </summary>
    Private Sub Template(ByVal strFilename As String)

        Dim strTemplate As String
        Dim strLine As String

        Dim template_sitemap As String = ""
        Dim gen_sitemap As String = ""

        ' The setting is a file path passed to StreamReader, so a relative path resolves against
        ' the current directory.
        strTemplate = format.template


        ' append the generated sitemap into the template sitemap
        ' (if <!-- VALMEREX --> )

        If Not strTemplate = "" Then
            Try
                Dim sr As New StreamReader(strTemplate)
                strLine = ""
                ' The loop appends after the read that returns Nothing, and Nothing & vbCrLf is
                ' just vbCrLf. A file with lines A and B therefore reads as A, B and one empty
                ' line, and even an empty file reads as a non-empty string.
                Do
                    strLine = sr.ReadLine
                    ' Every line is joined again with vbCrLf, so a template saved with LF-only
                    ' line ends comes out with CRLF.
                    template_sitemap = template_sitemap & strLine & vbCrLf
                Loop While Not strLine Is Nothing
                sr.Close()
            Catch e As Exception
                If Globals.loggingState = "true" Then
                    Dim log As New clsLogTable
                    log.AddToTable("Error in reading template file : " & strTemplate & " [clsSiteMap, Template]", e.Message)
                    Dim logError As New clsLogToTextFile
                    logError.AddText("Error in reading template file : " & strTemplate & " [clsSiteMap, Template]" & vbCrLf, CurDir() & "\error_" & m_intSite_id & ".txt")
                End If
                Cursor.Current = System.Windows.Forms.Cursors.Default
            End Try

            'open and read sitemap file
            If Not template_sitemap = "" Then
                Try
                    ' The generated page is read the same way, including the extra line break at
                    ' its end.
                    Dim sr As New StreamReader(strFilename)
                    strLine = ""
                    Do
                        strLine = sr.ReadLine
                        gen_sitemap = gen_sitemap & strLine & vbCrLf
                    Loop While Not strLine Is Nothing
                    sr.Close()
                Catch e As Exception
                    If Globals.loggingState = "true" Then
                        Dim log As New clsLogTable
                        log.AddToTable("Error in reading sitemap file : " & strFilename & " [clsSiteMap, Template]", e.Message)
                        Dim logError As New clsLogToTextFile
                        logError.AddText("Error in reading sitemap file : " & strFilename & " [clsSiteMap, Template]" & vbCrLf, CurDir() & "\error_" & m_intSite_id & ".txt")
                    End If
                    Cursor.Current = System.Windows.Forms.Cursors.Default
                End Try
            End If

            ' The merge runs only when both the template and the generated file were read. If
            ' either could not be read, the generated fragment stays on disk as written. The
            ' marker name is normalised in two passes, with up to four spaces allowed on each
            ' side: leading spaces go first, then trailing ones. "<!--  VALMEREX -->" becomes
            ' "<!--VALMEREX -->" and then "<!--VALMEREX-->". Five or more spaces, or a
            ' tab, are not matched.
            If Not template_sitemap = "" And Not gen_sitemap = "" Then
                ' append the generated sitemap into the template sitemap
                ' (if <!-- VALMEREX --> )
                template_sitemap = template_sitemap.Replace("<!-- VALMEREX", "<!--VALMEREX")
                template_sitemap = template_sitemap.Replace("<!--  VALMEREX", "<!--VALMEREX")
                template_sitemap = template_sitemap.Replace("<!--   VALMEREX", "<!--VALMEREX")
                template_sitemap = template_sitemap.Replace("<!--    VALMEREX", "<!--VALMEREX")
                template_sitemap = template_sitemap.Replace("<!--VALMEREX -->", "<!--VALMEREX-->")
                template_sitemap = template_sitemap.Replace("<!--VALMEREX  -->", "<!--VALMEREX-->")
                template_sitemap = template_sitemap.Replace("<!--VALMEREX   -->", "<!--VALMEREX-->")
                template_sitemap = template_sitemap.Replace("<!--VALMEREX    -->", "<!--VALMEREX-->")

                ' Every occurrence of the marker is replaced, so a template with two markers gets
                ' two copies of the page. With no marker the result is the template alone, and
                ' writing it below replaces the generated content with the unchanged template.
                gen_sitemap = template_sitemap.Replace("<!--VALMEREX-->", gen_sitemap)
                'save file
                Try
                    ' Overwrites the page, since append defaults to False, and WriteLine adds one
                    ' more line break after the merged text.
                    Dim sw As New StreamWriter(strFilename)
                    sw.WriteLine(gen_sitemap)
                    sw.Close()
                Catch ex As Exception
                End Try
            End If
        End If


    End Sub


    ''' <summary>
    ''' Schema for the per-letter copy table: site_id as Int32, and url, pagetitle, metadescription,
    ''' pageextract and folder as strings. These names must match the columns read in CreateFile2
    ''' and CreateFile3. No key or constraint is set, so duplicate rows are kept.
    ''' </summary>
    Private Function CreateDataTable() As DataTable
        Dim t As New DataTable
        Dim c As DataColumn
        c = New DataColumn
        c.DataType = System.Type.GetType("System.Int32")
        c.ColumnName = "site_id"
        t.Columns.Add(c)

        c = New DataColumn
        c.DataType = System.Type.GetType("System.String")
        c.ColumnName = "url"
        t.Columns.Add(c)

        c = New DataColumn
        c.DataType = System.Type.GetType("System.String")
        c.ColumnName = "pagetitle"
        t.Columns.Add(c)

        c = New DataColumn
        c.DataType = System.Type.GetType("System.String")
        c.ColumnName = "metadescription"
        t.Columns.Add(c)

        c = New DataColumn
        c.DataType = System.Type.GetType("System.String")
        c.ColumnName = "pageextract"
        t.Columns.Add(c)

        c = New DataColumn
        c.DataType = System.Type.GetType("System.String")
        c.ColumnName = "folder"
        t.Columns.Add(c)

        Return t
    End Function

    ''' <summary>
    ''' Builds the navigation bar shown on every per-letter page. Each of a to z, followed by # for
    ''' the catch-all page, is linked to its page only when the map has rows for it, and shown as
    ''' plain text otherwise. The filters here must stay identical to those in CreateFile2 and
    ''' CreateFile3, since those methods write a page only for letters that have rows. It reads no
    ''' class fields, only its arguments.
    ''' </summary>
    Public Function atozheaderByFolder(ByVal map As DataTable, ByVal SiteMapFilename As String, ByVal displaycategories As Boolean, ByVal formatType As String) As String
        Dim strQueryMap As String
        Dim sFilename As String
        Dim drFound() As DataRow
        Dim i As Integer
        Dim strstart As String
        ' 26 entries here, without nos. The catch-all is handled after the loop.
        Dim alphabet() As String = New String(25) {"a", "b", "c", "d", "e", "f", "g", "h", "i", "j", "k", "l", "m", "n", "o", "p", _
                                    "q", "r", "s", "t", "u", "v", "w", "x", "y", "z"}
        Dim strAtoZHeader As String = ""


        strAtoZHeader = ""
        Dim objCreateFile As New clsCreateFile

        For i = 0 To alphabet.Length - 1
            ' Link targets come from the name passed in, which CreateFile2 and CreateFile3 give as
            ' the base name, so the hrefs are relative.
            sFilename = objCreateFile.addLetterToFileName(SiteMapFilename, alphabet(i))

            If displaycategories Then
                strQueryMap = "folder LIKE '" & alphabet(i) & "%'"
            Else
                strQueryMap = "pagetitle LIKE '" & alphabet(i) & "%'"
            End If


            ' map.Select with the same expression as the page filter returns the same rows, so a
            ' letter is linked exactly when its page receives content.
            drFound = map.Select(strQueryMap)

            If drFound.Length > 0 Then
                ' Example: a map with rows only under "a" yields "&nbsp;<a
                ' href="…">&nbsp;A&nbsp;</a>&nbsp;", followed by "&nbsp;B&nbsp;" and so on.
                strAtoZHeader = strAtoZHeader & "&nbsp;<a href=" & Chr(34) & sFilename & Chr(34) & ">&nbsp;" & alphabet(i).ToUpper & "&nbsp;</a>&nbsp;"
            Else
                ' Letters without rows stay visible but unlinked, so the bar always shows all 27
                ' positions.
                strAtoZHeader = strAtoZHeader & "&nbsp;" & alphabet(i).ToUpper & "&nbsp;"
            End If

        Next

        strstart = ""
        If displaycategories Then
            For i = 0 To 25
                strstart = strstart & " folder NOT LIKE '" & alphabet(i) & "%' AND "
            Next
        Else
            For i = 0 To 25
                strstart = strstart & " pagetitle NOT LIKE '" & alphabet(i) & "%' AND "
            Next
        End If
        ' Removes the last "AND " as in the page filters. The resulting expression matches rows
        ' whose key starts with none of the 26 letters.
        strQueryMap = Mid(strstart, 1, Len(strstart) - 4)

        sFilename = objCreateFile.addLetterToFileName(SiteMapFilename, "nos")

        drFound = map.Select(strQueryMap)

        If drFound.Length > 0 Then
            ' # stands for the catch-all page in the bar and links to the page named with nos.
            strAtoZHeader = strAtoZHeader & "&nbsp;<a href=" & Chr(34) & sFilename & Chr(34) & ">&nbsp;#&nbsp;</a>&nbsp;"
        Else
            strAtoZHeader = strAtoZHeader & "&nbsp;#&nbsp;"
        End If

        Return strAtoZHeader
    End Function

End Class
