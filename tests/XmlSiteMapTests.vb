Imports System.Configuration
Imports System.IO
Imports System.IO.Compression
Imports System.Xml
Imports valmerex
Imports Xunit

Public Class XmlSiteMapTests

    ''' <summary>
    ''' Sitemap protocol namespace. Names binds it to the prefix "s", because XPath only matches
    ''' elements in a default namespace through a prefix.
    ''' </summary>
    Private Const NS As String = "http://www.sitemaps.org/schemas/sitemap/0.9"

    ''' <summary>
    ''' A fresh site whose XML map goes to its own empty folder as sitemap.xml, with the given
    ''' sitemap settings and no upload or ping.
    ''' </summary>
    Private Shared Function NewMapSite(ByVal folder As String, ByVal gzip As Integer) As Integer
        ' Resetting before NewSite gives each test an empty database, so the tblfilenamesxml
        ' queries later see only this site's rows.
        TestDb.Reset()
        Dim site As Integer = TestDb.NewSite()
        Directory.CreateDirectory(folder)
        ' Fixed frequency, priority and last-modified settings let the tests compare exact element
        ' text. ftpsitemap and notify set to 0 keep the run on disk, and usegzip comes from the
        ' caller: the large-map test passes 1 to get .gz copies.
        TestDb.Exec("UPDATE tblDefineSite SET rootsite = @p0, outputfolder = @p1, sitemapfilename = 'sitemap.xml', changefrequency = 'weekly', " & _
                    "filelastmod = 'Use this time', datelastmod = '07/04/2023', priority = @p2, usegzip = @p3, ftpsitemap = 0, notify = 0 WHERE recid = @p4", _
                    "http://www.example.com", folder, 0.3F, gzip, site)
        Return site
    End Function

    ''' <summary>
    ''' Runs the map as the crawler does (clear the file list, then create) and returns the lines
    ''' shown in the crawl list.
    ''' </summary>
    Private Shared Function CreateMap(ByVal site As Integer) As List(Of String)
        Dim shown As New List(Of String)
        ' Clearing the site's registered XML files first means the registration assertions count
        ' only what this run creates.
        Call New clsFTP().DeleteXMLFilesInTable(site)
        Dim map As New clsXMLSiteMap
        ' Each DisplayURL event is recorded as the state flag, a space, then the text, for example
        ' "True XML site map created : ...", which is the form the tests compare against.
        AddHandler map.DisplayURL, Sub(text As String, state As Boolean) shown.Add(state & " " & text)
        map.CreateXMLSiteMap(site)
        Return shown
    End Function

    ''' <summary>
    ''' What "Validate XML Site Map" says of the file. clsValidateXML reads pg_xmlschema from the
    ''' working folder, where the program keeps it.
    ''' </summary>
    Private Shared Function Validate(ByVal file As String) As String
        ' The schema file name comes from configuration and is resolved against the working
        ' folder. If it is absent, it is seeded from sitemap.xsd beside the test assembly, so only
        ' the first call copies it.
        Dim schema As String = Path.Combine(CurDir(), ConfigurationManager.AppSettings("pg_xmlschema"))
        If Not System.IO.File.Exists(schema) Then
            System.IO.File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sitemap.xsd"), schema)
        End If
        ' An empty string means the file passed validation. The tests assert exactly that.
        Return New clsValidateXML().validateXML(file)
    End Function

    Private Shared Function Load(ByVal file As String) As XmlDocument
        Dim doc As New XmlDocument
        doc.Load(file)
        Return doc
    End Function

    Private Shared Function Names() As XmlNamespaceManager
        Dim manager As New XmlNamespaceManager(New NameTable)
        manager.AddNamespace("s", NS)
        Return manager
    End Function

    <Fact>
    Public Sub CrawledPagesBecomeOneSiteMapWithTheSiteSettings()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Dim site As Integer = NewMapSite(folder, 0)
        ' The ampersand in the query string must be escaped by the writer for Load to succeed. The
        ' apostrophe exercises quoting on the way through SaveLinks and the database.
        Dim pages As String() = {"http://www.example.com/", "http://www.example.com/a.html?x=1&y=2", "http://www.example.com/docs/o'brien.html"}
        For Each page As String In pages
            Call New clsLinks().SaveLinks(page, 100, site)
        Next

        Dim shown As List(Of String) = CreateMap(site)

        Dim file As String = Path.Combine(folder, "sitemap.xml")
        ' Three pages are far under the per-file limit, so exactly one line appears and no index
        ' is written.
        Assert.Equal({"True XML site map created : " & folder & "\sitemap.xml"}, shown.ToArray())
        Dim urls As XmlNodeList = Load(file).SelectNodes("/s:urlset/s:url", Names())
        Assert.Equal(pages.Length, urls.Count)
        Dim locs As New List(Of String)
        For Each url As XmlNode In urls
            locs.Add(url.SelectSingleNode("s:loc", Names()).InnerText)
            ' With filelastmod set to 'Use this time', every lastmod is the configured
            ' datelastmod, rewritten in year-month-day form.
            Assert.Equal("2023-07-04", url.SelectSingleNode("s:lastmod", Names()).InnerText)
            Assert.Equal("weekly", url.SelectSingleNode("s:changefreq", Names()).InnerText)
            ' The priority is stored as the Single 0.3 and must come out as the text "0.3".
            Assert.Equal("0.3", url.SelectSingleNode("s:priority", Names()).InnerText)
        Next
        ' Both lists are sorted before comparing, because the order of url elements in the file is
        ' not checked.
        Assert.Equal(pages.OrderBy(Function(p) p).ToArray(), locs.OrderBy(Function(p) p).ToArray())

        Assert.Equal("", Validate(folder & "\sitemap.xml"))
        ' A value the schema refuses is reported with its line.
        System.IO.File.WriteAllText(file, System.IO.File.ReadAllText(file).Replace("weekly", "sometimes"))
        ' "sometimes" is not an allowed changefreq value, so the validator reports the error with
        ' its location.
        Assert.Contains("LineNumber = ", Validate(folder & "\sitemap.xml"))

        Dim registered As DataTable = TestDb.Query("SELECT filename FROM tblfilenamesxml WHERE site_id = @p0", site)
        ' Single() also asserts that exactly one row exists, since without gzip no .gz copy is
        ' registered.
        Assert.Equal(folder & "\sitemap.xml", registered.Rows.Cast(Of DataRow)().Single()("filename").ToString())
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub MoreThan50000PagesGiveAnIndexAndPartFilesAllRegistered()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Dim site As Integer = NewMapSite(folder, 1)
        ' 50,001 pages, 1,000 rows a statement.
        For first As Integer = 0 To 50000 Step 1000
            Dim rows As New List(Of String)
            Dim values As New List(Of Object) From {site}
            For n As Integer = first To Math.Min(first + 999, 50000)
                ' @p0 is the site id, so URL parameters are numbered from 1 by the list's current
                ' count. Each batch therefore uses @p1 to @p1000.
                rows.Add("(@p" & values.Count & ", 100, @p0)")
                values.Add("http://www.example.com/page" & n.ToString("00000") & ".html")
            Next
            TestDb.Exec("INSERT INTO tblIndex (url, file_size, site_id) VALUES " & String.Join(", ", rows.ToArray()), values.ToArray())
        Next

        Dim shown As List(Of String) = CreateMap(site)

        Dim part1 As String = folder & "\sitemap_1.xml"
        Dim part2 As String = folder & "\sitemap_2.xml"
        ' The index is announced first, then both part files in a single line.
        Assert.Equal({"True XML site map index created : " & folder & "\sitemap.xml", _
                      "True 2 XML site map files created : " & part1 & ", " & part2}, shown.ToArray())
        Dim index As XmlDocument = Load(Path.Combine(folder, "sitemap.xml"))
        Dim locs = index.SelectNodes("/s:sitemapindex/s:sitemap/s:loc", Names()).Cast(Of XmlNode)().Select(Function(n) n.InnerText).ToArray()
        ' Index entries are built from rootsite plus each part's name, not from the local folder
        ' path.
        Assert.Equal({"http://www.example.com/sitemap_1.xml", "http://www.example.com/sitemap_2.xml"}, locs)
        ' The first part is filled to exactly 50,000 URLs, leaving the one remaining page for the
        ' second.
        Assert.Equal(50000, Load(Path.Combine(folder, "sitemap_1.xml")).SelectNodes("/s:urlset/s:url", Names()).Count)
        Dim last As XmlNodeList = Load(Path.Combine(folder, "sitemap_2.xml")).SelectNodes("/s:urlset/s:url/s:loc", Names())
        Assert.Equal("http://www.example.com/page50000.html", last.Cast(Of XmlNode)().Single().InnerText)
        For Each name As String In {"sitemap.xml", "sitemap_1.xml", "sitemap_2.xml"}
            Assert.Equal("", Validate(folder & "\" & name))
        Next

        ' Each file and its compressed copy are registered for upload.
        Dim registered = TestDb.Query("SELECT filename FROM tblfilenamesxml WHERE site_id = @p0", site).Rows.Cast(Of DataRow)().Select(Function(r) r("filename").ToString()).OrderBy(Function(f) f).ToArray()
        ' With usegzip set to 1, six names are expected: each of the three files plus its .gz
        ' copy.
        Assert.Equal(New String() {folder & "\sitemap.xml", folder & "\sitemap.xml.gz", part1, part1 & ".gz", part2, part2 & ".gz"}.OrderBy(Function(f) f).ToArray(), registered)
        Using zipped As New GZipStream(System.IO.File.OpenRead(Path.Combine(folder, "sitemap_2.xml.gz")), CompressionMode.Decompress), reader As New StreamReader(zipped)
            ' The compressed copy must decompress to exactly the text of the plain file.
            Assert.Equal(System.IO.File.ReadAllText(Path.Combine(folder, "sitemap_2.xml")), reader.ReadToEnd())
        End Using
        ' The temporary folder is removed only when every assertion above has passed.
        Directory.Delete(folder, True)
    End Sub

End Class
