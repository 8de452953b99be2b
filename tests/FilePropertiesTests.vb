Imports dotnetconvert

''' <summary>
''' clsFileProperties looks in the downloads folder of the working folder and reads a document's
''' title through the shell stand-in (stubs/shell).
''' </summary>
Public Class FilePropertiesTests

    ''' <summary>
    ''' The sample folder is resolved from the test binary's base directory rather than the current
    ''' directory, so it is still found after Lookup has changed the current directory to the new
    ''' working folder.
    ''' </summary>
    Private Shared ReadOnly Docs As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "docs")

    ''' <summary>
    ''' Runs Properties(name, 21) in a new working folder, which holds downloads\ with the sample
    ''' documents when withDownloads is set.
    ''' </summary>
    Private Shared Function Lookup(ByVal name As String, ByVal withDownloads As Boolean) As clsFileProperties
        ' A GUID-named folder under the temp path gives each call a working folder of its own, so
        ' one test's downloads folder never shows up in another test's lookup.
        Dim work As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(work)
        If withDownloads Then
            Directory.CreateDirectory(Path.Combine(work, "downloads"))
            File.Copy(Path.Combine(Docs, "survey.doc"), Path.Combine(work, "downloads", "survey.doc"))
            File.Copy(Path.Combine(Docs, "notes.docx"), Path.Combine(work, "downloads", "notes.docx"))
        End If
        ' The current directory belongs to the whole process and is what the lookup runs against,
        ' so it is saved here and put back in Finally before any other test runs.
        Dim before As String = Directory.GetCurrentDirectory()
        Dim properties As New clsFileProperties
        Try
            Directory.SetCurrentDirectory(work)
            ' The lookup runs inside Try so the directory is restored and the folder removed even
            ' when Properties throws.
            properties.Properties(name, 21)
        Finally
            Directory.SetCurrentDirectory(before)
            ' The folder is deleted only after the previous directory is restored, so it is no
            ' longer current when it goes; the object returned afterwards must already hold its
            ' title and error in its own fields.
            Directory.Delete(work, True)
        End Try
        Return properties
    End Function

    <Fact>
    Public Sub TitleOfWordDocument()
        Dim properties = Lookup("survey.doc", True)
        Assert.Equal("Harbour Survey Notes", properties.title)
        Assert.True(String.IsNullOrEmpty(properties.errorMessage))
    End Sub

    <Fact>
    Public Sub TitleOfOpenXmlDocument()
        Dim properties = Lookup("notes.docx", True)
        Assert.Equal("Ferry Timetable Draft", properties.title)
        Assert.True(String.IsNullOrEmpty(properties.errorMessage))
    End Sub

    <Fact>
    Public Sub NameNotInDownloadsLeavesTitleNothing()
        Dim properties = Lookup("missing.doc", True)
        ' A name missing from an existing downloads folder gives Nothing and no error, unlike the
        ' case below where the folder itself is missing and an error names it.
        Assert.Null(properties.title)
        Assert.True(String.IsNullOrEmpty(properties.errorMessage))
    End Sub

    <Fact>
    Public Sub WorkingFolderWithoutDownloadsGivesError()
        Dim properties = Lookup("survey.doc", False)
        Assert.Null(properties.title)
        Assert.Contains("downloads", properties.errorMessage)
    End Sub

End Class
