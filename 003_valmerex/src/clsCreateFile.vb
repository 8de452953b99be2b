''' <summary>
''' File names of the multi-page A-Z site map: the page for a letter is the site map's name with
''' the letter added before its extension, in the same folder.
''' </summary>
Public Class clsCreateFile

    Public Sub New()
    End Sub

    Public Function addLetterToFileName(ByVal fileName As String, ByVal letter As String) As String
        Dim intFolder As Integer = Math.Max(InStrRev(fileName, "\"), InStrRev(fileName, "/"))
        Dim intDot As Integer = InStrRev(fileName, ".")
        If intDot <= intFolder Then
            Return fileName & letter
        End If
        Return Left(fileName, intDot - 1) & letter & Mid(fileName, intDot)
    End Function

    ''' <summary>
    ''' A page that isn't there is ignored.
    ''' </summary>
    Public Sub deleteFile(ByVal fileName As String)
        If System.IO.File.Exists(fileName) Then
            System.IO.File.Delete(fileName)
        End If
    End Sub

End Class
