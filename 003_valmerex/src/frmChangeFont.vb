Public Class frmChangeFont

    ''' <summary>
    ''' Shows a font dialog and saves the chosen family and style for the current site. Cancel saves
    ''' nothing.
    ''' </summary>
    Public Sub displayFontDialog()

        ' task for this sub is to open up a font dialog that allows the user to select the font name nad size to be applied to the
        ' site folders from the lst.

        Dim fntMyFont As Font
        Dim fntDialog As New FontDialog

        ' set the properties of hte dialog
        fntDialog.AllowVerticalFonts = False
        ' Effects and colour are hidden because only name and style are stored.
        fntDialog.ShowEffects = False
        fntDialog.ShowColor = False
        fntDialog.ShowHelp = False

        ' display the dialog
        If fntDialog.ShowDialog = DialogResult.OK Then ' selected font or OK pressed?

            ' get Font values
            fntMyFont = fntDialog.Font
            ' extract the main properties
            Dim strFontName As String = fntMyFont.FontFamily.Name
            ' The style enum becomes its number, e.g. Bold Or Italic gives "3", so the saved value
            ' reads "Arial,3".
            Dim strStyle As String = fntMyFont.Style
            Dim strSize As String = fntMyFont.SizeInPoints

            Dim strFont As String = fntMyFont.FontFamily.Name & "," & strStyle

            ' update this font against the current site
            UpdateDb(strFont)


        End If

    End Sub

End Class
