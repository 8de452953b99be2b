''' <summary>
''' A dialog that passes the contents of txtSize to UpdateDb when Change is clicked, then closes.
''' </summary>
Public Class frmChangeText

  Private Sub cmdChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChange.Click
    UpdateDb(txtSize.Text)
    Me.Close()
  End Sub

  Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
    Me.Close()
  End Sub
End Class
