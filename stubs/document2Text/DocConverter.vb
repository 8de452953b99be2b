' Stands in for the commercial SpiceLogic Word-to-text converter (SpiceLogic_DocConverter);
' Debian's antiword does the work.
Imports System.Diagnostics

Public Class SpiceLogic_DocConverter

    ' The key is kept only to match the converter's constructor; it is not checked.
    Public Sub New(ByVal licenseKey As String)
    End Sub

    ' The plain text of a Word 97-2003 .doc file. A file antiword cannot read throws.
    Public Function Text_From_Document(ByVal filename As String) As String
        ' antiword does not take "\" as a folder separator, so it gets the path with the system's own.
        Dim path As String = filename.Replace("\"c, IO.Path.DirectorySeparatorChar)
        Dim info As New ProcessStartInfo("antiword", "-w 0 -m UTF-8.txt """ & path & """")
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        info.StandardOutputEncoding = Text.Encoding.UTF8
        Using p As Process = Process.Start(info)
            Dim text As String = p.StandardOutput.ReadToEnd()
            Dim problem As String = p.StandardError.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New IO.InvalidDataException(problem.Trim())
            Return text
        End Using
    End Function

End Class
