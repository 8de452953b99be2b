Imports System.IO
Imports UglyToad.PdfPig.Fonts.Standard14Fonts
Imports UglyToad.PdfPig.Writer
Imports Xunit

''' <summary>
''' Reads PDFs through clsPDFConvert, with both a document made for the test and a text file that
''' only has a .pdf name.
''' </summary>
Public Class PdfTests

    ''' <summary>
    ''' Builds a two-page A4 document with a title, an author and three lines of text, and writes it
    ''' to a new temporary file. The caller deletes the file.
    ''' </summary>
    Private Shared Function MakePdf() As String
        Dim builder As New PdfDocumentBuilder()
        builder.DocumentInformation.Title = "Sample Title"
        builder.DocumentInformation.Author = "Sample Author"
        Dim font = builder.AddStandard14Font(Standard14Font.Helvetica)
        Dim page1 = builder.AddPage(UglyToad.PdfPig.Content.PageSize.A4)
        page1.AddText("First line", 12, New UglyToad.PdfPig.Core.PdfPoint(50, 700), font)
        page1.AddText("Second line", 12, New UglyToad.PdfPig.Core.PdfPoint(50, 680), font)
        Dim page2 = builder.AddPage(UglyToad.PdfPig.Content.PageSize.A4)
        page2.AddText("Second page", 12, New UglyToad.PdfPig.Core.PdfPoint(50, 700), font)
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".pdf")
        System.IO.File.WriteAllBytes(file, builder.Build())
        Return file
    End Function

    <Fact>
    Public Sub ReadsTitleAuthorAndTextOfEveryPage()
        Dim file As String = MakePdf()
        Try
            Dim pdf As New dotnetpdfbox.clsPDFConvert(file)
            Assert.Equal("Sample Title", pdf.Title)
            Assert.Equal("Sample Author", pdf.Author)
            ' The text is split on either CR or LF with empty entries dropped, so the check does
            ' not depend on the line endings used.
            Dim lines = pdf.BodyText.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            ' All lines from both pages appear in page order.
            Assert.Equal({"First line", "Second line", "Second page"}, lines)
            ' On success the error message is empty, not Nothing.
            Assert.Equal("", pdf.ErrorMessage)
        Finally
            System.IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub FileThatIsNotAPdfGivesEmptyValues()
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".pdf")
        System.IO.File.WriteAllText(file, "This is plain text, not a PDF.")
        Try
            ' The constructor does not throw for a file that is not a PDF; the failure is reported
            ' through ErrorMessage.
            Dim pdf As New dotnetpdfbox.clsPDFConvert(file)
            ' Each value is then the empty string, not Nothing.
            Assert.Equal("", pdf.Title)
            Assert.Equal("", pdf.Author)
            Assert.Equal("", pdf.BodyText)
            Assert.NotEqual("", pdf.ErrorMessage)
        Finally
            System.IO.File.Delete(file)
        End Try
    End Sub

End Class
