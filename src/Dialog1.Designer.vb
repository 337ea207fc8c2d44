<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Dialog1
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Dialog1))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnBack = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblContinue = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.tmrRsp = New System.Windows.Forms.Timer(Me.components)
        Me.lblTestPort = New System.Windows.Forms.Label
        Me.gbOptions = New System.Windows.Forms.GroupBox
        Me.lblBaud = New System.Windows.Forms.Label
        Me.cboBaud = New System.Windows.Forms.ComboBox
        Me.cboPort = New System.Windows.Forms.ComboBox
        Me.lblPort = New System.Windows.Forms.Label
        Me.lblPeldenor = New System.Windows.Forms.Label
        Me.gbOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(356, 277)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Exit"
        '
        'btnBack
        '
        Me.btnBack.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnBack.AutoSize = True
        Me.btnBack.Location = New System.Drawing.Point(147, 277)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(72, 23)
        Me.btnBack.TabIndex = 10
        Me.btnBack.Text = "< Back"
        '
        'btnNext
        '
        Me.btnNext.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnNext.AutoSize = True
        Me.btnNext.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnNext.Location = New System.Drawing.Point(225, 277)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(72, 23)
        Me.btnNext.TabIndex = 11
        Me.btnNext.Text = "Next >"
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(47, 9)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(272, 60)
        Me.lblTitle.TabIndex = 12
        Me.lblTitle.Text = "Welcome to the WRS232-USB Configuration Wizard"
        '
        'lblDescription
        '
        Me.lblDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(47, 53)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(344, 165)
        Me.lblDescription.TabIndex = 13
        Me.lblDescription.Text = "The configuration wizard helps you configure WRS232-USB devices."
        '
        'lblContinue
        '
        Me.lblContinue.Location = New System.Drawing.Point(151, 255)
        Me.lblContinue.Name = "lblContinue"
        Me.lblContinue.Size = New System.Drawing.Size(139, 19)
        Me.lblContinue.TabIndex = 14
        Me.lblContinue.Text = "To continue, click Next."
        Me.lblContinue.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(125, 149)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(190, 15)
        Me.ProgressBar1.TabIndex = 15
        Me.ProgressBar1.Visible = False
        '
        'tmrRsp
        '
        '
        'lblTestPort
        '
        Me.lblTestPort.Location = New System.Drawing.Point(176, 224)
        Me.lblTestPort.Name = "lblTestPort"
        Me.lblTestPort.Size = New System.Drawing.Size(139, 22)
        Me.lblTestPort.TabIndex = 16
        '
        'gbOptions
        '
        Me.gbOptions.Controls.Add(Me.lblBaud)
        Me.gbOptions.Controls.Add(Me.cboBaud)
        Me.gbOptions.Controls.Add(Me.cboPort)
        Me.gbOptions.Controls.Add(Me.lblPort)
        Me.gbOptions.Location = New System.Drawing.Point(50, 152)
        Me.gbOptions.Name = "gbOptions"
        Me.gbOptions.Size = New System.Drawing.Size(332, 69)
        Me.gbOptions.TabIndex = 17
        Me.gbOptions.TabStop = False
        Me.gbOptions.Text = "Parameters"
        '
        'lblBaud
        '
        Me.lblBaud.AutoSize = True
        Me.lblBaud.Location = New System.Drawing.Point(202, 24)
        Me.lblBaud.Name = "lblBaud"
        Me.lblBaud.Size = New System.Drawing.Size(61, 13)
        Me.lblBaud.TabIndex = 33
        Me.lblBaud.Text = "Baud Rate:"
        '
        'cboBaud
        '
        Me.cboBaud.FormattingEnabled = True
        Me.cboBaud.Items.AddRange(New Object() {"1200", "2400", "4800", "9600", "19200", "38400", "57600", "115200", "230400"})
        Me.cboBaud.Location = New System.Drawing.Point(205, 40)
        Me.cboBaud.Name = "cboBaud"
        Me.cboBaud.Size = New System.Drawing.Size(74, 21)
        Me.cboBaud.TabIndex = 32
        '
        'cboPort
        '
        Me.cboPort.FormattingEnabled = True
        Me.cboPort.Location = New System.Drawing.Point(21, 40)
        Me.cboPort.Name = "cboPort"
        Me.cboPort.Size = New System.Drawing.Size(74, 21)
        Me.cboPort.TabIndex = 31
        '
        'lblPort
        '
        Me.lblPort.AutoSize = True
        Me.lblPort.Location = New System.Drawing.Point(18, 22)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(53, 13)
        Me.lblPort.TabIndex = 30
        Me.lblPort.Text = "Com Port:"
        '
        'lblPeldenor
        '
        Me.lblPeldenor.AutoSize = True
        Me.lblPeldenor.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPeldenor.Location = New System.Drawing.Point(12, 261)
        Me.lblPeldenor.Name = "lblPeldenor"
        Me.lblPeldenor.Size = New System.Drawing.Size(124, 39)
        Me.lblPeldenor.TabIndex = 34
        Me.lblPeldenor.Text = "Version" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Copyright © 2007-2009" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Peldenor Engineerin" & _
            "g, Inc."
        '
        'Dialog1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(435, 315)
        Me.Controls.Add(Me.lblPeldenor)
        Me.Controls.Add(Me.gbOptions)
        Me.Controls.Add(Me.lblTestPort)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.lblContinue)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnBack)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Dialog1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "WRS232-USB"
        Me.gbOptions.ResumeLayout(False)
        Me.gbOptions.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblContinue As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents tmrRsp As System.Windows.Forms.Timer
    Friend WithEvents lblTestPort As System.Windows.Forms.Label
    Friend WithEvents gbOptions As System.Windows.Forms.GroupBox
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents lblBaud As System.Windows.Forms.Label
    Friend WithEvents cboBaud As System.Windows.Forms.ComboBox
    Friend WithEvents cboPort As System.Windows.Forms.ComboBox
    Friend WithEvents lblPeldenor As System.Windows.Forms.Label

End Class
