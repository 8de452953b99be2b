Partial Class frmChangeFont
    Inherits frmChangeFormat

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'frmChangeFont
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(333, 270)
        Me.Name = "frmChangeFont"
        Me.Text = "frmChangeFont"
        Me.ResumeLayout(False)

    End Sub

End Class
