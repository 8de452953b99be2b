''' <summary>
''' Shows and edits the display formatting of one site in a two-column list: item label and details.
''' DisplayList reloads a clsFormat for the stored site id and fills six rows in a fixed order:
''' title, description, URL, extract, folder and A to Z links. Each row shows either the item's CSS
''' string or a FONT/SIZE/COLOR summary, depending on that item's use-CSS flag. Clicking a row
''' matches its label against formatNames and opens frmChangeLayout modally, primed with that item's
''' column names and current values. That form's UpdateFormat event calls DisplayList again, so the
''' list is rebuilt from freshly loaded values.
''' </summary>
Public Class frmFormatLayout
    ' Dispays and sets formatting for a site
    Private format As clsFormat   ' Site format
    ''' <summary>
    ''' Set once in the constructor. It keys both the clsFormat load and every frmChangeLayout
    ''' opened from this form.
    ''' </summary>
    Private m_intSite_id As Integer ' Site id
    ''' <summary>
    ''' Declared WithEvents so that UpdateFormat reaches fChangeLayout_UpdateFormat. Each click
    ''' assigns a new instance, and VB moves the Handles wiring to whichever instance the field
    ''' holds at the time.
    ''' </summary>
    Private WithEvents fChangeLayout As New frmChangeLayout
    ''' <summary>
    ''' Filled entirely in the constructor and only read afterwards.
    ''' </summary>
    Private formatNames As structFormatNames

    ''' <summary>
    ''' The label strings do two jobs. They are the text of the first column and the values
    ''' lstFormat_Click matches against, so editing a label in the constructor changes both
    ''' together. The labels must stay distinct, because Select Case takes the first matching case.
    ''' </summary>
    Private Structure structFormatNames

        'These strings just for form
        Public titleLayout As String
        Public titleFont As String
        Public titleSize As String
        Public titleColor As String

        Public descriptionLayout As String
        Public descriptionFont As String
        Public descriptionSize As String
        Public descriptionColor As String

        Public urlLayout As String
        Public urlFont As String
        Public urlSize As String
        Public urlColor As String


        Public extractLayout As String
        Public extractFont As String
        Public extractSize As String
        Public extractColor As String


        Public categoryLayout As String
        Public categoryFont As String
        Public categorySize As String
        Public categoryColor As String

        Public atozLayout As String
        Public atozFont As String
        Public atozSize As String
        Public atozColor As String

        'These strings for values reterived from db.
        Public titleFontColumn As String
        ''' <summary>
        ''' These names are not used for reading here; clsFormat supplies the values. They are
        ''' handed to frmChangeLayout as the column names it is to change for this site.
        ''' </summary>
        Public titleSizeColumn As String
        Public titleColorColumn As String

        Public descriptionFontColumn As String
        Public descriptionSizeColumn As String
        Public descriptionColorColumn As String

        Public urlFontColumn As String
        Public urlSizeColumn As String
        Public urlColorColumn As String

        Public extractFontColumn As String
        Public extractSizeColumn As String
        Public extractColorColumn As String

        Public categoryFontColumn As String
        Public categorySizeColumn As String
        Public categoryColorColumn As String

        Public atozFontColumn As String
        Public atozSizeColumn As String
        Public atozColorColumn As String

        ' If display this item from CSS rather than values held in db.
        Public cssUseTitleColumn As String
        ''' <summary>
        ''' Names of the per-item flag columns. Their values, read through clsFormat, decide which
        ''' branch DisplayList takes for each row.
        ''' </summary>
        Public cssUseDescriptionColumn As String
        Public cssUseURLColumn As String
        Public cssUseExtractColumn As String
        Public cssUseCategoryColumn As String
        Public cssUseAtoZColumn As String

        'CSS strings
        Public cssTitleColumn As String
        ''' <summary>
        ''' Names of the columns holding each item's CSS text, which DisplayList shows in place of
        ''' the FONT/SIZE/COLOR summary when the flag is set.
        ''' </summary>
        Public cssDescriptionColumn As String
        Public cssURLColumn As String
        Public cssExtractColumn As String
        Public cssCategoryColumn As String
        Public cssAtoZColumn As String
    End Structure

    ''' <summary>
    ''' InitializeComponent runs first so the designer controls exist before anything else. The
    ''' constructor itself reads no data; loading waits until DisplayList runs from the Load
    ''' handler.
    ''' </summary>
    Sub New(ByVal site_id As Integer)
        ' Assign names to the format

        InitializeComponent()
        m_intSite_id = site_id

        '--------------------------------------------------------------
        ' This next block for dislaying form only
        formatNames.titleLayout = "Title"
        ' The category item is labelled "Folder" for display, so the row and the case that handles
        ' it both use that word.
        formatNames.titleFont = "Title Font"
        formatNames.titleColor = "Title Color"
        formatNames.titleSize = "Title Size"

        formatNames.descriptionLayout = "Description"
        formatNames.descriptionFont = "Description Font"
        formatNames.descriptionColor = "Description Color"
        formatNames.descriptionSize = "Description Size"

        formatNames.urlLayout = "URL"
        formatNames.urlFont = "URL Font"
        formatNames.urlColor = "URL Color"
        formatNames.urlSize = "URL Size"


        formatNames.extractLayout = "Extract"
        formatNames.extractFont = "Extract Font"
        formatNames.extractColor = "Extract Color"
        formatNames.extractSize = "Extract Size"


        formatNames.categoryLayout = "Folder"
        formatNames.categoryFont = "Folder Font"
        formatNames.categoryColor = "Folder Color"
        formatNames.categorySize = "Folder Size"

        formatNames.atozLayout = "A To Z Links"
        formatNames.atozFont = "A toZ Font"
        formatNames.atozColor = "A to Z Color"
        formatNames.atozSize = "A to Z Size"
        '------------------------------------------------------------
        ' This next block for pulling values


        'Names in database for this site
        formatNames.titleFontColumn = "titlefont"
        ' Column-name strings are all lower case and are passed to frmChangeLayout exactly as
        ' written.
        formatNames.titleColorColumn = "titlecolor"
        formatNames.titleSizeColumn = "titlesize"

        formatNames.descriptionSizeColumn = "descriptionsize"
        formatNames.descriptionColorColumn = "descriptioncolor"
        formatNames.descriptionFontColumn = "descriptionfont"


        formatNames.urlSizeColumn = "urlsize"
        formatNames.urlColorColumn = "urlcolor"
        formatNames.urlFontColumn = "urlfont"


        formatNames.extractSizeColumn = "extractsize"
        formatNames.extractColorColumn = "extractcolor"
        formatNames.extractFontColumn = "extractfont"

        formatNames.categorySizeColumn = "categorysize"
        formatNames.categoryColorColumn = "categorycolor"
        formatNames.categoryFontColumn = "categoryfont"


        formatNames.atozSizeColumn = "atozsize"
        formatNames.atozColorColumn = "atozcolor"
        formatNames.atozFontColumn = "atozfont"


        formatNames.cssUseTitleColumn = "usecsstitle"
        formatNames.cssUseDescriptionColumn = "usecssdescription"
        formatNames.cssUseURLColumn = "usecssurl"
        formatNames.cssUseExtractColumn = "usecssextract"
        formatNames.cssUseCategoryColumn = "usecsscategory"
        formatNames.cssUseAtoZColumn = "usecssatoz"

        formatNames.cssTitleColumn = "csstitle"
        formatNames.cssDescriptionColumn = "cssdescription"
        formatNames.cssURLColumn = "cssurl"
        formatNames.cssExtractColumn = "cssextract"
        formatNames.cssCategoryColumn = "csscategory"
        formatNames.cssAtoZColumn = "cssatoz"
        '--------------------------------------------------------------------------

    End Sub

    Private Sub frmFormat_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setup the form

        lstFormat.View = View.Details   ' View type

        ' Column 0 carries the label that lstFormat_Click reads back, and column 1 carries the
        ' details text; the widths are in pixels.
        lstFormat.Columns.Add("Item", 130, HorizontalAlignment.Left)    ' Column for Item
        lstFormat.Columns.Add("Details", 308, HorizontalAlignment.Left)    ' Column for description

        ' With single selection, the loop in lstFormat_Click sees at most one selected item.
        lstFormat.MultiSelect = False   ' Single selection on list

        DisplayList()       ' Display list of properties for site
    End Sub

    ''' <summary>
    ''' Rebuilds the whole list from a newly constructed clsFormat, so values saved through
    ''' frmChangeLayout show up here. Rows are addressed by index right after being added. Because
    ''' the list is cleared first and the blocks add rows in order, block n always writes to row n;
    ''' reordering the blocks without changing the indices would put details on the wrong rows.
    ''' </summary>
    Private Sub DisplayList()
        ' Display a  list of properties for the site
        Dim strFont As String
        Dim strSize As String
        Dim strColor As String
        Dim strValue As String      ' Value for property


        ' Constructing clsFormat with the site id is where this form's values come from, and it
        ' happens on every refresh.
        format = New clsFormat(m_intSite_id)   ' This site format

        ' Without clearing, a refresh would append six more rows and the fixed indices would point
        ' at the old rows.
        lstFormat.Items.Clear()     ' Clear the list

        ' Title
        strValue = ""
        ' In CSS mode the raw CSS text becomes the details, and the font, size and color values
        ' are not shown at all.
        If format.useCssTitle Then
            strValue = format.cssTitle
            lstFormat.Items.Add(formatNames.titleLayout)
            lstFormat.Items(0).SubItems.Add(strValue)
        Else
            ' The three values are turned into strings so that empty ones can be left out of the
            ' summary below.
            strFont = format.titleFont.ToString
            strSize = format.titleSize.ToString
            strColor = format.titleColor.ToString

            ' Parts are joined in the order FONT, SIZE, COLOR, skipping empty ones. For example,
            ' font Arial, size 2 and an empty color give "FONT=Arial SIZE=2". With an empty font
            ' and size 2 the result is " SIZE=2", with a leading space, and with all three empty
            ' the details cell is blank.
            strValue = ""
            If strFont <> "" Then
                strValue = strValue + "FONT=" + strFont
            End If

            If strSize <> "" Then
                strValue = strValue + " SIZE=" + strSize
            End If

            If strColor <> "" Then
                strValue = strValue + " COLOR=" + strColor
            End If
            ' Item text is the label from formatNames, and the details go into the item's second
            ' column as its first added subitem.
            lstFormat.Items.Add(formatNames.titleLayout)
            lstFormat.Items(0).SubItems.Add(strValue)
        End If

        ' Description
        If format.useCssDescription Then
            ' Same pattern as the title block, writing to row 1.
            strValue = format.cssDescription
            lstFormat.Items.Add(formatNames.descriptionLayout)
            lstFormat.Items(1).SubItems.Add(strValue)
        Else
            ' Summary built the same way as for the title, with the same leading-space case when
            ' the font is empty.
            strFont = format.descriptionFont.ToString
            strSize = format.descriptionSize.ToString
            strColor = format.descriptionColor.ToString
            strValue = ""
            If strFont <> "" Then
                strValue = strValue + "FONT=" + strFont
            End If

            If strSize <> "" Then
                strValue = strValue + " SIZE=" + strSize
            End If

            If strColor <> "" Then
                strValue = strValue + " COLOR=" + strColor
            End If
            lstFormat.Items.Add(formatNames.descriptionLayout)
            lstFormat.Items(1).SubItems.Add(strValue)
        End If

        ' URL
        If format.useCssURL Then
            ' URL block, writing to row 2.
            strValue = format.cssURL
            lstFormat.Items.Add(formatNames.urlLayout)
            lstFormat.Items(2).SubItems.Add(strValue)
        Else
            strFont = format.urlFont.ToString
            strSize = format.urlSize.ToString
            strColor = format.urlColor.ToString
            strValue = ""
            If strFont <> "" Then
                strValue = strValue + "FONT=" + strFont
            End If

            If strSize <> "" Then
                strValue = strValue + " SIZE=" + strSize
            End If

            If strColor <> "" Then
                strValue = strValue + " COLOR=" + strColor
            End If
            lstFormat.Items.Add(formatNames.urlLayout)
            lstFormat.Items(2).SubItems.Add(strValue)
        End If

        ' Extract
        If format.useCssExtract Then
            ' Extract block, writing to row 3.
            strValue = format.cssExtract
            lstFormat.Items.Add(formatNames.extractLayout)
            lstFormat.Items(3).SubItems.Add(strValue)
        Else
            strFont = format.extractFont.ToString
            strSize = format.extractSize.ToString
            strColor = format.extractColor.ToString
            strValue = ""
            If strFont <> "" Then
                strValue = strValue + "FONT=" + strFont
            End If

            If strSize <> "" Then
                strValue = strValue + " SIZE=" + strSize
            End If

            If strColor <> "" Then
                strValue = strValue + " COLOR=" + strColor
            End If
            lstFormat.Items.Add(formatNames.extractLayout)
            lstFormat.Items(3).SubItems.Add(strValue)
        End If

        ' Category
        If format.useCssCategory Then
            ' Folder block, writing to row 4, labelled with the "Folder" text rather than
            ' "Category".
            strValue = format.cssCategory
            lstFormat.Items.Add(formatNames.categoryLayout)
            lstFormat.Items(4).SubItems.Add(strValue)
        Else
            strFont = format.categoryFont.ToString
            strSize = format.categorySize.ToString
            strColor = format.categoryColor.ToString
            strValue = ""
            If strFont <> "" Then
                strValue = strValue + "FONT=" + strFont
            End If

            If strSize <> "" Then
                strValue = strValue + " SIZE=" + strSize
            End If

            If strColor <> "" Then
                strValue = strValue + " COLOR=" + strColor
            End If
            lstFormat.Items.Add(formatNames.categoryLayout)
            lstFormat.Items(4).SubItems.Add(strValue)
        End If
        ' A to Z Layout
        If format.useCssAtoZ Then
            ' A to Z block, writing to row 5, the last row.
            strValue = format.cssAtoZ
            lstFormat.Items.Add(formatNames.atozLayout)
            lstFormat.Items(5).SubItems.Add(strValue)
        Else
            strFont = format.atozFont.ToString
            strSize = format.atozSize.ToString
            strColor = format.atozColor.ToString
            strValue = ""
            If strFont <> "" Then
                strValue = strValue + "FONT=" + strFont
            End If

            If strSize <> "" Then
                strValue = strValue + " SIZE=" + strSize
            End If

            If strColor <> "" Then
                strValue = strValue + " COLOR=" + strColor
            End If
            lstFormat.Items.Add(formatNames.atozLayout)
            lstFormat.Items(5).SubItems.Add(strValue)
        End If
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' Closing does not save anything; changes are stored only through frmChangeLayout.
        Me.Close()      ' Close the form
    End Sub

    ''' <summary>
    ''' Finds which item was clicked by reading the label column of the selected row and dispatching
    ''' on it. If nothing is selected, strValue stays empty, no case matches and nothing opens.
    ''' </summary>
    Private Sub lstFormat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFormat.Click
        ' Change the layout based upon item clicked on
        Dim strValue As String = ""

        Dim lvItem As System.Windows.Forms.ListViewItem
        ' With MultiSelect off there is at most one selected item; SubItems(0) is the item's own
        ' text, which is the label added in DisplayList.
        For Each lvItem In lstFormat.SelectedItems
            strValue = lvItem.SubItems(0).Text
        Next lvItem

        ' Cases compare against the same formatNames labels used to build the rows, so rows and
        ' cases stay in step as long as both read from the structure.
        Select Case strValue
            ' Every case follows the same steps: create a fresh frmChangeLayout, give it the site
            ' id, the five column names and the current values, set its caption, then show it
            ' modally.
            Case formatNames.titleLayout

                ' A new instance each time means nothing is left over from an earlier edit.
                ' Assigning it to the WithEvents field keeps UpdateFormat hooked up.
                fChangeLayout = New frmChangeLayout

                ' Pass the params for chaning props for the site
                fChangeLayout.siteid = m_intSite_id
                '--------------------------------------------------------------
                ' Column names in database
                fChangeLayout.columnSizeName = formatNames.titleSizeColumn
                ' These names tell frmChangeLayout which size, color, font, use-CSS and CSS
                ' columns to change for the title.
                fChangeLayout.columnColorName = formatNames.titleColorColumn
                fChangeLayout.columnFontName = formatNames.titleFontColumn
                fChangeLayout.columnUseCssName = formatNames.cssUseTitleColumn
                fChangeLayout.columnCssName = formatNames.cssTitleColumn

                'Values from database
                fChangeLayout.fontValue = format.titleFont
                ' Current values come from the clsFormat loaded by the last DisplayList, so they
                ' match what the list is showing.
                fChangeLayout.colorValue = format.titleColor
                fChangeLayout.sizeValue = format.titleSize
                '--------------------------------------------------------------
                'Values for values

                fChangeLayout.fontValue = format.titleFont


                ' Form text
                fChangeLayout.formTitle = "Change format of Title"

                ' Open the form
                fChangeLayout.ShowDialog()
                '--------------------------------------------------------------
            Case formatNames.descriptionLayout

                ' Description case, using the description column names and values.
                fChangeLayout = New frmChangeLayout
                '--------------------------------------------------------------
                ' Send values to next form.
                fChangeLayout.siteid = m_intSite_id

                'Column names
                fChangeLayout.columnSizeName = formatNames.descriptionSizeColumn
                ' Column names for the description item.
                fChangeLayout.columnColorName = formatNames.descriptionColorColumn
                fChangeLayout.columnFontName = formatNames.descriptionFontColumn
                fChangeLayout.columnUseCssName = formatNames.cssUseDescriptionColumn
                fChangeLayout.columnCssName = formatNames.cssDescriptionColumn

                'Values from db
                fChangeLayout.fontValue = format.descriptionFont
                fChangeLayout.colorValue = format.descriptionColor
                fChangeLayout.sizeValue = format.descriptionSize

                'Data for values
                fChangeLayout.fontValue = format.descriptionFont.ToString

                ' The caption tells the user which item is being edited.
                fChangeLayout.formTitle = "Change format of Description"
                ' ShowDialog blocks until the dialog closes. Any UpdateFormat raised while it is
                ' open refreshes this list behind it.
                fChangeLayout.ShowDialog()

            ' URL case, with the same steps as the others.
            Case formatNames.urlLayout
                ' A fresh instance again, so the event handler follows it.
                fChangeLayout = New frmChangeLayout

                fChangeLayout.siteid = m_intSite_id

                'Column names
                fChangeLayout.columnSizeName = formatNames.urlSizeColumn
                fChangeLayout.columnColorName = formatNames.urlColorColumn
                fChangeLayout.columnFontName = formatNames.urlFontColumn
                fChangeLayout.columnUseCssName = formatNames.cssUseURLColumn
                fChangeLayout.columnCssName = formatNames.cssURLColumn

                'values from db
                fChangeLayout.fontValue = format.urlFont
                fChangeLayout.colorValue = format.urlColor
                fChangeLayout.sizeValue = format.urlSize

                'Data for values
                fChangeLayout.fontValue = format.urlFont.ToString

                fChangeLayout.formTitle = "Change format of URL"
                fChangeLayout.ShowDialog()
            ' Extract case.
            Case formatNames.extractLayout
                ' A new change form for the extract item.
                fChangeLayout = New frmChangeLayout

                fChangeLayout.siteid = m_intSite_id

                'Column names
                fChangeLayout.columnSizeName = formatNames.extractSizeColumn
                fChangeLayout.columnColorName = formatNames.extractColorColumn
                fChangeLayout.columnFontName = formatNames.extractFontColumn
                fChangeLayout.columnUseCssName = formatNames.cssUseExtractColumn
                fChangeLayout.columnCssName = formatNames.cssExtractColumn

                'values from db
                fChangeLayout.fontValue = format.extractFont
                fChangeLayout.colorValue = format.extractColor
                fChangeLayout.sizeValue = format.extractSize

                'Data for values
                fChangeLayout.fontValue = format.extractFont.ToString

                fChangeLayout.formTitle = "Change format of Extract"
                fChangeLayout.ShowDialog()

            ' Matches the "Folder" label, but the caption and column names all use the category
            ' names.
            Case formatNames.categoryLayout
                ' A new change form for the category item.
                fChangeLayout = New frmChangeLayout

                fChangeLayout.siteid = m_intSite_id

                'Column names
                fChangeLayout.columnSizeName = formatNames.categorySizeColumn
                fChangeLayout.columnColorName = formatNames.categoryColorColumn
                fChangeLayout.columnFontName = formatNames.categoryFontColumn
                fChangeLayout.columnUseCssName = formatNames.cssUseCategoryColumn
                fChangeLayout.columnCssName = formatNames.cssCategoryColumn

                'values from db
                fChangeLayout.fontValue = format.categoryFont
                fChangeLayout.colorValue = format.categoryColor
                fChangeLayout.sizeValue = format.categorySize

                'Data for values
                fChangeLayout.fontValue = format.categoryFont.ToString

                fChangeLayout.formTitle = "Change format of Category"
                fChangeLayout.ShowDialog()
            ' A to Z links case, the last row in the list.
            Case formatNames.atozLayout
                ' A new change form for the A to Z item.
                fChangeLayout = New frmChangeLayout

                fChangeLayout.siteid = m_intSite_id

                'Column names
                fChangeLayout.columnSizeName = formatNames.atozSizeColumn
                fChangeLayout.columnColorName = formatNames.atozColorColumn
                fChangeLayout.columnFontName = formatNames.atozFontColumn
                fChangeLayout.columnUseCssName = formatNames.cssUseAtoZColumn
                fChangeLayout.columnCssName = formatNames.cssAtoZColumn

                'values from db
                fChangeLayout.fontValue = format.atozFont
                fChangeLayout.colorValue = format.atozColor
                fChangeLayout.sizeValue = format.atozSize

                'Data for values
                fChangeLayout.fontValue = format.atozFont.ToString

                ' Caption for the A to Z dialog.
                fChangeLayout.formTitle = "Change format of A to Z links"
                fChangeLayout.ShowDialog()

        End Select
    End Sub

    ''' <summary>
    ''' Raised by the open frmChangeLayout. The refresh reloads clsFormat and rebuilds all six rows,
    ''' which also replaces the values the next click will pass on.
    ''' </summary>
    Private Sub fChangeLayout_UpdateFormat() Handles fChangeLayout.UpdateFormat
        ' Occurs when there is an update
        ' Redisplay the list
        DisplayList()
    End Sub

End Class
