Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports valmerex

''' <summary>
''' clsOtherFileTypes downloads a document over HTTP into downloads\ of the working folder and
''' reads its text through the converter stand-in (stubs/document2Text). A python3 http.server on
''' 127.0.0.1 serves the documents.
''' </summary>
Public Class DocTextTests

    Private Shared ReadOnly Docs As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "docs")

    ''' <summary>
    ''' Serves survey.doc and plain.doc (plain text under a .doc name), downloads the named one as
    ''' a .doc in a new working folder and returns its text.
    ''' </summary>
    Private Shared Function DownloadedText(ByVal name As String) As String
        Dim site As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Dim work As String = Path.Combine(site, "work")
        Directory.CreateDirectory(Path.Combine(work, "downloads"))
        File.Copy(Path.Combine(Docs, "survey.doc"), Path.Combine(site, "survey.doc"))
        File.WriteAllText(Path.Combine(site, "plain.doc"), "This is plain text, not a Word document.")

        Dim port As Integer = Servers.FreePort()
        Dim server As Process = Servers.Http(site, port)
        Dim before As String = Directory.GetCurrentDirectory()
        Try
            Directory.SetCurrentDirectory(work)
            Dim document As New clsOtherFileTypes
            document.DownloadFile("http://127.0.0.1:" & port & "/" & name, "tests", ".doc", "", "", "", False)
            Assert.Equal("", document.errorMessage)
            Dim text As String = document.FileContent
            document.DeleteDownloadFile()
            Return text
        Finally
            Directory.SetCurrentDirectory(before)
            Servers.Stop(server)
            Directory.Delete(site, True)
        End Try
    End Function

    <Fact>
    Public Sub WordDocumentGivesTextOfBothParagraphs()
        Dim text As String = DownloadedText("survey.doc")
        Assert.Contains("The first paragraph describes the northern pier.", text)
        Assert.Contains("The second paragraph lists the tide tables.", text)
    End Sub

    <Fact>
    Public Sub FileThatIsNotAWordDocumentGivesEmptyText()
        Assert.Equal("", DownloadedText("plain.doc"))
    End Sub

End Class
