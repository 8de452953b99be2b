''' <summary>
''' On load, reads Shell detail column 21 of test.doc in the downloads folder and displays it.
''' </summary>
Public Class frmMain


    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim fileProperties As New clsFileProperties
        fileProperties.Properties("test.doc", 21)

        ' title stays Nothing when no matching file is found or the lookup throws.
        MessageBox.Show(fileProperties.title)
    End Sub

End Class
