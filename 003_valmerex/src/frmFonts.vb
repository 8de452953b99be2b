Option Explicit On
Public Class frmFonts
    Dim m_strConnect As String
    Dim m_intSite_id As Integer
    Dim m_columnName As String  ' which table column to update
    Dim m_strFont As String

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Names the tblDefineSite column that cmdUpdate_Click writes; it goes into the SQL text as
    ''' given, so it must be set before Update is clicked.
    ''' </summary>
    Public WriteOnly Property columnName() As String
        Set(ByVal Value As String)
            m_columnName = Value
        End Set
    End Property

    ''' <summary>
    ''' The recid of the tblDefineSite row that the update targets.
    ''' </summary>
    Public WriteOnly Property siteid() As Integer
        Set(ByVal Value As Integer)
            m_intSite_id = Value
        End Set
    End Property

    ''' <summary>
    ''' A comma-separated list of font names, read on Load to pre-check matching entries, so it must
    ''' be set before the form is shown.
    ''' </summary>
    Public WriteOnly Property fontvalue() As String
        Set(ByVal Value As String)
            m_strFont = Value
        End Set
    End Property

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
        Dim checked As CheckedListBox.CheckedItemCollection
        Dim i As Integer
        Dim reply As Integer
        Dim strError As String
        Dim strType As String = ""
        Dim strSQL As String
        Dim strFontlist As String
        Dim strFont As String = ""

        ' update the appropriate tblDefineSite column (m_columnName) for this siteid
        strFontlist = ""
        strSQL = ""
        strError = ""
        reply = 0

        checked = chkFonts.CheckedItems

        ' Joins the checked names in list order with commas and no spaces, so checking Arial and
        ' Verdana gives "Arial,Verdana"; with nothing checked, the column is set to an empty
        ' string.
        For i = 0 To checked.Count - 1
            strFont = CType(checked(i), String)
            If i = 0 Then
                strFontlist = strFont
            Else
                strFontlist = strFontlist & "," & strFont
            End If
        Next i

        ' Apostrophes are doubled so that a font name containing one stays inside the quoted
        ' literal.
        strSQL = " UPDATE tblDefineSite SET " & m_columnName & " = '" & strFontlist.Replace("'", "''") & "' WHERE recid = " & m_intSite_id

        reply = dbHelper.ExecuteSQL(strSQL)
        strError = dbHelper.errorMessage

        ' Success is judged only by dbHelper.errorMessage, not by reply; UpdateFormat is raised
        ' only then, and the form stays open either way.
        If strError <> "" Then
            MessageBox.Show(strError & " " & "cmdUpdate_Click, frmFonts", "Error")
        Else
            ' Raise an update event
            RaiseEvent UpdateFormat()

        End If

    End Sub


    Private Sub frmFonts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DisplayList()
    End Sub

    ''' <summary>
    ''' Adds every tblfontlist row to chkFonts and checks it when its name exactly equals one of the
    ''' split pieces of m_strFont; pieces are not trimmed, so "Arial, Verdana" would leave Verdana
    ''' unchecked.
    ''' </summary>
    Private Sub DisplayList()
        m_strConnect = Globals.databaseConnection
        Dim chkState As Boolean
        Dim strFonts() As String = {""}
        Dim i As Integer
        Dim j As Integer
        Dim datViews As DataTable
        Dim strError As String
        Dim strSQL As String

        ' split m_strFont up into an array strFonts
        If m_strFont <> "" Then
            strFonts = m_strFont.Split(",")
        End If

        chkState = False

        strError = ""

        strSQL = "SELECT fontname FROM tblfontlist ORDER BY fontname"

        datViews = dbHelper.DataTable(strSQL)
        strError = dbHelper.errorMessage

        If strError = "" Then
            For i = 0 To datViews.Rows.Count - 1
                chkState = False
                For j = 0 To UBound(strFonts)
                    If strFonts(j) = datViews.Rows(i)("fontname").ToString Then
                        chkState = True
                    End If
                Next
                chkFonts.Items.Add(datViews.Rows(i)("fontname"), chkState)
            Next i
        Else
            MessageBox.Show("Error with tblfontlist - " & strError, "Error")
        End If
    End Sub

    ''' <summary>
    ''' Carries no arguments, so a handler must reread the saved value itself to refresh.
    ''' </summary>
    Public Event UpdateFormat()

End Class
