Partial Class frmLogging
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents dgLoggings As System.Windows.Forms.DataGrid
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.dgLoggings = New System.Windows.Forms.DataGrid()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        CType(Me.dgLoggings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgLoggings
        '
        Me.dgLoggings.DataMember = ""
        Me.dgLoggings.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgLoggings.Location = New System.Drawing.Point(8, 16)
        Me.dgLoggings.Name = "dgLoggings"
        Me.dgLoggings.Size = New System.Drawing.Size(600, 330)
        Me.dgLoggings.TabIndex = 0
        '
        'cmdClear
        '
        Me.cmdClear.Location = New System.Drawing.Point(16, 360)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(104, 24)
        Me.cmdClear.TabIndex = 1
        Me.cmdClear.Text = "Clear all logs"
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(504, 360)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(104, 24)
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Text = "Close"
        '
        'frmLogging
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(616, 397)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdClear)
        Me.Controls.Add(Me.dgLoggings)
        Me.Name = "frmLogging"
        Me.Text = "Log listings"
        CType(Me.dgLoggings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
