''' <summary>
''' The size limits a site map must keep before it is uploaded: at most 10 MB and at most 50,000
''' lines.
''' </summary>
Public Class clsCheckFile

    Private Const MAX_BYTES As Long = 10485760
    Private Const MAX_LINES As Integer = 50000
    Private m_strFileName As String

    Public Sub New(ByVal fileName As String)
        m_strFileName = fileName
    End Sub

    Public ReadOnly Property isFileSize() As Boolean
        Get
            Return New System.IO.FileInfo(m_strFileName).Length <= MAX_BYTES
        End Get
    End Property

    Public ReadOnly Property isNoOfLines() As Boolean
        Get
            Dim intLines As Integer = 0
            Using reader As New System.IO.StreamReader(m_strFileName)
                While reader.ReadLine() IsNot Nothing
                    intLines += 1
                    If intLines > MAX_LINES Then Return False
                End While
            End Using
            Return True
        End Get
    End Property

End Class
