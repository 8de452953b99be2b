''' <summary>
''' Opens a PDF at a fixed path when the form loads, extracts its text, author and title into local
''' variables that are not kept, and shows any exception's message in a message box.
''' </summary>
Public Class Form1

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starting with an empty document means the Finally block has an object to close even when
        ' load throws.
        Dim doc As New org.pdfbox.pdmodel.PDDocument
        Dim pdfInfo As org.pdfbox.pdmodel.PDDocumentInformation
        Dim author As String
        Dim stripper As New org.pdfbox.util.PDFTextStripper()
        Try
            doc = org.pdfbox.pdmodel.PDDocument.load("E:\VBNetProgs\googlesitemap\sites\extracting_pdf_and_word\vbnet\vbnet\test.pdf")
            Dim bodyText As String = stripper.getText(doc)

            pdfInfo = doc.getDocumentInformation
            author = pdfInfo.getAuthor
            Dim title As String = pdfInfo.getTitle
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            ' The document is released whether extraction succeeded or threw.
            doc.close()
        End Try
    End Sub

End Class
