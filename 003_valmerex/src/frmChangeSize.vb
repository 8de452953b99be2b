''' <summary>
''' A dialog that passes the typed size to UpdateDb and closes, and warns when the text box loses
''' focus while holding something other than an integer.
''' </summary>
Public Class frmChangeSize

  Private Sub cmdChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChange.Click
    UpdateDb(txtSize.Text)
    Me.Close()
  End Sub

  Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
    Me.Close()
  End Sub

  Private Sub txtSize_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSize.LostFocus
    ' should be integer
    Try
      Dim intValue As Integer
      ' Empty or non-numeric text throws here and lands in the Catch; the converted value is
      ' discarded, so this check only warns and never blocks the Change button.
      intValue = CType(txtSize.Text, Integer)
    Catch ex As Exception
      MessageBox.Show("Should be integer", "Error")
    End Try
  End Sub
End Class
