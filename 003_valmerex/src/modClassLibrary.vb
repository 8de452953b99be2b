' Downloads a document from a URL into a downloads folder under the current directory and extracts
' its text and title. Files with a .pdf extension go to a PDF converter, and every other type goes
' to a general document converter. Callers call DownloadFile first, which records the temp path
' and extension, then read FileContent or FileTitle, and finally call DeleteDownloadFile. The path
' is held in instance fields, so one clsOtherFileTypes object works on one file at a time.
Option Strict Off
Option Explicit On

Imports document2Text
Imports dotnetpdfbox
Imports dotnetconvert
Public Class clsOtherFileTypes
    ''' <summary>
    ''' This field is set by DownloadFile or DownloadDoc and never cleared, so an error from an
    ''' earlier call stays visible through errorMessage.
    ''' </summary>
    Private m_strError As String = ""
    Private m_strText As String = ""
    Private m_strTitle As String = ""
    Private m_strTempFile As String = ""
    Private m_strExt As String = ""

    Public Sub DownloadFile(ByVal url As String, ByVal UserAgent As String, ByVal ext As String, ByVal Windows_UserName As String, ByVal Windows_Password As String, ByVal Windows_Domain As String, ByVal bolWindowsAuth As Boolean)
        Dim objWebClient As System.Net.WebClient
        m_strExt = ext
        Try
            ' The downloads folder must already exist under the process's current directory. ext
            ' is appended after the random name, so it needs its leading dot to match the ".pdf"
            ' test in FileContent.
            m_strTempFile = CurDir() & "\downloads\" & System.IO.Path.GetRandomFileName & ext
            objWebClient = New System.Net.WebClient
            If bolWindowsAuth = True Then
                ' Credentials are sent only when bolWindowsAuth is True.
                objWebClient.Credentials = New System.Net.NetworkCredential(Windows_UserName, Windows_Password, Windows_Domain)
            End If
            objWebClient.DownloadFile(url, m_strTempFile)

        Catch ex As Exception
            m_strError = ex.Message
        Finally
            ' The client is released whether the download worked or threw.
            If objWebClient IsNot Nothing Then objWebClient.Dispose()
        End Try
    End Sub

    Public Sub DeleteDownloadFile()
        Try
            ' Any failure here is ignored, for example when the file is still open or was never
            ' created.
            System.IO.File.Delete(m_strTempFile)
        Catch ex As Exception
        End Try
    End Sub

    Public ReadOnly Property FileContent() As String
        Get
            ' The comparison is exact and case-sensitive, so ".PDF" goes to the general converter.
            ' Each read of this property runs the conversion again.
            If m_strExt = ".pdf" Then
                Dim objPDF As New clsPDFConvert(m_strTempFile)
                ' On a PDF conversion error, the text and title keep their earlier values.
                If objPDF.ErrorMessage = "" Then
                    m_strText = objPDF.BodyText
                    m_strTitle = objPDF.Title
                End If
            Else
                Dim spiceLogic As New clsSpiceLogic
                m_strText = spiceLogic.returnText(m_strTempFile)
            End If
            Return m_strText
        End Get
    End Property

    Public Function FileTitle() As String
        Dim objFileTitle As New clsFileProperties
        ' The title comes from the file's properties and replaces any title that FileContent set.
        Call objFileTitle.Properties(m_strTempFile, attributeNumber)
        m_strTitle = objFileTitle.title
        Return m_strTitle
    End Function

    Private Sub DownloadDoc(ByVal url As String, ByVal UserAgent As String, ByVal ext As String)
        Try
            Dim request As Net.WebRequest
            request = Net.WebRequest.Create(url)
            ' Milliseconds: one minute.
            request.Timeout = 60000
            Dim response As Net.WebResponse = request.GetResponse()
            ' The body is read as decoded text and written back through a StreamWriter, so the
            ' saved file holds that text rather than the raw response bytes.
            Dim sr As New System.IO.StreamReader(response.GetResponseStream())
            Dim content As String = sr.ReadToEnd()
            sr.Close()
            response.Close()
            Dim strFilePath As String = CurDir() & "\downloads\" & System.IO.Path.GetRandomFileName & ext
            Dim fs As New System.IO.FileStream(strFilePath, IO.FileMode.Create, IO.FileAccess.Write)
            Dim objStreamWriter As New System.IO.StreamWriter(fs)
            objStreamWriter.Write(content)
            objStreamWriter.Flush()
            ' Closing the writer closes the file, so it can be read and then deleted.
            objStreamWriter.Close()
            Dim spicelogic As New clsSpiceLogic
            m_strText = spicelogic.returnText(strFilePath)
            System.IO.File.Delete(strFilePath)
        Catch ex As Exception
            m_strError = ex.Message
            ' A log entry is written only when loggingState is exactly the string "true".
            If loggingState = "true" Then
                Dim logTable As New clsLogTable
                logTable.AddToTable("The requested URL could not be found or was malformed [clsOtherFileTypes, DownloadDoc]", url & " " & ex.Message)
            End If
        End Try
    End Sub

    Public ReadOnly Property errorMessage() As String
        Get
            Return m_strError
        End Get
    End Property

    Public ReadOnly Property Title() As String
        Get
            Return m_strTitle
        End Get
    End Property

End Class

Public Class clsSpiceLogic
    Private myConverter As New SpiceLogic_DocConverter("YOUR-LICENSE-KEY")
    ''' <summary>
    ''' This is a Default property, so an instance can be indexed directly with a file name. Any
    ''' converter exception becomes an empty string, so callers cannot tell a failure from an empty
    ''' document.
    ''' </summary>
    Default Public ReadOnly Property returnText(ByVal filename As String) As String
        Get
            Dim strText As String = ""
            Try
                strText = myConverter.Text_From_Document(filename)
            Catch ex As Exception
                strText = ""
            End Try
            Return strText
        End Get
    End Property
End Class

Public Class clsTextExtraction

    Private m_strWordText As String
    Private m_strWordTitle As String

    Public Sub WordExtract()

    End Sub

    Public ReadOnly Property WordText() As String
        Get
            Return m_strWordText
        End Get
    End Property
    Public ReadOnly Property WordTitle() As String
        Get
            Return m_strWordTitle
        End Get
    End Property
End Class
