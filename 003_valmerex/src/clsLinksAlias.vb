''' <summary>
''' Declares CreateLink, which receives a site id, a URL and a folder.
''' </summary>
Public Class clsLinksAlias


    Public Sub CreateLink(ByVal site_id As Integer, ByVal url As String, ByVal folder As String)
        Dim shortname As String = "  "

    End Sub

End Class
