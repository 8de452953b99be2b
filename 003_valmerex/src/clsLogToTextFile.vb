' Writes error text to plain files: Start creates or empties a file, and AddText appends one line,
' opening and closing the file on each call. An IOException in either is written, when
' loggingState is "true", to the log table and to error.txt in the current directory, and in both
' methods the mouse cursor is set back to the default.
Imports System.IO

Public Class clsLogToTextFile

    Public Sub Start(ByVal filename As String)

        Dim objWriter As StreamWriter = Nothing

        Try
            ' Write a new file.
            objWriter = New StreamWriter(filename, False)
            objWriter.Close()
        Catch ioe As IOException
            If loggingState = "true" Then
                Dim o_dbLogTable As New clsLogTable
                o_dbLogTable.AddToTable("Error in logging to text file [clsLogToTextFile, Start]", ioe.Message)
                Dim o_logfile As New clsLogToTextFile
                o_logfile.AddText("Error in logging to text file [clsLogToTextFile, Start] " & ioe.Message & vbCrLf, CurDir() & "\error.txt")
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

    Public Sub AddText(ByVal in_text As String, ByVal filename As String)
        Dim objWriter As StreamWriter = Nothing

        Try
            ' True appends to the end, creating the file if it does not exist yet.
            objWriter = New StreamWriter(filename, True)
            objWriter.WriteLine(in_text)
        Catch ioe As IOException
            If loggingState = "true" Then
                Dim o_dbLogTable As New clsLogTable
                o_dbLogTable.AddToTable("Error in logging to text file [clsLogToTextFile, AddText]", ioe.Message)
                Dim o_logfile As New clsLogToTextFile
                ' A failure to write error.txt itself is not written to error.txt again.
                If filename <> CurDir() & "\error.txt" Then o_logfile.AddText("Error in logging to text file [clsLogToTextFile, AddText] " & Now() & " " & ioe.Message & vbCrLf, CurDir() & "\error.txt")
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Finally
            If Not (objWriter Is Nothing) Then
                objWriter.Dispose()
                objWriter.Close()
            End If
        End Try

    End Sub

End Class
