<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChangeTextArea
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
    Me.txtSize = New System.Windows.Forms.TextBox
    Me.cmdClose = New System.Windows.Forms.Button
    Me.lblSize = New System.Windows.Forms.Label
    Me.GroupBox1 = New System.Windows.Forms.GroupBox
    Me.cmdChange = New System.Windows.Forms.Button
    Me.GroupBox1.SuspendLayout()
    Me.SuspendLayout()
    '
    'txtSize
    '
    Me.txtSize.AcceptsReturn = True
    Me.txtSize.Location = New System.Drawing.Point(53, 19)
    Me.txtSize.Multiline = True
    Me.txtSize.Name = "txtSize"
    Me.txtSize.ScrollBars = System.Windows.Forms.ScrollBars.Both
    Me.txtSize.Size = New System.Drawing.Size(375, 68)
    Me.txtSize.TabIndex = 2
    '
    'cmdClose
    '
    Me.cmdClose.Location = New System.Drawing.Point(201, 191)
    Me.cmdClose.Name = "cmdClose"
    Me.cmdClose.Size = New System.Drawing.Size(78, 28)
    Me.cmdClose.TabIndex = 6
    Me.cmdClose.Text = "Close"
    Me.cmdClose.UseVisualStyleBackColor = True
    '
    'lblSize
    '
    Me.lblSize.AutoSize = True
    Me.lblSize.Location = New System.Drawing.Point(13, 22)
    Me.lblSize.Name = "lblSize"
    Me.lblSize.Size = New System.Drawing.Size(34, 13)
    Me.lblSize.TabIndex = 1
    Me.lblSize.Text = "Value"
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.txtSize)
    Me.GroupBox1.Controls.Add(Me.lblSize)
    Me.GroupBox1.Controls.Add(Me.cmdChange)
    Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(443, 160)
    Me.GroupBox1.TabIndex = 5
    Me.GroupBox1.TabStop = False
    '
    'cmdChange
    '
    Me.cmdChange.Location = New System.Drawing.Point(189, 110)
    Me.cmdChange.Name = "cmdChange"
    Me.cmdChange.Size = New System.Drawing.Size(78, 28)
    Me.cmdChange.TabIndex = 0
    Me.cmdChange.Text = "Change"
    Me.cmdChange.UseVisualStyleBackColor = True
    '
    'frmChangeTextArea
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(467, 231)
    Me.Controls.Add(Me.cmdClose)
    Me.Controls.Add(Me.GroupBox1)
    Me.Name = "frmChangeTextArea"
    Me.Text = "frmChangeTextArea"
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox1.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents txtSize As System.Windows.Forms.TextBox
  Friend WithEvents cmdClose As System.Windows.Forms.Button
  Friend WithEvents lblSize As System.Windows.Forms.Label
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents cmdChange As System.Windows.Forms.Button
End Class
