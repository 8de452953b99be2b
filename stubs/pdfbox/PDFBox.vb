' Stands in for the old org.pdfbox library (PDDocument, PDDocumentInformation, PDFTextStripper);
' the work is done by the PdfPig package.
Imports UglyToad.PdfPig
Imports UglyToad.PdfPig.DocumentLayoutAnalysis.TextExtractor

Namespace org.pdfbox.pdmodel

    Public Class PDDocument
        Friend Document As PdfDocument

        Public Shared Function load(ByVal path As String) As PDDocument
            Return New PDDocument With {.Document = PdfDocument.Open(path)}
        End Function

        Public Function getDocumentInformation() As PDDocumentInformation
            ' Only the title and author are carried over, while the real library's information
            ' object also gives subject, keywords and dates.
            Return New PDDocumentInformation With {.Title = Document.Information.Title, .Author = Document.Information.Author}
        End Function

        Public Sub close()
            ' A document that was never loaded has nothing to release.
            If Document IsNot Nothing Then Document.Dispose()
        End Sub
    End Class

    Public Class PDDocumentInformation
        Friend Title As String
        Friend Author As String

        Public Function getAuthor() As String
            Return Author
        End Function

        Public Function getTitle() As String
            Return Title
        End Function
    End Class

End Namespace

Namespace org.pdfbox.util

    Public Class PDFTextStripper
        Public Function getText(ByVal doc As pdmodel.PDDocument) As String
            Dim text As New System.Text.StringBuilder
            For Each page In doc.Document.GetPages()
                text.AppendLine(ContentOrderTextExtractor.GetText(page))
            Next
            Return text.ToString()
        End Function
    End Class

End Namespace
