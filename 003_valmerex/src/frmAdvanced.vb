''' <summary>
''' Modal form that loads and edits the excluded-files text of one tbldefinesite row, identified by
''' the record id passed to the constructor and kept in m_recid for the save.
''' </summary>
Public Class frmAdvanced

    Private m_recid As Integer
    Public Sub New(ByVal recid As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_recid = recid

        Dim ds As DataTable
        Dim strExcludedFiles As String
        Dim strSql As String = " SELECT excludedfiles FROM tbldefinesite WHERE recid = " & m_recid
        ds = dbHelper.DataTable(strSql)
        ' Assumes the row exists: with no matching recid, Rows(0) throws. A database null is shown
        ' as an empty box.
        If IsDBNull(ds.Rows(0)("excludedfiles")) Then
            strExcludedFiles = ""
        Else
            strExcludedFiles = ds.Rows(0)("excludedfiles")
        End If

        txtExcludedFiles.Text = strExcludedFiles

        cmdSave.Focus()

    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim strSql As String
        Dim intRows As Integer
        Dim strMsg As String

        ' Quotes in the text are doubled for the SQL literal. The form stays open after saving,
        ' and only cmdExit closes it.
        strSql = " UPDATE tbldefinesite SET excludedfiles = '" & txtExcludedFiles.Text.Replace("'", "''") & "' WHERE recid = " & m_recid
        intRows = dbHelper.ExecuteSQL(strSql)
        strMsg = dbHelper.errorMessage
        If strMsg <> "" Then
            MessageBox.Show(strMsg, "Error in defining excluded files")
        Else
            MessageBox.Show("Updated", "Updates")
        End If

    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub
End Class
