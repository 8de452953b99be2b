''' <summary>
''' Reads and writes rows of tblDefineSite, keyed by the integer recid and named by sitename, and
''' passes every query through the shared dbHelper. After each call it reads dbHelper.errorMessage:
''' an empty string means success. Text values are put into the SQL with single quotes doubled, and
''' recids are appended as bare numbers. Lookups by recid return one column and apply fallbacks such
''' as the current directory for an empty output folder or a generated sitemap file name. On a
''' failed query a method either shows a message box or, when Globals.loggingState is "true", writes
''' to the log table and to a text file in the current directory; the Boolean lookups then return
''' False.
''' </summary>
Public Class clsDefineSite

    Private m_strConnect As String

    Sub New()
        m_strConnect = Globals.databaseConnection
    End Sub

    Public Sub CreateSite()

        Dim strSQL As String = ""
        Dim lngNoRecords As Integer
        Dim tbl As DataTable
        Dim strE As String = ""
        Dim flgFound As Boolean
        Dim strW3C As String = ""
        Dim strDataDirectory As String = ""

        flgFound = False

        ' The current directory at this moment becomes the new row's output folder. OutputFolder
        ' and MapFileName also fall back to CurDir() when the stored folder is empty.
        strDataDirectory = CurDir()

        ' The XHTML 1.0 Transitional doctype plus the opening html element is stored in
        ' w3cdoctypedeclaration for the new row.
        strW3C = "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & _
                        "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf


        ' Only one row named 'New Site' is ever inserted here, so a second CreateSite call before
        ' that row is renamed shows the warning instead of inserting.
        strSQL = "SELECT sitename FROM tblDefineSite WHERE sitename = 'New Site'"

        tbl = dbHelper.DataTable(strSQL)
        strE = dbHelper.errorMessage

        ' If this lookup fails, flgFound stays False, so after the error box the insert is still
        ' attempted.
        If strE = "" Then

            If tbl.Rows.Count = 0 Then
                flgFound = False
            Else
                flgFound = True
            End If

        Else
            flgFound = False
            MsgBox(strE)

        End If

        If flgFound Then

            MessageBox.Show("'New Site' already exists" & vbCrLf & "To add another new site, rename 'New Site'", "Warning")

        Else

            ' Both values go in as quoted literals, and doubling single quotes keeps a quote
            ' inside them from ending the literal, e.g. a folder C:\Bob's is sent as 'C:\Bob''s'.
            strSQL = "INSERT INTO tblDefineSite (sitename, w3cdoctypedeclaration, outputfolder) VALUES ('New Site', '" & strW3C.Replace("'", "''") & "', '" & strDataDirectory.Replace("'", "''") & "' )"

            ' The affected row count is not examined; only errorMessage decides whether anything
            ' is reported.
            lngNoRecords = dbHelper.ExecuteSQL(strSQL)
            strE = dbHelper.errorMessage

            If strE <> "" Then
                MsgBox(strE)
            End If

        End If

    End Sub

    ''' <summary>
    ''' The match is on sitename, so every row with that name is deleted in one statement.
    ''' </summary>
    Public Sub DeleteSite(ByVal sitename As String, ByVal site_id As Integer)

        Dim strSQL As String = ""
        Dim lngNoRecords As Integer
        Dim strE As String = ""

        strSQL = "DELETE FROM tblDefineSite WHERE sitename  = '" & Replace(sitename, "'", "''") & "'"

        lngNoRecords = dbHelper.ExecuteSQL(strSQL)
        strE = dbHelper.errorMessage

        If strE <> "" Then
            MsgBox(strE)
        End If

    End Sub

    ''' <summary>
    ''' Returns the recid of the first row with this sitename. If no row matches, reading Rows(0)
    ''' throws inside the Try and the result stays 0; a failed query also returns 0.
    ''' </summary>
    Public ReadOnly Property RecId(ByVal sitename As String) As Integer

        Get
            Dim strSQL As String = ""
            Dim lngRecid As Integer
            Dim strE As String = ""
            Dim tbl As DataTable

            strSQL = "SELECT recid FROM tblDefineSite WHERE sitename = '" & Replace(sitename, "'", "''") & "'"

            tbl = dbHelper.DataTable(strSQL)
            strE = dbHelper.errorMessage

            If strE = "" Then
                Try
                    lngRecid = CInt(tbl.Rows(0).Item("recid"))
                Catch ex As Exception

                End Try


            Else

                ' The flag must be exactly the string "true". With any other value the error is
                ' not recorded anywhere and the property still returns 0.
                If Globals.loggingState = "true" Then

                    Dim log As New clsLogTable
                    log.AddToTable("Error in sql commands [clsDefineSite, RecId]", strE)

                    Dim logt As New clsLogToTextFile
                    logt.AddText("Error in sql commands [clsDefineSite, RecId] " & strE, CurDir() & "\error.txt")

                End If
            End If

            Return lngRecid

        End Get

    End Property

    ''' <summary>
    ''' The recid must exist, because the first row is read without a count check. A NULL sitename
    ''' comes back as "", and a failed query returns "" after the message box.
    ''' </summary>
    Public ReadOnly Property SiteName(ByVal recid As Integer) As String
        Get
            Dim tbl As DataTable
            Dim strSQL As String = ""
            Dim strE As String = ""
            Dim strSitename As String = ""

            strSQL = "SELECT sitename FROM tblDefineSite WHERE recid = " & recid

            tbl = dbHelper.DataTable(strSQL)
            strE = dbHelper.errorMessage

            If strE = "" Then

                If IsDBNull(tbl.Rows(0).Item("sitename")) Then
                    strSitename = ""
                Else
                    strSitename = tbl.Rows(0).Item("sitename").ToString
                End If

            Else
                MsgBox(strE)
            End If

            Return strSitename

        End Get
    End Property

    ''' <summary>
    ''' Returns the live Rows of the result table in sitename order, or Nothing when the query
    ''' fails, so callers need a Nothing check before iterating.
    ''' </summary>
    Public ReadOnly Property SiteDetails() As DataRowCollection
        Get

            Dim strSQL As String = ""
            Dim tbl As DataTable
            Dim strE As String = ""
            Dim rows As DataRowCollection = Nothing

            strSQL = "SELECT sitename, active, activehtmlsitemap, userobots, last_crawled, last_ftp, last_ping, enable_schedule FROM tblDefineSite ORDER BY sitename "

            tbl = dbHelper.DataTable(strSQL)
            strE = dbHelper.errorMessage

            If strE = "" Then
                rows = tbl.Rows
            Else
                MsgBox(strE)
            End If

            Return rows

        End Get
    End Property

    ''' <summary>
    ''' Builds folder &amp; "\" &amp; file name. Unlike OutputFolder it neither trims a trailing
    ''' backslash nor supplies a default file name: "C:\out\" with "map.xml" gives
    ''' "C:\out\\map.xml", and an empty file name gives a path ending in "\". A failed query returns
    ''' just "\".
    ''' </summary>
    Public ReadOnly Property MapFileName(ByVal site_id As Integer) As String
        Get
            Dim tbl As DataTable
            Dim strE As String = ""
            Dim strSQL As String = ""
            Dim strFileName As String
            Dim strOutputFolder As String

            strOutputFolder = ""
            strFileName = ""

            ' The alias makes the column readable as Item("filename") below.
            strSQL = "SELECT outputfolder, sitemapfilename as filename FROM tblDefineSite WHERE recid = " & site_id

            tbl = dbHelper.DataTable(strSQL)
            strE = dbHelper.errorMessage

            If strE = "" Then

                If IsDBNull(tbl.Rows(0).Item("outputfolder")) Then
                    strOutputFolder = ""
                Else
                    strOutputFolder = tbl.Rows(0).Item("outputfolder").ToString
                End If


                If strOutputFolder = "" Then
                    strOutputFolder = CurDir()
                End If

                If IsDBNull(tbl.Rows(0).Item("filename")) Then
                    strFileName = ""
                Else
                    strFileName = tbl.Rows(0).Item("filename").ToString
                End If

            Else
                MsgBox(strE)
            End If

            Return strOutputFolder & "\" & strFileName

        End Get
    End Property

    ''' <summary>
    ''' Joins rootsite and sitemapfilename, adding a slash only when the root lacks one: rootsite
    ''' "site" with "map.xml" gives "site/map.xml", and "site/" gives the same. No default file name
    ''' is applied, and a failed query returns "".
    ''' </summary>
    Public ReadOnly Property PingURL(ByVal site_id As Integer) As String

        Get
            Dim tbl As DataTable
            Dim strE As String = ""
            Dim strSQL As String = ""
            Dim strFileName As String
            Dim strRootSite As String

            strRootSite = ""
            strFileName = ""

            strSQL = " SELECT rootsite, sitemapfilename FROM tblDefineSite WHERE recid = " & site_id

            tbl = dbHelper.DataTable(strSQL)
            strE = dbHelper.errorMessage

            If strE = "" Then


                If IsDBNull(tbl.Rows(0).Item("sitemapfilename")) Then
                    strFileName = ""
                Else
                    strFileName = tbl.Rows(0).Item("sitemapfilename").ToString
                End If

                If IsDBNull(tbl.Rows(0).Item("rootsite")) Then
                    strRootSite = ""
                Else
                    strRootSite = tbl.Rows(0).Item("rootsite").ToString
                End If

                ' An empty root is skipped, since Substring(Length - 1) on "" would throw.
                If strRootSite <> "" Then
                    If strRootSite.Substring((strRootSite.Length - 1), 1) <> "/" Then
                        strRootSite = strRootSite + "/"
                    End If
                End If


            Else
                MsgBox(strE)
            End If

            Return strRootSite & strFileName

        End Get

    End Property


    ''' <summary>
    ''' An empty or NULL stored name falls back to a name built from the id, e.g. site_id 7 gives
    ''' "xmlsitemap_7.xml". A failed query returns "", not this default.
    ''' </summary>
    Public ReadOnly Property SiteMapFileName(ByVal site_id As Integer) As String
        Get
            Dim tbl As DataTable
            Dim strE As String = ""
            Dim strSQL As String = ""
            Dim strFileName As String

            strFileName = ""

            strSQL = " SELECT sitemapfilename FROM tblDefineSite WHERE recid = " & site_id

            tbl = dbHelper.DataTable(strSQL)
            strE = dbHelper.errorMessage

            If strE = "" Then

                If IsDBNull(tbl.Rows(0).Item("sitemapfilename")) Then
                    strFileName = ""
                Else
                    strFileName = tbl.Rows(0).Item("sitemapfilename").ToString
                End If

                If strFileName = "" Then
                    strFileName = "xmlsitemap_" & site_id & ".xml"
                End If

            Else
                MsgBox(strE)
            End If

            Return strFileName


        End Get
    End Property

    ''' <summary>
    ''' Same pattern as SiteMapFileName: site_id 7 with no stored name gives "htmlsitemap_7.html",
    ''' and a failed query returns "".
    ''' </summary>
    Public ReadOnly Property HTMLSiteMapFileName(ByVal site_id As Integer) As String
        Get

            Dim tbl As DataTable
            Dim strE As String = ""
            Dim strSQL As String = ""
            Dim strFileName As String

            strFileName = ""

            strSQL = " SELECT htmlsitemapfilename FROM tblDefineSite WHERE recid = " & site_id

            tbl = dbHelper.DataTable(strSQL)
            strE = dbHelper.errorMessage

            If strE = "" Then

                If IsDBNull(tbl.Rows(0).Item("htmlsitemapfilename")) Then
                    strFileName = ""
                Else
                    strFileName = tbl.Rows(0).Item("htmlsitemapfilename").ToString
                End If

                If strFileName = "" Then
                    strFileName = "htmlsitemap_" & site_id & ".html"
                End If

            Else
                MsgBox(strE)
            End If

            Return strFileName

        End Get
    End Property

    ''' <summary>
    ''' Returns the stored folder, or CurDir() when it is empty or NULL, with one trailing backslash
    ''' removed so callers can append "\" &amp; file. For example, "D:\out\" becomes "D:\out", and a
    ''' drive root "C:\" becomes "C:". A failed query returns "".
    ''' </summary>
    Public ReadOnly Property OutputFolder(ByVal site_id As Integer) As String

        Get

            Dim tbl As DataTable
            Dim strE As String = ""
            Dim strSQL As String = ""
            Dim strOutputFolder As String

            strOutputFolder = ""

            strSQL = " SELECT outputfolder FROM tblDefineSite WHERE recid = " & site_id

            tbl = dbHelper.DataTable(strSQL)
            strE = dbHelper.errorMessage

            If strE = "" Then

                If IsDBNull(tbl.Rows(0).Item("outputfolder")) Then
                    strOutputFolder = ""
                Else
                    strOutputFolder = tbl.Rows(0).Item("outputfolder").ToString
                End If


                If strOutputFolder = "" Then
                    strOutputFolder = CurDir()
                End If


                If strOutputFolder <> "" Then
                    If strOutputFolder.Substring((strOutputFolder.Length - 1), 1) = "\" Then
                        strOutputFolder = strOutputFolder.Substring(0, (strOutputFolder.Length - 1))
                    End If
                End If

            Else
                MsgBox(strE)
            End If


            Return strOutputFolder

        End Get

    End Property

    ''' <summary>
    ''' Now is turned into text in the current culture's date format and sent as a quoted literal.
    ''' dbHelper.errorMessage is not read, so a failed update goes unreported.
    ''' </summary>
    Public Sub UpdateLastCrawl(ByVal site_id As Integer)

        Dim strSQL As String = " UPDATE tblDefineSite Set last_crawled = '" & Now & "' WHERE recid = " & site_id
        Dim no As Integer

        no = dbHelper.ExecuteSQL(strSQL)

    End Sub

    ''' <summary>
    ''' Same pattern as UpdateLastCrawl, stamping last_ftp.
    ''' </summary>
    Public Sub UpdateLastFTP(ByVal site_id As Integer)

        Dim strSQL As String = " UPDATE tblDefineSite Set last_ftp = '" & Now & "' WHERE recid = " & site_id
        Dim no As Integer

        no = dbHelper.ExecuteSQL(strSQL)

    End Sub

    ''' <summary>
    ''' Same pattern as UpdateLastCrawl, stamping last_ping.
    ''' </summary>
    Public Sub UpdateLastPing(ByVal site_id As Integer)

        Dim strSQL As String = " UPDATE tblDefineSite Set last_ping = '" & Now & "' WHERE recid = " & site_id
        Dim no As Integer

        no = dbHelper.ExecuteSQL(strSQL)

    End Sub

    ''' <summary>
    ''' True when at least one row has both active = 1 and notify = 1, across all sites rather than
    ''' one.
    ''' </summary>
    Public ReadOnly Property isNotify() As Boolean
        Get
            Dim tbl As DataTable
            Dim strE As String
            Dim strSQL As String = ""
            Dim flg As Boolean = False

            strSQL = "SELECT count(recid) as recordcount FROM tbldefinesite WHERE active = 1 AND notify = 1 "

            tbl = dbHelper.DataTable(strSQL)
            strE = dbHelper.errorMessage

            If strE = "" Then

                ' COUNT returns exactly one row whenever the query succeeds, so Rows(0) is present
                ' here.
                If CInt(tbl.Rows(0).Item("recordcount")) = 0 Then
                    flg = False
                Else
                    flg = True
                End If

            Else

                If Globals.loggingState = "true" Then

                    Dim log As New clsLogTable
                    log.AddToTable("Error in sql command [clsDefineSite, isNotify]", strE)

                    Dim logt As New clsLogToTextFile
                    logt.AddText("Error in sql command [clsDefineSite, isNotify] " & strE, CurDir() & "\error.txt")

                End If

            End If

            Return flg
        End Get
    End Property

    ''' <summary>
    ''' True when any site has enable_schedule = 1. A failed query leaves flg at its default False,
    ''' and the log entries include the current time.
    ''' </summary>
    Public ReadOnly Property isScheduled() As Boolean
        Get
            Dim flg As Boolean
            Dim tbl As DataTable
            Dim recordCount As Integer
            Dim strE As String = ""
            Dim strSQL As String = ""

            recordCount = 0

            strSQL = " SELECT count(recid) as recordcount FROM tbldefinesite WHERE enable_schedule = 1 "

            tbl = dbHelper.DataTable(strSQL)
            strE = dbHelper.errorMessage

            If strE = "" Then

                If tbl.Rows.Count > 0 Then
                    recordCount = CInt(tbl.Rows(0).Item("recordcount"))
                End If

                If recordCount > 0 Then
                    flg = True
                Else
                    flg = False
                End If

            Else

                If Globals.loggingState = "true" Then

                    Dim log As New clsLogTable
                    log.AddToTable("Error in sql commands [clsDefineSite, isScheduled] " & Now, strE)

                    Dim logt As New clsLogToTextFile
                    logt.AddText("Error in sql commands [clsDefineSite, isScheduled] " & Now & " " & strE, CurDir() & "\error.txt")

                End If

            End If

            Return flg

        End Get
    End Property

    ''' <summary>
    ''' Any non-zero active value counts as True. On a failed query the SQL text is appended to the
    ''' message and the result is False.
    ''' </summary>
    Public ReadOnly Property isXMLSiteMapActive(ByVal site_id As Integer) As Boolean
        Get
            Dim tbl As DataTable
            Dim strE As String = ""
            Dim strSQL As String
            Dim flg As Boolean

            flg = False

            strSQL = "SELECT active FROM tbldefinesite WHERE recid = " & site_id

            tbl = dbHelper.DataTable(strSQL)
            strE = dbHelper.errorMessage

            If strE = "" Then

                If CInt(tbl.Rows(0).Item("active")) = 0 Then
                    flg = False
                Else
                    flg = True
                End If

            Else

                strE = strE & " SQL : " & strSQL

                If Globals.loggingState = "true" Then

                    Dim log As New clsLogTable
                    log.AddToTable("Error in sql command [clsDefineSite, isXMLSiteMapActive]", strE)

                    Dim logt As New clsLogToTextFile
                    ' Errors for a site go to a file named after its id, e.g. error_7.txt in the
                    ' current directory, with a line break after each entry.
                    logt.AddText("Error in sql command [clsDefineSite, isXMLSiteMapActive] " & strE & vbCrLf, CurDir() & "\error_" & site_id & ".txt")

                End If

            End If

            Return flg
        End Get
    End Property


    ''' <summary>
    ''' Same pattern as isXMLSiteMapActive, reading activehtmlsitemap.
    ''' </summary>
    Public ReadOnly Property isHTMLSiteMapActive(ByVal site_id As Integer) As Boolean
        Get
            Dim tbl As DataTable
            Dim strE As String = ""
            Dim strSQL As String
            Dim flg As Boolean

            flg = False

            strSQL = "SELECT activehtmlsitemap FROM tbldefinesite WHERE recid = " & site_id

            tbl = dbHelper.DataTable(strSQL)
            strE = dbHelper.errorMessage

            If strE = "" Then

                If CInt(tbl.Rows(0).Item("activehtmlsitemap")) = 0 Then
                    flg = False
                Else
                    flg = True
                End If

            Else

                strE = strE & " SQL : " & strSQL

                If Globals.loggingState = "true" Then

                    Dim log As New clsLogTable
                    log.AddToTable("Error in sql command [clsDefineSite, isHTMLSiteMapActive]", strE)

                    Dim logt As New clsLogToTextFile
                    logt.AddText("Error in sql command [clsDefineSite, isHTMLSiteMapActive] " & strE & vbCrLf, CurDir() & "\error_" & site_id & ".txt")

                End If

            End If

            Return flg
        End Get
    End Property

    ''' <summary>
    ''' True when one or more rows carry this exact name, as compared by the database. A failed
    ''' query gives False, the same answer as a missing name.
    ''' </summary>
    Public ReadOnly Property doesSiteNameExist(ByVal sitename As String) As Boolean

        Get
            Dim tbl As DataTable
            Dim strE As String = ""
            Dim strSQL As String
            Dim flg As Boolean

            flg = False

            strSQL = "SELECT recid FROM tbldefinesite WHERE sitename= '" & Replace(sitename, "'", "''") & "'"

            tbl = dbHelper.DataTable(strSQL)
            strE = dbHelper.errorMessage

            If strE = "" Then

                If tbl.Rows.Count = 0 Then
                    flg = False
                Else
                    flg = True
                End If

            Else

                strE = strE & " SQL : " & strSQL

                If Globals.loggingState = "true" Then

                    Dim log As New clsLogTable
                    log.AddToTable("Error in sql command [clsDefineSite, doesSiteNameExist]", strE)

                    Dim logt As New clsLogToTextFile
                    logt.AddText("Error in sql command [clsDefineSite, doesSiteNameExist] " & strE, CurDir() & "\error.txt")

                End If

            End If

            Return flg

        End Get
    End Property

    ''' <summary>
    ''' Only exactly one matching row is converted. Zero rows (unknown id) or several rows give
    ''' False, and CBool maps any non-zero notify value to True.
    ''' </summary>
    Public ReadOnly Property [GetNotify](ByVal siteid As Integer) As Boolean
        Get

            Dim tbl As DataTable
            Dim strE As String = ""
            Dim strSQL As String
            Dim flag As Boolean = False

            strSQL = " SELECT notify FROM tbldefinesite WHERE recid = " & siteid

            tbl = dbHelper.DataTable(strSQL)
            strE = dbHelper.errorMessage

            If strE = "" Then

                If tbl.Rows.Count = 1 Then
                    flag = CBool(tbl.Rows(0).Item("notify"))
                Else
                    flag = False
                End If

            Else

                If Globals.loggingState = "true" Then

                    Dim log As New clsLogTable
                    log.AddToTable("Error in sql commands [clsDefineSite, GetNotify]", strE)

                    Dim logt As New clsLogToTextFile
                    logt.AddText("Error in sql commands [clsDefineSite, GetNotify] " & strE & vbCrLf, CurDir() & "\error_" & siteid & ".txt")

                End If

            End If

            Return flag

        End Get

    End Property

    ''' <summary>
    ''' Same rule as GetNotify, applied to the ftpsitemap column.
    ''' </summary>
    Public ReadOnly Property [GetFTP](ByVal siteid As Integer) As Boolean
        Get
            Dim tbl As DataTable
            Dim strE As String = ""
            Dim strSQL As String
            Dim flag As Boolean

            strSQL = " SELECT ftpsitemap FROM tbldefinesite WHERE recid = " & siteid

            tbl = dbHelper.DataTable(strSQL)
            strE = dbHelper.errorMessage

            If strE = "" Then

                If tbl.Rows.Count = 1 Then
                    flag = CBool(tbl.Rows(0).Item("ftpsitemap"))
                Else
                    flag = False
                End If

            Else

                If Globals.loggingState = "true" Then

                    Dim log As New clsLogTable
                    log.AddToTable("Error in sql commands [clsDefineSite, GetFTP]", strE)

                    Dim logt As New clsLogToTextFile
                    logt.AddText("Error in sql commands [clsDefineSite, GetFTP] " & strE & vbCrLf, CurDir() & "\error_" & siteid & ".txt")

                End If

            End If

            Return flag

        End Get
    End Property

    ''' <summary>
    ''' As the default property it can be read as instance(siteid), e.g. site(7). The result is
    ''' assigned to the property name, so when the query fails nothing is assigned and the Boolean
    ''' default False is returned.
    ''' </summary>
    Default Public ReadOnly Property [GetCategories](ByVal siteid As Integer) As Boolean
        Get

            Dim strE As String = ""
            Dim tbl As DataTable
            Dim strSQL As String

            strSQL = " SELECT categories FROM tbldefinesite WHERE recid = " & siteid

            tbl = dbHelper.DataTable(strSQL)
            strE = dbHelper.errorMessage

            If strE = "" Then

                If tbl.Rows.Count = 1 Then
                    [GetCategories] = CBool(tbl.Rows(0).Item("categories"))
                Else
                    [GetCategories] = False
                End If

            Else

                If Globals.loggingState = "true" Then

                    Dim log As New clsLogTable
                    log.AddToTable("Error in sql commands [clsDefineSite, GetCategories]", strE)

                    Dim logt As New clsLogToTextFile
                    logt.AddText("Error in sql commands [clsDefineSite, GetCategories] " & strE & vbCrLf, CurDir() & "\error_" & siteid & ".txt")

                End If

            End If

        End Get
    End Property

End Class
