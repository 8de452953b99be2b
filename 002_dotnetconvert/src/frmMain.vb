Public Class frmMain


    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim fileProperties As New clsFileProperties
        ' Title is left Nothing when the file is not found or the lookup fails.
        fileProperties.Properties("test.doc", 21)
        Dim title As String
        title = fileProperties.title

        MessageBox.Show(title)
    End Sub

End Class
