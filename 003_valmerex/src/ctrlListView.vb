''' <summary>
''' Each row shows an OK or Error state with an icon, followed by the page details.
''' </summary>
Public Class ctrlListView
    'class members
    Protected m_strText As String
    Protected m_bolState As Boolean
    ''' <summary>
    ''' Widths in pixels: 70 + 650 = 720, which fits inside the 740-pixel list view.
    ''' </summary>
    Protected m_intStateWidth As Integer = 70
    Protected m_intDetailsWidth As Integer = 650

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    'implementation of methods

    'This method is used to add a string to the ListView contained
    'within the VBScrollList user control.
    '
    Public Sub ScrollList_AddText(ByVal text As String, ByVal state As Boolean)
        ' A worker thread hands its values to the UI thread, so two threads adding at once
        ' cannot overwrite each other's text in the shared fields.
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of String, Boolean)(AddressOf ScrollList_AddText), text, state)
            Return
        End If

        'set member variable to string
        m_strText = text

        m_bolState = state

        'invoke the thread
        InvokeScrollList()
    End Sub

    Public Sub InvokeScrollList()
        'this attribute is used for thread-proofing the application
        'it should still work if threads are not used, but there is
        'a potential problem of deadlock if invoke is not used in
        'a multi-thread application

        'if we are in a thread, InvokeRequired property is TRUE
        'if we are running single-threaded, InvokeRequired property
        'is FALSE. If we call Invoke when FALSE, just runs regular

        If (Me.InvokeRequired) Then
            ' Invoke re-enters this method on the UI thread. State and text come from the last
            ' ScrollList_AddText call.
            Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf Me.InvokeScrollList))
        Else

            ' Runs on every add because Clear also removes the columns. It does nothing while the
            ' columns exist.
            SetUpColumns()

            Dim new_imageindex As Integer
            Dim status As String

            If m_bolState Then
                ' Index 0 is the green tick and 1 the red X, in the order they are added to the
                ' image lists.
                new_imageindex = 0
                status = " OK"
            Else
                new_imageindex = 1
                status = " Error"
            End If

            ' The first column holds the status and icon. The page text goes in the Details
            ' subitem.
            Dim lvItem As ListViewItem = lstView.Items.Add(status, new_imageindex)
            lvItem.SubItems.Add(m_strText)

            lstView.EnsureVisible(lstView.Items.Count - 1)

        End If

    End Sub

    'Clears the ListView
    Public Sub ScrollList_Clear()
        ' ListView.Clear drops the columns as well as the items, so the next add rebuilds them.
        lstView.Clear()
    End Sub

    Private Sub ctrlListView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        SetUpColumns()
    End Sub

    Protected Sub SetUpColumns()

        ' A count of zero means first use or after Clear.
        Dim count As Integer = lstView.Columns.Count

        'set up the columns for the ListView
        If count = 0 Then
            lstView.View = View.Details
            lstView.GridLines = True

            'First text now has a picture too
            lstView.Columns.Add("State", m_intStateWidth, HorizontalAlignment.Center)

            'Second text is left
            lstView.Columns.Add("Details", m_intDetailsWidth, HorizontalAlignment.Left)

            Dim SmallImageList As New ImageList
            Dim LargeImageList As New ImageList

            SmallImageList.Images.Add(My.Resources.greentick)
            SmallImageList.Images.Add(My.Resources.redX)
            LargeImageList.Images.Add(My.Resources.greentick)
            LargeImageList.Images.Add(My.Resources.redX)

            lstView.LargeImageList = LargeImageList
            lstView.SmallImageList = SmallImageList
        End If
    End Sub
End Class
