' Pulls the value out of an HTML meta tag. MetaDescription finds the first meta element whose
' quoted name matches the requested name, ignoring case, and hands the whole tag to GetContent.
' GetContent removes newlines, captures what follows content=, and cuts it at the last quote. When
' a step fails, the result is an empty string, and the error is logged only when
' Globals.loggingState is "true".
Imports System.Text

Partial Public Class frmTest
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs a fixed single-quoted description tag through MetaDescription; the url argument is used
    ''' only in log messages.
    ''' </summary>
    Private Sub cmdTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTest.Click
        Dim text As String = "<meta name='DESCRIPTION' content='An example description meta tag'>"
        Dim description As String = MetaDescription(text, "url", "description")
    End Sub

    '
    ' this method will return the description meta tag of a web page
    '
    ' return the description meta tag
    '
    Private Function MetaDescription(ByVal text As [String], ByVal url As String, ByVal metaname As String) As String
        Dim mdescription As String = ""
        Dim mstrError As String = ""
        ' An empty name falls back to DESCRIPTION; the name is placed into the pattern as it
        ' stands.
        If metaname = "" Then metaname = "DESCRIPTION"
        ' The name must be wrapped in matching-style quotes, and the lazy (.|\n)*? stops at the
        ' first ">", so only that one tag is captured.
        Dim Regex As New System.Text.RegularExpressions.Regex("<meta(\s*?)name(\s*?)=(\s*?)(""|')" & metaname & "(""|')(.|\n)*?>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Try
            Dim objMatch As System.Text.RegularExpressions.Match = Regex.Match(text)
            If objMatch.Success Then
                ' Group 0 is the whole tag text, not just its content, so GetContent does the
                ' parsing.
                mdescription = objMatch.Groups(0).Value
                If mdescription <> "" Then mdescription = GetContent(mdescription, url)
            End If
        Catch ex As Exception
            mstrError = ex.Message
            mdescription = ""
            If Globals.loggingState = "true" Then
                Dim objlog As clsLogTable = New clsLogTable()
                objlog.AddToTable("Error in getting Meta Description of web page [clsHTML, MetaDescription]", ex.Message & " " & url)
            End If
        End Try
        Return Trim(mdescription)
    End Function

    '
    ' returns the actual content of a meta tag
    '
    Private Function GetContent(ByVal text As String, ByVal url As String) As String
        Dim strKeywords As String
        Dim mstrError As String = ""
        Dim regEx As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("\n")
        '
        ' remove newlines, these can insert unwanted data in the metadata
        '
        Try
            strKeywords = regEx.Replace(text, "")
        Catch ex As Exception
            mstrError = ex.Message
            strKeywords = ""
            If Globals.loggingState = "true" Then
                Dim objlog As clsLogTable = New clsLogTable()
                objlog.AddToTable("Error in getting content of web page [clsHTML, GetContent]", ex.Message & " " & url)
            End If
        End Try
        '
        ' match the description data around quotes ( " ) or ( ' )
        '
        regEx = New System.Text.RegularExpressions.Regex("content(\s*?)=(\s*?)(""|')(?<xcontent>(.|\n)*?)>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Try
            ' For the test tag, xcontent is "An example description meta tag'", which still ends
            ' in the closing quote. If nothing matches, Result throws, and the catch leaves an
            ' empty string.
            strKeywords = regEx.Match(strKeywords).Result("${xcontent}")
        Catch ex As Exception
            mstrError = ex.Message
            strKeywords = ""
            If Globals.loggingState = "true" Then
                Dim objlog As clsLogTable = New clsLogTable()
                objlog.AddToTable("Error in getting content of web page [clsHTML, GetContent]", ex.Message & " " & url)
            End If
        End Try

        Try
            If strKeywords <> "" Then
                ' Whichever quote type appears last marks the end of the value. In the example,
                ' only ' is present (char2 = -1), so the text is cut before it. With no quotes at
                ' all, Substring(0, -1) throws, and the result is empty.
                Dim char1 As Integer = strKeywords.LastIndexOf("'")
                Dim char2 As Integer = strKeywords.LastIndexOf("""")
                If char1 > char2 Then
                    strKeywords = strKeywords.Substring(0, char1)
                Else
                    strKeywords = strKeywords.Substring(0, char2)
                End If
            End If
        Catch ex As Exception
            mstrError = ex.Message
            strKeywords = ""
            If Globals.loggingState = "true" Then
                Dim objlog As clsLogTable = New clsLogTable()
                objlog.AddToTable("Error in getting content of web page [clsHTML, GetContent]", ex.Message & " " & url)
            End If
        End Try

        Return strKeywords
    End Function

End Class
