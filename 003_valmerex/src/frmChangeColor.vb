''' <summary>
''' Each time the form moves, it opens a color dialog. On OK, it builds an HTML-style "#RRGGBB"
''' string from the chosen color's red, green and blue channels.
''' </summary>
Public Class frmChangeColor

#Region "Form_methods"

    Private Sub frmChangeColor_LocationChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.LocationChanged

        ' perform change of color
        If Me.colorDialog.ShowDialog = DialogResult.OK Then
            ' Byte channels range from 0 to 255, so Hex returns one or two digits for each
            ' channel.
            Dim r, g, b As Byte

            With Me.colorDialog.Color
                r = .R
                g = .G
                b = .B
            End With
            Dim strR, strG, strB, strHexa As String

            ' Hex returns one digit below 16, so every channel is padded to two, e.g. "0A".
            If r = 0 Then
                strR = "00"
            Else
                strR = Hex(r).PadLeft(2, "0"c)
            End If
            If g = 0 Then
                strG = "00"
            Else
                strG = Hex(g).PadLeft(2, "0"c)
            End If
            If b = 0 Then
                strB = "00"
            Else
                strB = Hex(b).PadLeft(2, "0"c)
            End If

            ' For R=255, G=10 and B=0, this gives "#FF0A00".
            strHexa = "#" & strR & strG & strB
        End If


    End Sub

#End Region

End Class
