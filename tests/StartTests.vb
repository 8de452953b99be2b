''' <summary>
''' The main forms of 001 and 002 as their programs start them, under Xvfb.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub PdfReaderWindowOpensAndShowsTheLoadErrorOfItsSamplePath()
        ' The form is only constructed here. Its start-up load runs when it is shown inside
        ' Gui.AnswerMessageBoxes, so the error box that load raises is answered and recorded
        ' instead of blocking the test.
        Dim form As New dotnetpdfbox.Form1
        Gui.AnswerMessageBoxes(Sub() form.Show())
        Assert.True(form.Visible)
        Assert.Single(Gui.Messages)
        Assert.Contains("test.pdf", Gui.Messages(0))
        Gui.Close(form)
    End Sub

    <Fact>
    Public Sub DocumentTitleWindowShowsTheTitleOfDownloadsTestDoc()
        ' The form looks for downloads\test.doc relative to the working folder. The test therefore
        ' builds a fresh GUID-named folder holding a copy of survey.doc under that name. In the
        ' Finally block, the previous working folder is restored before the temporary one is
        ' deleted.
        Dim work As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(Path.Combine(work, "downloads"))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "docs", "survey.doc"), Path.Combine(work, "downloads", "test.doc"))
        Dim before As String = Directory.GetCurrentDirectory()
        Try
            Directory.SetCurrentDirectory(work)
            Dim form As New dotnetconvert.frmMain
            Gui.AnswerMessageBoxes(Sub() form.Show())
            Assert.Equal({": Harbour Survey Notes"}, Gui.Messages.ToArray())
            Assert.True(form.Visible)
            Gui.Close(form)
        Finally
            Directory.SetCurrentDirectory(before)
            Directory.Delete(work, True)
        End Try
    End Sub

End Class
