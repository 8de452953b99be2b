Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Globalization
Imports System.IO
Imports System.IO.Compression
Imports System.Xml

''' <summary>
''' Writes the crawled URLs of one site (tblIndex) as sitemap 0.9 files. Up to 50,000 URLs go in
''' the one file named; more are split in numbered part files and the named file becomes the
''' sitemap index that lists them. Every file written is recorded in tblfilenamesxml for upload.
''' Nothing is thrown: a failure is kept in SaveXMLError.
''' </summary>
Public Class clsCreateFileIndexes

    Private Const MAX_URLS As Integer = 50000 'URLs one sitemap file may hold

    Private m_intSite_id As Integer
    Private m_strFileName As String
    Private m_strConnect As String
    Private m_strChangefreq As String
    Private m_strLastmod As String
    Private m_strPublishDate As String
    Private m_sngPriority As Single
    Private m_bolGzip As Boolean
    Private m_strW3CDate As String = ""
    Private m_strError As String = ""
    Private m_strIndex As String = ""
    Private m_strMultiple As String = ""
    Private m_strSingle As String = ""

    ''' <summary>
    ''' changefreq "not specified" and lastmod "None" leave those tags out. publishDate is the
    ''' month/day/year text the set-up panel stores, used when lastmod is "Use this time".
    ''' </summary>
    Public Sub New(ByVal site_id As Integer, ByVal filename As String, ByVal connection As String, ByVal changefreq As String, _
                   ByVal lastmod As String, ByVal publishDate As String, ByVal priority As Single, ByVal gzip As Boolean)
        m_intSite_id = site_id
        m_strFileName = filename
        m_strConnect = connection
        m_strChangefreq = changefreq
        m_strLastmod = lastmod
        m_strPublishDate = publishDate
        m_sngPriority = priority
        m_bolGzip = gzip
    End Sub

    Public Sub SaveXML()
        Dim tblURLs As New DataTable
        Dim strRootSite As String
        Dim lstURLs As New List(Of String)

        Try
            Using conn As New SqlConnection(m_strConnect)
                conn.Open()
                Dim cmd As New SqlCommand(" SELECT url FROM tblIndex WHERE site_id = @site_id ORDER BY url ", conn)
                cmd.Parameters.AddWithValue("@site_id", m_intSite_id)
                Dim da As New SqlDataAdapter(cmd)
                da.Fill(tblURLs)
                ' The part files are published beside the index, under the site's root.
                cmd = New SqlCommand(" SELECT rootsite FROM tblDefineSite WHERE recid = @site_id ", conn)
                cmd.Parameters.AddWithValue("@site_id", m_intSite_id)
                strRootSite = Convert.ToString(cmd.ExecuteScalar())
            End Using
            If strRootSite <> "" And Not strRootSite.EndsWith("/") Then
                strRootSite = strRootSite & "/"
            End If
            For Each objRow As DataRow In tblURLs.Rows
                lstURLs.Add(objRow("url").ToString)
            Next
            If lstURLs.Count = 0 Then
                m_strError = "Error - no crawled pages for the XML site map : " & m_strFileName
                Exit Sub
            End If

            Select Case m_strLastmod
                Case "Use current time"
                    m_strW3CDate = Now.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
                Case "Use this time"
                    m_strW3CDate = DateTime.ParseExact(m_strPublishDate, "M/d/yyyy", CultureInfo.InvariantCulture).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            End Select

            If lstURLs.Count <= MAX_URLS Then
                WriteXML(m_strFileName, "urlset", lstURLs)
                m_strSingle = "XML site map created : " & m_strFileName
            Else
                ' C:\out\sitemap.xml gets the parts C:\out\sitemap_1.xml, C:\out\sitemap_2.xml, ...
                Dim objCreateFile As New clsCreateFile
                Dim intSlash As Integer = Math.Max(InStrRev(m_strFileName, "\"), InStrRev(m_strFileName, "/"))
                Dim lstParts As New List(Of String)
                Dim lstFiles As New List(Of String)
                Dim intPart As Integer
                For intPart = 0 To (lstURLs.Count - 1) \ MAX_URLS
                    lstFiles.Add(objCreateFile.addLetterToFileName(m_strFileName, "_" & (intPart + 1)))
                    lstParts.Add(strRootSite & Mid(lstFiles(intPart), intSlash + 1))
                    WriteXML(lstFiles(intPart), "urlset", lstURLs.GetRange(intPart * MAX_URLS, Math.Min(MAX_URLS, lstURLs.Count - intPart * MAX_URLS)))
                Next
                WriteXML(m_strFileName, "sitemapindex", lstParts)
                m_strMultiple = lstFiles.Count & " XML site map files created : " & String.Join(", ", lstFiles.ToArray())
                m_strIndex = "XML site map index created : " & m_strFileName
            End If
        Catch ex As Exception
            m_strError = "Error - XML site map : " & ex.Message & " " & m_strFileName
        End Try
    End Sub

    ''' <summary>
    ''' One entry per line, the first sharing the line of the opening tags, so a file of 50,000 URLs
    ''' has 50,000 lines (the upload check allows no more). A urlset gets the url tags, an index
    ''' the sitemap tags with their locations only.
    ''' </summary>
    Private Sub WriteXML(ByVal filename As String, ByVal root As String, ByVal locs As List(Of String))
        Dim objFTP As New clsFTP
        Dim settings As New XmlWriterSettings
        Dim intCount As Integer
        settings.Encoding = New System.Text.UTF8Encoding(False)

        Using writer As XmlWriter = XmlWriter.Create(filename, settings)
            writer.WriteStartDocument()
            writer.WriteStartElement(root, ConfigurationManager.AppSettings("pg_namespace_protocol"))
            For intCount = 0 To locs.Count - 1
                If intCount > 0 Then
                    writer.WriteWhitespace(vbCrLf)
                End If
                If root = "urlset" Then
                    writer.WriteStartElement("url")
                    writer.WriteElementString("loc", locs(intCount))
                    If m_strW3CDate <> "" Then
                        writer.WriteElementString("lastmod", m_strW3CDate)
                    End If
                    If m_strChangefreq <> "not specified" Then
                        writer.WriteElementString("changefreq", m_strChangefreq)
                    End If
                    writer.WriteElementString("priority", m_sngPriority.ToString(CultureInfo.InvariantCulture))
                Else
                    writer.WriteStartElement("sitemap")
                    writer.WriteElementString("loc", locs(intCount))
                End If
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
        End Using
        objFTP.SaveXMLFilesToTable(m_intSite_id, filename)

        If m_bolGzip Then
            Using source As New FileStream(filename, FileMode.Open), _
                  target As New GZipStream(New FileStream(filename & ".gz", FileMode.Create), CompressionMode.Compress)
                source.CopyTo(target)
            End Using
            objFTP.SaveXMLFilesToTable(m_intSite_id, filename & ".gz")
        End If
    End Sub

    Public ReadOnly Property SaveXMLError() As String
        Get
            Return m_strError
        End Get
    End Property

    Public ReadOnly Property MessageCreateIndexXML() As String
        Get
            Return m_strIndex
        End Get
    End Property

    Public ReadOnly Property MessageCreateMultipleXML() As String
        Get
            Return m_strMultiple
        End Get
    End Property

    Public ReadOnly Property MessageCreateSingleXML() As String
        Get
            Return m_strSingle
        End Get
    End Property

End Class
