Partial Class ctrlListBox
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lblCrawledSites As System.Windows.Forms.Label
    Friend WithEvents lstBox As System.Windows.Forms.ListBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstBox = New System.Windows.Forms.ListBox()
        Me.lblCrawledSites = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lstBox
        '
        Me.lstBox.HorizontalScrollbar = True
        Me.lstBox.Location = New System.Drawing.Point(16, 56)
        Me.lstBox.Name = "lstBox"
        Me.lstBox.Size = New System.Drawing.Size(648, 212)
        Me.lstBox.TabIndex = 0
        '
        'lblCrawledSites
        '
        Me.lblCrawledSites.AutoSize = True
        Me.lblCrawledSites.Location = New System.Drawing.Point(13, 31)
        Me.lblCrawledSites.Name = "lblCrawledSites"
        Me.lblCrawledSites.Size = New System.Drawing.Size(107, 13)
        Me.lblCrawledSites.TabIndex = 5
        Me.lblCrawledSites.Text = "List of crawled pages"
        '
        'ctrlListBox
        '
        Me.Controls.Add(Me.lblCrawledSites)
        Me.Controls.Add(Me.lstBox)
        Me.Name = "ctrlListBox"
        Me.Size = New System.Drawing.Size(680, 280)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
