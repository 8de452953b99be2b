''' <summary>
''' Lists the folder-to-alias pairs stored in tblFolderAlias for one site and opens an alias editor
''' for the folder that was clicked. The site id comes in through the constructor and scopes both
''' the query and the error log file name. A single frmChangeAlias instance is kept for the life of
''' this form. Load subscribes to its UpdateAlias event so that the list is reloaded whenever that
''' dialog raises it.
''' </summary>
Public Class frmFolderAlias

  Private m_intSite_id As Integer
  ''' <summary>
  ''' The same editor instance is reused on every click, so siteid and foldername must be set again
  ''' before each ShowDialog.
  ''' </summary>
  Private changeAlias As New frmChangeAlias

  Public Sub New(ByVal site_id As Integer)

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    m_intSite_id = site_id
  End Sub

  Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
    Me.Close()
  End Sub

  Private Sub frmFolderAlias_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' The handler is attached once here, not per click, so each UpdateAlias raise triggers one
    ' reload.
    AddHandler changeAlias.UpdateAlias, AddressOf event_alias

    lstFolders.View = View.Details
    lstFolders.Columns.Add("Folder name", 170, HorizontalAlignment.Left)
    lstFolders.Columns.Add("Folder Alias", 168, HorizontalAlignment.Left)
    lstFolders.MultiSelect = False

    DisplayList()
  End Sub

  Private Sub DisplayList()

    Dim strSQL As String = ""
    Dim strError As String = ""
    Dim strFolder As String = ""
    Dim strFolderAlias As String = ""
    Dim dt As DataTable
    Dim i As Integer

    lstFolders.Items.Clear()

    ' The site id is an Integer, so it is appended as plain digits, for example "WHERE site_id =
    ' 7".
    strSQL = " SELECT folder, folderalias FROM tblFolderAlias WHERE site_id = " & m_intSite_id & " ORDER BY folder "

    dt = dbHelper.DataTable(strSQL)

    strError = dbHelper.errorMessage

    ' On a query error the list stays empty because it was already cleared. Errors are logged only
    ' when loggingState is exactly "true".
    If Not strError = "" Then
      If loggingState = "true" Then
        Dim objLogT As New clsLogTable
        objLogT.AddToTable("Error in displaying folder alias [frmFolderAlias, DisplayList]", strError)

        Dim objLogTF As New clsLogToTextFile
        ' For site 7, this writes to error_7.txt in the current directory.
        objLogTF.AddText("Error in displaying folder alias [frmFolderAlias, DisplayList] " & strError & vbNewLine, CurDir() & "\error_" & m_intSite_id & ".txt")
      End If
    Else
      For i = 0 To dt.Rows.Count - 1
        strFolder = dt.Rows(i)("folder").ToString
        strFolderAlias = dt.Rows(i)("folderalias").ToString

        lstFolders.Items.Add(strFolder)

        ' Items(i) matches row i only because the list was cleared and items are appended in row
        ' order.
        lstFolders.Items(i).SubItems.Add(strFolderAlias)
      Next
    End If

  End Sub

  Private Sub lstFolders_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFolders.Click
    Dim lvi As ListViewItem
    Dim strFolder As String = ""
    Dim lvic As ListView.SelectedListViewItemCollection
    ' Get a collection of all selected items
    lvic = lstFolders.SelectedItems
    ' The collection supports enumeration
    For Each lvi In lvic
      ' MultiSelect is off, so at most one item is seen here. If nothing is selected, strFolder
      ' stays empty and the dialog still opens.
      strFolder = lvi.SubItems(0).Text
    Next lvi

    changeAlias.siteid = m_intSite_id
    changeAlias.foldername = strFolder
    ' ShowDialog blocks until the editor closes. The list is refreshed only through the
    ' UpdateAlias event, not after this call.
    changeAlias.ShowDialog()
  End Sub

  Private Sub event_alias()
    DisplayList()
  End Sub

End Class
