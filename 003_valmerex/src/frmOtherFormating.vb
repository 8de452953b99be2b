''' <summary>
''' Lists one site's formatting settings in a two-column ListView and lets the user edit a setting
''' by clicking its row. DisplayList rebuilds the rows from a fresh clsOtherFormating loaded for the
''' site id given to the constructor. A click matches the row's label against the strings in
''' formatNames. It then either opens an editor dialog, seeded with the site id, the database column
''' name and the current value, or toggles a Boolean column directly through ChangeFlag. When a
''' dialog raises UpdateFormat, the form calls DisplayList again, so the list shows the stored
''' values. The constructor must fill formatNames before Load, because both the row labels and the
''' click dispatch depend on them.
''' </summary>
Public Class frmOtherFormating
    ''' <summary>
    ''' Declared WithEvents so the UpdateFormat handlers at the end stay attached even though
    ''' lstFormat_Click assigns a new dialog instance to these fields before each ShowDialog.
    ''' </summary>
    Private WithEvents fSizeChange As frmChangeSize = New frmChangeSize
    Private WithEvents fChangeText As frmChangeText = New frmChangeText
    Private WithEvents fChangeTextArea As frmChangeTextArea = New frmChangeTextArea
    ''' <summary>
    ''' Holds the settings from the most recent DisplayList; lstFormat_Click reads it to seed
    ''' dialogs and to pass the current flag value to ChangeFlag.
    ''' </summary>
    Dim format As clsOtherFormating
    Dim m_intSite_id As Integer
    
    ''' <summary>
    ''' Pairs each row label with the tbldefinesite column it edits. The labels are both the
    ''' displayed row text and the Select Case keys in lstFormat_Click, so they must stay distinct
    ''' from each other.
    ''' </summary>
    Private Structure structFormatNames
        Dim MetaTagDescription As String
        Dim BlankLinesBetweenLinks As String
        Dim BlankLinesBetweenGroups As String
        Dim ContentSampleLength As String
        Dim ContentSampleStart As String
        Dim IncludeWC3Declaration As String
        Dim WC3DocTypeDeclaration As String
        Dim GroupNameForUnnamedGroups As String
        Dim TableBorderWidth As String
        Dim TableCellPadding As String
        Dim TableCellSpacing As String
        Dim DisplayEllipsis As String
        Dim MetaTagDescriptionColumn As String
        Dim BlankLinesBetweenLinksColumn As String
        Dim BlankLinesBetweenGroupsColumn As String
        Dim ContentSampleLengthColumn As String
        Dim ContentSampleStartColumn As String
        Dim IncludeWC3DeclarationColumn As String
        Dim WC3DocTypeDeclarationColumn As String
        Dim GroupNameForUnnamedGroupsColumn As String
        Dim TableBorderWidthColumn As String
        Dim TableCellPaddingColumn As String
        Dim TableCellSpacingColumn As String
        Dim DisplayEllipsisColumn As String

    End Structure

    Private formatNames As structFormatNames

    Public Sub New(ByVal site_id As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_intSite_id = site_id

        ' Renaming a label here changes both what the list shows and what the click handler
        ' matches, because both use these same strings.
        With formatNames
            .MetaTagDescription = "meta tag to map to description field"
            .BlankLinesBetweenLinks = "Blank lines between links"
            .BlankLinesBetweenGroups = "Blank lines between categories"
            .ContentSampleLength = "Content sample length"
            .ContentSampleStart = "Content sample start"
            .IncludeWC3Declaration = "Include WC3 declaration"
            .WC3DocTypeDeclaration = "WC3 DOCTYPE declaration"
            .GroupNameForUnnamedGroups = "Category name for unnamed categories"
            .TableBorderWidth = "Table border width"
            .TableCellPadding = "Table cell width"
            .TableCellSpacing = "Table cell spacing"
            .DisplayEllipsis = "Display ... after content sample"

            ' These column names are handed to the dialogs as columnName, and for the two flags
            ' they are concatenated into the UPDATE statement in ChangeFlag.
            .MetaTagDescriptionColumn = "metatagmap"
            .BlankLinesBetweenLinksColumn = "blanklinesbetweenlinks"
            .BlankLinesBetweenGroupsColumn = "blanklinesbetweengroups"
            .ContentSampleLengthColumn = "length_of_extract"
            .ContentSampleStartColumn = "start_of_extract"
            .IncludeWC3DeclarationColumn = "includew3cdeclaration"
            .WC3DocTypeDeclarationColumn = "w3cdoctypedeclaration"
            .GroupNameForUnnamedGroupsColumn = "groupnameforunnamedgroup"
            .TableBorderWidthColumn = "tableborderwidth"
            .TableCellPaddingColumn = "tablecellpadding"
            .TableCellSpacingColumn = "tablecellspacing"
            .DisplayEllipsisColumn = "displayellipsis"
        End With

    End Sub


    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Me.Close()
    End Sub

    Private Sub frmOtherFormating_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' MultiSelect is turned off so at most one row is selected, which the click handler relies
        ' on when it picks a single label.
        lstFormat.View = View.Details
        lstFormat.Columns.Add("Item", 200, HorizontalAlignment.Left)
        lstFormat.Columns.Add("Details", 156, HorizontalAlignment.Left)
        lstFormat.MultiSelect = False


        ' Runs after the columns exist, so each row's value lands in the Details column.
        DisplayList()
    End Sub

    Private Sub DisplayList()


        ' A new object is loaded on every refresh, so values written by a dialog or by ChangeFlag
        ' appear in the list.
        format = New clsOtherFormating(m_intSite_id)

        ' Rows are addressed by fixed index 0 to 11 below, so the order of these Add calls fixes
        ' those indexes; inserting a row means renumbering every index after it.
        lstFormat.Items.Clear()

        lstFormat.Items.Add(formatNames.MetaTagDescription)
        lstFormat.Items(0).SubItems.Add(format.MetaTagDescription.ToString)

        lstFormat.Items.Add(formatNames.BlankLinesBetweenLinks)
        lstFormat.Items(1).SubItems.Add(format.BlankLinesBetweenLinks.ToString)

        lstFormat.Items.Add(formatNames.BlankLinesBetweenGroups)
        lstFormat.Items(2).SubItems.Add(format.BlankLinesBetweenGroups.ToString)


        lstFormat.Items.Add(formatNames.ContentSampleLength)
        lstFormat.Items(3).SubItems.Add(format.ContentSampleLength.ToString)

        lstFormat.Items.Add(formatNames.ContentSampleStart)
        lstFormat.Items(4).SubItems.Add(format.ContentSampleStart.ToString)

        ' Boolean settings such as this one display through ToString as True or False.
        lstFormat.Items.Add(formatNames.IncludeWC3Declaration)
        lstFormat.Items(5).SubItems.Add(format.IncludeWC3Declaration.ToString)

        lstFormat.Items.Add(formatNames.WC3DocTypeDeclaration)
        lstFormat.Items(6).SubItems.Add(format.WC3DocTypeDeclaration.ToString)

        lstFormat.Items.Add(formatNames.GroupNameForUnnamedGroups)
        lstFormat.Items(7).SubItems.Add(format.GroupNameForUnnamedGroups.ToString)

        lstFormat.Items.Add(formatNames.TableBorderWidth)
        lstFormat.Items(8).SubItems.Add(format.TableBorderWidth.ToString)

        lstFormat.Items.Add(formatNames.TableCellPadding)
        lstFormat.Items(9).SubItems.Add(format.TableCellPadding.ToString)

        lstFormat.Items.Add(formatNames.TableCellSpacing)
        lstFormat.Items(10).SubItems.Add(format.TableCellSpacing.ToString)

        lstFormat.Items.Add(formatNames.DisplayEllipsis)
        lstFormat.Items(11).SubItems.Add(format.DisplayEllipsis.ToString)

    End Sub

    Private Sub lstFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFormat.Click

        Dim SelectedItem As String = ""
        Dim ThisItem As ListViewItem

        ' If nothing is selected, SelectedItem stays an empty string, which matches no label, so
        ' the click does nothing.
        Dim OtherFormatingCollection As ListView.SelectedListViewItemCollection = lstFormat.SelectedItems
        For Each ThisItem In OtherFormatingCollection
            ' SubItems(0) is the row's own text, the label rather than the value, which is what
            ' the cases below compare against.
            SelectedItem = ThisItem.SubItems(0).Text
        Next

        Select Case SelectedItem
            Case formatNames.MetaTagDescription

                ' Each text setting gets a new dialog instance, which receives the site id, the
                ' column to write, a caption and the current value. ShowDialog blocks until the
                ' dialog closes.
                fChangeText = New frmChangeText
                fChangeText.siteid = m_intSite_id
                fChangeText.columnName = formatNames.MetaTagDescriptionColumn
                fChangeText.Text = formatNames.MetaTagDescription
                fChangeText.txtSize.Text = format.MetaTagDescription
                fChangeText.ShowDialog()

            Case formatNames.BlankLinesBetweenLinks

                ' The size dialog follows the same seeding pattern; the cases below differ only in
                ' the column, caption and current value they pass.
                fSizeChange = New frmChangeSize
                fSizeChange.siteid = m_intSite_id
                fSizeChange.columnName = formatNames.BlankLinesBetweenLinksColumn
                fSizeChange.Text = formatNames.BlankLinesBetweenLinks
                fSizeChange.txtSize.Text = format.BlankLinesBetweenLinks
                fSizeChange.ShowDialog()

            Case formatNames.BlankLinesBetweenGroups

                fSizeChange = New frmChangeSize
                fSizeChange.siteid = m_intSite_id
                fSizeChange.columnName = formatNames.BlankLinesBetweenGroupsColumn
                fSizeChange.Text = formatNames.BlankLinesBetweenGroups
                fSizeChange.txtSize.Text = format.BlankLinesBetweenGroups
                fSizeChange.ShowDialog()

            Case formatNames.ContentSampleLength

                fSizeChange = New frmChangeSize
                fSizeChange.siteid = m_intSite_id
                fSizeChange.columnName = formatNames.ContentSampleLengthColumn
                fSizeChange.Text = formatNames.ContentSampleLength
                fSizeChange.txtSize.Text = format.ContentSampleLength
                fSizeChange.ShowDialog()

            Case formatNames.ContentSampleStart

                fSizeChange = New frmChangeSize
                fSizeChange.siteid = m_intSite_id
                fSizeChange.columnName = formatNames.ContentSampleStartColumn
                fSizeChange.Text = formatNames.ContentSampleStart
                fSizeChange.txtSize.Text = format.ContentSampleStart
                fSizeChange.ShowDialog()

            Case formatNames.IncludeWC3Declaration

                ' Flags open no dialog; ChangeFlag writes the opposite value at once and refreshes
                ' the list.
                ChangeFlag(formatNames.IncludeWC3DeclarationColumn, format.IncludeWC3Declaration)

            Case formatNames.WC3DocTypeDeclaration

                ' The DOCTYPE declaration is edited in the text-area dialog, with the same seeding
                ' as the other dialogs.
                fChangeTextArea = New frmChangeTextArea
                fChangeTextArea.siteid = m_intSite_id
                fChangeTextArea.columnName = formatNames.WC3DocTypeDeclarationColumn
                fChangeTextArea.Text = formatNames.WC3DocTypeDeclaration
                fChangeTextArea.txtSize.Text = format.WC3DocTypeDeclaration
                fChangeTextArea.ShowDialog()

            Case formatNames.GroupNameForUnnamedGroups

                fChangeText = New frmChangeText
                fChangeText.siteid = m_intSite_id
                fChangeText.columnName = formatNames.GroupNameForUnnamedGroupsColumn
                fChangeText.Text = formatNames.GroupNameForUnnamedGroups
                fChangeText.txtSize.Text = format.GroupNameForUnnamedGroups
                fChangeText.ShowDialog()

            Case formatNames.TableBorderWidth

                fSizeChange = New frmChangeSize
                fSizeChange.siteid = m_intSite_id
                fSizeChange.columnName = formatNames.TableBorderWidthColumn
                fSizeChange.Text = formatNames.TableBorderWidth
                fSizeChange.txtSize.Text = format.TableBorderWidth
                fSizeChange.ShowDialog()

            Case formatNames.TableCellPadding

                fSizeChange = New frmChangeSize
                fSizeChange.siteid = m_intSite_id
                fSizeChange.columnName = formatNames.TableCellPaddingColumn
                fSizeChange.Text = formatNames.TableCellPadding
                fSizeChange.txtSize.Text = format.TableCellPadding
                fSizeChange.ShowDialog()

            Case formatNames.TableCellSpacing

                fSizeChange = New frmChangeSize
                fSizeChange.siteid = m_intSite_id
                fSizeChange.columnName = formatNames.TableCellSpacingColumn
                fSizeChange.Text = formatNames.TableCellSpacing
                fSizeChange.txtSize.Text = format.TableCellSpacing
                fSizeChange.ShowDialog()

            Case formatNames.DisplayEllipsis

                ChangeFlag(formatNames.DisplayEllipsisColumn, format.DisplayEllipsis)


        End Select
    End Sub

    ''' <summary>
    ''' Writes the inverse of columnValue to the given column for this site, stored as "0" or "1".
    ''' For example, if DisplayEllipsis is currently True, flag becomes "0" and the statement is
    ''' UPDATE tbldefinesite SET displayellipsis = 0 WHERE recid = 7 for site id 7.
    ''' </summary>
    Private Sub ChangeFlag(ByVal columnName As String, ByVal columnValue As Boolean)

        Dim strError As String
        Dim flag As String
        Dim strSQL As String
        Dim recordsaffected As Integer

        If columnValue = True Then
            columnValue = False
            flag = "0"
        Else
            columnValue = True
            flag = "1"
        End If

        ' Built by concatenation; columnName comes from formatNames and the site id is an Integer.
        strSQL = " UPDATE tbldefinesite SET " & columnName & " = " & flag & " WHERE recid = " & m_intSite_id
        recordsaffected = dbHelper.ExecuteSQL(strSQL)

        ' dbHelper reports failure through errorMessage rather than by throwing here, so a
        ' non-empty message is the only failure signal checked.
        strError = dbHelper.errorMessage

        If strError <> "" Then
            MessageBox.Show(strError, "Error in update")
        End If

        ' The list is refreshed even after an error, so it shows whatever value is actually
        ' stored.
        DisplayList()
    End Sub

    ''' <summary>
    ''' Each editor dialog signals a saved change through UpdateFormat; reloading re-reads the
    ''' settings from storage rather than patching a single row.
    ''' </summary>
    Private Sub fSizeChange_UpdateFormat() Handles fSizeChange.UpdateFormat
        DisplayList()
    End Sub
    Private Sub fChangeText_UpdateFormat() Handles fChangeText.UpdateFormat
        DisplayList()
    End Sub
    Private Sub fChangeTextArea_UpdateFormat() Handles fChangeTextArea.UpdateFormat
        DisplayList()
    End Sub
End Class
