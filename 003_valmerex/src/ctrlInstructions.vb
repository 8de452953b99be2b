Public Class ctrlInstructions

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub ctrlInstructions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The link covers only the address: it starts after the 9 characters of "Web Site " and
        ' spans the 29 characters of the URL.
        Try
            lblWebSite.Text = "Web Site http://www.crawlhome.example/"
            lblWebSite.Links(0).LinkData = "http://www.crawlhome.example/"
            ' The designer's link covers the old text; it gives way to the address's own link.
            lblWebSite.Links.Clear()
            lblWebSite.Links.Add(9, 29, "http://www.crawlhome.example/")
        Catch
        End Try
    End Sub

    Private Sub lblWebSite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblWebSite.Click
        Process.Start("www.crawlhome.example")
    End Sub
End Class
