<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChangeSize
    Inherits valmerex.frmChangeFormat

    'Form overrides dispose to clean up the component list.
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
    Me.cmdChange = New System.Windows.Forms.Button
    Me.GroupBox1 = New System.Windows.Forms.GroupBox
    Me.txtSize = New System.Windows.Forms.TextBox
    Me.lblSize = New System.Windows.Forms.Label
    Me.cmdClose = New System.Windows.Forms.Button
    Me.GroupBox1.SuspendLayout()
    Me.SuspendLayout()
    '
    'cmdChange
    '
    Me.cmdChange.Location = New System.Drawing.Point(93, 46)
    Me.cmdChange.Name = "cmdChange"
    Me.cmdChange.Size = New System.Drawing.Size(78, 28)
    Me.cmdChange.TabIndex = 0
    Me.cmdChange.Text = "Change"
    Me.cmdChange.UseVisualStyleBackColor = True
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.txtSize)
    Me.GroupBox1.Controls.Add(Me.lblSize)
    Me.GroupBox1.Controls.Add(Me.cmdChange)
    Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(264, 84)
    Me.GroupBox1.TabIndex = 1
    Me.GroupBox1.TabStop = False
    '
    'txtSize
    '
    Me.txtSize.Location = New System.Drawing.Point(100, 16)
    Me.txtSize.Name = "txtSize"
    Me.txtSize.Size = New System.Drawing.Size(67, 20)
    Me.txtSize.TabIndex = 2
    '
    'lblSize
    '
    Me.lblSize.AutoSize = True
    Me.lblSize.Location = New System.Drawing.Point(60, 19)
    Me.lblSize.Name = "lblSize"
    Me.lblSize.Size = New System.Drawing.Size(34, 13)
    Me.lblSize.TabIndex = 1
    Me.lblSize.Text = "Value"
    '
    'cmdClose
    '
    Me.cmdClose.Location = New System.Drawing.Point(105, 108)
    Me.cmdClose.Name = "cmdClose"
    Me.cmdClose.Size = New System.Drawing.Size(78, 28)
    Me.cmdClose.TabIndex = 2
    Me.cmdClose.Text = "Close"
    Me.cmdClose.UseVisualStyleBackColor = True
    '
    'frmChangeSize
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.ClientSize = New System.Drawing.Size(294, 147)
    Me.Controls.Add(Me.cmdClose)
    Me.Controls.Add(Me.GroupBox1)
    Me.Name = "frmChangeSize"
    Me.Text = "Format size"
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox1.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents cmdChange As System.Windows.Forms.Button
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents cmdClose As System.Windows.Forms.Button
  Friend WithEvents txtSize As System.Windows.Forms.TextBox
  Friend WithEvents lblSize As System.Windows.Forms.Label
End Class
