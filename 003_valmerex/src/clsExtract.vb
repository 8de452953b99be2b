''' <summary>
''' Returns a single-line snippet of up to 255 characters, taken from a 1-based start position and
''' trimmed to begin at a word boundary.
''' </summary>
Public Class clsExtract

    Private m_intlengthOfExtract As Integer
    Private m_intStartOfExtract As Integer

    Sub New(ByVal lengthOfExtract As Integer, ByVal startOfExtract As Integer)

        m_intlengthOfExtract = lengthOfExtract
        m_intStartOfExtract = startOfExtract

    End Sub

    Public Function GetExtract(ByVal text As String) As String

        Dim intS As Integer
        Dim flgError As Boolean = False
        Dim strExtract As String = ""

        ' make sure no tabs, carriage returns or line feeds,

        'check len of extract value. max 255
        'check start value. 1 if not set

        'chec start of text with length.

        'if m_intStartOfExtract greater than length of text then 
        'reset m_intStartOfExtract to 1

        If text <> "" Then

            ' Every run of whitespace, including tabs and line breaks, becomes one space, so
            ' positions count over the collapsed text.
            text = System.Text.RegularExpressions.Regex.Replace(text, "\s+", " ")

            If m_intlengthOfExtract > 255 Then
                m_intlengthOfExtract = 255
            End If

            ' An out-of-range start falls back to 1. The corrected values stay in the instance for
            ' later calls.
            If Len(text) < m_intStartOfExtract Or m_intStartOfExtract < 1 Then
                m_intStartOfExtract = 1
            End If

            Try
                strExtract = Trim(Mid(text, m_intStartOfExtract, m_intlengthOfExtract))
            Catch
                flgError = True
            End Try

            If m_intStartOfExtract = 1 Then
                intS = 1
            Else
                ' Starting mid-text, the first partial word is dropped by cutting at the first
                ' space, so "lo world" becomes "world". When there is no space, InStr gives 0, Mid
                ' rejects it, and the text is kept unchanged.
                intS = InStr(strExtract, " ")
            End If

            If flgError = False Then

                Try
                    strExtract = Trim(Mid(strExtract, intS))
                Catch
                End Try

                ' A single space signals text that reduced to nothing. "" is returned only for
                ' empty input or a failed Mid.
                If strExtract = "" Then
                    strExtract = " "
                End If

            Else
                strExtract = ""
            End If

        Else
            strExtract = ""
        End If

        Return strExtract

    End Function

End Class
