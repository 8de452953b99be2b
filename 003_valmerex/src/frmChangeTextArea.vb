''' <summary>
''' A dialog that sends the contents of txtSize to UpdateDb on Change and closes; Close skips the
''' update.
''' </summary>
Public Class frmChangeTextArea

  Private Sub cmdChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChange.Click
    UpdateDb(txtSize.Text)
    Me.Close()
  End Sub

  Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
    Me.Close()
  End Sub
End Class
