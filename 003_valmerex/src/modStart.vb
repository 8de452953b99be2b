Module modStart

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the UI thread.
    ''' </summary>
    <STAThread()> _
    Sub Main()
        Dim commandstring As String

        Dim commands As String()
        Dim intCount As Integer
        commands = System.Environment.GetCommandLineArgs()


        '
        ' returns the arguments with which the program was launched
        ' set the command bit to ""
        '
        For intCount = 0 To UBound(commands, 1)
            commandstring = commands(intCount)
        Next

        ' Element 0 is the program path, so exactly one argument means two elements.
        If UBound(commands, 1) = 1 Then
            commandstring = commands(1)
        Else
            commandstring = ""
        End If

        ' After the loop intCount equals the element count. With two or more arguments nothing
        ' runs and the program exits.
        If intCount = 1 Or intCount = 2 Then
            If commandstring = "crawl" Then
                '
                ' cmd call to crawl the web
                ' no messages displayed
                ' this launches a frmMain but does not display it
                '
                Dim objCall As frmMain = New frmMain()
                objCall.ShowMessages = False
                ' No message loop is started and the form is never shown.
                objCall.runall()
            Else
                '
                ' load the main form and display it
                '
                Dim objCall As frmMain = New frmMain()
                Application.Run(objCall)
            End If
        End If

    End Sub

End Module
