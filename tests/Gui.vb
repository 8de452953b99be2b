Imports System.Windows.Forms
Imports valmerex

''' <summary>
''' Runs the program's forms inside a test: a timer on the test's thread answers each message box
''' the program shows (Mono's message box is a form of its own) and records its caption and text.
''' </summary>
Public Module Gui

    Public ReadOnly Messages As New List(Of String)

    Public Sub AnswerMessageBoxes(ByVal action As Action)
        Messages.Clear()
        Using timer As New Timer()
            timer.Interval = 100
            AddHandler timer.Tick, AddressOf CloseMessageBoxes
            timer.Start()
            action()
            Pump(300)
        End Using
    End Sub

    Private Sub CloseMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If form.GetType().Name = "MessageBoxForm" Then
                Dim text As Object = form.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form)
                Messages.Add(form.Text & ": " & CStr(text))
                form.Close()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lets the forms handle their messages for a while.
    ''' </summary>
    Public Sub Pump(ByVal milliseconds As Integer)
        Dim until As Date = Now.AddMilliseconds(milliseconds)
        While Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' Starts the main window as modStart does and answers its start-up messages.
    ''' </summary>
    Public Function OpenMain() As frmMain
        Dim main As frmMain = Nothing
        AnswerMessageBoxes(Sub()
                               main = New frmMain()
                               main.Show()
                           End Sub)
        Return main
    End Function

    ''' <summary>
    ''' Closes a form, answering what it asks on the way.
    ''' </summary>
    Public Sub Close(ByVal form As Form)
        AnswerMessageBoxes(Sub() form.Close())
    End Sub

End Module
