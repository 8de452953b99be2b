' Runs one pass of the site map job: it crawls each configured site, then writes XML site maps and
' then HTML site maps, all driven by the tblDefineSite table. doTask works in three stages, each
' with its own query. The crawl stage covers every site flagged for either kind of map, so both
' map stages start only after all crawling is done. A site id of zero, as left by the
' parameterless constructor, selects all sites; any other id limits each stage to that one record.
' Progress text from the crawler, the robots reader and both map builders is passed on through
' OnDisplayWorker.
Imports System.IO

Public Class clsWorkerCrawler : Inherits clsCrawlerWrapperBase


    ''' <summary>
    ''' Zero means every site; it is set only by the second constructor and used in each stage's
    ''' WHERE clause and in the error file name.
    ''' </summary>
    Private m_intSite_id As Integer
    Private m_strConnect As String

    ''' <summary>
    ''' One crawler and one builder of each map kind serve every site in the run; their DisplayURL
    ''' events are forwarded by the handlers at the end of the class.
    ''' </summary>
    Private WithEvents objCrawler As New clsCrawler
    Private WithEvents htmlSiteMap As New clsHTMLSiteMap
    Private WithEvents xmlSiteMap As New clsXMLSiteMap


    ''' <summary>
    ''' ThreadStarted is raised as doTask begins and ThreadComplete as it ends, even when a
    ''' configuration query has failed and its stage was skipped.
    ''' </summary>
    Public Event ThreadComplete()
    Public Event ThreadStarted()

    Public Event OnDisplayWorker(ByVal URL As String, ByVal state As Boolean)

    Public Sub New()
        MyBase.New()
        m_strConnect = databaseConnection
    End Sub

    Public Sub New(ByVal in_intSite_id As Integer)


        MyBase.New()

        m_intSite_id = in_intSite_id

        m_strConnect = databaseConnection

    End Sub

    ''' <summary>
    ''' Each stage reads dbHelper.errorMessage after its query and skips its loop when that text is
    ''' not empty, logging instead.
    ''' </summary>
    Protected Overrides Sub doTask()

        ' Reads in list of sites to crawl, crawls each one and
        ' then builds the xml and html site maps

        Dim strerror As String = ""

        Dim i As Integer = 0
        ' Used for extracting site map information

        Dim intUniqueID As Integer

        ' Crawl variables
        Dim non_strRootSite As String = ""
        Dim non_intCrawlInterval As Integer
        Dim non_strRootPage As String = "", non_strDirectories As String = "", non_strDoNotProcess As String = "", non_strFilespath As String = "", non_strRobotsString As String = "", non_strExtensions As String = ""
        ' Crawl extract variables
        Dim non_intExtractStart As Integer
        Dim non_intExtractLength As Integer
        ' Crawl emapping variables
        Dim non_strMetaTagMapping As String = ""

        Dim non_strWindowsUsername As String = "", non_strWindowsPassword As String = "", non_strWindows_Domain As String = ""
        Dim non_bolWindowsAuth As Boolean = False

        Dim non_bolGoogleAnalytics As Boolean = False

        Dim non_bolCaseSensitive As Boolean


        ' SQL required variables

        Dim non_strSQL As String

        ' Default crawl interval if the value in the table is null
        Const non_intDefaultInterval As Integer = 150

        Dim non_dtCrawl As DataTable

        Dim non_o_ftp As clsFTP

        RaiseEvent ThreadStarted()

        ' For example, a run for site 7 reads only record 7, and only if it is flagged active or
        ' activehtmlsitemap.
        If (m_intSite_id = 0) Then
            non_strSQL = " SELECT recid, outputfolder, sitename, rootsite, rootpage, excludedirectories, excludedfiles, excludefileextensions, crawlinterval, start_of_extract, length_of_extract, metatagmap, casesensitive, windows_username, windows_password, windows_domain, windowsauth, googleanalytics "
            non_strSQL &= " FROM tblDefineSite WHERE active = 1 OR activehtmlsitemap = 1 "
        Else
            non_strSQL = " SELECT recid, outputfolder, sitename, rootsite, rootpage, excludedirectories, excludedfiles, excludefileextensions, crawlinterval, start_of_extract, length_of_extract, metatagmap, casesensitive, windows_username, windows_password, windows_domain, windowsauth, googleanalytics "
            non_strSQL = non_strSQL & " FROM tblDefineSite WHERE (active = 1 OR activehtmlsitemap = 1) AND recid = " & m_intSite_id
        End If

        ' One FTP helper object is shared by all three stages.
        non_o_ftp = New clsFTP()

        non_dtCrawl = dbHelper.DataTable(non_strSQL)
        strerror = dbHelper.errorMessage

        If strerror = "" Then
            ' Loop through all of the records, reading non-robot site definitions and calling the crawler


            If (non_dtCrawl.Rows.Count = 0) Then
                ' This is only a message; the loop below then runs zero times and the two map
                ' stages still run their own queries.
                RaiseEvent OnDisplayWorker("Site is not identified as active", False)
            End If

            For i = 0 To non_dtCrawl.Rows.Count - 1

                ' A badly set up row is skipped; the sites after it are still crawled.
                If non_dtCrawl.Rows(i)("rootsite").ToString = "" Or non_dtCrawl.Rows(i)("rootpage").ToString = "" Then
                    RaiseEvent OnDisplayWorker("Site is not set up correctly - no root site or root page", False)
                    Continue For
                End If

                'Delete site url details from link table
                Dim o_links As New clsLinks()
                ' Each site's stored links are deleted before it is crawled again.
                o_links.DeleteLinks(non_dtCrawl.Rows(i)("recid"))


                ' Delete all xml files for the site
                non_o_ftp.DeleteXMLFilesInTable(non_dtCrawl.Rows(i)("recid"))


                ' Check if directory exists
                Dim o_outputpath As DirectoryInfo
                Dim bolupdate As Boolean = False

                non_strFilespath = non_dtCrawl.Rows(i)("outputfolder").ToString
                ' An empty output folder falls back to the current directory, and bolupdate makes
                ' sure that fallback is also written back to the table.
                If non_strFilespath = "" Then
                    bolupdate = True
                    non_strFilespath = CurDir()
                End If

                o_outputpath = New DirectoryInfo(non_strFilespath)


                Dim strSQL As String
                Dim numAffected As Integer
                ' The table is rewritten with the current directory when the folder was blank or
                ' does not exist, and the crawl goes on even if this update fails. Single quotes
                ' in the path are doubled so it stays one SQL string literal, e.g. C:\It's\out
                ' becomes 'C:\It''s\out'.
                If bolupdate Or o_outputpath.Exists = False Then
                    strSQL = " UPDATE tbldefinesite SET outputfolder = '" & CurDir().Replace("'", "''") & "' WHERE recid = " & CInt(non_dtCrawl.Rows(i)("recid"))
                    numAffected = dbHelper.ExecuteSQL(strSQL)

                    strerror = dbHelper.errorMessage
                   
                    ' Read the error log
                    If strerror <> "" Then
                        ' Logging is on only when the setting text is exactly "true"; the text
                        ' file goes in the current directory and is named after the id this worker
                        ' was given, so an all-sites run writes error_0.txt.
                        If loggingState = "true" Then
                            Dim o_log As New clsLogTable
                            o_log.AddToTable("Error in updating tbldefinesite with outputfolder [clsWorkerCrawler, doTask]", strerror)
                            Dim o_logfile As New clsLogToTextFile
                            o_logfile.AddText("Error in updating tbldefinesite with outputfolder [clsWorkerCrawler, doTask] " & strerror & vbCrLf, CurDir() & "\error_" & m_intSite_id & ".txt")

                        End If
                    End If
                End If

                non_strRootSite = non_dtCrawl.Rows(i)("rootsite").ToString
                If Mid(non_strRootSite, Len(non_strRootSite)) = "/" Then
                    non_strRootSite = Mid(non_strRootSite, 1, Len(non_strRootSite) - 1)
                End If

                non_strRootPage = non_dtCrawl.Rows(i)("rootpage").ToString

                ' Null exclusion lists become empty strings before being passed to the crawler.
                If IsDBNull(non_dtCrawl.Rows(i)("excludedirectories")) Then
                    non_strDirectories = ""
                Else

                    non_strDirectories = non_dtCrawl.Rows(i)("excludedirectories").ToString
                End If

                If IsDBNull(non_dtCrawl.Rows(i)("excludedfiles")) Then
                    non_strDoNotProcess = ""
                Else

                    non_strDoNotProcess = non_dtCrawl.Rows(i)("excludedfiles").ToString
                End If

                If IsDBNull(non_dtCrawl.Rows(i)("excludefileextensions")) Then
                    non_strExtensions = ""
                Else

                    non_strExtensions = non_dtCrawl.Rows(i)("excludefileextensions").ToString
                End If

                ' A null interval uses the default of 150; a null extract start or length becomes
                ' 0.
                If IsDBNull(non_dtCrawl.Rows(i)("crawlinterval")) Then
                    non_intCrawlInterval = non_intDefaultInterval
                Else
                    non_intCrawlInterval = non_dtCrawl.Rows(i)("crawlinterval")
                End If

                If IsDBNull(non_dtCrawl.Rows(i)("start_of_extract")) Then
                    non_intExtractStart = 0
                Else
                    non_intExtractStart = non_dtCrawl.Rows(i)("start_of_extract")
                End If

                If IsDBNull(non_dtCrawl.Rows(i)("length_of_extract")) Then
                    non_intExtractLength = 0
                Else
                    non_intExtractLength = non_dtCrawl.Rows(i)("length_of_extract")
                End If

                If IsDBNull(non_dtCrawl.Rows(i)("metatagmap")) Then
                    non_strMetaTagMapping = ""
                Else
                    non_strMetaTagMapping = non_dtCrawl.Rows(i)("metatagmap")
                End If

                ' Flag columns are read as integers: null or 0 is False, and any other value, such
                ' as 1 or 2, is True; windowsauth and googleanalytics follow the same rule.
                If IsDBNull(non_dtCrawl.Rows(i)("casesensitive")) Then
                    non_bolCaseSensitive = False
                Else
                    If CInt(non_dtCrawl.Rows(i)("casesensitive")) = 0 Then
                        non_bolCaseSensitive = False
                    Else
                        non_bolCaseSensitive = True
                    End If
                End If

                'Windows_Username
                If IsDBNull(non_dtCrawl.Rows(i)("windows_username")) Then
                    non_strWindowsUsername = ""
                Else
                    non_strWindowsUsername = non_dtCrawl.Rows(i)("windows_username")
                End If

                'Windows_Password
                If IsDBNull(non_dtCrawl.Rows(i)("windows_password")) Then
                    non_strWindowsPassword = ""
                Else
                    non_strWindowsPassword = non_dtCrawl.Rows(i)("windows_password")
                End If

                ' Windows Domain
                If IsDBNull(non_dtCrawl.Rows(i)("windows_domain")) Then
                    non_strWindows_Domain = ""
                Else
                    non_strWindows_Domain = non_dtCrawl.Rows(i)("windows_domain")
                End If

                'Windows Auth
                If IsDBNull(non_dtCrawl.Rows(i)("windowsauth")) Then
                    non_bolWindowsAuth = False
                Else
                    If (CInt(non_dtCrawl.Rows(i)("windowsauth")) = 0) Then
                        non_bolWindowsAuth = False
                    Else
                        non_bolWindowsAuth = True
                    End If
                End If

                If IsDBNull(non_dtCrawl.Rows(i)("googleanalytics")) Then
                    non_bolGoogleAnalytics = False
                Else
                    If (CInt(non_dtCrawl.Rows(i)("googleanalytics")) = 0) Then
                        non_bolGoogleAnalytics = False
                    Else
                        non_bolGoogleAnalytics = True
                    End If
                End If

                ' recid identifies the site to the robots reader, the crawler and the link sync.
                intUniqueID = non_dtCrawl.Rows(i)("recid")


                ' Check if user wants to use a robot.txt
                Dim o_robots As New clsRobots(non_strRootSite, "robots.txt", intUniqueID, non_strWindowsUsername, non_strWindowsPassword, non_strWindows_Domain, non_bolWindowsAuth)
                ' Robot errors reach the display through the same OnDisplay forwarder as crawler
                ' messages.
                AddHandler o_robots.DisplayURL, AddressOf OnDisplay

                ' Returns an empty string when the site's userobots setting is not 1; otherwise it
                ' returns the Disallow paths of the * group joined by commas, e.g.
                ' "/private/,/tmp/".
                non_strRobotsString = o_robots.LoadRobots()


                ' The same crawler object is reused for each site, so it is reset before every
                ' crawl.
                objCrawler.CrawlReset()


                ' Now crawl
                objCrawler.Crawl(non_strRootPage, non_strRootSite, non_strExtensions, non_strDirectories, non_strDoNotProcess, non_strRobotsString, non_intCrawlInterval, intUniqueID, non_intExtractStart, non_intExtractLength, non_strMetaTagMapping, non_bolCaseSensitive, non_strWindowsUsername, non_strWindowsPassword, non_strWindows_Domain, non_bolWindowsAuth, non_bolGoogleAnalytics)

                Dim o_syncLinks As New clsLinks()
                ' At the end of the transaction, we need to delete out the links table for that site and put in the extracted links 
                o_syncLinks.Sync(intUniqueID)

            Next
        Else
            If loggingState = "true" Then
                Dim o_log As New clsLogTable
                o_log.AddToTable("Error in getting configuration [clsWorkerCrawler, doTask]", strerror)
                Dim o_logfile As New clsLogToTextFile
                o_logfile.AddText("Error in getting configuration [clsWorkerCrawler, doTask] " & strerror & vbCrLf, CurDir() & "\error_" & m_intSite_id & ".txt")
            End If
        End If

        ' Second stage: only sites with active = 1 get an XML map, even though sites with only
        ' activehtmlsitemap were also crawled above.
        If (m_intSite_id = 0) Then
            non_strSQL = " SELECT recid FROM tblDefineSite WHERE active = 1 "
        Else
            non_strSQL = " SELECT recid FROM tblDefineSite WHERE active = 1 AND recid = " & m_intSite_id
        End If
        non_dtCrawl.Rows.Clear()
        ' Reset so that a failure in an earlier stage does not stop this one; each stage stands on
        ' its own query.
        strerror = ""
        non_dtCrawl = dbHelper.DataTable(non_strSQL)
        strerror = dbHelper.errorMessage

        If strerror = "" Then
            ' Loop through all of the records and create the xml site maps
            For i = 0 To non_dtCrawl.Rows.Count - 1

                ' Existing XML files for the site are removed right before its new map is built.
                non_o_ftp.DeleteXMLFilesInTable(non_dtCrawl.Rows(i)("recid"))
                xmlSiteMap.CreateXMLSiteMap(non_dtCrawl.Rows(i)("recid"))

            Next
        Else
            If loggingState = "true" Then
                Dim o_log As New clsLogTable
                o_log.AddToTable("Error in getting configuration [clsWorkerCrawler, doTask]", strerror)
                Dim o_logfile As New clsLogToTextFile
                o_logfile.AddText("Error in getting configuration [clsWorkerCrawler, doTask] " & strerror & vbCrLf, CurDir() & "\error_" & m_intSite_id & ".txt")
            End If
        End If

        ' Third stage: HTML maps for sites with activehtmlsitemap = 1, run whether or not the XML
        ' stage succeeded.
        If (m_intSite_id = 0) Then
            non_strSQL = " SELECT recid FROM tblDefineSite WHERE activehtmlsitemap = 1 "
        Else
            non_strSQL = " SELECT recid FROM tblDefineSite WHERE activehtmlsitemap = 1 AND recid = " & m_intSite_id
        End If
        non_dtCrawl.Rows.Clear()
        strerror = ""
        non_dtCrawl = dbHelper.DataTable(non_strSQL)
        strerror = dbHelper.errorMessage

        If strerror = "" Then
            ' Loop through all of the records and create the html site maps
            For i = 0 To non_dtCrawl.Rows.Count - 1

                ' HTML files are cleared for the site before its HTML map is rebuilt.
                non_o_ftp.DeleteHTMLFilesInTable(non_dtCrawl.Rows(i)("recid"))
                htmlSiteMap.CreateHTMLSiteMap(non_dtCrawl.Rows(i)("recid"))

            Next
        Else
            If loggingState = "true" Then
                Dim o_log As New clsLogTable
                o_log.AddToTable("Error in getting configuration [clsWorkerCrawler, doTask]", strerror)
                Dim o_logfile As New clsLogToTextFile
                o_logfile.AddText("Error in getting configuration [clsWorkerCrawler, doTask] " & strerror & vbCrLf, CurDir() & "\error_" & m_intSite_id & ".txt")
            End If
        End If

        RaiseEvent ThreadComplete()


    End Sub

    ''' <summary>
    ''' Each builder's DisplayURL is bound by Handles to its own forwarder, and the robots reader is
    ''' bound to this one with AddHandler. All of them pass the text and state unchanged to
    ''' OnDisplayWorker.
    ''' </summary>
    Private Sub OnDisplay(ByVal url As String, ByVal state As Boolean) Handles objCrawler.DisplayURL
        RaiseEvent OnDisplayWorker(url, state)
    End Sub

    Private Sub OnDisplay1(ByVal url As String, ByVal state As Boolean) Handles htmlSiteMap.DisplayURL
        RaiseEvent OnDisplayWorker(url, state)
    End Sub

    Private Sub onDisplay2(ByVal url As String, ByVal state As Boolean) Handles xmlSiteMap.DisplayURL
        RaiseEvent OnDisplayWorker(url, state)
    End Sub

End Class
