<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChangeLayout
    Inherits System.Windows.Forms.Form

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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkFonts = New System.Windows.Forms.CheckedListBox()
        Me.cmdUpdate = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtSize = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmdChangeColor = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.colorDialog = New System.Windows.Forms.ColorDialog()
        Me.grpFormat = New System.Windows.Forms.GroupBox()
        Me.grpCssStyle = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCss = New System.Windows.Forms.TextBox()
        Me.chkCssStyle = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.grpFormat.SuspendLayout()
        Me.grpCssStyle.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkFonts)
        Me.GroupBox1.Location = New System.Drawing.Point(21, 11)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(307, 184)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Choose fonts"
        '
        'chkFonts
        '
        Me.chkFonts.CheckOnClick = True
        Me.chkFonts.FormattingEnabled = True
        Me.chkFonts.Location = New System.Drawing.Point(16, 19)
        Me.chkFonts.Name = "chkFonts"
        Me.chkFonts.Size = New System.Drawing.Size(275, 154)
        Me.chkFonts.TabIndex = 1
        '
        'cmdUpdate
        '
        Me.cmdUpdate.Location = New System.Drawing.Point(56, 19)
        Me.cmdUpdate.Name = "cmdUpdate"
        Me.cmdUpdate.Size = New System.Drawing.Size(103, 24)
        Me.cmdUpdate.TabIndex = 2
        Me.cmdUpdate.Text = "Update"
        Me.cmdUpdate.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtSize)
        Me.GroupBox2.Location = New System.Drawing.Point(21, 201)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(151, 75)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Choose font size"
        '
        'txtSize
        '
        Me.txtSize.Location = New System.Drawing.Point(44, 21)
        Me.txtSize.Name = "txtSize"
        Me.txtSize.Size = New System.Drawing.Size(55, 20)
        Me.txtSize.TabIndex = 2
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmdChangeColor)
        Me.GroupBox3.Location = New System.Drawing.Point(191, 201)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(137, 75)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Choose color"
        '
        'cmdChangeColor
        '
        Me.cmdChangeColor.Location = New System.Drawing.Point(18, 21)
        Me.cmdChangeColor.Name = "cmdChangeColor"
        Me.cmdChangeColor.Size = New System.Drawing.Size(103, 42)
        Me.cmdChangeColor.TabIndex = 5
        Me.cmdChangeColor.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cmdClose)
        Me.GroupBox4.Controls.Add(Me.cmdUpdate)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 384)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(352, 55)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(209, 19)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(103, 24)
        Me.cmdClose.TabIndex = 3
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'grpFormat
        '
        Me.grpFormat.Controls.Add(Me.GroupBox1)
        Me.grpFormat.Controls.Add(Me.GroupBox2)
        Me.grpFormat.Controls.Add(Me.GroupBox3)
        Me.grpFormat.Location = New System.Drawing.Point(9, 86)
        Me.grpFormat.Name = "grpFormat"
        Me.grpFormat.Size = New System.Drawing.Size(352, 292)
        Me.grpFormat.TabIndex = 5
        Me.grpFormat.TabStop = False
        '
        'grpCssStyle
        '
        Me.grpCssStyle.Controls.Add(Me.Label1)
        Me.grpCssStyle.Controls.Add(Me.txtCss)
        Me.grpCssStyle.Location = New System.Drawing.Point(9, 35)
        Me.grpCssStyle.Name = "grpCssStyle"
        Me.grpCssStyle.Size = New System.Drawing.Size(351, 45)
        Me.grpCssStyle.TabIndex = 6
        Me.grpCssStyle.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(32, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "CSS style"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCss
        '
        Me.txtCss.Location = New System.Drawing.Point(91, 16)
        Me.txtCss.Name = "txtCss"
        Me.txtCss.Size = New System.Drawing.Size(160, 20)
        Me.txtCss.TabIndex = 0
        '
        'chkCssStyle
        '
        Me.chkCssStyle.AutoSize = True
        Me.chkCssStyle.Location = New System.Drawing.Point(15, 12)
        Me.chkCssStyle.Name = "chkCssStyle"
        Me.chkCssStyle.Size = New System.Drawing.Size(138, 17)
        Me.chkCssStyle.TabIndex = 7
        Me.chkCssStyle.Text = "Select to enter css style"
        Me.chkCssStyle.UseVisualStyleBackColor = True
        '
        'frmChangeLayout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(376, 447)
        Me.Controls.Add(Me.chkCssStyle)
        Me.Controls.Add(Me.grpCssStyle)
        Me.Controls.Add(Me.grpFormat)
        Me.Controls.Add(Me.GroupBox4)
        Me.Name = "frmChangeLayout"
        Me.Text = "frmChangeLayout"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.grpFormat.ResumeLayout(False)
        Me.grpCssStyle.ResumeLayout(False)
        Me.grpCssStyle.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkFonts As System.Windows.Forms.CheckedListBox
    Friend WithEvents cmdUpdate As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtSize As System.Windows.Forms.TextBox
    Friend WithEvents colorDialog As System.Windows.Forms.ColorDialog
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdChangeColor As System.Windows.Forms.Button
    Friend WithEvents grpFormat As System.Windows.Forms.GroupBox
    Friend WithEvents grpCssStyle As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCss As System.Windows.Forms.TextBox
    Friend WithEvents chkCssStyle As System.Windows.Forms.CheckBox
End Class
