''' <summary>
''' Lets the user edit one tblDefineSite row's text formatting: a font list, a size, a hex colour, a
''' CSS block, and a flag choosing CSS or the separate settings. The caller sets the write-only
''' properties before the form loads, because Load reads them to fill the controls and every query
''' uses the site id and column names. The colour and the CSS flag are saved at once when changed.
''' Fonts, size and CSS are saved only on the update button. Each save that raises UpdateFormat
''' tells the owner to refresh, and the update button can raise it up to three times.
''' </summary>
Public Class frmChangeLayout

    ''' <summary>
    ''' Row key used in every WHERE clause; the column-name fields below pick which columns of that
    ''' row are read and written, so one form serves different column sets.
    ''' </summary>
    Protected m_intSite_id As Integer
    Protected m_strFontValue As String
    Protected m_strSizeValue As String
    Protected m_strColorValue As String
    Protected m_strColumnSizeName As String
    Protected m_strColumnFontName As String
    Protected m_strColumnColorName As String
    Protected m_strColumnUseCssName As String
    Protected m_strColumnCssName As String
    Protected m_strFormTitle As String
    Protected m_strConnect As String

    ''' <summary>
    ''' Raised after database writes so the owner can reload the stored formatting.
    ''' </summary>
    Public Event UpdateFormat()

    Private Sub frmChangeLayout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DisplayFontList()
        Me.txtSize.Text = m_strSizeValue
        DisplayColor()
        ' Setting Checked in code does not raise the Click event, so cssStyleCheckbox is called
        ' explicitly to show the matching controls; that call also writes the flag just read back
        ' to the row.
        chkCssStyle.Checked = cssFlagState()
        cssStyleCheckbox()
        DisplayCss()
    End Sub

    Public WriteOnly Property siteid() As Integer
        Set(ByVal Value As Integer)
            m_intSite_id = Value
        End Set
    End Property

    Public WriteOnly Property fontValue() As String
        Set(ByVal Value As String)
            m_strFontValue = Value
        End Set
    End Property
    Public WriteOnly Property sizeValue() As String
        Set(ByVal Value As String)
            m_strSizeValue = Value
        End Set
    End Property
    Public WriteOnly Property colorValue() As String
        Set(ByVal Value As String)
            m_strColorValue = Value
        End Set
    End Property

    Public WriteOnly Property columnSizeName() As String
        Set(ByVal Value As String)
            m_strColumnSizeName = Value
        End Set
    End Property
    Public WriteOnly Property columnFontName() As String
        Set(ByVal Value As String)
            m_strColumnFontName = Value
        End Set
    End Property
    Public WriteOnly Property columnColorName() As String
        Set(ByVal Value As String)
            m_strColumnColorName = Value
        End Set
    End Property
    Public WriteOnly Property columnUseCssName() As String
        Set(ByVal Value As String)
            m_strColumnUseCssName = Value
        End Set
    End Property
    Public WriteOnly Property columnCssName() As String
        Set(ByVal Value As String)
            m_strColumnCssName = Value
        End Set
    End Property

    ''' <summary>
    ''' Besides storing the title, this sets the window caption at once.
    ''' </summary>
    Public WriteOnly Property formTitle() As String
        Set(ByVal Value As String)
            m_strFormTitle = Value
            Me.Text = m_strFormTitle

        End Set
    End Property

    ''' <summary>
    ''' Fills the checked list with every font in tblfontlist, ticking those named in the
    ''' comma-separated font value.
    ''' </summary>
    Private Sub DisplayFontList()

        Dim intRow As Integer
        Dim intCount As Integer
        Dim blnCheck As Boolean
        ' With an empty font value this one-element array stays, so only a font whose name is an
        ' empty string could be ticked.
        Dim strFont() As String = New String() {""}
        m_strConnect = databaseConnection

        If m_strFontValue <> "" Then
            ' Matching below is exact and case-sensitive with no trimming: for "Arial,Verdana" a
            ' row "Verdana" is ticked, but the value "Arial, Verdana" yields " Verdana" and ticks
            ' nothing for it.
            strFont = Me.m_strFontValue.Split(","c)
        End If

        blnCheck = False
        Dim objDT As DataTable
        Dim strSQL As String
        Dim strError As String

        strError = ""
        strSQL = "SELECT fontname FROM tblfontlist ORDER BY fontname"
        objDT = dbHelper.DataTable(strSQL)
        strError = dbHelper.errorMessage
        If strError = "" Then
            For intRow = 0 To objDT.Rows.Count - 1
                blnCheck = False
                For intCount = 0 To UBound(strFont)
                    If strFont(intCount) = objDT.Rows(intRow).Item("fontname").ToString Then
                        blnCheck = True
                    End If
                Next
                chkFonts.Items.Add(objDT.Rows(intRow).Item("fontname"), blnCheck)
            Next
        Else
            MessageBox.Show("Error with tblfontlist - " & strError, "Error")
        End If

    End Sub

    ''' <summary>
    ''' Loads the stored CSS text into txtCss; the box is left unchanged on a query error, when the
    ''' row is missing or duplicated, or when the column is null.
    ''' </summary>
    Private Sub DisplayCss()

        Dim objDT As DataTable
        Dim strSQL As String
        Dim strCss As String = ""
        Dim strError As String
        strSQL = "SELECT " & Me.m_strColumnCssName & " FROM tblDefineSite " & _
        "WHERE recid = " & Me.m_intSite_id
        objDT = dbHelper.DataTable(strSQL)
        strError = dbHelper.errorMessage
        If strError <> "" Then
            MessageBox.Show(strError, "Error in updating size")
            Exit Sub
        End If
        If objDT.Rows.Count = 1 Then
            If Not IsDBNull(objDT.Rows(0).Item(Me.m_strColumnCssName)) Then
                strCss = CStr(objDT.Rows(0).Item(m_strColumnCssName))
                txtCss.Text = strCss
            End If
        End If


    End Sub
    ''' <summary>
    ''' Saves fonts, then size, then CSS; each write checks its own error and shows its own message,
    ''' so a later write still runs after an earlier one fails.
    ''' </summary>
    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
        UpdateFonts()
        UpdateSize()
        UpdateCssStyles()
    End Sub
    ''' <summary>
    ''' Expects "#RRGGBB" and skips the leading character: "#1A2B3C" gives red 26, green 43 and blue
    ''' 60 for the button colour. Any other length leaves the button colour unchanged.
    ''' </summary>
    Private Sub DisplayColor()
        Dim objColor As System.Drawing.Color
        Dim strRed As String
        Dim strGreen As String
        Dim strBlue As String

        Dim intRed As Integer
        Dim intGreen As Integer
        Dim intBlue As Integer
        If Me.m_strColorValue.Length = 7 Then
            strRed = m_strColorValue.Substring(1, 2)
            strGreen = m_strColorValue.Substring(3, 2)
            strBlue = m_strColorValue.Substring(5, 2)

            intRed = HexStringToBase10Int(strRed)
            intGreen = HexStringToBase10Int(strGreen)
            intBlue = HexStringToBase10Int(strBlue)
            objColor = System.Drawing.Color.FromArgb(intRed, intGreen, intBlue)
            Me.cmdChangeColor.BackColor = objColor
        End If
    End Sub

    ''' <summary>
    ''' Parses a base-16 pair; a pair that cannot be parsed, such as "zz", yields 0 and does not
    ''' throw.
    ''' </summary>
    Private Function HexStringToBase10Int(ByVal hex As String) As Integer

        Dim intValue As Integer = 0
        Try
            intValue = Convert.ToInt32(hex, 16)
        Catch ex As Exception
            intValue = 0
        End Try
        Return intValue

    End Function

    ''' <summary>
    ''' Stores the ticked fonts as one comma-separated string in list order, which is the
    ''' alphabetical order of the query. With nothing ticked an empty string is stored.
    ''' </summary>
    Private Sub UpdateFonts()
        Dim chkItems As CheckedListBox.CheckedItemCollection
        Dim intRow As Integer
        Dim intCount As Integer
        Dim strError As String = ""

        Dim strChangeString As String = ""
        Dim strValueList As String
        Dim strSQL As String
        strValueList = ""
        strSQL = ""
        strError = ""
        intCount = 0

        chkItems = chkFonts.CheckedItems
        For intRow = 0 To chkItems.Count - 1
            strChangeString = chkItems(intRow)
            If intRow = 0 Then
                strValueList = strChangeString
            Else
                strValueList = strValueList & "," & strChangeString
            End If
        Next

        strSQL = " UPDATE tblDefineSite SET " & _
        Me.m_strColumnFontName & " = '" & Replace(strValueList, "'", "''") & "' " & _
        "WHERE recid = " & Me.m_intSite_id

        intCount = dbHelper.ExecuteSQL(strSQL)
        strError = dbHelper.errorMessage
        ' The event is raised only when the write reported no error.
        If strError <> "" Then
            MessageBox.Show(strError, "Error in updating fonts")
        Else
            RaiseEvent UpdateFormat()
        End If

    End Sub
    ''' <summary>
    ''' Writes the size box text as a quoted string with no numeric check; the LostFocus handler
    ''' only warns and keeps whatever was typed.
    ''' </summary>
    Private Sub UpdateSize()
        Dim strError As String
        Dim strSQL As String
        Dim intCount As Integer
        strSQL = " UPDATE tbldefinesite SET " & _
        Me.m_strColumnSizeName & " = '" & Replace(Me.txtSize.Text, "'", "''") & "' " & _
        "WHERE recid = " & Me.m_intSite_id
        intCount = dbHelper.ExecuteSQL(strSQL)
        strError = dbHelper.errorMessage
        If strError <> "" Then
            MessageBox.Show(strError, "Error in updating size")
        End If
        ' Raised even when the update reported an error.
        RaiseEvent UpdateFormat()
    End Sub
    ''' <summary>
    ''' Writes the CSS text the same way as the size. Like UpdateSize, it raises the event whether
    ''' or not the write failed.
    ''' </summary>
    Private Sub UpdateCssStyles()
        Dim strError As String
        Dim strSQL As String
        Dim intCount As Integer
        strSQL = " UPDATE tbldefinesite SET " & _
        Me.m_strColumnCssName & " = '" & Replace(Me.txtCss.Text, "'", "''") & "' " & _
        "WHERE recid = " & Me.m_intSite_id
        intCount = dbHelper.ExecuteSQL(strSQL)
        strError = dbHelper.errorMessage
        If strError <> "" Then
            MessageBox.Show(strError, "Error in updating size")
        End If
        RaiseEvent UpdateFormat()
    End Sub

    Private Sub txtSize_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSize.LostFocus
        Dim intTest As Integer
        ' An empty box means no size, which needs no warning.
        If txtSize.Text = "" Then Exit Sub
        Try
            ' CInt accepts any text that converts to a number, so "12.6" passes as 13 and brings
            ' no warning.
            intTest = CInt(txtSize.Text)
        Catch ex As Exception
            MessageBox.Show("Should be integer", "Error")
        End Try

    End Sub

    ''' <summary>
    ''' Shows the colour dialog and, on OK, saves the colour at once as "#RRGGBB" without waiting
    ''' for the update button.
    ''' </summary>
    Private Sub ChangeColor()
        Dim objColor As System.Drawing.Color

        Dim strRed As String
        Dim strGreen As String
        Dim strBlue As String
        Dim bytRed As Byte
        Dim bytGreen As Byte
        Dim bytBlue As Byte
        Dim intCount As Integer
        Dim strColor As String
        Dim strError As String
        Dim strSQL As String

        If colorDialog.ShowDialog = DialogResult.OK Then
            objColor = colorDialog.Color
            bytRed = objColor.R
            bytGreen = objColor.G
            bytBlue = objColor.B

            If bytRed = 0 Then
                strRed = "00"
            Else
                ' Hex gives no leading zero, so padding is needed: red 10 gives "A" padded to
                ' "0A". With green 0 and blue 255 the stored value is "#0A00FF".
                strRed = Hex(bytRed).PadLeft(2, "0"c)
            End If
            If bytGreen = 0 Then
                strGreen = "00"
            Else
                strGreen = Hex(bytGreen).PadLeft(2, "0"c)
            End If
            If bytBlue = 0 Then
                strBlue = "00"
            Else
                strBlue = Hex(bytBlue).PadLeft(2, "0"c)
            End If
            ' The colour is built only from hex digits and '#', so it is put in the SQL without
            ' quote doubling.
            strColor = "#" & strRed & strGreen & strBlue
            strSQL = " UPDATE tbldefinesite SET " & _
            m_strColumnColorName & " = '" & strColor & "' " & _
            "WHERE recid = " & Me.m_intSite_id

            intCount = dbHelper.ExecuteSQL(strSQL)
            strError = dbHelper.errorMessage
            If strError <> "" Then
                MessageBox.Show(strError, "Error in updating color")
            End If

            ' The button shows the chosen colour even if the write reported an error.
            Me.cmdChangeColor.BackColor = objColor

            RaiseEvent UpdateFormat()

        End If

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()

    End Sub

    Private Sub cmdChangeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChangeColor.Click
        ChangeColor()
    End Sub

    Private Sub chkCssStyle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCssStyle.Click
        cssStyleCheckbox()
    End Sub

    ''' <summary>
    ''' The checked state shows the CSS box and hides the font list, size box and colour button; the
    ''' unchecked state reverses that. Either branch then writes the flag, so each click is saved at
    ''' once.
    ''' </summary>
    Private Sub cssStyleCheckbox()

        If chkCssStyle.Checked Then
            txtCss.Enabled = True
            chkFonts.Enabled = False
            chkFonts.Visible = False
            txtSize.Enabled = False
            txtSize.Visible = False
            cmdChangeColor.Enabled = False
            cmdChangeColor.Visible = False
            UpdateStyleFlag(chkCssStyle.Checked)
        Else
            txtCss.Enabled = False
            chkFonts.Enabled = True
            chkFonts.Visible = True
            txtSize.Enabled = True
            txtSize.Visible = True
            cmdChangeColor.Enabled = True
            cmdChangeColor.Visible = True
            UpdateStyleFlag(chkCssStyle.Checked)
        End If

    End Sub

    ''' <summary>
    ''' Writes the flag as an unquoted 0 or 1, with no event raised afterwards.
    ''' </summary>
    Private Sub UpdateStyleFlag(ByVal value As Boolean)

        Dim strError As String
        Dim strSQL As String
        Dim intCount As Integer
        Dim strUseCss As String

        If value = False Then
            strUseCss = "0"
        Else
            strUseCss = "1"
        End If

        strSQL = " UPDATE tblDefineSite SET " & _
        Me.m_strColumnUseCssName & " = " & strUseCss & " " & _
        "WHERE recid = " & Me.m_intSite_id
        intCount = dbHelper.ExecuteSQL(strSQL)
        strError = dbHelper.errorMessage
        If strError <> "" Then
            MessageBox.Show(strError, "Error in updating size")
        End If

    End Sub

    ''' <summary>
    ''' Reads the CSS flag for the site. It returns False on a query error or when the row count is
    ''' not exactly one; otherwise the column value is converted with CBool, so 0 gives False and 1
    ''' gives True.
    ''' </summary>
    Private Function cssFlagState() As Boolean

        Dim strError As String
        Dim strSQL As String
        Dim objDT As DataTable
        Dim blnReturn As Boolean
        blnReturn = False

        strSQL = " SELECT  " & Me.m_strColumnUseCssName & _
       " FROM tblDefineSite" & _
       " WHERE recid = " & Me.m_intSite_id

        objDT = dbHelper.DataTable(strSQL)
        strError = dbHelper.errorMessage
        If strError <> "" Then
            MessageBox.Show(strError, "Error in updating size")
            Return blnReturn
        End If
        If objDT.Rows.Count = 1 Then
            blnReturn = CBool(objDT.Rows(0).Item(Me.m_strColumnUseCssName))
        End If
        Return blnReturn

    End Function

End Class
