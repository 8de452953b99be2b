' Loads a PDF once in the constructor and extracts its full text, author and title into fields
' that the read-only properties then return. Errors never escape the constructor: the message is
' kept for ErrorMessage, so a caller must check it to tell an empty document from a failure.
Imports org.pdfbox
Public Class clsPDFConvert

    ''' <summary>
    ''' Each field starts empty, so any value that extraction never reaches reads as an empty
    ''' string.
    ''' </summary>
    Dim m_strTitle As String = ""
    Dim m_strAuthor As String = ""
    Dim m_strBodyText As String = ""
    Dim m_strFileName As String = ""
    Dim m_strError As String = ""

    Public Sub New(ByVal filename As String)
        m_strFileName = filename

        Try
            Dim doc
            Dim pdfInfo As pdmodel.PDDocumentInformation
            Dim stripper As util.PDFTextStripper

            'Creates an instance of the PDFTextStripper class
            stripper = New util.PDFTextStripper

            ' Load failures bypass the inner block; the outer Catch leaves all three values empty
            ' and keeps the error.
            doc = pdmodel.PDDocument.load(m_strFileName)
            Try
                m_strBodyText = stripper.getText(doc)
                pdfInfo = doc.getDocumentInformation
                m_strAuthor = pdfInfo.getAuthor
                m_strTitle = pdfInfo.getTitle

                ' Comparing with vbNullString is true for both Nothing and an empty string, so a
                ' missing value from PDFBox is stored as an empty string.
                If m_strBodyText = vbNullString Then
                    m_strBodyText = ""
                End If
                If m_strAuthor = vbNullString Then
                    m_strAuthor = ""
                End If
                If m_strTitle = vbNullString Then
                    m_strTitle = ""
                End If

            Catch ex As Exception
                ' Unlike the outer Catch, this keeps any fields already set before the failure.
                m_strError = ex.Message
            Finally
                doc.close()
            End Try
        Catch ex As Exception
            m_strError = ex.Message
            m_strBodyText = ""
            m_strAuthor = ""
            m_strTitle = ""
        End Try
    End Sub

    Public ReadOnly Property Title() As String
        Get
            Title = m_strTitle
        End Get
    End Property

    Public ReadOnly Property Author() As String
        Get
            Author = m_strAuthor
        End Get
    End Property

    Public ReadOnly Property BodyText() As String
        Get
            BodyText = m_strBodyText
        End Get
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = m_strError
        End Get
    End Property
End Class
