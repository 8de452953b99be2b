' Fetches a URL for indexing and returns its text, using the extension to pick either document
' extraction through clsOtherFileTypes or a plain HTTP read. Windows credentials are given once to
' the constructor, which decrypts the password, and are passed to every download. After getPage,
' callers read DocumentTitle, DocumentType, StatusCode and ErrorMessage, which keep values from
' the latest call that set them. Web pages are decoded with a configured code page and flattened
' to one line. When logging is on, failures go to a table and to a per-site text file.
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Data.OleDb
Imports System.Configuration


Public Class clsGetURL

    Private m_count As Long
    ''' <summary>
    ''' Holds the last exception message from GetTextPage; getPage never clears it, so after a
    ''' success it can still describe an earlier URL.
    ''' </summary>
    Private m_strError As String = ""
    ''' <summary>
    ''' Set to "OTHER" by every document branch of getPage; the web-page branch leaves it unchanged.
    ''' </summary>
    Private doctype As String = ""
    Private m_strTitle As String = ""
    ''' <summary>
    ''' Set to OK by every document branch, even when the download failed. For web pages it holds
    ''' the HTTP status, or 0 after a failure.
    ''' </summary>
    Private m_statusCode As System.Net.HttpStatusCode
    Private m_strWindows_UserName As String
    ''' <summary>
    ''' Stored already decrypted, so every download receives the plain value.
    ''' </summary>
    Private m_strWindows_Password As String
    Private m_strWindows_Domain As String
    Private m_bolWindowsAuth As Boolean

    ''' <summary>
    ''' Decrypts the password once here; later calls pass the decrypted text on to clsOtherFileTypes
    ''' and to NetworkCredential.
    ''' </summary>
    Public Sub New(ByVal windows_username As String, _
                    ByVal windows_password As String, _
                    ByVal windows_domain As String, _
                    ByVal bolWindowsAuth As Boolean)

        m_strWindows_UserName = windows_username
        Dim myPassword As New clsCrypt(windows_password)
        m_strWindows_Password = myPassword.Decrypt()

        m_strWindows_Domain = windows_domain
        m_bolWindowsAuth = bolWindowsAuth

    End Sub


    ''' <summary>
    ''' Returns the extracted text and sets title, type and status as side effects. site_id and
    ''' fromURL matter only on the web-page path, where they name the error log file and the
    ''' referring page in log lines.
    ''' </summary>
    Public Function getPage(ByVal url As String, ByVal fromURL As String, ByVal UserAgent As String, ByVal site_id As Integer) As String

        '---------------------------------------------------------------------------------
        ' this routine checks to see if the url is an office document
        ' if not then it will get the webpage instead
        '---------------------------------------------------------------------------------

        Dim ext As String
        Dim content As String = ""  ' Holds the text content

        ext = ""

        ' check if the extention is for a XL file then get the excel content
        ext = urlExtention(url).ToLower()

        Select Case ext

          ' In this group only .doc passes the content test below, which lists .doc, .xls, .rtf
          ' and .pdf. So .docx, .ppt and the rest return "" and keep only a title.
          Case ".doc", ".docx", ".docm", ".ppt", ".pps", ".pptx", ".pptm", _
               ".potm", ".ppsx", ".ppsm"

                Dim clsOT As New clsOtherFileTypes

                ' extract content from file
                clsOT.DownloadFile(url, UserAgent, ext, m_strWindows_UserName, m_strWindows_Password, m_strWindows_Domain, m_bolWindowsAuth)

                If clsOT.errorMessage = "" Then
                    If (ext = ".doc") Or (ext = ".xls") Or (ext = ".rtf") Or (ext = ".pdf") Then
                        content = clsOT.FileContent()
                    End If

                    m_strTitle = Trim(clsOT.FileTitle())

                    ' A blank title falls back to the URL, so every document gets some title.
                    If m_strTitle = "" Then
                        m_strTitle = url
                    End If
                Else
                    content = ""
                    m_strTitle = url
                End If

                ' The downloaded copy is deleted whether or not extraction succeeded.
                clsOT.DeleteDownloadFile()

                doctype = "OTHER"
                m_statusCode = System.Net.HttpStatusCode.OK

            ' RTF keeps the extracted text, but its title is always the URL.
            Case ".rtf"
                Dim clsOT As New clsOtherFileTypes

                ' extract content from file
                clsOT.DownloadFile(url, UserAgent, ext, m_strWindows_UserName, m_strWindows_Password, m_strWindows_Domain, m_bolWindowsAuth)

                If clsOT.errorMessage = "" Then
                    If (ext = ".doc") Or (ext = ".xls") Or (ext = ".rtf") Or (ext = ".pdf") Then
                        content = clsOT.FileContent()
                    End If


                    m_strTitle = url
                Else
                    content = ""
                    m_strTitle = url
                End If

                clsOT.DeleteDownloadFile()

                doctype = "OTHER"
                m_statusCode = System.Net.HttpStatusCode.OK

          Case ".pdf"

                Dim clsOT As New clsOtherFileTypes

                ' extract content from file
                clsOT.DownloadFile(url, UserAgent, ext, m_strWindows_UserName, m_strWindows_Password, m_strWindows_Domain, m_bolWindowsAuth)

                If clsOT.errorMessage = "" Then
                    ' The PDF title comes from Title(), while the other branches use FileTitle().
                    content = clsOT.FileContent()
                    m_strTitle = Trim(clsOT.Title())

                    If m_strTitle = "" Then
                        m_strTitle = url
                    End If
                Else
                    content = ""
                    m_strTitle = url
                End If

                clsOT.DeleteDownloadFile()

                doctype = "OTHER"
                m_statusCode = System.Net.HttpStatusCode.OK

          ' Spreadsheets always return "" as content. The title is read whether or not the
          ' download reported an error.
          Case ".xls", ".xlsx", ".xlsm", ".exlb"

                Dim clsOT As New clsOtherFileTypes

                ' extract content from file
                clsOT.DownloadFile(url, UserAgent, ext, m_strWindows_UserName, m_strWindows_Password, m_strWindows_Domain, m_bolWindowsAuth)

                content = ""
                m_strTitle = Trim(clsOT.FileTitle())

                If m_strTitle = "" Then
                    m_strTitle = url
                End If

                clsOT.DeleteDownloadFile()

                doctype = "OTHER"
                m_statusCode = System.Net.HttpStatusCode.OK

            ' Every other extension, and a URL with none, is fetched as a web page; this branch
            ' leaves doctype and the title as they were.
            Case Else
                '   default file extentions for web pages

                content = GetTextPage(url, fromURL, UserAgent, site_id)

        End Select

        Return content

    End Function

    ''' <summary>
    ''' Returns the text from the last dot, cut before any "?": "page.asp?id=1" gives ".asp". No
    ''' dot, or a dot only at position 0, gives "". If the last dot is in the host name, the result
    ''' is the rest of the address, which matches no case in getPage.
    ''' </summary>
    Private Function urlExtention(ByVal url As String) As String

        Dim intPos As Integer = 0
        Dim intPos2 As Integer = 0
        Dim strExtention As String = ""

        intPos = url.LastIndexOf(".")

        If intPos > 0 Then
            strExtention = url.Substring(intPos)

        End If

        intPos2 = strExtention.IndexOf("?")
        If intPos2 > 0 Then

            strExtention = strExtention.Substring(0, intPos2)
        End If

        Return strExtention

    End Function

    ''' <summary>
    ''' Returns the page body as one line, or "" on any failure, because retData is assigned only
    ''' after the whole body has been read.
    ''' </summary>
    Private Function GetTextPage(ByVal url As String, ByVal fromURL As String, ByVal UserAgent As String, ByVal site_id As Integer) As String

        'Return value of function is the page contents
        ' Get a stream to the HTML - with encoding checks 

        Dim retData As String = ""
        Dim strStatusDescription As String = ""
        Dim Response As HttpWebResponse = Nothing
        ' A failed request leaves no status from an earlier page of this instance.
        m_statusCode = CType(0, System.Net.HttpStatusCode)

        Try

            ' transform any HTML entities
            Dim objSR As New System.IO.StringWriter
            ' Decodes entities copied from page markup, e.g. a.asp?x=1&amp;y=2 becomes
            ' a.asp?x=1&y=2.
            System.Web.HttpUtility.HtmlDecode(url, objSR)
            url = objSR.ToString()

            Dim Request As HttpWebRequest = WebRequest.Create(url)

            If m_bolWindowsAuth Then
                ' Credentials are sent only when Windows authentication was requested; otherwise
                ' the request goes out without any.
                Request.Credentials = New NetworkCredential(m_strWindows_UserName, m_strWindows_Password, m_strWindows_Domain)
            End If

            Request.UserAgent = UserAgent

            ' GetResponse throws a WebException for 4xx and 5xx replies. Those reach the Catch,
            ' leaving m_statusCode at 0 and strStatusDescription as "".
            Response = Request.GetResponse()

            strStatusDescription = Response.StatusDescription
            m_statusCode = Response.StatusCode

            ' Gets the stream associated with the response.
            Dim receiveStream As Stream = Response.GetResponseStream()

            Dim charset As String = Response.CharacterSet
            Dim sContentEncoding As String = Response.ContentEncoding

            Dim strCodePage As String
            ' When pg_CodePage is missing or empty, code page 1252 is used, since Nothing equals
            ' "" in VB. A non-numeric value makes CType throw, and the Catch logs it like a failed
            ' fetch.
            strCodePage = System.Configuration.ConfigurationManager.AppSettings("pg_CodePage")

            Dim intCodePage As Integer

            If strCodePage = "" Then
                intCodePage = 1252
            Else
                intCodePage = CType(strCodePage, Integer)
            End If


            ' Start of code to determthe encoding test.
            ' Hopefully improves the quality of chareacter for foreign languages 
            Dim objEncoding As Encoding = Encoding.GetEncoding(intCodePage)

            ' The body is always decoded with the configured code page, whatever charset the
            ' server reports.
            Dim curStreamReader As StreamReader = New StreamReader(receiveStream, objEncoding)
            Dim sCharArray As Char() = New [Char](256) {}
            Dim iReadLength As Integer

            'Start reading into our array through the Read method of the StreamReader.
            iReadLength = curStreamReader.Read(sCharArray, 0, 256)
            Dim sData As New StringBuilder(retData, 4096)

            ' Read until reader.read 
            While (iReadLength > 0)
                ' Each pass converts the characters just read, reads the next block of up to 256,
                ' then appends. The last non-empty block is appended before Read returns 0 and
                ' ends the loop.
                Dim strData As [String] = New [String](sCharArray, 0, iReadLength)

                ' print the data to the stream
                iReadLength = curStreamReader.Read(sCharArray, 0, 256)
                sData.Append(strData)

            End While

            ' LF, CR and tab each become one space, so a CRLF line end turns into two spaces and
            ' the text ends up on a single line.
            retData = Replace(sData.ToString(), vbLf, " ")
            retData = Replace(retData, vbCr, " ")
            retData = Replace(retData, vbTab, " ")


            ' End of code to determin the encoding test.

            curStreamReader.Close()

            receiveStream.Close()
            Response.Close()


        Catch ex As Exception
            m_strError = ex.Message
            ' Logging happens only when Globals.loggingState is exactly "true". Each failure is
            ' written both to clsLogTable and to error_<site_id>.txt in the current directory,
            ' with the referring URL added when fromURL is set.
            If Globals.loggingState = "true" Then
                Dim objLog As New clsLogTable()
                If fromURL = "" Then
                    objLog.AddToTable("The requested URL could not be found or was malformed [clsGetURL, getPage]", url & " " & ex.Message)
                    Dim oLog As New clsLogToTextFile()
                    oLog.AddText("The requested URL could not be found or was malformed [clsGetURL, getPage] " & url & " " & ex.Message & " " & strStatusDescription & vbCrLf, CurDir() & "\" & "error_" & site_id & ".txt")
                Else
                    objLog.AddToTable("The requested URL could not be found or was malformed [clsGetURL, getPage]", url & " referenced from URL : " & fromURL & " " & ex.Message)
                    Dim oLog As New clsLogToTextFile()
                    oLog.AddText("The requested URL could not be found or was malformed [clsGetURL, getPage] " & url & " referenced from URL : " & fromURL & " " & ex.Message & " " & strStatusDescription & vbCrLf, CurDir() & "\" & "error_" & site_id & ".txt")
                End If

            End If
        Finally
            ' Closing the response closes its stream too, also when reading failed.
            If Response IsNot Nothing Then Response.Close()
        End Try

        Return retData

    End Function

    ''' <summary>
    ''' Returns m_count as text through VB's implicit Long-to-String conversion.
    ''' </summary>
    Public Function GetFileSize() As String

        Return m_count

    End Function

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return m_strError
        End Get
    End Property

    Public ReadOnly Property DocumentType() As String
        Get
            Return doctype
        End Get
    End Property

    Public ReadOnly Property DocumentTitle() As String
        Get
            Return m_strTitle
        End Get
    End Property

    ''' <summary>
    ''' 0 means GetTextPage got no successful response, either because the request failed or because
    ''' the server replied with an error status.
    ''' </summary>
    Public ReadOnly Property StatusCode() As System.Net.HttpStatusCode
        Get
            Return m_statusCode
        End Get

    End Property

End Class
