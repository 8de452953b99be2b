<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlListView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstView = New System.Windows.Forms.ListView()
        Me.lblCrawledSites = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lstView
        '
        Me.lstView.Location = New System.Drawing.Point(15, 56)
        Me.lstView.Name = "lstView"
        Me.lstView.Size = New System.Drawing.Size(740, 300)
        Me.lstView.TabIndex = 0
        Me.lstView.UseCompatibleStateImageBehavior = False
        '
        'lblCrawledSites
        '
        Me.lblCrawledSites.AutoSize = True
        Me.lblCrawledSites.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCrawledSites.Location = New System.Drawing.Point(16, 30)
        Me.lblCrawledSites.Name = "lblCrawledSites"
        Me.lblCrawledSites.Size = New System.Drawing.Size(128, 13)
        Me.lblCrawledSites.TabIndex = 6
        Me.lblCrawledSites.Text = "List of crawled pages"
        '
        'ctrlListView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblCrawledSites)
        Me.Controls.Add(Me.lstView)
        Me.Name = "ctrlListView"
        Me.Size = New System.Drawing.Size(768, 370)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstView As System.Windows.Forms.ListView
    Friend WithEvents lblCrawledSites As System.Windows.Forms.Label

End Class
