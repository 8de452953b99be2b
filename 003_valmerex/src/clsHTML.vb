''' <summary>
''' Extracts the title, the content of a named meta tag and the tag-free body text from one
''' downloaded page using regular expressions, all in the constructor; the read-only properties only
''' return what the constructor stored. The constructor runs Title, MetaDescription and Body on the
''' raw text, and only a non-empty body goes on to RemoveAllTags, which first strips script blocks
''' through RemoveJScript and then strips comments and tags. Each step catches its own exceptions
''' and returns a fallback such as "Untitled" or an empty string. When loggingState is "true", each
''' caught error is written to the log table and to error_&lt;site_id&gt;.txt in the current
''' directory.
''' </summary>
Public Class clsHTML

    Private m_strTitle As String = ""
    Private m_strMetaDescription As String = ""
    Private m_strBody As String = ""
    Private m_strBodyLessTags As String = ""
    Private m_intSite_id As Integer

    Public Sub New(ByVal url As String, ByVal text As String, _
            ByVal metaname As String, ByVal site_id As Integer)

        ' Assigned first because every extractor below names its error file from it.
        m_intSite_id = site_id
        ' An empty page leaves all four fields as empty strings, including the title, which does
        ' not become "Untitled" because Title is never called.
        If text <> "" Then
            m_strTitle = Title(text, url)
            m_strMetaDescription = MetaDescription(text, url, metaname)
            m_strBody = Body(text, url)
            If m_strBody <> "" Then
                m_strBodyLessTags = RemoveAllTags(m_strBody, url)
            End If
        End If
    End Sub

    Private Function Title(ByVal text As String, url As String) As String

        Dim strError As String = ""
        ' The lazy (.|\n)*? takes the shortest run up to the first </title> and crosses line
        ' breaks, which . alone would not; IgnoreCase lets <TITLE> match too.
        Dim myRegex As New System.Text.RegularExpressions.Regex("<title>(?<xtitle>(.|\n)*?)</title>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

        Dim tmpTitle As String

        Try
            ' When nothing matches, Match.Result throws, and that is how a missing title reaches
            ' the Catch; an empty <title></title> instead returns an empty string and becomes
            ' "Untitled" just below.
            tmpTitle = myRegex.Match(text).Result("${xtitle}")
            If tmpTitle = "" Then
                tmpTitle = "Untitled"
            End If

        Catch errTitle As Exception
            strError = errTitle.Message
            tmpTitle = "Untitled"
            ' The lowercased page is searched for <title> only to choose the log message: the tag
            ' is present but unmatched (for example, no closing tag), or there is no title tag at
            ' all.
            If InStr(LCase(text), "<title>") > 0 Then
                If loggingState = "true" Then
                    Dim o_log As New clsLogTable
                    o_log.AddToTable("Error in getting title of web page [clsHTML, Title]", errTitle.Message & " " & url)
                    Dim o_logfile As New clsLogToTextFile
                    o_logfile.AddText("Error in getting title of web page [clsHTML, Title] " & errTitle.Message & " " & url & vbCrLf, CurDir() & "\error_" & m_intSite_id & ".txt")
                End If
            Else
                If loggingState = "true" Then
                    Dim o_log As New clsLogTable
                    o_log.AddToTable("<title> tag not found in page [clsHTML, Title]", errTitle.Message & " " & url)
                    Dim o_logfile As New clsLogToTextFile
                    o_logfile.AddText("<title> tag not found in page [clsHTML, Title]  " & errTitle.Message & " " & url & vbCrLf, CurDir() & "\error_" & m_intSite_id & ".txt")
                End If
            End If

        End Try

        ' Surrounding white space is dropped, so <title> Home </title> gives Home.
        Return Trim(tmpTitle)

    End Function

    Public ReadOnly Property getTitle As String
        Get
            Return m_strTitle
        End Get
    End Property

    Private Function MetaDescription(ByVal text As String, ByVal url As String, ByVal metaname As String) As String

        Dim strResult As String = ""
        Dim strError As String = ""
        Dim strPattern As String
        Dim myRegex As System.Text.RegularExpressions.Regex
        Dim myMatch As System.Text.RegularExpressions.Match

        ' An empty metaname falls back to DESCRIPTION, and IgnoreCase lets name="description"
        ' match it.
        If metaname = "" Then
            metaname = "DESCRIPTION"
        End If

        ' metaname is spliced in as regex text, so a dot in it matches any character. The whole
        ' tag is matched, from <meta through name="..." up to the first quote followed by optional
        ' space and > or />; for example, <meta name="description" content="Shop online"> is
        ' matched whole, and group 0 is passed to GetContent.
        strPattern = "<meta(\s*?)name(\s*?)=(\s*?)(""|')" & metaname & "(""|')(.|\n)*?(""|')(\s*?)(/>|>)"
        myRegex = New System.Text.RegularExpressions.Regex(strPattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

        Try

            myMatch = myRegex.Match(text)

            If myMatch.Success Then
                strResult = myMatch.Groups(0).Value
                If strResult <> "" Then
                    strResult = GetContent(strResult, url)
                End If
            End If
        Catch errMetaDescription As Exception
            strError = errMetaDescription.Message
            strResult = ""
            If loggingState = "true" Then
                Dim o_log As New clsLogTable
                o_log.AddToTable("Error in getting Meta Description of web page [clsHTML, MetaDescription]", errMetaDescription.Message & " " & url)
                Dim o_logfile As New clsLogToTextFile
                o_logfile.AddText("Error in getting Meta Description of web page [clsHTML, MetaDescription] " & errMetaDescription.Message & " " & url & vbCrLf, CurDir() & "\error_" & m_intSite_id & ".txt")
            End If
        End Try

        Return Trim(strResult)

    End Function

    ''' <summary>
    ''' Pulls the value of the content attribute out of one meta tag that MetaDescription has
    ''' already matched, then drops a stray trailing quote.
    ''' </summary>
    Private Function GetContent(ByVal text As String, ByVal url As String) As String

        Dim strError As String = ""
        Dim strResult As String = ""
        Dim CRLFpat1 As New System.Text.RegularExpressions.Regex("\n")

        Try
            strResult = CRLFpat1.Replace(text, "")
        Catch errCRLF As Exception
            strError = errCRLF.Message
            strResult = ""
            If loggingState = "true" Then
                Dim o_log As New clsLogTable
                o_log.AddToTable("Error in getting content of web page [clsHTML, GetContent] ", errCRLF.Message & " " & url)
                Dim o_logfile As New clsLogToTextFile
                o_logfile.AddText("Error in getting content of web page [clsHTML, GetContent] " & errCRLF.Message & " " & url & vbCrLf, CurDir() & "\error_" & m_intSite_id & ".txt")
            End If
        End Try

        ' xcontent runs lazily from the opening quote to the first quote that is followed by
        ' optional spaces and > or />, so content="Bob's shop"> yields Bob's shop with its
        ' apostrophe kept.
        Dim myRegex1 As New System.Text.RegularExpressions.Regex("content(\s*?)=(\s*?)(""|')(?<xcontent>(.|\n)*?)(""|')(\s*?)(/>|>)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

        Try
            ' As in Title, a tag without a content attribute makes Result throw, and the result
            ' becomes an empty string.
            strResult = myRegex1.Match(text).Result("${xcontent}")
        Catch errContent As Exception
            strError = errContent.Message
            strResult = ""
            If loggingState = "true" Then
                Dim o_log As New clsLogTable
                o_log.AddToTable("Error in getting content of web page [clsHTML, GetContent]", errContent.Message & " " & url)
                Dim o_logfile As New clsLogToTextFile
                o_logfile.AddText("Error in getting content of web page [clsHTML, GetContent] " & errContent.Message & " " & url & vbCrLf, CurDir() & "\error_" & m_intSite_id & ".txt")
            End If
        End Try

        ' A value that still ends in a quote (a doubled closing quote) loses it; quotes inside
        ' the text, such as an apostrophe, stay.
        Dim intChar1, intChar2 As Integer
        Try
            If strResult <> "" Then
                intChar1 = strResult.LastIndexOf("'")
                intChar2 = strResult.LastIndexOf("""")
                ' For xcontent Sale" (length 5), intChar2 is 4, the last index, and intChar1 is
                ' -1, so the Else branch cuts at 4 and leaves Sale.
                If intChar1 = strResult.Length - 1 Or intChar2 = strResult.Length - 1 Then
                    If intChar1 > intChar2 Then
                        strResult = strResult.Substring(0, intChar1)
                    Else
                        strResult = strResult.Substring(0, intChar2)
                    End If
                End If
            End If
        Catch errLast As Exception
            strError = errLast.Message
            strResult = ""
            If loggingState = "true" Then
                Dim o_log As New clsLogTable
                o_log.AddToTable("Error in getting content of web page [clsHTML, GetContent]", errLast.Message & " " & url & " " & text)
                Dim o_logfile As New clsLogToTextFile
                o_logfile.AddText("Error in getting content of web page [clsHTML, GetContent] " & errLast.Message & " " & url & " " & text & vbCrLf, CurDir() & "\error_" & m_intSite_id & ".txt")
            End If
        End Try

        Return strResult
    End Function

    Private Function Body(ByVal text As String, ByVal url As String) As String

        Dim strResult As String = ""
        Dim strError As String = ""
        ' Takes everything from <body through the first </body>, tags included.
        Dim myRegex As New System.Text.RegularExpressions.Regex("<body(.|\n)*?</body>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim myMatch As System.Text.RegularExpressions.Match

        Try
            myMatch = myRegex.Match(text)
            If myMatch.Success Then
                strResult = myMatch.Groups(0).Value
            Else
                ' A page without a matching body pair keeps its whole text, so a fragment with no
                ' body tags is still indexed.
                strResult = text
            End If
        Catch errBody As Exception
            strResult = ""
            strError = errBody.Message
            If loggingState = "true" Then
                Dim o_log As New clsLogTable
                o_log.AddToTable("Error in getting body of web page [clsHTML, Body]", errBody.Message & " " & url)
                Dim o_logfile As New clsLogToTextFile
                o_logfile.AddText("Error in getting body of web page [clsHTML, Body] " & errBody.Message & " " & url & vbCrLf, CurDir() & "\error_" & m_intSite_id & ".txt")
            End If
        End Try

        Return strResult

    End Function

    Private Function RemoveAllTags(ByVal text As String, ByVal url As String) As String

        Dim strError As String = ""
        Dim strResult As String = ""

        ' Script blocks go first because stripping tags alone would keep the script code between
        ' them as if it were page text.
        text = RemoveJScript(text, url)

        Try
            ' Comments come first in the alternation, so a comment such as <!-- a > b --> is
            ' removed whole rather than cut at its first >.
            strResult = System.Text.RegularExpressions.Regex.Replace(text, "<!--(.|\n)*?-->|<(.|\n)*?>", "")
            ' Only &nbsp; is decoded; other entities stay as written.
            strResult = System.Text.RegularExpressions.Regex.Replace(strResult, "&nbsp;", " ")
        Catch errTags As Exception
            strError = errTags.Message
            strResult = ""
            If loggingState = "true" Then
                Dim o_log As New clsLogTable
                o_log.AddToTable("Error in removing tags from web page [clsHTML, RemoveAllTags]", errTags.Message & " " & url)
                Dim o_logfile As New clsLogToTextFile
                o_logfile.AddText("Error in removing tags from web page [clsHTML, RemoveAllTags] " & errTags.Message & vbCrLf, CurDir() & "\error_" & m_intSite_id & ".txt")
            End If
        End Try

        Return strResult

    End Function

    Private Function RemoveJScript(ByVal text As String, ByVal url As String) As String

        Dim strError As String = ""
        Dim strResult As String = ""

        Try
            ' Each block ends at its first </script>, and IgnoreCase also covers <SCRIPT>; on
            ' failure an empty string is returned, so RemoveAllTags then works on nothing.
            strResult = System.Text.RegularExpressions.Regex.Replace(text, "<script(.|\n)*?</script>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

        Catch errTags As Exception
            strError = errTags.Message
            strResult = ""
            If loggingState = "true" Then
                Dim o_log As New clsLogTable
                o_log.AddToTable("Error in removing tags from web page [clsHTML, RemoveAllTags]", errTags.Message & " " & url)
                Dim o_logfile As New clsLogToTextFile
                o_logfile.AddText("Error in removing tags from web page [clsHTML, RemoveAllTags] " & errTags.Message & vbCrLf, CurDir() & "\error_" & m_intSite_id & ".txt")
            End If
        End Try

        Return strResult

    End Function

    Public ReadOnly Property GetMetaDescription() As String
        Get
            Return m_strMetaDescription
        End Get
    End Property

    Public ReadOnly Property getBodyLessTags() As String
        Get
            Return m_strBodyLessTags
        End Get
    End Property

End Class
