' Dialog that collects a stylesheet's path on the PC and its URL on the web server. It checks that
' both are filled in, stores the URL through the inherited UpdateDb, then raises UpdateStyle
' before closing. The file button fills in the PC path.
Option Strict On
Option Explicit On

Public Class frmStyleSheet
    Inherits frmChangeFormat
    Public Event UpdateStyle()

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Me.txtURLStylesheet.Text = "http://" Or Me.txtURLStylesheet.Text = "" Or Me.txtPCStyleSheet.Text = "" Then
            MessageBox.Show("Enter both fields - the location of the stylesheet on your PC and the full URL on your web server", "Error")
            ' The dialog stays open so the missing field can be filled in.
            Exit Sub
        Else
            Me.UpdateDb(Me.txtURLStylesheet.Text)
            RaiseEvent UpdateStyle()
        End If
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmdFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFile.Click
        Dim myFileDialog As New OpenFileDialog()
        myFileDialog.InitialDirectory = CurDir()
        myFileDialog.Filter = "css files (*.css)|*.css|All files (*.*)|*.*"
        myFileDialog.FilterIndex = 1
        ' RestoreDirectory puts the process's current directory back after browsing, so CurDir
        ' still gives the same start folder next time.
        myFileDialog.RestoreDirectory = True
        myFileDialog.Title = "Select the stylesheet file"
        If myFileDialog.ShowDialog() = DialogResult.OK Then
            Me.txtPCStyleSheet.Text = myFileDialog.FileName
        End If
    End Sub
End Class
