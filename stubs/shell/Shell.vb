' Stands in for two Windows COM classes: the Scripting Runtime's "Scripting.FileSystemObject"
' (GetFolder(...).Files) and the Windows Shell's "Shell.Application" (NameSpace, ParseName,
' GetDetailsOf), with only the document Title column of the shell's details.
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.InteropServices
Imports System.Xml

Namespace Global.Scripting

    Public Class FileSystemObject
        ' A missing folder throws DirectoryNotFoundException.
        Public Function GetFolder(ByVal path As String) As Folder
            ' Files here is a plain FileInfo array, not the Scripting Files collection of File
            ' objects.
            Return New Folder With {.Files = New DirectoryInfo(path).GetFiles()}
        End Function
    End Class

    Public Class Folder
        Public Files As FileInfo()
    End Class

End Namespace

Namespace Global.Shell32

    <ProgId("Shell.Application")>
    Public Class Shell
        Public Function [NameSpace](ByVal folder As String) As ShellFolder
            ' A path that is no folder still gives a ShellFolder here, where Shell.Application's
            ' NameSpace gives Nothing.
            Return New ShellFolder With {.Path = folder}
        End Function
    End Class

    Public Class ShellFolder
        Friend Path As String

        Public Function ParseName(ByVal name As String) As FileInfo
            ' A name that does not exist still gives a FileInfo here, where ParseName gives
            ' Nothing.
            Return New FileInfo(System.IO.Path.Combine(Path, name))
        End Function

        ' Columns 21 (Vista and later) and 10/11 (older systems) are the document Title; "" when none.
        Public Function GetDetailsOf(ByVal item As FileInfo, ByVal column As Integer) As String
            If column <> 21 AndAlso column <> 10 AndAlso column <> 11 Then Return ""
            Dim head(1) As Byte
            ' A Nothing item throws here, where GetDetailsOf returns the column's header text.
            Using f As FileStream = item.OpenRead()
                f.Read(head, 0, 2)
            End Using
            If head(0) = &HD0 AndAlso head(1) = &HCF Then Return OleTitle(item.FullName)
            If head(0) = Asc("P") AndAlso head(1) = Asc("K") Then Return OpenXmlTitle(item.FullName)
            Return ""
        End Function

        ' PIDSI_TITLE (2) of the first section of the SummaryInformation property set [MS-OLEPS].
        Private Shared Function OleTitle(ByVal file As String) As String
            Dim data() As Byte
            Using root As OpenMcdf.RootStorage = OpenMcdf.RootStorage.OpenRead(file)
                Dim s As OpenMcdf.CfbStream = Nothing
                If Not root.TryOpenStream(ChrW(5) & "SummaryInformation", s) Then Return ""
                Using m As New MemoryStream
                    s.CopyTo(m)
                    data = m.ToArray()
                End Using
            End Using
            Dim section As Integer = BitConverter.ToInt32(data, 44)
            Dim codePage As Integer = 1252
            Dim at As Integer = -1
            For i As Integer = 0 To BitConverter.ToInt32(data, section + 4) - 1
                Dim offset As Integer = section + BitConverter.ToInt32(data, section + 12 + i * 8)
                Select Case BitConverter.ToInt32(data, section + 8 + i * 8)
                    Case 1 : codePage = BitConverter.ToUInt16(data, offset + 4)
                    Case 2 : at = offset
                End Select
            Next
            If at < 0 Then Return ""
            Dim size As Integer = BitConverter.ToInt32(data, at + 4)
            ' VT_LPWSTR counts characters; VT_LPSTR counts bytes in the set's code page.
            If BitConverter.ToUInt16(data, at) = &H1F Then Return Text.Encoding.Unicode.GetString(data, at + 8, size * 2).TrimEnd(ChrW(0))
            Return Text.Encoding.GetEncoding(codePage).GetString(data, at + 8, size).TrimEnd(ChrW(0))
        End Function

        ' dc:title of docProps/core.xml.
        Private Shared Function OpenXmlTitle(ByVal file As String) As String
            Using zip As ZipArchive = ZipFile.OpenRead(file)
                Dim entry As ZipArchiveEntry = zip.GetEntry("docProps/core.xml")
                If entry Is Nothing Then Return ""
                Dim doc As New XmlDocument
                Using s As Stream = entry.Open()
                    doc.Load(s)
                End Using
                Dim titles As XmlNodeList = doc.GetElementsByTagName("title", "http://purl.org/dc/elements/1.1/")
                If titles.Count = 0 Then Return ""
                Return titles(0).InnerText
            End Using
        End Function
    End Class

End Namespace
