Partial Class frmLoggingDetails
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
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents Buttonlast As System.Windows.Forms.Button
    Friend WithEvents ButtonNext As System.Windows.Forms.Button
    Friend WithEvents ButtonPrevious As System.Windows.Forms.Button
    Friend WithEvents ButtonFirst As System.Windows.Forms.Button
    Friend WithEvents lblLogWhen As System.Windows.Forms.TextBox
    Friend WithEvents lblLogText As System.Windows.Forms.TextBox
    Friend WithEvents lblLogType As System.Windows.Forms.TextBox
    Friend WithEvents lblPosition As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblLogWhen = New System.Windows.Forms.TextBox()
        Me.lblLogText = New System.Windows.Forms.TextBox()
        Me.lblLogType = New System.Windows.Forms.TextBox()
        Me.lblPosition = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.Buttonlast = New System.Windows.Forms.Button()
        Me.ButtonNext = New System.Windows.Forms.Button()
        Me.ButtonPrevious = New System.Windows.Forms.Button()
        Me.ButtonFirst = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblLogWhen)
        Me.GroupBox1.Controls.Add(Me.lblLogText)
        Me.GroupBox1.Controls.Add(Me.lblLogType)
        Me.GroupBox1.Controls.Add(Me.lblPosition)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(464, 208)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'lblLogWhen
        '
        Me.lblLogWhen.Location = New System.Drawing.Point(164, 168)
        Me.lblLogWhen.Name = "lblLogWhen"
        Me.lblLogWhen.ReadOnly = True
        Me.lblLogWhen.Size = New System.Drawing.Size(280, 20)
        Me.lblLogWhen.TabIndex = 12
        Me.lblLogWhen.Text = ""
        '
        'lblLogText
        '
        Me.lblLogText.Location = New System.Drawing.Point(164, 72)
        Me.lblLogText.Multiline = True
        Me.lblLogText.Name = "lblLogText"
        Me.lblLogText.ReadOnly = True
        Me.lblLogText.Size = New System.Drawing.Size(280, 88)
        Me.lblLogText.TabIndex = 11
        Me.lblLogText.Text = ""
        '
        'lblLogType
        '
        Me.lblLogType.Location = New System.Drawing.Point(164, 18)
        Me.lblLogType.Multiline = True
        Me.lblLogType.Name = "lblLogType"
        Me.lblLogType.ReadOnly = True
        Me.lblLogType.Size = New System.Drawing.Size(280, 46)
        Me.lblLogType.TabIndex = 10
        Me.lblLogType.Text = ""
        '
        'lblPosition
        '
        Me.lblPosition.Location = New System.Drawing.Point(20, 18)
        Me.lblPosition.Name = "lblPosition"
        Me.lblPosition.Size = New System.Drawing.Size(72, 16)
        Me.lblPosition.TabIndex = 16
        Me.lblPosition.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(100, 168)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Log when"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(100, 90)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 16)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Log text"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(100, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 16)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Log type"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmdClose)
        Me.GroupBox2.Controls.Add(Me.Buttonlast)
        Me.GroupBox2.Controls.Add(Me.ButtonNext)
        Me.GroupBox2.Controls.Add(Me.ButtonPrevious)
        Me.GroupBox2.Controls.Add(Me.ButtonFirst)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 224)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(464, 72)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(364, 24)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(64, 24)
        Me.cmdClose.TabIndex = 8
        Me.cmdClose.Text = "Close"
        '
        'Buttonlast
        '
        Me.Buttonlast.Location = New System.Drawing.Point(228, 24)
        Me.Buttonlast.Name = "Buttonlast"
        Me.Buttonlast.Size = New System.Drawing.Size(48, 24)
        Me.Buttonlast.TabIndex = 12
        Me.Buttonlast.Text = ">>"
        '
        'ButtonNext
        '
        Me.ButtonNext.Location = New System.Drawing.Point(164, 24)
        Me.ButtonNext.Name = "ButtonNext"
        Me.ButtonNext.Size = New System.Drawing.Size(48, 24)
        Me.ButtonNext.TabIndex = 11
        Me.ButtonNext.Text = ">"
        '
        'ButtonPrevious
        '
        Me.ButtonPrevious.Location = New System.Drawing.Point(100, 24)
        Me.ButtonPrevious.Name = "ButtonPrevious"
        Me.ButtonPrevious.Size = New System.Drawing.Size(48, 24)
        Me.ButtonPrevious.TabIndex = 10
        Me.ButtonPrevious.Text = "<"
        '
        'ButtonFirst
        '
        Me.ButtonFirst.Location = New System.Drawing.Point(36, 24)
        Me.ButtonFirst.Name = "ButtonFirst"
        Me.ButtonFirst.Size = New System.Drawing.Size(48, 24)
        Me.ButtonFirst.TabIndex = 9
        Me.ButtonFirst.Text = "<<"
        '
        'frmLoggingDetails
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(488, 309)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "frmLoggingDetails"
        Me.Text = "Log details"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
