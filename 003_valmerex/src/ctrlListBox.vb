Public Class ctrlListBox
    'class members
    Private m_strText As String

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'implementation of methods
    'This method is used to add a string to the TextBox contained
    'within the VBScrollList user control.
    Public Sub ScrollList_AddText(ByVal text As String)
        ' A worker thread hands its values to the UI thread, so two threads adding at once
        ' cannot overwrite each other's text in the shared fields.
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of String)(AddressOf ScrollList_AddText), text)
            Return
        End If

        'set member variable to string
        m_strText = text

        'invoke the thread
        InvokeScrollList()

    End Sub

    ''' <summary>
    ''' Invoke re-enters this same method on the UI thread, which then takes the Else branch. Invoke
    ''' waits until the item has been added.
    ''' </summary>
    Public Sub InvokeScrollList()
        'this attribute is used for thread-proofing the application
        'it should still work if threads are not used, but there is
        'a potential problem of deadlock if invoke is not used in
        'a multi-thread application

        'if we are in a thread, InvokeRequired property is TRUE
        'if we are running single-threaded, InvokeRequired property
        'is FALSE. If we call Invoke when FALSE, just runs regular

        If (Me.InvokeRequired) Then
            Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf Me.InvokeScrollList))
        Else
            ' Reads the text stored by the most recent ScrollList_AddText call, not a parameter.
            lstBox.Items.Add(m_strText)
            ' Scrolls so the newest entry is at the top of the visible area.
            lstBox.TopIndex = lstBox.Items.Count - 1
        End If
    End Sub

    'Clears the text in the ListBox
    Public Sub ScrollList_Clear()
        lstBox.Items.Clear()

    End Sub

    'Sets the size the user control should be, as well as the 
    'Listbox contained inside
    Public Sub ScrollList_SetSize(ByVal width As Integer, ByVal height As Integer)

        'set size of Listbox
        lstBox.Size = New Size(width - 40, height - 42)

        'set size of usercontrol
        Me.Size = New Size(width, height)
    End Sub
End Class
