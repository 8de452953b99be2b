' Records per-site XML and HTML file names in two database tables, and uploads one local file to
' an FTP server. Callers set the connection properties first, then call UploadFile or CheckLogin.
' Both methods build the target address from host, port and directory, rewrite the host and
' directory properties in place, and log in with the decrypted password and an optional domain.
' UploadFile streams the file in chunks of up to 4096 bytes, optionally pausing between chunks,
' and returns "" on success or a message on failure. CheckLogin tests the settings by requesting a
' directory listing.
Imports System.IO
Imports System.Net
Imports System.Web.Mail
Imports System.Data.OleDb
Imports System.Configuration

Public Class clsFTP


    ''' <summary>
    ''' Holds the host name as set; UploadFile and CheckLogin strip one trailing slash from it in
    ''' place, so the property reads back changed after either call.
    ''' </summary>
    Private m_strftpHost As String
    ''' <summary>
    ''' Port text is placed between a colon and the path when the address is built; it is neither
    ''' checked nor converted.
    ''' </summary>
    Private m_strftpPort As String
    ''' <summary>
    ''' Both network methods rewrite this to start and end with a slash, so "out" reads back as
    ''' "/out/" afterwards. Empty or Nothing means the server root, because VB compares Nothing
    ''' equal to "".
    ''' </summary>
    Private m_strHostDirectory As String
    Private m_strUsername As String
    Private m_strPassword As String
    ''' <summary>
    ''' When this is empty or Nothing, credentials are built without a domain.
    ''' </summary>
    Private m_strDomain As String
    Private m_bolPassiveMode As Boolean
    ''' <summary>
    ''' Milliseconds to sleep after each chunk read during an upload; zero or a negative value means
    ''' no pause.
    ''' </summary>
    Private m_intBandWidthReduction As Integer
    Private m_strFullLocalFilename As String
    ''' <summary>
    ''' Each database method overwrites this with dbHelper.errorMessage after every statement; the
    ''' FTP methods write it only when they fail.
    ''' </summary>
    Private m_strError As String

    ''' <summary>
    ''' Adds one row linking a site to an XML file name. Single quotes are doubled so the name stays
    ''' inside its SQL literal: O'Neil.xml is sent as 'O''Neil.xml'. The site id is an Integer, so
    ''' it is concatenated as digits.
    ''' </summary>
    Public Sub SaveXMLFilesToTable(ByVal site_id As Integer, ByVal filename As String)

        Dim strSQL As String = " INSERT INTO tblfilenamesxml (site_id, filename) VALUES (" & site_id & ", '" & Replace(filename, "'", "''") & "') "
        dbHelper.ExecuteSQL(strSQL)
        m_strError = dbHelper.errorMessage

    End Sub

    ''' <summary>
    ''' HTML counterpart of SaveXMLFilesToTable, writing to tblfilenameshtml with the same quoting.
    ''' </summary>
    Public Sub SaveHTMLFilesToTable(ByVal site_id As Integer, ByVal filename As String)

        Dim strSQL As String = " INSERT INTO tblfilenameshtml (site_id, filename) VALUES (" & site_id & ", '" & Replace(filename, "'", "''") & "') "
        dbHelper.ExecuteSQL(strSQL)
        m_strError = dbHelper.errorMessage

    End Sub

    ''' <summary>
    ''' Removes every HTML file-name row for the site.
    ''' </summary>
    Public Sub DeleteHTMLFilesInTable(ByVal site_id As Integer)
        Dim sql As String = " DELETE FROM tblfilenameshtml WHERE site_id =  " & site_id
        dbHelper.ExecuteSQL(sql)
        m_strError = dbHelper.errorMessage

    End Sub

    ''' <summary>
    ''' XML counterpart, clearing the site's rows in tblfilenamesxml.
    ''' </summary>
    Public Sub DeleteXMLFilesInTable(ByVal site_id As Integer)
        Dim sql As String = " DELETE FROM tblfilenamesxml WHERE site_id =  " & site_id
        dbHelper.ExecuteSQL(sql)
        m_strError = dbHelper.errorMessage

    End Sub

    Public Property ftpHost() As String
        Get
            Return m_strftpHost
        End Get
        Set(ByVal Value As String)
            m_strftpHost = Value
        End Set
    End Property

    Public Property ftpPort() As String
        Get
            Return m_strftpPort
        End Get
        Set(ByVal Value As String)
            m_strftpPort = Value
        End Set
    End Property

    Public Property HostDirectory() As String
        Get
            Return m_strHostDirectory
        End Get
        Set(ByVal Value As String)
            m_strHostDirectory = Value
        End Set
    End Property


    Public Property Username() As String
        Get
            Return m_strUsername
        End Get
        Set(ByVal Value As String)
            m_strUsername = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores its value unchanged, while the getter passes the stored value through
    ''' clsCrypt's Decrypt on every read. A value read here and set back therefore replaces the
    ''' stored form with the decrypted text.
    ''' </summary>
    Public Property Password() As String
        Get
            Dim myPassword As New clsCrypt(m_strPassword)
            Return myPassword.Decrypt()
        End Get
        Set(ByVal Value As String)
            m_strPassword = Value
        End Set
    End Property

    Public Property Domain() As String
        Get
            Return m_strDomain
        End Get
        Set(ByVal Value As String)
            m_strDomain = Value
        End Set
    End Property

    Public Property PassiveMode() As Boolean
        Get
            Return m_bolPassiveMode
        End Get
        Set(ByVal Value As Boolean)
            m_bolPassiveMode = Value
        End Set
    End Property

    Public Property BandWidthReduction() As Integer
        Get
            Return m_intBandWidthReduction
        End Get
        Set(ByVal Value As Integer)
            m_intBandWidthReduction = Value
        End Set
    End Property

    Public Property FullLocalFilename() As String
        Get
            Return m_strFullLocalFilename
        End Get
        Set(ByVal Value As String)
            m_strFullLocalFilename = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return m_strError
        End Get
    End Property


    ''' <summary>
    ''' Sends FullLocalFilename to the server under its bare file name. The configuration checks at
    ''' the top return a message without setting ErrorMessage, so callers should test the return
    ''' value.
    ''' </summary>
    Public Function UploadFile() As String

        Dim strErr As String
        Dim strRemoteFilename As String = ""
        Dim strLocalFilename As String
        Dim url As String

        Dim fStream As FileStream

        '  its a full filename
        Try

            ' Nothing is tested before Length, because calling Length on Nothing would throw.
            If FullLocalFilename Is Nothing Then
                strErr = "FTP configuration error - local filename is empty"
                Return strErr
            End If

            If FullLocalFilename.Length() = 0 Then
                strErr = "FTP configuration error - local filename is zero length"
                Return strErr
            End If

            If ftpHost Is Nothing Then
                strErr = "FTP configuration error - ftpHost is empty"
                Return strErr
            End If


            If ftpHost.Length() = 0 Then
                strErr = "FTP configuration error - ftpHost is zero length"
                Return strErr
            End If

            strLocalFilename = FullLocalFilename

            '-------------
            If ftpHost.Substring(ftpHost.Length() - 1, 1) = "/" Then
                ' Only one trailing slash is removed, so "myhost/" becomes "myhost" and no slash
                ' lands before the port colon.
                ftpHost = ftpHost.Substring(0, ftpHost.Length() - 1)
            End If

            ' The remote name is the text after the last backslash, so C:\data\a.xml is sent as
            ' a.xml.
            strRemoteFilename = GetLocalFileName(strLocalFilename)

            If (HostDirectory = "") Then
                url = "ftp://" & ftpHost & ":" & ftpPort & "/" & strRemoteFilename
            Else

                ' After these two steps, "out", "/out" and "out/" all become "/out/", and the file
                ' goes to /out/a.xml on the host.
                If HostDirectory.Substring(0, 1) <> "/" Then
                    HostDirectory = "/" + HostDirectory
                End If

                If HostDirectory.Substring(HostDirectory.Length() - 1, 1) <> "/" Then
                    HostDirectory = HostDirectory + "/"
                End If

                url = "ftp://" & ftpHost & ":" & ftpPort & HostDirectory & strRemoteFilename

            End If

            ' Existence is checked before any connection is opened, so a missing file makes no
            ' network call; unlike the checks above, this failure also sets ErrorMessage.
            If File.Exists(strLocalFilename) = False Then
                m_strError = "Local file cannot be found on PC"
                strErr = "Local file cannot be found on PC"
                Return strErr
            End If

            ' The file opens read-only, and the outer Finally closes it on every path, including
            ' the Returns inside the Catch blocks. A locked or unreadable file throws here and is
            ' caught by the outermost Catch.
            fStream = New FileStream(strLocalFilename, FileMode.Open, FileAccess.Read)

            Dim Content() As [Byte]
            Dim readVal As Long ' Holds # of bytes read in
            Dim bufferSize As Integer

            Try
                Dim reqUpload As FtpWebRequest
                Dim requestStream As Stream
                ' A malformed address makes the Uri constructor throw; the next Catch out reports
                ' it as "FTP Upload error".
                Dim u As Uri = New Uri(url)

                Dim resp As WebResponse

                reqUpload = CType(WebRequest.Create(u), FtpWebRequest)

                reqUpload.Method = WebRequestMethods.Ftp.UploadFile


                If m_strDomain = "" Then
                    reqUpload.Credentials = New NetworkCredential(Username, Password)
                Else
                    reqUpload.Credentials = New NetworkCredential(Username, Password, m_strDomain)
                End If

                ' True requests passive transfer, in which the client opens the data connection.
                reqUpload.UsePassive = PassiveMode

                'set bytes left = to file size
                readVal = 1
                ' readVal starts at 1 only so that the loop below runs at least once; each Read
                ' asks for at most 4096 bytes.
                bufferSize = 4096
                Content = New [Byte](bufferSize) {}

                ' Send file
                requestStream = reqUpload.GetRequestStream()

                ' The loop ends when Read returns 0 at end of file, and the pause follows every
                ' pass, including that final empty read. For example, a 1,048,576-byte file needs
                ' 256 full reads plus one empty read, so a 100 ms setting adds about 25.7 s.
                Try
                    Do While readVal <> 0
                        readVal = fStream.Read(Content, 0, bufferSize)

                        ' Write file to response stream
                        If readVal > 0 Then
                            requestStream.Write(Content, 0, readVal)
                        End If

                        If (Me.BandWidthReduction() > 0) Then

                            System.Threading.Thread.Sleep(Me.BandWidthReduction)
                        End If
                    Loop

                Catch ex As Exception

                    ' The Return still runs the Finally below before it leaves, so the request is
                    ' closed and the server reply collected.
                    m_strError = ex.Message
                    strErr = "FTP Upload error - " & ex.Message
                    Return strErr

                Finally

                    If Not requestStream Is Nothing Then

                        ' Closing the request stream completes the transfer, and GetResponse then
                        ' waits for the server's reply. An exception from this step, such as a
                        ' rejected transfer, goes to the outer Catch.
                        requestStream.Close()

                        resp = reqUpload.GetResponse
                        resp.Close()

                        resp = Nothing
                        requestStream = Nothing
                        reqUpload = Nothing
                    End If

                End Try

            Catch ex As Exception

                m_strError = ex.Message
                strErr = "FTP Upload error - " & ex.Message
                Return strErr

            Finally
                ' close & unlock the file
                If Not (fStream Is Nothing) Then
                    fStream.Close()
                    fStream = Nothing
                End If

            End Try

            ' Reached only when no Catch has returned, so "" signals success.
            strErr = ""

        Catch ex As Exception
            m_strError = ex.Message
            strErr = "FTP overall upload error " & ex.Message
            Return strErr

        End Try

        Return strErr

    End Function

    ''' <summary>
    ''' With no backslash, LastIndexOf gives -1, and -1 + 1 = 0, so the whole string comes back.
    ''' Forward slashes are not separators here, so "dir/a.xml" stays unchanged. Empty input gives
    ''' "".
    ''' </summary>
    Public Function GetLocalFileName(ByVal fullfilename As String) As String

        Dim intPos As Integer
        Dim strFilename As String
        strFilename = ""

        If fullfilename.Length() > 0 Then

            intPos = fullfilename.LastIndexOf("\") + 1
            strFilename = fullfilename.Substring(intPos)
        Else
            strFilename = ""
        End If

        Return strFilename

    End Function

    ''' <summary>
    ''' True means the request, the login and the reading of the listing raised no exception. Any
    ''' failure returns False with ErrorMessage set to "Connection failed" in place of the exception
    ''' text. Like UploadFile, it rewrites ftpHost and HostDirectory in place.
    ''' </summary>
    Public Function CheckLogin() As Boolean

        Dim url As String

        ' An empty host is left to the request below, which fails inside the Try.
        If ftpHost <> "" AndAlso ftpHost.Substring(ftpHost.Length() - 1, 1) = "/" Then
            ftpHost = ftpHost.Substring(0, ftpHost.Length() - 1)
        End If

        If HostDirectory = "" Then
            url = "ftp://" & ftpHost & ":" & ftpPort
        Else
            If HostDirectory.Substring(0, 1) <> "/" Then
                HostDirectory = "/" + HostDirectory
            End If

            If HostDirectory.Substring(HostDirectory.Length() - 1, 1) <> "/" Then
                HostDirectory = HostDirectory + "/"
            End If

            url = "ftp://" & ftpHost & ":" & ftpPort & HostDirectory

        End If

        Try

            Dim reqFTP As FtpWebRequest
            ' Create FtpWebRequest object 
            reqFTP = CType(WebRequest.Create(url), FtpWebRequest)
            ' A listing needs both a login and a data connection, so success confirms both.
            ' PassiveMode is not applied here, so the request keeps FtpWebRequest's default of
            ' passive mode.
            reqFTP.Method = WebRequestMethods.Ftp.ListDirectory

            If m_strDomain = "" Then
                reqFTP.Credentials = New NetworkCredential(Username, Password)
            Else
                reqFTP.Credentials = New NetworkCredential(Username, Password, m_strDomain)
            End If

            ' The response and reader are closed also when reading the listing fails.
            Using response As WebResponse = reqFTP.GetResponse(), reader As StreamReader = New StreamReader(response.GetResponseStream())
            Dim m_response As String
            ' Reading the listing to the end lets the transfer finish before the response is
            ' disposed.
            m_response = reader.ReadToEnd()
            reader.Close()
            End Using

        Catch ex As Exception
            m_strError = "Connection failed"
            Return False
        End Try

        Return True

    End Function


End Class
