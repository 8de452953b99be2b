' Builds the XML sitemap for one site from its tblDefineSite settings row, can upload the
' generated files by FTP, and can notify search engines. CreateXMLSiteMap reads the settings,
' fills in defaults for null or empty values, and hands them to clsCreateFileIndexes, which writes
' the files. It then relays that object's messages through the DisplayURL event. When FTP is
' enabled and the main file passes its size and line checks, it uploads each file name listed for
' the site in tblfilenamesxml. Ping progress from clsPing is re-raised through the same DisplayURL
' event, so callers listen to one event for the whole run.
Option Explicit On
Option Strict On

Imports System.Data
Imports System.Data.SqlClient

Imports System.Web
Imports System.Web.Mail.MailMessage
Imports System.Configuration
Imports System.IO

Public Class clsXMLSiteMap

    ''' <summary>
    ''' The state argument is True for success or progress messages and False for errors.
    ''' </summary>
    Public Event DisplayURL(ByVal url As String, ByVal state As Boolean)

    Private m_strConnect As String 'Database connection
    Private m_intSite_id As Integer 'Site Identifier
    ''' <summary>
    ''' Cleared at the start of each CreateXMLSiteMap call and set only when the output folder is
    ''' missing; read through getError.
    ''' </summary>
    Private m_strError As String = "" 'Main error
    ''' <summary>
    ''' Declared WithEvents so that onDisplay can forward this object's DisplayURL events.
    ''' </summary>
    Private WithEvents pingSearchEngineURLs As New clsPing

    Public Sub New()
        m_strConnect = databaseConnection
    End Sub

    Public Sub CreateXMLSiteMap(ByVal site_id As Integer)

        Dim bolNotifySearchEngines As Boolean
        Dim bolGzip, bolPassive As Boolean
        Dim dtLocalTable As DataTable
        Dim objFTP As New clsFTP
        Dim intCount As Integer
        Dim objSiteTable As DataTable
        Dim sngPriority As Single
        Dim strFileLastMod, strChangefreq As String
        Dim strError As String = ""
        Dim strSql As String
        m_intSite_id = site_id
        ' Reset here so that getError reflects only the current run.
        m_strError = ""

        strSql = " SELECT notify, sitemapfilename, outputfolder, changefrequency, filelastmod, datelastmod, "
        strSql = strSql & "priority, ftpsitemap, host, port, name, pw, remotepath, usepassive, usegzip FROM tblDefineSite "
        ' The settings row is keyed by recid, which holds the site id.
        strSql = strSql & "WHERE recid = " & m_intSite_id
        objSiteTable = dbHelper.DataTable(strSql)
        strError = dbHelper.errorMessage

        If strError = "" Then
            Dim strName, strXMLFilename, strOutputFolder, strSiteMapFilename, strPassword, strHost, strPort, strPath, strPublishDate As String
            Dim intFTPSiteMap As Integer
            Dim strFTPerror As String

            ' Null settings become empty strings so that the later path joins and FTP property
            ' assignments receive plain strings.
            If IsDBNull(objSiteTable.Rows(0)("host")) Then
                strHost = ""
            Else
                strHost = objSiteTable.Rows(0)("host").ToString
            End If
            If IsDBNull(objSiteTable.Rows(0)("port")) Then
                strPort = ""
            Else
                strPort = objSiteTable.Rows(0)("port").ToString
            End If
            If IsDBNull(objSiteTable.Rows(0)("name")) Then
                strName = ""
            Else
                strName = objSiteTable.Rows(0)("name").ToString
            End If
            If IsDBNull(objSiteTable.Rows(0)("pw")) Then
                strPassword = ""
            Else
                strPassword = objSiteTable.Rows(0)("pw").ToString
            End If
            If IsDBNull(objSiteTable.Rows(0)("remotepath")) Then
                strPath = ""
            Else
                strPath = objSiteTable.Rows(0)("remotepath").ToString
            End If
            If IsDBNull(objSiteTable.Rows(0)("outputfolder")) Then
                strOutputFolder = ""
            Else
                strOutputFolder = objSiteTable.Rows(0)("outputfolder").ToString
            End If
            ' An empty output folder falls back to the process's current directory.
            If strOutputFolder = "" Then
                strOutputFolder = CurDir()
            End If
            Dim folder As DirectoryInfo = New DirectoryInfo(strOutputFolder)
            ' A missing folder only records m_strError; generation, upload and pinging still go
            ' ahead.
            If Not folder.Exists Then
                m_strError = "Output folder does not exist"
            End If

            If IsDBNull(objSiteTable.Rows(0)("sitemapfilename")) Then
                strSiteMapFilename = ""
            Else
                strSiteMapFilename = objSiteTable.Rows(0)("sitemapfilename").ToString
            End If
            If strSiteMapFilename = "" Then
                ' For site 12 the default name is xmlsitemap_12.xml.
                strSiteMapFilename = "xmlsitemap_" & m_intSite_id & ".xml"
            End If
            ' Null and empty values are treated alike here: changefrequency becomes "not
            ' specified", and filelastmod below becomes "None".
            If IsDBNull(objSiteTable.Rows(0)("changefrequency")) Then
                strChangefreq = "not specified"
            Else
                If objSiteTable.Rows(0)("changefrequency").ToString = "" Then
                    strChangefreq = "not specified"
                Else
                    strChangefreq = objSiteTable.Rows(0)("changefrequency").ToString
                End If
            End If
            If IsDBNull(objSiteTable.Rows(0)("filelastmod")) Then
                strFileLastMod = "None"
            Else
                If objSiteTable.Rows(0)("filelastmod").ToString = "" Then
                    strFileLastMod = "None"
                Else
                    strFileLastMod = objSiteTable.Rows(0)("filelastmod").ToString
                End If
            End If
            If IsDBNull(objSiteTable.Rows(0)("datelastmod")) Then
                strPublishDate = ""
            Else
                strPublishDate = objSiteTable.Rows(0)("datelastmod").ToString
            End If
            If IsDBNull(objSiteTable.Rows(0)("priority")) Then
                ' With no stored priority the value passed on is 0.8.
                sngPriority = 0.8F
            Else
                sngPriority = CSng(objSiteTable.Rows(0)("priority"))
            End If
            If IsDBNull(objSiteTable.Rows(0)("ftpsitemap")) Then
                intFTPSiteMap = 0
            Else
                intFTPSiteMap = CInt(objSiteTable.Rows(0)("ftpsitemap"))
            End If
            If IsDBNull(objSiteTable.Rows(0)("usepassive")) Then
                bolPassive = False
            Else
                ' Any stored text other than "0" counts as True, so "1" or "True" both turn
                ' passive mode on; usegzip below follows the same rule.
                If objSiteTable.Rows(0)("usepassive").ToString = "0" Then
                    bolPassive = False
                Else
                    bolPassive = True
                End If
            End If
            If IsDBNull(objSiteTable.Rows(0)("usegzip")) Then
                bolGzip = False
            Else
                If objSiteTable.Rows(0)("usegzip").ToString = "0" Then
                    bolGzip = False
                Else
                    bolGzip = True
                End If
            End If

            ' The full path joins the folder and file name with a backslash, so folder out and
            ' file xmlsitemap_12.xml give out\xmlsitemap_12.xml.
            Dim objXMLIndexeCreator As clsCreateFileIndexes = New clsCreateFileIndexes(m_intSite_id, _
                                                                                strOutputFolder & "\" & _
                                                                                strSiteMapFilename, _
                                                                                m_strConnect, _
                                                                                strChangefreq, _
                                                                                strFileLastMod, _
                                                                                strPublishDate, _
                                                                                sngPriority, _
                                                                                bolGzip)

            objXMLIndexeCreator.SaveXML()                   ' Save the xml file and creates the parent index files

            ' Each message is raised only when non-empty; the save error is flagged False and the
            ' three creation messages are flagged True.
            If objXMLIndexeCreator.SaveXMLError <> "" Then
                RaiseEvent DisplayURL(objXMLIndexeCreator.SaveXMLError, False)
            End If
            If objXMLIndexeCreator.MessageCreateIndexXML <> "" Then
                RaiseEvent DisplayURL(objXMLIndexeCreator.MessageCreateIndexXML, True)
            End If
            If objXMLIndexeCreator.MessageCreateMultipleXML <> "" Then
                RaiseEvent DisplayURL(objXMLIndexeCreator.MessageCreateMultipleXML, True)
            End If
            If objXMLIndexeCreator.MessageCreateSingleXML <> "" Then
                RaiseEvent DisplayURL(objXMLIndexeCreator.MessageCreateSingleXML, True)
            End If

            ' Upload runs only when ftpsitemap is exactly 1 and SaveXML reported no error.
            If intFTPSiteMap = 1 And objXMLIndexeCreator.SaveXMLError = "" Then

                Dim bolWithinLimits As Boolean = True
                ' Only the main sitemap file is checked. Both checks run so that both failures can
                ' be logged, and either failure stops every upload for this run.
                Dim objSizeCheck As New clsCheckFile(strOutputFolder & "\" & strSiteMapFilename)
                If Not objSizeCheck.isFileSize Then
                    bolWithinLimits = False
                    If loggingState = "true" Then
                        Dim objLogTable As New clsLogTable
                        objLogTable.AddToTable("Error - File size is more than 10Mbytes, FTP aborted ", strOutputFolder & "\" & strSiteMapFilename)
                        Dim objLogger As New clsLogToTextFile
                        objLogger.AddText("Error - File size is more than 10Mbytes, FTP aborted " & strOutputFolder & "\" & strSiteMapFilename & ControlChars.NewLine, CurDir() & "\error_" & m_intSite_id & ".txt")
                    End If
                End If
                If Not objSizeCheck.isNoOfLines Then
                    bolWithinLimits = False
                    If loggingState = "true" Then
                        Dim objLogTable As New clsLogTable
                        objLogTable.AddToTable("Error - Number of lines is more than 50,000, FTP aborted", strOutputFolder & "\" & strSiteMapFilename)
                        Dim objLogger As New clsLogToTextFile
                        objLogger.AddText("Error - Number of lines is more than 50,000, FTP aborted " & strOutputFolder & "\" & strSiteMapFilename & ControlChars.NewLine, CurDir() & "\error_" & m_intSite_id & ".txt")
                    End If
                End If
                If bolWithinLimits Then

                    '------------------------------------------------------------------------------------
                    strSql = " SELECT filename FROM tblfilenamesxml WHERE site_id = " & m_intSite_id
                    ' The files to upload are the names recorded for this site in tblfilenamesxml,
                    ' which may list several files.
                    dtLocalTable = dbHelper.DataTable(strSql)
                    If dtLocalTable.Rows.Count > 0 Then
                        For intCount = 0 To (dtLocalTable.Rows.Count - 1)
                            ' Set up the FTP connection, including passive mode
                            objFTP.ftpHost = strHost
                            ' The same objFTP instance is reused, and its connection settings are
                            ' assigned again on every pass of the loop.
                            objFTP.ftpPort = strPort
                            objFTP.HostDirectory = strPath
                            objFTP.Username = strName
                            objFTP.Password = strPassword
                            objFTP.PassiveMode = bolPassive
                            objFTP.BandWidthReduction = 100

                            'The following code sorts a small but annoying
                            'bug where a blank file name causes havic
                            If IsDBNull(dtLocalTable.Rows(intCount)("filename")) Then
                                strXMLFilename = ""
                            Else
                                strXMLFilename = dtLocalTable.Rows(intCount)("filename").ToString
                            End If
                            ' A null or blank name becomes an error for that row only, and the
                            ' loop moves on to the next file.
                            If strXMLFilename = "" Then
                                strFTPerror = "no local filename found"
                            Else
                                objFTP.FullLocalFilename = strXMLFilename

                                ' UploadFile's return value is treated as an error message, where
                                ' an empty string means the upload succeeded.
                                strFTPerror = objFTP.UploadFile()
                            End If
                            If strFTPerror = "" Then
                                RaiseEvent DisplayURL("Site map uploaded with no errors : " & strXMLFilename, True)
                                If loggingState = "true" Then
                                    Dim objLogTable As New clsLogTable
                                    objLogTable.AddToTable("Site map uploaded with no errors ", strXMLFilename)
                                End If
                                Dim objDefineSite As New clsDefineSite
                                ' The last-FTP record is updated once per successfully uploaded
                                ' file, not once per run.
                                objDefineSite.UpdateLastFTP(m_intSite_id)
                            Else
                                RaiseEvent DisplayURL("Error - Site map upload : " & strFTPerror & " " & strXMLFilename, False)
                                If loggingState = "true" Then
                                    Dim objLogTable As New clsLogTable
                                    objLogTable.AddToTable("Error - Site map upload", strFTPerror & " " & strXMLFilename)
                                End If
                            End If
                        Next
                    End If
                End If
            End If

            ' The notify flag is read whatever the FTP outcome and even when the output folder was
            ' missing.
            bolNotifySearchEngines = CBool(objSiteTable.Rows(0)("notify"))
            If bolNotifySearchEngines Then
                PingSearchEngines(m_intSite_id)
                RaiseEvent DisplayURL("Search engines notified", True)
                If loggingState = "true" Then
                    Dim objLogTable As New clsLogTable
                    objLogTable.AddToTable("Search engines notified", "For site : " & m_intSite_id)
                End If
                ' Full-text logging is controlled by the pg_fulltextlogging app setting rather
                ' than loggingState, and writes to logging_<site id>.txt.
                Dim objLogger As New clsLogToTextFile
                If ConfigurationManager.AppSettings("pg_fulltextlogging") = "true" Then
                    objLogger.AddText("Search engines notified for site " & m_intSite_id, CurDir() & "\logging_" & m_intSite_id & ".txt")
                End If
                Dim objDefineSite As New clsDefineSite
                ' The last-ping record is updated after PingAll returns and the "Search engines
                ' notified" message has been raised.
                objDefineSite.UpdateLastPing(m_intSite_id)
            End If
        Else        ' Else some error
            ' When the settings query fails, nothing is generated, uploaded or pinged; the error
            ' is only logged, and only when logging is on.
            If loggingState = "true" Then
                Dim objLogTable As New clsLogTable
                objLogTable.AddToTable("Error in creating site map [clsCrawler, CreateSiteMap]", strError)
                Dim objLogger As New clsLogToTextFile
                objLogger.AddText("Error in creating site map [clsCrawler, CreateSiteMap] " & strError & ControlChars.NewLine, CurDir() & "\error_" & m_intSite_id & ".txt")
            End If
        End If

    End Sub

    Private Sub PingSearchEngines(ByVal site_id As Integer)
        ' Messages produced during PingAll arrive through pingSearchEngineURLs' DisplayURL event
        ' and are relayed by onDisplay.
        pingSearchEngineURLs.PingAll(site_id)
    End Sub

    Private Sub onDisplay(ByVal url As String, ByVal state As Boolean) Handles pingSearchEngineURLs.DisplayURL
        ' Re-raises each ping message unchanged, so subscribers to this class also see clsPing's
        ' progress.
        RaiseEvent DisplayURL(url, state)
    End Sub

    ''' <summary>
    ''' Reports only the missing-folder error; save, upload and ping problems surface through
    ''' DisplayURL and the logs instead.
    ''' </summary>
    Public Function getError() As String
        Return m_strError
    End Function
End Class
