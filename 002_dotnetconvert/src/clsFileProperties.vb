Imports System.IO
Public Class clsFileProperties


    Protected m_strError As String
    Protected m_strTitle As String

    ' Calling this method will rerun everything.  Therefore,
    ' call is once per record and extract whatever data you want.
    Public Sub Properties(ByVal filename As String, _
       ByVal attributeNumber As Integer)


        ' The folder follows the working directory at call time, so the same call can search
        ' different folders.
        Dim folder As String = CurDir() & "\downloads"

        Dim SearchForFile As String
        Dim ItemName As String

        Dim objShell As Object
        Dim objShellFolder As Object
        Dim objFolderItem, objShellFolderItem As Object

        Dim fso As Object

        Try
            fso = CreateObject("Scripting.FileSystemObject")

            ' A missing folder makes GetFolder throw, and the message lands in m_strError.
            For Each objShellFolderItem In fso.GetFolder(folder).Files
                SearchForFile = folder & "\" & objShellFolderItem.name
                ' Try to find the file.
                If SearchForFile = filename OrElse SearchForFile = folder & "\" & filename Then
                    ItemName = objShellFolderItem.Name

                    ' Start up the Shell and create a folder object which represents
                    ' the search path
                    objShell = CreateObject("Shell.Application")
                    objShellFolder = objShell.NameSpace(folder & "\")

                    ' ParseName takes a name relative to the shell folder, so the bare name is
                    ' passed.
                    objFolderItem = objShellFolder.ParseName(ItemName)
                    m_strTitle = CStr(objShellFolder.GetDetailsOf(objFolderItem, _
                       attributeNumber))

                    objFolderItem = Nothing
                    objShellFolder = Nothing
                    objShell = Nothing


                End If
            Next
        Catch myexc As Exception
            ' Errors are kept, not rethrown, so callers check errorMessage to tell failure from no
            ' match.
            m_strError = myexc.Message
        End Try
    End Sub

    ' Returns an error message if there were problems,
    ' and there are no records in the dataset
    ' (not intended for user display)
    Public ReadOnly Property errorMessage() As String
        Get
            Return m_strError
        End Get
    End Property


    Public ReadOnly Property title() As String
        Get
            Return m_strTitle
        End Get
    End Property

End Class
