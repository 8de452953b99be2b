Option Explicit On 

Imports System.Data.SqlClient

Public Class frmLogging

    Private m_strConnect As String
    Private m_strError As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub frmLogging_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_strConnect = databaseConnection
        ChangeTableStyles()
        refreshdata()
    End Sub
    ''' <summary>
    ''' Replaces the grid's default columns with three fixed, read-only ones. The table style
    ''' applies only while the bound table's name matches the style's MappingName. Each column
    ''' MappingName must match a column returned by the query in refreshdata.
    ''' </summary>
    Private Sub ChangeTableStyles()
        ' i create a virtual table style for the datagrid
        Dim tableStyle As New DataGridTableStyle
        ' set the MappingName to the table name
        tableStyle.MappingName = "Table"

        ' i create a column style for logtext
        Dim TextCol As New DataGridTextBoxColumn
        ' set the properties of the DataGridTextBoxColumn
        TextCol.FormatInfo = Nothing
        TextCol.MappingName = "logtext"
        TextCol.HeaderText = "Log Text"
        TextCol.ReadOnly = True
        TextCol.Width = 260

        ' we add the the DataGridTextBoxColumn to the
        ' GridColumnStyles collectionof the DataGridTableStyle...
        tableStyle.GridColumnStyles.Add(TextCol)

        ' i create a column style for logtype
        Dim TypeCol As New DataGridTextBoxColumn
        ' we set different properties for the logtype column.
        TypeCol.FormatInfo = Nothing
        TypeCol.HeaderText = "Log type"
        TypeCol.MappingName = "logtype"
        TypeCol.ReadOnly = True
        TypeCol.Width = 170
        ' add the DataGridTextBoxColumn to the table style
        tableStyle.GridColumnStyles.Add(TypeCol)

        ' i create a column style for logwhen
        Dim WhenCol As New DataGridTextBoxColumn
        ' we set different properties for the logwhen column.
        WhenCol.Format = ""
        WhenCol.FormatInfo = Nothing
        WhenCol.HeaderText = "Date"
        WhenCol.MappingName = "logwhen"
        WhenCol.ReadOnly = True
        WhenCol.Width = 130
        ' add the DataGridTextBoxColumn to the table style
        tableStyle.GridColumnStyles.Add(WhenCol)

        ' At the end i add the table style to the TableStyles collection
        ' of the datagrid
        dgLoggings.TableStyles.Add(tableStyle)
    End Sub
    Public Sub refreshdata()
        Dim strSQL As String
        Dim dtLoggings As DataTable
        Dim strErrorMessage As String

        ' Newest entries come first. The column names here are the ones the grid's column styles
        ' map to.
        strSQL = " SELECT logtext, logtype, logwhen " & _
        "FROM tbllogtext " & _
        "ORDER BY logwhen desc "

        ' An empty errorMessage counts as success. On failure the grid keeps its previous data
        ' source and only the message is shown.
        dtLoggings = dbHelper.DataTable(strSQL)
        strErrorMessage = dbHelper.errorMessage
        If strErrorMessage = "" Then
            dgLoggings.DataSource = dtLoggings
        Else
            MsgBox(strErrorMessage)
        End If

        ' This runs on both the success and the error path, so the cursor is always reset.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Deletes every log row, then reloads the grid even if the delete reported an error, so the
    ''' grid shows what is left.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        Dim log As New clsLogTable
        log.DeleteTableContents()

        Dim strError As String

        strError = log.ErrorMessage

        If strError <> "" Then
            MsgBox(strError)
        End If
        refreshdata()

        Exit Sub

    End Sub
End Class
