Imports System
Imports System.IO

Public Class clsReadFile
    ' -----------------------------
    ' Opens and loads a file into 
    ' an array as strings
    ' ------------------------------
    Private m_strFilename As String
    Private m_numberOfElements As Integer

    Sub New(ByVal in_filename As String)
        m_strFilename = in_filename
    End Sub

    ''' <summary>
    ''' Reads the file twice: the first pass counts lines, the second fills an array sized from that
    ''' count. A 3-line file gives num = 4 and indices 0 to 4, with the lines at 0 to 2 and Nothing
    ''' at 3 and 4.
    ''' </summary>
    Public Function getFile() As Array

        Dim lineOfFile As String
        Dim index As Integer
        Dim num As Integer

        Dim arrFile(0) As String
        ' Load file and store elements in array.
        Try
            ' Assign file to reader.
            Dim objCountReader As New System.IO.StreamReader(m_strFilename)
            num = 0
            Do
                ' Read each line from the file
                lineOfFile = objCountReader.ReadLine()
                ' num also counts the final ReadLine that returns Nothing, so it ends one above
                ' the line count.
                num = num + 1
            Loop Until lineOfFile Is Nothing
            objCountReader.Close()

            Dim objReader As New System.IO.StreamReader(m_strFilename)
            ReDim arrFile(num)
            index = 0
            Do
                ' Read each line from the file
                lineOfFile = objReader.ReadLine()
                arrFile(index) = lineOfFile
                index = index + 1
            Loop Until lineOfFile Is Nothing
            objReader.Close()
        Catch ex As Exception
            ' On any failure the message is shown and the single-element array declared above is
            ' returned.
            MsgBox(ex.Message)
        End Try

        ' This is the upper bound, 4 for a 3-line file, not the line count.
        m_numberOfElements = arrFile.GetUpperBound(0)
        Return arrFile
    End Function

    ''' <summary>
    ''' Assigning has no effect; the value only changes when getFile runs.
    ''' </summary>
    Public Property noOfElements() As Integer
        Get
            Return m_numberOfElements
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property

   
End Class
