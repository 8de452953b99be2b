''' <summary>
''' Writes crawl results for one site into tblIndex and keeps tblFolderAlias in step with the
''' folders those rows name. Each statement is built as text, with single quotes in string values
''' doubled, and is run through dbHelper, whose errorMessage is read after each call.
''' SaveLinksFolder adds a folder alias only when no row for that folder and site exists yet. Sync
''' later deletes alias rows whose folder no longer appears in tblIndex for the site.
''' clsLinksSiteMap adds an insert that also fills the title, description, extract and folder
''' columns, and the folder column is what Sync reads back.
''' </summary>
Public Class clsLinks

    Protected m_strConnect As String

    Public Sub SaveLinks(ByVal strURL As String, ByVal pagesize As Integer, ByVal site_id As Integer)

        Dim strError As String = ""
        Dim strSQL As String

        ' Doubling each single quote keeps it inside the SQL string literal, so a URL containing
        ' it's is written as it''s.
        strURL = Replace(strURL, "'", "''")

        ' pagesize is quoted and site_id is not; for url a'b, size 2048 and site 3 the values
        ' become ('a''b','2048',3).
        strSQL = "INSERT INTO tblIndex (url, file_size, site_id) " & _
                "VALUES ('" & strURL & "','" & pagesize & "'," & site_id & ")"

        dbHelper.ExecuteSQL(strSQL)
        strError = dbHelper.errorMessage
    End Sub

    Public Sub DeleteLinks(ByVal site_id As Integer)

        Dim strError As String = ""
        Dim strSQL As String

        ' Removes every indexed row for the site in one statement; a site with no rows deletes
        ' nothing and is not an error.
        strSQL = "DELETE FROM tblIndex WHERE site_id = " & site_id

        dbHelper.ExecuteSQL(strSQL)
        strError = dbHelper.errorMessage
    End Sub

    Public Sub SaveLinksFolder(ByVal strFolder As String, ByVal site_id As Integer)

        Dim strSQL As String
        Dim strError As String
        Dim intNumber As Integer = 0
        Dim tblNumbers As DataTable

        ' Quotes are doubled once, before both statements, so the SELECT compares and the INSERT
        ' stores the same original folder text.
        strFolder = Replace(strFolder, "'", "''")

        strSQL = " SELECT id FROM tblfolderalias WHERE folder = '" & strFolder & "' AND site_id = " & site_id

        tblNumbers = dbHelper.DataTable(strSQL)
        strError = dbHelper.errorMessage
        ' A failed lookup skips the insert entirely, so a database error never leads to an alias
        ' being added.
        If strError = "" Then
            intNumber = tblNumbers.Rows.Count
            ' Only zero matching rows leads to an insert; a second call for the same folder and
            ' site finds the first row and adds nothing.
            If intNumber = 0 Then
                'then this alias does not exist so create it

                strSQL = " INSERT INTO tblFolderAlias (site_id, folder) VALUES (" & site_id & ", '" & strFolder & "') "
                Dim recsGone As Integer = dbHelper.ExecuteSQL(strSQL)
                strError = dbHelper.errorMessage
            End If
        End If

    End Sub

    ''' <summary>
    ''' Removes alias rows whose folder has no page left in tblIndex for the site. It compares
    ''' against tblIndex as it stands, so the site's pages need to be saved before it runs.
    ''' </summary>
    Public Sub Sync(ByVal site_id As Integer)
        Dim strSQL, strError As String
        Dim i, intNumbers, intNumbersAlias, recsGone As Integer
        Dim tblFolders, tblAlias As DataTable
        Dim strFoldername As String
        Dim listFoldersInTblIndex As New Hashtable(100)
        Dim listFoldersInTblFolderAliases As New Hashtable(100)

        ' open tblindex, for the site id, get the list of unique folder names
        ' open tblfolderalias, for the site id, get the list of unique folder names
        ' for each foldername in tblfolderalias
        '   if the foldername is not in tblIndex for the site then delete the record from tblfolderalias

        strError = ""

        ' get unique folder names for this site
        strSQL = " SELECT DISTINCT folder FROM tblIndex WHERE site_id = " & site_id & " ORDER BY folder "
        tblFolders = dbHelper.DataTable(strSQL)
        strError = dbHelper.errorMessage
        If strError = "" Then
            intNumbers = tblFolders.Rows.Count
            ' An empty index for the site ends the method before any alias is touched, so clearing
            ' a site's pages and then syncing leaves its aliases in place.
            If intNumbers = 0 Then
                Exit Sub
            End If
            For i = 0 To tblFolders.Rows.Count - 1
                strFoldername = tblFolders.Rows(i)("folder").ToString()
                ' A NULL folder becomes "", the same key as an empty folder, so the key is set,
                ' not added: a repeat does not throw.
                listFoldersInTblIndex(strFoldername) = strFoldername
            Next
        Else
            ' Logging is on only when loggingState is the text "true"; the error goes to the log
            ' table and to a per-site file, error_7.txt in the current directory for site 7.
            If loggingState = "true" Then
                Dim o_log As New clsLogTable
                o_log.AddToTable("Error in loading folder names from tblIndex [clsLinks, Sync]", strError)
                Dim o_logfile As New clsLogToTextFile
                o_logfile.AddText("Error in loading folder names from tblIndex [clsLinks, Sync] " & strError & vbCrLf, CurDir() & "\error_" & site_id & ".txt")
            End If
            Exit Sub
        End If

        ' get unique folder names for this site
        strSQL = " SELECT DISTINCT folder FROM tblFolderAlias WHERE site_id = " & site_id & " ORDER BY folder "
        tblAlias = dbHelper.DataTable(strSQL)
        strError = dbHelper.errorMessage
        If strError = "" Then
            intNumbersAlias = tblAlias.Rows.Count
            If intNumbersAlias > 0 Then
                For i = 0 To tblAlias.Rows.Count - 1
                    strFoldername = tblAlias.Rows(i)("folder").ToString()
                    ' Each alias folder is stored as both key and value; the loop below walks the
                    ' values and tests them against the tblIndex keys.
                    listFoldersInTblFolderAliases.Add(strFoldername, strFoldername)
                Next
                For Each strFoldername In listFoldersInTblFolderAliases.Values
                    ' Hashtable string keys compare case-sensitively, so an alias Docs is deleted
                    ' when tblIndex holds only docs.
                    If Not listFoldersInTblIndex.Contains(strFoldername) Then
                        'remove from tblfolderalias
                        strSQL = " DELETE FROM tblfolderalias WHERE folder = '" & Replace(strFoldername, "'", "''") & "' AND site_id = " & site_id
                        recsGone = dbHelper.ExecuteSQL(strSQL)
                        strError = dbHelper.errorMessage
                        ' A failed delete is logged and the loop carries on with the next folder.
                        If strError <> "" Then
                            If loggingState = "true" Then
                                Dim o_log As New clsLogTable
                                o_log.AddToTable("Error in deleting from tblfolderaliases [clsLinks, Sync]", strError)
                                Dim o_logfile As New clsLogToTextFile
                                o_logfile.AddText("Error in deleting from tblfolderaliases [clsLinks, Sync] " & strError & vbCrLf, CurDir() & "\error_" & site_id & ".txt")
                            End If
                        End If
                    End If
                Next
            End If
        Else
            If loggingState = "true" Then
                Dim o_log As New clsLogTable
                o_log.AddToTable("Error in loading folder names from tblFolderAlias [clsLinks, Sync]", strError)
                Dim o_logfile As New clsLogToTextFile
                o_logfile.AddText("Error in loading folder names from tblFolderAlias [clsLinks, Sync] " & strError & vbCrLf, CurDir() & "\error_" & site_id & ".txt")
            End If
        End If

    End Sub

End Class

Public Class clsLinksSiteMap
    Inherits clsLinks

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Overloads adds this seven-argument form beside the inherited three-argument SaveLinks
    ''' instead of replacing it, and callers pick one by argument count. strURL, strTitle,
    ''' strMetaDescription and strExtract are used through instance methods, so none of them may be
    ''' Nothing.
    ''' </summary>
    Public Overloads Sub SaveLinks(ByVal strURL As String, ByVal pagesize As Integer, ByVal site_id As Integer, _
        ByVal strTitle As String, ByVal strMetaDescription As String, ByVal strExtract As String, ByVal strFolder As String)

        Dim strError As String = ""
        Dim strSQL As String

        strURL = strURL.Replace("'", "''")
        ' A title over 255 characters keeps its first 254: a 300-character title is stored as 254.
        ' The cut comes before quotes are doubled, so a doubled quote is never cut in half.
        If strTitle.Length > 255 Then
            strTitle = strTitle.Substring(0, 254)
        End If
        strTitle = strTitle.Replace("'", "''")
        strMetaDescription = strMetaDescription.Replace("'", "''")
        strExtract = strExtract.Replace("'", "''")
        strFolder = Replace(strFolder, "'", "''")

        ' Unlike the base insert, site_id is quoted here as well; the folder column written here
        ' is the one that Sync's DISTINCT folder query reads.
        strSQL = "INSERT INTO tblIndex (url, file_size, site_id, pagetitle, metadescription, pageextract, folder) " & _
                 "VALUES ('" & strURL & "','" & pagesize & "','" & site_id & _
                  "', '" & strTitle & "', '" & strMetaDescription & "', '" & strExtract & "', '" & strFolder & "')"

        dbHelper.ExecuteSQL(strSQL)
        strError = dbHelper.errorMessage

    End Sub

End Class
