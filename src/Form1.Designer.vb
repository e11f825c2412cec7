<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Form1
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
	Public WithEvents picProgress As System.Windows.Forms.PictureBox
	Public WithEvents cmdCancelText As System.Windows.Forms.Button
	Public WithEvents cmdText As System.Windows.Forms.Button
	Public WithEvents txtBox As System.Windows.Forms.TextBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents _Frame_2 As System.Windows.Forms.GroupBox
	Public WithEvents cmdCancelFile As System.Windows.Forms.Button
	Public WithEvents cmdCrypto As System.Windows.Forms.Button
	Public WithEvents txtTarget As System.Windows.Forms.TextBox
	Public WithEvents cmdTarget As System.Windows.Forms.Button
	Public WithEvents cmdSource As System.Windows.Forms.Button
	Public WithEvents txtSource As System.Windows.Forms.TextBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents _Frame_1 As System.Windows.Forms.GroupBox
	Public WithEvents txtPCC As System.Windows.Forms.TextBox
	Public WithEvents txtKey As System.Windows.Forms.TextBox
	Public WithEvents lblKeyQuality As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents _Frame_0 As System.Windows.Forms.GroupBox
	Public WithEvents Frame As Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog
		Me.picProgress = New System.Windows.Forms.PictureBox
		Me._Frame_2 = New System.Windows.Forms.GroupBox
		Me.cmdCancelText = New System.Windows.Forms.Button
		Me.cmdText = New System.Windows.Forms.Button
		Me.txtBox = New System.Windows.Forms.TextBox
		Me.Label5 = New System.Windows.Forms.Label
		Me._Frame_1 = New System.Windows.Forms.GroupBox
		Me.cmdCancelFile = New System.Windows.Forms.Button
		Me.cmdCrypto = New System.Windows.Forms.Button
		Me.txtTarget = New System.Windows.Forms.TextBox
		Me.cmdTarget = New System.Windows.Forms.Button
		Me.cmdSource = New System.Windows.Forms.Button
		Me.txtSource = New System.Windows.Forms.TextBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me._Frame_0 = New System.Windows.Forms.GroupBox
		Me.txtPCC = New System.Windows.Forms.TextBox
		Me.txtKey = New System.Windows.Forms.TextBox
		Me.lblKeyQuality = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Frame = New Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray(components)
		Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog
		CType(Me.picProgress, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._Frame_2.SuspendLayout()
		Me._Frame_1.SuspendLayout()
		Me._Frame_0.SuspendLayout()
		CType(Me.Frame, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'picProgress
		'
		Me.picProgress.BackColor = System.Drawing.Color.FromARGB(192, 192, 192)
		Me.picProgress.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.picProgress.Cursor = System.Windows.Forms.Cursors.Default
		Me.picProgress.ForeColor = System.Drawing.Color.FromARGB(0, 0, 192)
		Me.picProgress.Location = New System.Drawing.Point(8, 440)
		Me.picProgress.Name = "picProgress"
		Me.picProgress.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.picProgress.Size = New System.Drawing.Size(489, 17)
		Me.picProgress.TabIndex = 18
		Me.picProgress.TabStop = False
		'_Frame_2
		'
		Me._Frame_2.BackColor = System.Drawing.SystemColors.Control
		Me._Frame_2.Controls.Add(cmdCancelText)
		Me._Frame_2.Controls.Add(cmdText)
		Me._Frame_2.Controls.Add(txtBox)
		Me._Frame_2.Controls.Add(Label5)
		Me._Frame_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame.SetIndex(Me._Frame_2, CType(2, Short))
		Me._Frame_2.Location = New System.Drawing.Point(8, 240)
		Me._Frame_2.Name = "_Frame_2"
		Me._Frame_2.Padding = New System.Windows.Forms.Padding(0)
		Me._Frame_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Frame_2.Size = New System.Drawing.Size(489, 193)
		Me._Frame_2.TabIndex = 13
		Me._Frame_2.TabStop = False
		Me._Frame_2.Text = "Text Encryption"
		'cmdCancelText
		'
		Me.cmdCancelText.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancelText.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancelText.Enabled = False
		Me.cmdCancelText.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancelText.Location = New System.Drawing.Point(312, 160)
		Me.cmdCancelText.Name = "cmdCancelText"
		Me.cmdCancelText.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancelText.Size = New System.Drawing.Size(81, 25)
		Me.cmdCancelText.TabIndex = 9
		Me.cmdCancelText.Text = "&Cancel"
		Me.cmdCancelText.UseVisualStyleBackColor = False
		'cmdText
		'
		Me.cmdText.BackColor = System.Drawing.SystemColors.Control
		Me.cmdText.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdText.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdText.Location = New System.Drawing.Point(400, 160)
		Me.cmdText.Name = "cmdText"
		Me.cmdText.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdText.Size = New System.Drawing.Size(81, 25)
		Me.cmdText.TabIndex = 10
		Me.cmdText.Text = "Text Crypto"
		Me.cmdText.UseVisualStyleBackColor = False
		'txtBox
		'
		Me.txtBox.AcceptsReturn = True
		Me.txtBox.BackColor = System.Drawing.SystemColors.Window
		Me.txtBox.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtBox.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtBox.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtBox.Location = New System.Drawing.Point(8, 16)
		Me.txtBox.MaxLength = 0
		Me.txtBox.Multiline = True
		Me.txtBox.Name = "txtBox"
		Me.txtBox.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.txtBox.Size = New System.Drawing.Size(473, 137)
		Me.txtBox.TabIndex = 8
		Me.txtBox.WordWrap = False
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(8, 168)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(273, 17)
		Me.Label5.TabIndex = 19
		Me.Label5.Text = "ULTRA v1.0.3 - Developed and written by J. Doe"
		'_Frame_1
		'
		Me._Frame_1.BackColor = System.Drawing.SystemColors.Control
		Me._Frame_1.Controls.Add(cmdCancelFile)
		Me._Frame_1.Controls.Add(cmdCrypto)
		Me._Frame_1.Controls.Add(txtTarget)
		Me._Frame_1.Controls.Add(cmdTarget)
		Me._Frame_1.Controls.Add(cmdSource)
		Me._Frame_1.Controls.Add(txtSource)
		Me._Frame_1.Controls.Add(Label4)
		Me._Frame_1.Controls.Add(Label3)
		Me._Frame_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame.SetIndex(Me._Frame_1, CType(1, Short))
		Me._Frame_1.Location = New System.Drawing.Point(8, 96)
		Me._Frame_1.Name = "_Frame_1"
		Me._Frame_1.Padding = New System.Windows.Forms.Padding(0)
		Me._Frame_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Frame_1.Size = New System.Drawing.Size(489, 137)
		Me._Frame_1.TabIndex = 12
		Me._Frame_1.TabStop = False
		Me._Frame_1.Text = "File Encryption"
		'cmdCancelFile
		'
		Me.cmdCancelFile.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancelFile.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancelFile.Enabled = False
		Me.cmdCancelFile.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancelFile.Location = New System.Drawing.Point(312, 104)
		Me.cmdCancelFile.Name = "cmdCancelFile"
		Me.cmdCancelFile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancelFile.Size = New System.Drawing.Size(81, 25)
		Me.cmdCancelFile.TabIndex = 6
		Me.cmdCancelFile.Text = "&Cancel"
		Me.cmdCancelFile.UseVisualStyleBackColor = False
		'cmdCrypto
		'
		Me.cmdCrypto.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCrypto.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCrypto.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCrypto.Location = New System.Drawing.Point(400, 104)
		Me.cmdCrypto.Name = "cmdCrypto"
		Me.cmdCrypto.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCrypto.Size = New System.Drawing.Size(81, 25)
		Me.cmdCrypto.TabIndex = 7
		Me.cmdCrypto.Text = "File Crypto"
		Me.cmdCrypto.UseVisualStyleBackColor = False
		'txtTarget
		'
		Me.txtTarget.AcceptsReturn = True
		Me.txtTarget.BackColor = System.Drawing.SystemColors.Window
		Me.txtTarget.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtTarget.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtTarget.Location = New System.Drawing.Point(16, 72)
		Me.txtTarget.MaxLength = 0
		Me.txtTarget.Name = "txtTarget"
		Me.txtTarget.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtTarget.Size = New System.Drawing.Size(425, 19)
		Me.txtTarget.TabIndex = 4
		'cmdTarget
		'
		Me.cmdTarget.BackColor = System.Drawing.SystemColors.Control
		Me.cmdTarget.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdTarget.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdTarget.Location = New System.Drawing.Point(448, 72)
		Me.cmdTarget.Name = "cmdTarget"
		Me.cmdTarget.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdTarget.Size = New System.Drawing.Size(25, 17)
		Me.cmdTarget.TabIndex = 5
		Me.cmdTarget.Text = "..."
		Me.cmdTarget.UseVisualStyleBackColor = False
		'cmdSource
		'
		Me.cmdSource.BackColor = System.Drawing.SystemColors.Control
		Me.cmdSource.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdSource.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdSource.Location = New System.Drawing.Point(448, 32)
		Me.cmdSource.Name = "cmdSource"
		Me.cmdSource.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdSource.Size = New System.Drawing.Size(25, 17)
		Me.cmdSource.TabIndex = 3
		Me.cmdSource.Text = "..."
		Me.cmdSource.UseVisualStyleBackColor = False
		'txtSource
		'
		Me.txtSource.AcceptsReturn = True
		Me.txtSource.BackColor = System.Drawing.SystemColors.Window
		Me.txtSource.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtSource.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtSource.Location = New System.Drawing.Point(16, 32)
		Me.txtSource.MaxLength = 0
		Me.txtSource.Name = "txtSource"
		Me.txtSource.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtSource.Size = New System.Drawing.Size(425, 19)
		Me.txtSource.TabIndex = 2
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(16, 56)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(81, 17)
		Me.Label4.TabIndex = 17
		Me.Label4.Text = "Target file"
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(16, 16)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(169, 17)
		Me.Label3.TabIndex = 16
		Me.Label3.Text = "Source file"
		'_Frame_0
		'
		Me._Frame_0.BackColor = System.Drawing.SystemColors.Control
		Me._Frame_0.Controls.Add(txtPCC)
		Me._Frame_0.Controls.Add(txtKey)
		Me._Frame_0.Controls.Add(lblKeyQuality)
		Me._Frame_0.Controls.Add(Label2)
		Me._Frame_0.Controls.Add(Label1)
		Me._Frame_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame.SetIndex(Me._Frame_0, CType(0, Short))
		Me._Frame_0.Location = New System.Drawing.Point(8, 8)
		Me._Frame_0.Name = "_Frame_0"
		Me._Frame_0.Padding = New System.Windows.Forms.Padding(0)
		Me._Frame_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._Frame_0.Size = New System.Drawing.Size(489, 81)
		Me._Frame_0.TabIndex = 11
		Me._Frame_0.TabStop = False
		Me._Frame_0.Text = "Encryption Key"
		'txtPCC
		'
		Me.txtPCC.AcceptsReturn = True
		Me.txtPCC.BackColor = System.Drawing.SystemColors.Window
		Me.txtPCC.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtPCC.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtPCC.Location = New System.Drawing.Point(296, 32)
		Me.txtPCC.MaxLength = 0
		Me.txtPCC.Name = "txtPCC"
		Me.txtPCC.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtPCC.Size = New System.Drawing.Size(177, 19)
		Me.txtPCC.TabIndex = 1
		'txtKey
		'
		Me.txtKey.AcceptsReturn = True
		Me.txtKey.BackColor = System.Drawing.SystemColors.Window
		Me.txtKey.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtKey.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtKey.Location = New System.Drawing.Point(16, 32)
		Me.txtKey.MaxLength = 0
		Me.txtKey.Name = "txtKey"
		Me.txtKey.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtKey.Size = New System.Drawing.Size(265, 19)
		Me.txtKey.TabIndex = 0
		'lblKeyQuality
		'
		Me.lblKeyQuality.BackColor = System.Drawing.SystemColors.Control
		Me.lblKeyQuality.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblKeyQuality.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblKeyQuality.Location = New System.Drawing.Point(16, 56)
		Me.lblKeyQuality.Name = "lblKeyQuality"
		Me.lblKeyQuality.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblKeyQuality.Size = New System.Drawing.Size(137, 17)
		Me.lblKeyQuality.TabIndex = 20
		Me.lblKeyQuality.Text = "Key Quality: 0 %"
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(296, 16)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(177, 17)
		Me.Label2.TabIndex = 15
		Me.Label2.Text = "PCC - Private Crypto Code (optional)"
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(16, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(177, 17)
		Me.Label1.TabIndex = 14
		Me.Label1.Text = "Key"
		'CommonDialog1
		'
		Me.CommonDialog1.FileName = "OpenFileDialog1"
		'
		'----
		'Form1
		'----
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(511, 462)
		Me.Controls.Add(picProgress)
		Me.Controls.Add(_Frame_2)
		Me.Controls.Add(_Frame_1)
		Me.Controls.Add(_Frame_0)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "Form1"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "ULTRA v1.0.3 Demo for file and text encryption"
		CType(Me.picProgress, System.ComponentModel.ISupportInitialize).EndInit()
		Me._Frame_2.ResumeLayout(False)
		Me._Frame_1.ResumeLayout(False)
		Me._Frame_0.ResumeLayout(False)
		CType(Me.Frame, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents CommonDialog1 As System.Windows.Forms.OpenFileDialog
#End Region 
End Class
