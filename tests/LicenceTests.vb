Imports System.Globalization
Imports valmerex
Imports Xunit

''' <summary>
''' The evaluation check in frmMain's start. Each test writes the evaluation record itself and
''' puts the previous one back afterwards.
''' </summary>
Public Class LicenceTests

    Private Shared ReadOnly Record As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "EvaluationMonitor", "horses29.txt")

    ''' <summary>
    ''' Runs the test with the record holding text (Nothing: no record) and restores the old one.
    ''' </summary>
    Private Shared Sub WithRecord(ByVal text As String, ByVal test As Action)
        Dim old As String = If(File.Exists(Record), File.ReadAllText(Record), Nothing)
        Directory.CreateDirectory(Path.GetDirectoryName(Record))
        Try
            If text Is Nothing Then File.Delete(Record) Else File.WriteAllText(Record, text)
            MainWindow.InFolder(Sub(work) test())
        Finally
            If old Is Nothing Then File.Delete(Record) Else File.WriteAllText(Record, old)
        End Try
    End Sub

    Private Shared Function DaysAgo(ByVal days As Integer) As String
        Return Date.Today.AddDays(-days).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
    End Function

    <Fact>
    Public Sub FirstStartShowsDayOneThenTheWindowAndLaterStartsCountOn()
        WithRecord(Nothing, Sub()
                                Dim main As frmMain = Gui.OpenMain()
                                Assert.Equal({"valmerex: You are on day 1 of your 30 day evaluation"}, Gui.Messages.ToArray())
                                Assert.True(main.Visible)
                                Assert.NotNull(main.TrayIcon)
                                Assert.Equal(DaysAgo(0), File.ReadAllText(Record).Trim())
                                Gui.Close(main)
                            End Sub)
        ' Day 30 is the last day that opens the window.
        WithRecord(DaysAgo(29), Sub()
                                    Dim main As frmMain = Gui.OpenMain()
                                    Assert.Equal({"valmerex: You are on day 30 of your 30 day evaluation"}, Gui.Messages.ToArray())
                                    Assert.True(main.Visible)
                                    Assert.Equal(DaysAgo(29), File.ReadAllText(Record).Trim())
                                    Gui.Close(main)
                                End Sub)
    End Sub

    <Fact>
    Public Sub EvaluationOverShowsTheExpiredMessageAndEndsTheProgram()
        For Each text As String In {DaysAgo(31), DaysAgo(30), "not a date"}
            WithRecord(text, Sub()
                                 TestDb.Reset()
                                 Dim main As frmMain = Gui.OpenMain()
                                 Assert.Equal({"valmerex: Your evaluation has expired - http://www.sitemap-vendor.example/"}, Gui.Messages.ToArray())
                                 Assert.False(main.Visible)
                                 ' The rest of the start (write test, tray, site list) never ran.
                                 Assert.Null(main.TrayIcon)
                                 Assert.Equal(0, TestDb.Query("SELECT recid FROM tblCheck").Rows.Count)
                                 If Not main.IsDisposed Then Gui.Close(main)
                             End Sub)
        Next
    End Sub

End Class
