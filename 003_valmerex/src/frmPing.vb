''' <summary>
''' Edits the rows of tblping in a grid. Edits are written back only through UpdateData.
''' </summary>
Public Class frmPing
    'Windows form that allows the administrator to maintain the sites that are pinged
    Private m_strConnect As String
    Private m_objTable As DataTable
    ''' <summary>
    ''' The same query text is passed to dbHelper.Builder when saving, so changing it affects both
    ''' loading and saving.
    ''' </summary>
    Private m_strSQL As String = " SELECT recid, ping, name, url FROM tblping ORDER BY name "
    '
    ' initialise components and global variables
    '
    Private Sub frmPing_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_strConnect = Globals.databaseConnection
        ' The columns are defined before binding so that each bound field lands in its styled
        ' column by DataPropertyName.
        ChangeTableStyles()
        BindData()
    End Sub
    '
    ' display data in data grid
    '
    Private Sub BindData()
        '
        ' get a summary table
        '
        Dim strError As String = ""
        m_objTable = dbHelper.DataTable(m_strSQL)
        ' dbHelper reports failure through errorMessage rather than by throwing. An empty string
        ' means success.
        strError = dbHelper.errorMessage
        If strError = "" Then
            dgPing.DataSource = m_objTable
        Else
            MessageBox.Show("Error in displaying ping data " & strError, "Error", MessageBoxButtons.OK)
        End If
    End Sub
    '
    ' format data in data grid
    '
    Private Sub ChangeTableStyles()
        '
        ' set up recid column
        '
        Dim recidColumn As New DataGridViewTextBoxColumn
        ' The key column is hidden but still bound, so every row keeps its recid for the update.
        recidColumn.Visible = False
        recidColumn.DataPropertyName = "recid"
        recidColumn.HeaderText = "Recid"
        recidColumn.Width = 50
        dgPing.Columns.Add(recidColumn)


        Dim checkBoxColumn As DataGridViewCheckBoxColumn = New DataGridViewCheckBoxColumn()
        checkBoxColumn.DataPropertyName = "ping"
        checkBoxColumn.HeaderText = "Ping"
        checkBoxColumn.Width = 60
        dgPing.Columns.Add(checkBoxColumn)

        Dim nameColumn As New DataGridViewTextBoxColumn
        nameColumn.DataPropertyName = "name"
        nameColumn.HeaderText = "Name"
        nameColumn.Width = 120
        dgPing.Columns.Add(nameColumn)

        Dim urlColumn As New DataGridViewTextBoxColumn
        urlColumn.DataPropertyName = "url"
        urlColumn.HeaderText = "URL"
        urlColumn.Width = 374
        dgPing.Columns.Add(urlColumn)
    End Sub
    '
    ' user wants to update the data
    '
    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UpdateData()
    End Sub
    '
    ' close window
    '
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    '
    ' user closing window, so ensure data is updated
    '
    Private Sub frmPing_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Closing the window by any route commits pending edits without asking.
        UpdateData()
    End Sub
    '
    ' check if data has been changed, if so update using new dbhelper method
    '
    Private Sub UpdateData()
        Dim objTable As DataTable = CType(dgPing.DataSource, DataTable)
        ' A table that could not be loaded was never shown, so there is nothing to save.
        If objTable Is Nothing Then Exit Sub
        ' The row still being edited is committed first, so its changes count as well.
        BindingContext(objTable).EndCurrentEdit()
        '
        ' check if any rows have changed
        ' and if so place in a list since this data type returns RowState change as well
        '
        Dim objRows As ArrayList = New ArrayList()
        Dim strError As String = ""
        For Each objRow As DataRow In objTable.Rows
            ' Added, modified and deleted rows are all collected. Deleted rows remain in Rows
            ' until their changes are accepted.
            If objRow.RowState <> DataRowState.Unchanged Then objRows.Add(objRow)
        Next
        ' process them if we have any
        If objRows.Count = 0 Then Exit Sub
        dbHelper.Builder(m_strSQL, objRows)
        strError = dbHelper.errorMessage
        If strError <> "" Then
            MessageBox.Show("Error in updating ping data " & strError, "Error", MessageBoxButtons.OK)
        End If
    End Sub

End Class
