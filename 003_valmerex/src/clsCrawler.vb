Imports System.Text.RegularExpressions
Imports System.Text
Imports System.Configuration

Public Class clsCrawler

    ''' <summary>
    ''' state is False for fetch errors and True otherwise.
    ''' </summary>
    Public Event DisplayURL(ByVal url As String, ByVal state As Boolean)
    Private m_strRootPage As String
    Private m_strSiteRoot As String
    Private m_strSiteBaseRoot As String
    Private m_strError As String = ""
    Private m_strExcludeFileExt As String
    Private m_strArrExcludeFileExt() As String
    Private m_strCompleteLinks As String = "" ' strings with all the links found in them separated by |
    Private m_strPageURLs As String = "" ' strings with all pages found separated by |
    Private m_strDirExclude As String = ""
    Private m_strRobotsDisallow As String
    Private m_strArrDirExclude() As String
    Private m_strFileExclude As String
    Private m_strArrFileExclude() As String
    Private m_strConnect As String
    Protected m_links As New clsLinksSiteMap
    ''' <summary>
    ''' Keyed by the exact URL string and cleared only by CrawlReset.
    ''' </summary>
    Protected m_LinksHash As New Hashtable(300) 'list of pages found
    Protected m_bolStop As Boolean = False
    Protected m_intCount As Integer = 0
    Protected m_intCrawlInterval As Integer
    Protected m_intSite_Id As Integer
    Protected m_strMetaName As String
    Private m_intLengthOfExtract As Integer
    Private m_intStartOfExtract As Integer 'start the extract at 0, or from fixed length of characters, or after x words
    Private m_bolCaseSensitive As Boolean
    Private loggingText As New clsLogToTextFile
    Private m_strWindows_Username As String
    Private m_strWindows_Password As String
    Private m_strWindows_Domain As String
    Private m_bolWindowsAuth As Boolean
    Private m_bolGoogleAnalytics As Boolean

    Public Sub New()
        m_strConnect = globals.databaseConnection
    End Sub

    ' reset stuff before starting a new crawl
    Public Sub CrawlReset()
        m_LinksHash.Clear()
        m_strCompleteLinks = ""
        m_strPageURLs = ""
    End Sub

    ''' <summary>
    ''' Does not call CrawlReset, so pages and links remembered from an earlier crawl on this
    ''' instance are skipped unless CrawlReset runs first. After the crawl it logs the stored page
    ''' count, calls UpdateLastCrawl and, when enabled, emails the log and error files.
    ''' </summary>
    Public Sub Crawl(ByVal in_strPage As String, ByVal in_strSiteRoot As String, ByVal in_strExcludeFileExtensions As String, ByVal in_strExcludeDirectories As String, ByVal in_strExcludedFiles As String, ByVal in_strRobotsDisallow As String, ByVal in_intCrawlInterval As Integer, ByVal in_intSite_id As Integer, ByVal in_intStartOfExtract As Integer, ByVal in_intLengthOfExtract As Integer, ByVal in_strMetaName As String, ByVal in_bolCaseSensitive As Boolean, ByVal in_windows_username As String, ByVal in_windows_password As String, ByVal in_windows_domain As String, ByVal in_WindowsAuth As Boolean, ByVal in_GoogleAnalytics As Boolean)
        m_strWindows_Username = in_windows_username
        m_strWindows_Password = in_windows_password
        m_strWindows_Domain = in_windows_domain
        m_bolWindowsAuth = in_WindowsAuth
        m_bolGoogleAnalytics = in_GoogleAnalytics
        m_intSite_Id = in_intSite_id
        ' Only the exact lowercase value "true" enables table logging.
        If globals.loggingState = "true" Then
            Dim objLogTable As New clsLogTable
            objLogTable.AddToTable("Crawling Started [clsCrawler, Crawl]", "Crawling : " & in_strSiteRoot)
        End If
        ' Log files are named per site id under the current directory, e.g. site 7 uses
        ' logging_7.txt and error_7.txt.
        loggingText.Start(CurDir() & "\logging_" & in_intSite_id & ".txt")
        loggingText.Start(CurDir() & "\error_" & in_intSite_id & ".txt")
        ' A missing key returns Nothing, which is not "true", so full-text logging stays off.
        If ConfigurationManager.AppSettings("pg_fulltextlogging") = "true" Then
            loggingText.AddText("================================================================" & vbCrLf & vbCrLf, CurDir() & "\logging_" & in_intSite_id & ".txt")
            loggingText.AddText("***** Begin crawling site: " & in_strSiteRoot & " ***** " & CStr(Now), CurDir() & "\logging_" & in_intSite_id & ".txt")

            loggingText.AddText("================================================================" & vbCrLf & vbCrLf, CurDir() & "\error_" & in_intSite_id & ".txt")
            loggingText.AddText("***** Begin crawling site: " & in_strSiteRoot & " ***** " & CStr(Now) & vbCrLf & vbCrLf, CurDir() & "\error_" & in_intSite_id & ".txt")

        End If

        m_bolCaseSensitive = in_bolCaseSensitive
        m_strRootPage = in_strPage
        m_strSiteRoot = in_strSiteRoot
        m_strExcludeFileExt = in_strExcludeFileExtensions
        m_strDirExclude = in_strExcludeDirectories
        m_strFileExclude = in_strExcludedFiles
        m_intLengthOfExtract = in_intLengthOfExtract
        m_intStartOfExtract = in_intStartOfExtract
        m_strMetaName = in_strMetaName
        m_strConnect = globals.databaseConnection
        m_strRobotsDisallow = in_strRobotsDisallow
        'exclude directories
        m_strDirExclude = Regex.Replace(m_strDirExclude, "\r?\n", ",")
        ' Robots disallow entries are appended to the excluded directories and matched the same
        ' way in getLinks.
        If m_strRobotsDisallow <> "" Then
            If m_strDirExclude <> "" Then
                m_strDirExclude = m_strDirExclude & "," & m_strRobotsDisallow
            Else
                m_strDirExclude = m_strRobotsDisallow
            End If
        End If
        m_strArrDirExclude = Split(m_strDirExclude, ",")
        'exclude individual file
        m_strFileExclude = Regex.Replace(m_strFileExclude, "\r?\n", ",")
        m_strArrFileExclude = Split(m_strFileExclude, ",")
        'exclude file extensions
        m_strExcludeFileExt = Regex.Replace(m_strExcludeFileExt, "\r?\n", " ") ' seperate the text boxes return to just 32
        m_strExcludeFileExt = Trim(m_strExcludeFileExt) ' get rid of extra spaces at beg and end
        ' Example: " pdf   doc xls " becomes ".pdf .doc .xls" and splits into three entries.
        m_strExcludeFileExt = Regex.Replace(m_strExcludeFileExt, "\s{1,}", " ") ' turn any group of spaces to a single space
        m_strExcludeFileExt = "." & Replace(m_strExcludeFileExt, " ", " .")
        m_strArrExcludeFileExt = Split(m_strExcludeFileExt, " ")

        ' link crawl delay time
        m_intCrawlInterval = in_intCrawlInterval

        ' Watch out for blank start directory
        m_strSiteBaseRoot = makeSiteBaseRoot(m_strRootPage, m_strSiteRoot)

        ' The start page is passed as its own referrer.
        SearchPages(m_strRootPage, m_strRootPage, m_strMetaName, m_intSite_Id) ' begin start at the site root down  if root given for start

        RaiseEvent DisplayURL("Crawling Finished for " & m_strRootPage & " - please wait while files are created and saved", True)
        RaiseEvent DisplayURL(" ", True)
        If globals.loggingState = "true" Then
            Dim objLogTable As New clsLogTable
            objLogTable.AddToTable("Crawling finished [clrCrawler, Crawl]", "Crawling Finished for " & m_strRootPage)
        End If
        If ConfigurationManager.AppSettings("pg_fulltextlogging") = "true" Then
            loggingText.AddText(vbCrLf & vbCrLf & "***** End crawling site: " & in_strSiteRoot & " ***** " & vbCrLf & vbCrLf, CurDir() & "\logging_" & in_intSite_id & ".txt")
        End If
        Dim strSql As String
        Dim dtCountNumberOfPages As DataTable
        Dim strErrMsg As String
        Dim intCount As Integer
        ' Counts distinct URLs stored for this site. The summary is logged only when the query
        ' succeeds.
        strSql = " SELECT DISTINCT url FROM tblindex WHERE site_id = " & m_intSite_Id
        dtCountNumberOfPages = dbHelper.DataTable(strSql)
        strErrMsg = dbHelper.errorMessage
        If strErrMsg = "" Then
            intCount = dtCountNumberOfPages.Rows.Count
            If ConfigurationManager.AppSettings("pg_fulltextlogging") = "true" Then
                loggingText.AddText(vbCrLf & "================================================================", CurDir() & "\logging_" & in_intSite_id & ".txt")

                loggingText.AddText(vbCrLf & vbCrLf & "***** Summary " & in_strSiteRoot & " ***** " & vbCrLf & vbCrLf, CurDir() & "\logging_" & in_intSite_id & ".txt")

                loggingText.AddText("***** Number of url " & CStr(intCount) & " ***** " & vbCrLf & vbCrLf, CurDir() & "\logging_" & in_intSite_id & ".txt")

                loggingText.AddText("================================================================ " & CStr(Now), CurDir() & "\logging_" & in_intSite_id & ".txt")
            End If
        End If
        Dim objDefineSite As New clsDefineSite
        objDefineSite.UpdateLastCrawl(m_intSite_Id)
        ' Settings come from the row with recid 1. sendemail must be 1 for anything to be sent.
        strSql = " SELECT smtpservername, smtpusername, smtppassword, fromaddress, " & _
            "toaddress, emailsubject, sendemail, body " & _
            "FROM tblEmail " & _
            "WHERE recid = 1 "
        dtCountNumberOfPages = dbHelper.DataTable(strSql)
        strErrMsg = dbHelper.errorMessage
        Dim strBody As String
        Dim strEmailSubject As String
        Dim strSmtpservername As String
        Dim strSmtpusername As String
        Dim strSmtppassword As String
        Dim strFromaddress As String
        Dim strToaddress As String
        Dim objSendEmail As clsEmail
        If strErrMsg = "" Then
            If CInt(dtCountNumberOfPages.Rows(0).Item("sendemail")) = 1 Then
                strSmtpservername = dtCountNumberOfPages.Rows(0).Item("smtpservername").ToString
                strSmtpusername = dtCountNumberOfPages.Rows(0).Item("smtpusername").ToString
                strSmtppassword = dtCountNumberOfPages.Rows(0).Item("smtppassword").ToString
                strFromaddress = dtCountNumberOfPages.Rows(0).Item("fromaddress").ToString
                strToaddress = dtCountNumberOfPages.Rows(0).Item("toaddress").ToString
                strBody = dtCountNumberOfPages.Rows(0).Item("body").ToString
                strEmailSubject = dtCountNumberOfPages.Rows(0).Item("emailsubject").ToString
                objSendEmail = New clsEmail(strSmtpservername, strSmtpusername, strSmtppassword, strToaddress, strFromaddress, strEmailSubject, "", "", strBody, "", "", CurDir() & "\logging_" & in_intSite_id & ".txt")
                objSendEmail.SendEmail()
                'Send eamil for error file
                Dim objSendEmailError As New clsEmail(strSmtpservername, strSmtpusername, strSmtppassword, strToaddress, strFromaddress, strEmailSubject, "", "", strBody, "", "", CurDir() & "\error_" & in_intSite_id & ".txt")
                objSendEmailError.SendEmail()
            End If
        Else
            ' A failed settings query is recorded only when logging is enabled.
            If globals.loggingState = "true" Then
                Dim objLogTable As New clsLogTable
                objLogTable.AddToTable("Email error [clrCrawler, Crawl]", "Email error " & strErrMsg)
                Dim objLogToTextFile As New clsLogToTextFile
                objLogToTextFile.AddText("Email error [clrCrawler, Crawl] " & strErrMsg & vbCrLf, CurDir() & "\error_" & m_intSite_Id & ".txt")
            End If
        End If

    End Sub

    ' retrieves a page and searches links from it
    Private Sub SearchPages(ByVal pageURL As String, ByVal fromURL As String, ByVal strMetaName As String, ByVal intSite_Id As Integer)
        Dim strDocumentType As String
        Dim bolExclude As Boolean
        Dim strFileExclude As String

        ' delay for next page
        If m_intCrawlInterval > 0 Then System.Threading.Thread.Sleep(m_intCrawlInterval)
        'get the page content
        Dim pagesize As Integer = 0
        Dim errmsg As String = ""
        strDocumentType = ""
        strFileExclude = ""
        bolExclude = False
        Dim objClsGetURL As New clsGetURL(m_strWindows_Username, m_strWindows_Password, m_strWindows_Domain, m_bolWindowsAuth)
        Dim strGoogleAnalyticsCode As String = ""

        'problem with infinite loops has been highlighted
        ' launching sub forever in a loop , rather than terminating
        ' add check to see if page already done and leave if so
        ' should have been done before!
        If m_LinksHash.ContainsKey(pageURL) Then Exit Sub ' go out of routine as already done this page
        m_LinksHash.Add(pageURL, pageURL) 'add to list of pages looked at
        'Event handler
        RaiseEvent DisplayURL("URL: " & pageURL, True)

        'Primary call to get the page
        Dim pageText As String = ""
        'Get the page, if there is an http error it is set, but it stops there,
        'so that PDF or other documents are picked up from the common clsDocumentProcess
        pageText = RemoveComments(objClsGetURL.getPage(pageURL, fromURL, "site map crawler", intSite_Id), pageURL)
        strDocumentType = objClsGetURL.DocumentType
        'flag error
        If objClsGetURL.StatusCode <> Net.HttpStatusCode.OK Then
            pagesize = 0
            errmsg = "Page not found"
        Else
            ' Size is the character count after comments were removed.
            pagesize = Len(pageText)
            errmsg = objClsGetURL.ErrorMessage
        End If

        'look for defined http errors
        If errmsg <> "" Then
            RaiseEvent DisplayURL("Error : " & pageURL & " " & errmsg, False)
            If ConfigurationManager.AppSettings("pg_fulltextlogging") = "true" Then
                loggingText.AddText(vbCrLf & "---------------------------------------", CurDir() & "\logging_" & intSite_Id & ".txt")
                loggingText.AddText("Page grabbed: " & pageURL & " " & errmsg & vbCrLf, CurDir() & "\logging_" & intSite_Id & ".txt")
            End If
        Else
            If ConfigurationManager.AppSettings("pg_fulltextlogging") = "true" Then
                If m_bolGoogleAnalytics Then
                    ' Analytics tags are checked only with full-text logging on, and the result
                    ' goes only into the log line.
                    If strDocumentType <> "OTHER" Then
                        strGoogleAnalyticsCode = googleAnalyticsCode(pageText)
                    End If
                End If
                loggingText.AddText(vbCrLf & "---------------------------------------", CurDir() & "\logging_" & intSite_Id & ".txt")
                loggingText.AddText("Page grabbed: " & pageURL & " (" & CStr(pagesize) & ") " & strGoogleAnalyticsCode & " " & errmsg & vbCrLf, CurDir() & "\logging_" & intSite_Id & ".txt")
            End If
        End If


        'a limit is reachedthe global bolStop = true and we quit looking for links
        ' list of all files with extensions to exclude, created from the dialogform data
        If pagesize > 0 Then

            ' While m_bolStop is True, pages are still fetched and logged but neither saved nor
            ' searched for links.
            If m_bolStop = False Then
                'get the links on the page
                Dim Links() As String = getLinks(pageURL, pageText, m_intSite_Id)

                Dim strPageTitle As String = ""
                Dim strPageMetaDescription As String = ""
                Dim strBodyText As String = ""
                bolExclude = False
                ' Excluded file names match case-sensitively anywhere in the URL.
                For Each strFileExclude In m_strArrFileExclude
                    If strFileExclude <> "" Then
                        If pageURL.Contains(strFileExclude) Then
                            bolExclude = True
                            Exit For
                        End If
                    End If
                Next
                If bolExclude = False Then 'page not excluded
                    'get the page title and body text
                    If strDocumentType = "" Then 'OTHER  contains strings of 'OTHER' or document type such as PDF, WORD, POWERPOINT, EXCEL etc or ""
                        Dim objClsHTML As New clsHTML(pageURL, pageText, strMetaName, m_intSite_Id) 'Gets from HEAD section of document
                        strPageTitle = objClsHTML.getTitle
                        strPageMetaDescription = objClsHTML.GetMetaDescription
                        Dim objClsExtract As New clsExtract(m_intLengthOfExtract, m_intStartOfExtract)
                        strBodyText = objClsExtract.GetExtract(objClsHTML.getBodyLessTags)
                    Else 'could be a PDF, Word, other
                        strPageTitle = objClsGetURL.DocumentTitle 'extracted from document properties , if blank then filename
                        strPageMetaDescription = pageText.Replace(vbCrLf, " ").Trim
                        ' Applies only when the flattened text is longer than start + length + 1.
                        ' The slice is then taken from the raw text, e.g. start 0 and length 200
                        ' give its first 200 characters. The raw text is never shorter than the
                        ' flattened one, so the slice stays within it.
                        If strPageMetaDescription.Length > m_intStartOfExtract + m_intLengthOfExtract + 1 Then strPageMetaDescription = pageText.Substring(m_intStartOfExtract, m_intLengthOfExtract)
                        strBodyText = ""
                    End If
                    Dim strFolder As String
                    'save the infomartion we have for this page
                    strFolder = folder(pageURL) 'gets the folder f
                    m_links.SaveLinks(pageURL, pagesize, m_intSite_Id, strPageTitle, strPageMetaDescription, strBodyText, strFolder)

                    m_links.SaveLinksFolder(strFolder, m_intSite_Id)

                    ' Pages without a title are still saved. The missing title is only logged.
                    If strPageTitle = "" Then
                        If globals.loggingState = "true" Then
                            Dim objLogTable As New clsLogTable
                            objLogTable.AddToTable("No title found in page [clsCrawler, SearchPages]", pageURL)

                            Dim objLogToTextFile As New clsLogToTextFile
                            objLogToTextFile.AddText("No title found in page [clsCrawler, SearchPages] " & pageURL & vbCrLf, CurDir() & "\error_" & m_intSite_Id & ".txt")

                        End If


                    End If
                End If
                ' step through all the new links we foundon this page
                Dim j As Integer = 0
                ' Links are followed depth-first by recursion, so stack depth grows with the
                ' longest chain of newly found links. This loop runs even when the page itself was
                ' excluded by name, so excluded pages are not saved but their links are still
                ' crawled.
                For j = 0 To UBound(Links)
                    ' call ourselves with the new page url we found
                    SearchPages(Links(j), pageURL, strMetaName, intSite_Id)
                Next j
            End If
        Else 'page size = 0
            'no page size, so links not saved through HTML route, PDFs not text pdf say
            ' so save it here
            If strDocumentType = "OTHER" Then
                bolExclude = False
                For Each strFileExclude In m_strArrFileExclude
                    If strFileExclude <> "" Then
                        If pageURL.Contains(strFileExclude) Then
                            bolExclude = True
                            Exit For
                        End If
                    End If
                Next
                If bolExclude = False Then 'page not excluded
                    Dim strFolder As String
                    strFolder = folder(pageURL) 'gets the folder f
                    m_links.SaveLinks(pageURL, 0, m_intSite_Id, pageURL, "", "", strFolder)
                End If
            End If
        End If 'page size= 0

    End Sub

    Public Function getError() As String
        Return m_strError
    End Function

    ' returns all links from a page or blank array if no links are found
    Protected Function getLinks(ByVal pageURL As String, ByVal strPage As String, ByVal intSite_id As Integer) As String()

        'create storage arrays for the links
        Dim emptylist() As String = {}

        ' bulletproof and check for various things
        Dim bolError As Boolean = False
        ' An empty page returns the empty array without searching.
        If strPage = "" Then bolError = True

        ' we are ok to start searching for links now
        Dim leaveNow As Boolean = False
        getLinks = emptylist
        If bolError = False Then
            Dim bolExcludedExtension As Boolean
            Dim i, intLinksCount As Integer
            Dim strThisLink As String
            Dim objReg As Regex
            Dim pages As MatchCollection
            Dim strPageURLs As String ' string with links page, seperated by a pipe
            Dim strCurrentLink As String
            Dim strArrPageURLs() As String
            Dim strCheckedLinks As String
            Dim strThisFile As String
            Dim bolDirExclude As Boolean

            strPageURLs = ""
            strThisLink = ""

            'get all link with regular expressions
            objReg = New Regex("<a(.*?)href(\s*?)=(\s*?)(""|')(.*?)>", RegexOptions.IgnoreCase)
            pages = objReg.Matches(strPage)
            intLinksCount = pages.Count() ' get count of links found
            If intLinksCount > 0 Then
                For i = 0 To intLinksCount - 1
                    strThisLink = extract(pages(i).Value, pageURL) ' extract the link info from the page
                    ' Drops links with "#" anywhere, mailto links and links carrying PHPSESSID,
                    ' plus the empty strings that extract returns for javascript and offsite
                    ' links.
                    If InStr(strThisLink, "#") = 0 And InStr(strThisLink, "mailto:") = 0 And InStr(strThisLink, "PHPSESSID") = 0 AndAlso strThisLink <> "" Then
                        If ConfigurationManager.AppSettings("pg_fulltextlogging") = "true" Then
                            loggingText.AddText("Link found: " & strThisLink, CurDir() & "\logging_" & intSite_id & ".txt")
                        End If

                        ' Any existing "&amp;" is turned back into "&" first so it is not doubled.
                        ' "a.asp?x=1&y=2" and "a.asp?x=1&amp;y=2" both end as "a.asp?x=1&amp;y=2",
                        ' so the duplicate checks see one link.
                        strThisLink = strThisLink.Replace("&amp;", "&")
                        strThisLink = strThisLink.Replace("&", "&amp;")
                        ' Links are joined with "|", so a "|" inside a URL splits it into two
                        ' entries at the Split below.
                        strPageURLs = strPageURLs & "|" & strThisLink
                    End If
                Next
            End If


            If strPageURLs = "" Then
                leaveNow = True

            End If
            ' move 1 pipe in from the left
            strPageURLs = Mid(strPageURLs, 2)

            ' Now exclude any links specified in exclude file ext, dir, exclude files
            If leaveNow = False Then
                ' split all links by the pipe
                strArrPageURLs = Split(Trim(strPageURLs), "|")
                strCheckedLinks = "" ' the checked links, separated by a pipe
                strCurrentLink = ""
                For i = 0 To UBound(strArrPageURLs) ' chgange
                    strCurrentLink = strArrPageURLs.GetValue(i).ToString
                    If strCurrentLink <> "" Then
                        bolExcludedExtension = False
                        'check on different base root
                        'check on different exension file
                        'When add the exclude sub folder  is empty
                        If InStr(strCurrentLink, m_strSiteBaseRoot) = 0 Then
                            bolExcludedExtension = False
                        Else
                            For Each strThisFile In m_strArrExcludeFileExt  ' make sure the thislink not in exclude file extensions, e.g. not .aspx .kml .xls
                                ' Extensions match anywhere in the link, not only at the end, so
                                ' ".asp" also matches ".aspx" and "/x.asp/page". An empty list leaves
                                ' the single entry ".", which is no extension.
                                If Trim(strThisFile) <> "." AndAlso InStr(strCurrentLink, Trim(strThisFile)) > 0 Then
                                    'If does have .asp for example, then we're not interested
                                    bolExcludedExtension = True
                                End If
                            Next
                        End If
                        If bolExcludedExtension = False Then
                            'check if already added to db in this session and if contained within a completedLinks
                            If InStr(strCheckedLinks & "|", "|" & strCurrentLink & "|") = 0 And strCurrentLink <> pageURL And InStr(strCurrentLink, m_strSiteBaseRoot) <> 0 And InStr(strCurrentLink, "javascript:") = 0 And isInCompleted(m_strCompleteLinks, strCurrentLink, m_bolCaseSensitive) = False Then

                                ' directories to exclude so get them out
                                bolDirExclude = False
                                If m_strDirExclude <> "" Then
                                    For Each strThisFile In m_strArrDirExclude
                                        ' exclude directories must be relative from the root; an empty entry
                                        ' (a trailing newline or ",,") excludes nothing
                                        If Trim(strThisFile) <> "" AndAlso InStr(strCurrentLink.ToLower(), Trim(strThisFile).ToLower()) > 0 Then
                                            bolDirExclude = True
                                            Exit For
                                        End If
                                    Next
                                End If
                                If bolDirExclude = False Then
                                    ' Names match case-sensitively as prefixes, so "SID" also
                                    ' removes a parameter such as "SIDE=1".
                                    strCurrentLink = RemoveSession("PHPSESSIONID", strCurrentLink)
                                    strCurrentLink = RemoveSession("SESSIONID", strCurrentLink)
                                    strCurrentLink = RemoveSession("SESSION", strCurrentLink)
                                    strCurrentLink = RemoveSession("PHPSESSID", strCurrentLink)
                                    strCurrentLink = RemoveSession("SID", strCurrentLink)
                                    ' UrlDecode turns %xx escapes back into characters and "+"
                                    ' into a space. The decoded form is the one stored and
                                    ' returned.
                                    strCurrentLink = Web.HttpUtility.UrlDecode(strCurrentLink)
                                    strCheckedLinks = strCheckedLinks & "|" & strCurrentLink
                                    ' add to list of links which have all been discovered on this page
                                    m_strCompleteLinks = m_strCompleteLinks & "|" & strCurrentLink
                                End If

                            End If
                        End If
                    End If ' End if not ""
                Next i
                ', replace 'T the array with the string of good links (i.e. not .aspx etc)
                If strCheckedLinks <> "" Then
                    If Mid(strCheckedLinks, 1, 1) = "|" Then strCheckedLinks = Mid(strCheckedLinks, 2)
                End If
                ' Only a leading pipe is removed. m_strCompleteLinks grows for the whole crawl, so
                ' each isInCompleted search scans every link accepted so far.
                If m_strCompleteLinks <> "" Then
                    If Mid(m_strCompleteLinks, 1, 1) = "|" Then m_strCompleteLinks = Mid(m_strCompleteLinks, 2)

                End If
                If strCheckedLinks <> "" Then
                    getLinks = Split(Trim(strCheckedLinks), "|")
                Else
                    getLinks = emptylist
                End If
            End If
        End If

        If leaveNow = True Then getLinks = emptylist

    End Function

    ' turns href="path/index.asp" into an absolute link
    ' resolves / and ./ and ../ finding the base path on href="../index.asp"
    Private Function extract(ByVal strLink As String, ByVal strThisURL As String) As String
        Dim bolQuote As Boolean
        Dim intMatchesCount As Integer
        Dim strMatchError As String
        Dim strLinkShort As String = ""

        bolQuote = True
        ' Any double-quoted href in the tag text selects double-quote parsing. Only tags with none
        ' are read with single quotes.
        Dim objReg As New Regex("href(\s*?)=(\s*?)("")(.*?)", RegexOptions.IgnoreCase)
        Dim pages As MatchCollection = objReg.Matches(strLink)
        intMatchesCount = pages.Count()

        ' is it in double or single quotes?
        If intMatchesCount > 0 Then
            bolQuote = True
        Else
            bolQuote = False
        End If
        If bolQuote Then
            objReg = New Regex("href(\s*?)=(\s*?)("")(?<xcontent>.*?)("")", RegexOptions.IgnoreCase)
        Else
            objReg = New Regex("href(\s*?)=(\s*?)(')(?<xcontent>.*?)(')", RegexOptions.IgnoreCase)
        End If
        Try
            ' When no quoted value is found, Result throws. The error is logged and strLinkShort
            ' stays empty, which the relative-link branch below turns into the current page's
            ' folder URL.
            strLinkShort = objReg.Match(strLink).Result("${xcontent}")
        Catch ex As Exception
            strMatchError = ex.Message
            If globals.loggingState = "true" Then
                Dim objLogTable As New clsLogTable
                objLogTable.AddToTable("Error in extracting text [clsCrawler, extract]", ex.Message)
                Dim objLogToTextFile As New clsLogToTextFile
                objLogToTextFile.AddText("Error in extracting text [clsCrawler, extract] " & ex.Message & vbCrLf, CurDir() & "\error_" & m_intSite_Id & ".txt")
            End If
        End Try
        'remove and turn relative and other local links into absolute links


        If Mid(strLinkShort, 1, 2) = "./" Then
            strLinkShort = Mid(strLinkShort, 3)
        End If

        ' 2 extensions to anchor (href=) handling - [1] javascript links - these links to not jump to a page
        '                                           [2] links to offsite for example
        If InStr(LCase(strLinkShort), "javascript:") > 0 Then
            extract = ""
        ElseIf InStr(LCase(strLinkShort), "http") = 1 Then
            ' Absolute links, http or https, are kept only when they start with m_strSiteRoot,
            ' compared case-sensitively. All others become "" and are skipped by getLinks.
            If InStr(strLinkShort, m_strSiteRoot) = 1 Then
                extract = RemoveDots(strLinkShort)
            Else
                extract = ""
            End If
        ElseIf Mid(strLinkShort, 1, 1) = "/" Then
            strLinkShort = m_strSiteRoot & strLinkShort
            extract = RemoveDots(strLinkShort)
        ElseIf Mid(LCase(strLinkShort), 1, 4) <> "http" Then

            ' handle relative links
            Dim strBasePath As String
            strBasePath = Mid(strThisURL, 1, InStrRev(strThisURL, "/")) ' gets base path
            strLinkShort = strBasePath & strLinkShort
            extract = RemoveDots(strLinkShort)
        Else ' has http:// in front already
            Return RemoveDots(strLinkShort)
        End If

    End Function

    Private Function RemoveDots(ByVal ref As String) As String

        Dim strPattern As String = "\.\."
        Dim i As Integer

        Dim intCounterCount As Integer
        Dim pages As MatchCollection
        Dim strLink As String = ""

        Dim objReg As New Regex(strPattern)
        pages = objReg.Matches(ref)

        intCounterCount = pages.Count
        ' More than two ".." go through the segment method, once per occurrence. One or two use
        ' the regex method.
        If intCounterCount > 2 Then
            strLink = ref
            For i = 1 To intCounterCount
                strLink = RemoveOneSetOfDots(strLink)
            Next
        Else
            strLink = RemoveDoubleDots(ref)
        End If
        Return strLink
    End Function

    ' removes a clean (at the end) ../ from the ref
    ' passed, this handles most of them at the moment
    Private Function RemoveDoubleDots(ByVal ref As String) As String
        Dim strPattern As String = "\.\./"
        Dim pages As MatchCollection
        Dim intCounterCount As Integer
        Dim objReg As New Regex(strPattern)
        pages = objReg.Matches(ref)
        intCounterCount = pages.Count

        ' loop through removing ..
        While intCounterCount > 0
            ref = Regex.Replace(ref, "\/[^\/]*\/\.\.", "")
            pages = objReg.Matches(ref)
            intCounterCount = pages.Count()
        End While
        Return ref
    End Function

    ' handles links such as /folder/../../../index.asp
    Private Function RemoveOneSetOfDots(ByVal ref As String) As String
        Dim strLinksArray() As String
        Dim intNoOfLinks As Integer

        Dim intLoop As Integer
        Dim intCounterTwo As Integer
        Dim strOutput As String = ""
        Dim intPrev As Integer
        Dim intPrevTwo As Integer

        Try

            strLinksArray = ref.Split("/"c)
            intNoOfLinks = strLinksArray.Length - 1

            ' find first dots ..
            For intLoop = intNoOfLinks To 0 Step -1
                If strLinksArray(intLoop) = ".." Then
                    intPrev = intLoop
                    For intCounterTwo = intLoop To 0 Step -1
                        If strLinksArray(intCounterTwo) <> ".." Then
                            intPrevTwo = intCounterTwo
                            Exit For
                        End If
                    Next
                    Exit For
                End If
            Next

            ' now put it all back together
            For intCounterTwo = 0 To intNoOfLinks
                If (intCounterTwo <> intPrev) And (intCounterTwo <> intPrevTwo) Then
                    strOutput = strOutput & "/" & strLinksArray(intCounterTwo)
                End If
            Next
            If strOutput.Length > 1 Then
                If Mid(strOutput, 1, 1) = "/" Then strOutput = Mid(strOutput, 2)
            End If
        Catch ex As Exception
            ' On any exception the link is returned unchanged.
            strOutput = ref
        End Try
        Return strOutput

    End Function

    ''' <summary>
    ''' Cuts "&amp;name..." or "?name..." up to the next "&amp;" or the end of the string, one
    ''' occurrence of each. E.g. "a.asp?x=1&amp;SID=9&amp;y=2" becomes "a.asp?x=1&amp;y=2", and
    ''' "a.asp?SID=9&amp;y=2" becomes "a.asp&amp;y=2". A match at index 0 is ignored.
    ''' </summary>
    Public Function RemoveSession(ByVal strSessionName As String, ByVal strText As String) As String
        Dim intPos As Integer
        Dim intPos2 As Integer
        Dim strTextB As String
        Dim strTextC As String

        intPos = strText.IndexOf("&amp;" & strSessionName)

        ' try to find SESSION=[SOMETHING]
        If intPos > 0 Then
            intPos2 = strText.IndexOf("&", intPos + 1)

            ' we found a 2nd one so get voer it
            If intPos2 > 0 Then
                strTextB = strText.Substring(0, intPos)
                strTextC = strText.Substring(intPos2)
                strText = strTextB & strTextC
            Else
                strText = strText.Substring(0, intPos)
            End If
        End If

        ' now look for ?PHPSESSIONID=[SOMETHING]
        intPos = strText.IndexOf("?" & strSessionName)

        ' try to find SESSION=[SOMETHING]
        If intPos > 0 Then
            intPos2 = strText.IndexOf("&", intPos + 1)

            ' we found a 2nd one so get voer it
            If intPos2 > 0 Then
                strTextB = strText.Substring(0, intPos)
                strTextC = strText.Substring(intPos2)
                strText = strTextB & strTextC
            Else
                strText = strText.Substring(0, intPos)
            End If
        End If

        Return strText

    End Function

    Protected Function folder(ByVal pageURL As String) As String
        Dim i As Integer
        Dim strFolder As String = ""
        Dim strFile As String = ""
        Dim bolFile As Boolean = False
        'must end with .XXX or be a folder
        ' different formats of links
        ' base file of the site
        ' file  not ending in / (a file) and does not contain a hyphen ?=
        ' file ending in / (a folder)
        ' file ending in /? (a weird session - nto a file, not a folder)
        Try
            ' The base root itself, with or without a trailing slash, gets no folder and falls
            ' through to the group name below.
            If m_strSiteBaseRoot = pageURL & "/" Or m_strSiteBaseRoot = pageURL Then
                strFolder = ""
            ElseIf pageURL.Substring(pageURL.Length - 1, 1) = "/" Or InStr(pageURL, "/?") > 0 Then

                strFolder = getFolder(pageURL)
            Else
                ' deal with files
                strFile = pageURL
                i = strFile.LastIndexOf("/")
                strFile = strFile.Substring(i + 1)
                i = strFile.LastIndexOf(".")
                If i > 0 Then
                    bolFile = True
                    strFolder = getFolder(pageURL)
                    'either its a normal file ending in .ABC or it has .??xyz
                    'so it;s a folder
                Else
                    bolFile = False
                    strFolder = getFolder(pageURL & "/")

                End If
            End If
            If strFolder <> "" Then
                ' "press_releases" becomes "Press releases". Only the first character is
                ' upper-cased.
                strFolder = strFolder.Replace("_", " ") ' remove any underscores and replace with space
                Dim strFirstChar As String = strFolder.Substring(0, 1)
                If strFolder.Length = 1 Then
                    strFolder = strFirstChar.ToUpper
                Else
                    strFolder = strFirstChar.ToUpper & strFolder.Substring(1)
                End If
            End If
        Catch ex As Exception
            strFolder = ""
            If globals.loggingState = "true" Then
                Dim objLogTable As New clsLogTable
                objLogTable.AddToTable("Error in getting folder from pageURL " & pageURL & " [clsCrawler, folder]", ex.Message)
                Dim objLogToTextFile As New clsLogToTextFile
                objLogToTextFile.AddText("Error in getting folder from pageURL " & pageURL & vbCrLf, CurDir() & "\error_" & m_intSite_Id & ".txt")
            End If
        End Try
        'check for blank and replace with a group name for groups
        If strFolder = "" Then
            Dim objOtherFormating As New clsOtherFormating(m_intSite_Id)
            strFolder = objOtherFormating.GroupNameForUnnamedGroups 'gets a folder 'GROUP N'
        End If

        Return strFolder
    End Function

    Private Function getFolder(ByVal pageURL As String) As String
        Dim i As Integer
        Dim strFolder As String = ""
        Dim strOldFolder As String = ""
        Try
            strFolder = pageURL
            i = strFolder.LastIndexOf("/")
            strFolder = strFolder.Substring(0, i)
            i = strFolder.LastIndexOf("/")
            If i = -1 Then
                strOldFolder = strFolder
                Return strOldFolder
            End If
            strFolder = strFolder.Substring(i + 1)
            strOldFolder = strFolder
        Catch ex As Exception
            strOldFolder = ""
        End Try
        Return strOldFolder
    End Function
    ' <!-- --> removeing comments
    Private Function RemoveComments(ByVal text As String, ByVal pageURL As String) As String
        Dim strError As String = ""
        Dim strOutput As String
        Try
            ' Comments are stripped before links are read, so commented-out links are never
            ' followed. "(.|\n)" lets a comment span lines, and the lazy match ends at the first
            ' "-->". On failure, including a Nothing page, "" is returned and the page counts as
            ' size 0.
            strOutput = Regex.Replace(text, "<!--(.|\n)*?-->", "")
            strOutput = Regex.Replace(strOutput, "&nbsp;", " ")
        Catch ex As Exception
            strError = ex.Message
            strOutput = ""
            If globals.loggingState = "true" Then
                Dim objLogTable As New clsLogTable
                objLogTable.AddToTable("Error in removing comment tags <!-- ... --> from web page [clsCrawler, RemoveComments] " & pageURL, ex.Message)
                Dim objLogToTextFile As New clsLogToTextFile
                objLogToTextFile.AddText("Error in removing comment tags <!-- ... --> from web page [clsCrawler, RemoveComments] " & pageURL & " " & ex.Message & vbCrLf, CurDir() & "\error_" & m_intSite_Id & ".txt")
            End If
        End Try
        Return strOutput
    End Function

    ' Check for link already done this crawl
    ' takes the completeLinks in this session and works out if the actual
    ' link has already been visited this page on this website
    Private Function isInCompleted(ByVal completedLinks As String, ByVal test As String, ByVal caseSensitive As Boolean) As Boolean
        isInCompleted = False
        Try
            Dim pages As MatchCollection
            If caseSensitive Then
                ' The link is escaped so "." and "?" match literally. Only a whole entry between
                ' pipes matches, so "a.asp" is not found inside "a.aspx". An exception leaves the
                ' result False.
                Dim objReg As New Regex("(^|\|)" & Regex.Escape(test) & "(\||$)")
                pages = objReg.Matches(completedLinks)
            Else
                Dim objReg As New Regex("(^|\|)" & Regex.Escape(test) & "(\||$)", RegexOptions.IgnoreCase)
                pages = objReg.Matches(completedLinks)
            End If

            Dim linkCount As Integer = pages.Count()
            If linkCount > 0 Then
                isInCompleted = True
            End If
        Catch ex As Exception
            If globals.loggingState = "true" Then
                Dim objLogTable As New clsLogTable
                objLogTable.AddToTable("Error in checking CompletedLink [clsCrawler, IsInCompleted]", ex.Message)
                Dim objLogToTextFile As New clsLogToTextFile
                objLogToTextFile.AddText("Error in checking CompletedLink [clsCrawler, IsInCompleted] " & ex.Message & vbCrLf, CurDir() & "\error_" & m_intSite_Id & ".txt")
            End If
        End Try
    End Function

    Public Function makeSiteBaseRoot(ByVal RootPage As String, ByVal SiteRoot As String) As String
        Dim intPos As Integer
        Dim strSiteBaseRoot As String = ""
        Try
            intPos = InStrRev(RootPage, "/")
            strSiteBaseRoot = Mid(RootPage, 1, intPos)
        Catch ex As Exception
            strSiteBaseRoot = SiteRoot
            If globals.loggingState = "true" Then
                Dim objLogTable As New clsLogTable
                objLogTable.AddToTable("Error in making base site root [clsCrawler, makeSiteBaseRoot]", ex.Message)
                Dim objLogToTextFile As New clsLogToTextFile
                objLogToTextFile.AddText("Error in making base site root [clsCrawler, makeSiteBaseRoot] " & ex.Message & vbCrLf, CurDir() & "\error_" & m_intSite_Id & ".txt")
            End If
        End Try
        Return strSiteBaseRoot
    End Function


    ''' <summary>
    ''' Reports only the first occurrence of each tag. In "_gat._getTracker" each "." is unescaped
    ''' and matches any character, and detection is case-sensitive. Both kinds can appear in one
    ''' result.
    ''' </summary>
    Public Function googleAnalyticsCode(ByVal strBodyText As String) As String
        Dim strMatchError As String
        Dim strCode As String
        Dim bolUrchin As Boolean = False
        Dim bolGA As Boolean = False
        Dim objReg As Regex
        Dim pages As MatchCollection
        Dim intMatchesCount As Integer
        Dim sb As New StringBuilder
        Dim strPattern As String
        'The urchin.js
        'search for pattern of _uacct
        strPattern = "_uacct"
        objReg = New Regex(strPattern)
        pages = objReg.Matches(strBodyText)
        intMatchesCount = pages.Count()
        If intMatchesCount > 0 Then
            bolUrchin = True
        End If
        'search for pattern of _gat._getTracker
        strPattern = "_gat._getTracker"
        objReg = New Regex(strPattern)
        pages = objReg.Matches(strBodyText)
        intMatchesCount = pages.Count()
        If intMatchesCount > 0 Then
            bolGA = True
        End If

        If bolUrchin Then
            ' _uacct = "UA-XXXXXXX-X";
            sb.Append("urchin.js Found ")
            objReg = New Regex("_uacct(?<xcontent>.*?);", RegexOptions.IgnoreCase)
            'get the exact code

            Try
                strCode = objReg.Match(strBodyText).Result("${xcontent}")
                sb.Append(strCode)
            Catch ex As Exception
                strMatchError = ex.Message
            End Try
        End If
        If bolGA Then
            sb.Append("ga.js Found ")
            objReg = New Regex("_gat._getTracker(?<xcontent>.*?);")
            'get the exact code
            Try
                strCode = objReg.Match(strBodyText).Result("${xcontent}")
                ' For _gat._getTracker("abc"); the capture is ("abc"), so removing (" and ")
                ' leaves abc and the result reads "ga.js Found abc".
                strCode = Replace(strCode, "(""", "")
                strCode = Replace(strCode, """)", "")
                sb.Append(strCode)
            Catch ex As Exception
                strMatchError = ex.Message
            End Try
        End If
        'return negative result if nothing found
        If Not bolUrchin And Not bolGA Then
            sb.Append("Google Analyics code not found")
        End If
        Return sb.ToString
    End Function

End Class
