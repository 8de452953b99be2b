''' <summary>
''' Lets the user edit the alias stored in tblFolderAlias for one folder of one site. The caller
''' sets siteid and foldername before the form loads. Load reads the current alias into the text box
''' through getFolderAlias. Change writes the box back with an UPDATE and raises UpdateAlias. Both
''' queries go through dbHelper and check its errorMessage afterwards to decide whether to show an
''' error.
''' </summary>
Public Class frmChangeAlias

    ' this event is raised when the folder alias has been updated
    Public Event UpdateAlias()

    Private m_intSite_id As Integer
    Private m_strFolderName As String

#Region "Form_methods"

    ''' <summary>
    ''' Runs before the form is shown, so both write-only properties must already be set; otherwise
    ''' the lookup uses site 0.
    ''' </summary>
    Private Sub frmChangeAlias_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'load current alias
        Me.txtNewFolderName.Text = Me.getFolderAlias(Me.m_intSite_id, Me.m_strFolderName)

    End Sub
#End Region

#Region "Properties"

    ' site id property
    Public WriteOnly Property siteid() As Integer
        Set(ByVal value As Integer)
            Me.m_intSite_id = value
        End Set
    End Property

    ' folder name
    Public WriteOnly Property foldername() As String
        Set(ByVal value As String)
            Me.m_strFolderName = value
        End Set
    End Property

#End Region

#Region "Button methods"

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()

    End Sub

    Private Sub cmdChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChange.Click

        Dim strSQL As String
        Dim strError As String = ""
        Dim strAlias As String = Me.txtNewFolderName.Text
        Dim intRows As Integer

        ' Single quotes in both the alias and the folder are doubled, so it's is sent as 'it''s'.
        ' Only an existing row can change, because nothing is inserted here.
        strSQL = " UPDATE tblFolderAlias SET folderalias = '" & strAlias.Replace("'", "''") & "' WHERE folder = '" & _
                     Replace(Me.m_strFolderName, "'", "''") & "' AND site_id = " & Me.m_intSite_id

        intRows = dbHelper.ExecuteSQL(strSQL)
        strError = dbHelper.errorMessage
        If strError <> "" Then
            MessageBox.Show(strError, "Error in update")
        End If

        ' This is raised even after an error, and the form stays open afterwards.
        RaiseEvent UpdateAlias()

    End Sub

    ' Get existing folderAlias
    Private Function getFolderAlias(ByVal site_id As Integer, ByVal folder As String) As String
        Dim strAlias As String = ""
        Dim tbData As DataTable
        Dim strError As String
        Dim strSQL As String = " SELECT folderalias FROM tblfolderalias WHERE " & _
                                "site_id = " & site_id & _
                                " AND folder = '" & Replace(folder, "'", "''") & "'"
        tbData = dbHelper.DataTable(strSQL)
        strError = dbHelper.errorMessage

        ' An error takes precedence over any rows returned. Both an error and no matching row give
        ' an empty alias.
        If strError <> "" Then
            MessageBox.Show(strError, "Error in getting folder alias")
        ElseIf tbData.Rows.Count > 0 Then
            ' If several rows match, only the first one is read.
            strAlias = tbData.Rows(0).Item("folderalias").ToString
        Else
            strAlias = ""
        End If
        Return strAlias

    End Function
#End Region

End Class
