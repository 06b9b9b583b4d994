Friend Partial Class DialogComposeUrl
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	
	Private WithEvents cmdCancel As System.Windows.Forms.Button
	Private WithEvents cmdOk As System.Windows.Forms.Button
	Private WithEvents txtSufix As System.Windows.Forms.TextBox
	Private WithEvents txtFormat As System.Windows.Forms.TextBox
	Private WithEvents txtNumberEnd As System.Windows.Forms.TextBox
	Private WithEvents txtNumberStart As System.Windows.Forms.TextBox
	Private WithEvents txtPrefix As System.Windows.Forms.TextBox
	Private WithEvents Label6 As System.Windows.Forms.Label
	Private WithEvents Label5 As System.Windows.Forms.Label
	Private WithEvents Label4 As System.Windows.Forms.Label
	Private WithEvents Label3 As System.Windows.Forms.Label
	Private WithEvents Label2 As System.Windows.Forms.Label
	Private WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOk = New System.Windows.Forms.Button
		Me.txtSufix = New System.Windows.Forms.TextBox
		Me.txtFormat = New System.Windows.Forms.TextBox
		Me.txtNumberEnd = New System.Windows.Forms.TextBox
		Me.txtNumberStart = New System.Windows.Forms.TextBox
		Me.txtPrefix = New System.Windows.Forms.TextBox
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(360, 80)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(73, 25)
		Me.cmdCancel.TabIndex = 6
		Me.cmdCancel.TabStop = False
		Me.cmdCancel.Text = "Cancel"
		'
		'cmdOk
		'
		Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOk.Location = New System.Drawing.Point(272, 80)
		Me.cmdOk.Name = "cmdOk"
		Me.cmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOk.Size = New System.Drawing.Size(81, 25)
		Me.cmdOk.TabIndex = 5
		Me.cmdOk.TabStop = False
		Me.cmdOk.Text = "OK"
		'
		'txtSufix
		'
		Me.txtSufix.AcceptsReturn = True
		Me.txtSufix.AutoSize = False
		Me.txtSufix.BackColor = System.Drawing.SystemColors.Window
		Me.txtSufix.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtSufix.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtSufix.Location = New System.Drawing.Point(88, 56)
		Me.txtSufix.MaxLength = 0
		Me.txtSufix.Name = "txtSufix"
		Me.txtSufix.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtSufix.Size = New System.Drawing.Size(345, 18)
		Me.txtSufix.TabIndex = 4
		Me.txtSufix.Text = "Text1"
		'
		'txtFormat
		'
		Me.txtFormat.AcceptsReturn = True
		Me.txtFormat.AutoSize = False
		Me.txtFormat.BackColor = System.Drawing.SystemColors.Window
		Me.txtFormat.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFormat.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFormat.Location = New System.Drawing.Point(368, 32)
		Me.txtFormat.MaxLength = 0
		Me.txtFormat.Name = "txtFormat"
		Me.txtFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFormat.Size = New System.Drawing.Size(65, 18)
		Me.txtFormat.TabIndex = 3
		Me.txtFormat.Text = "Text1"
		'
		'txtNumberEnd
		'
		Me.txtNumberEnd.AcceptsReturn = True
		Me.txtNumberEnd.AutoSize = False
		Me.txtNumberEnd.BackColor = System.Drawing.SystemColors.Window
		Me.txtNumberEnd.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtNumberEnd.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtNumberEnd.Location = New System.Drawing.Point(240, 32)
		Me.txtNumberEnd.MaxLength = 0
		Me.txtNumberEnd.Name = "txtNumberEnd"
		Me.txtNumberEnd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtNumberEnd.Size = New System.Drawing.Size(57, 18)
		Me.txtNumberEnd.TabIndex = 2
		Me.txtNumberEnd.Text = "Text1"
		'
		'txtNumberStart
		'
		Me.txtNumberStart.AcceptsReturn = True
		Me.txtNumberStart.AutoSize = False
		Me.txtNumberStart.BackColor = System.Drawing.SystemColors.Window
		Me.txtNumberStart.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtNumberStart.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtNumberStart.Location = New System.Drawing.Point(136, 32)
		Me.txtNumberStart.MaxLength = 0
		Me.txtNumberStart.Name = "txtNumberStart"
		Me.txtNumberStart.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtNumberStart.Size = New System.Drawing.Size(57, 18)
		Me.txtNumberStart.TabIndex = 1
		Me.txtNumberStart.Text = "Text1"
		'
		'txtPrefix
		'
		Me.txtPrefix.AcceptsReturn = True
		Me.txtPrefix.AutoSize = False
		Me.txtPrefix.BackColor = System.Drawing.SystemColors.Window
		Me.txtPrefix.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtPrefix.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtPrefix.Location = New System.Drawing.Point(88, 8)
		Me.txtPrefix.MaxLength = 0
		Me.txtPrefix.Name = "txtPrefix"
		Me.txtPrefix.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtPrefix.Size = New System.Drawing.Size(345, 18)
		Me.txtPrefix.TabIndex = 0
		Me.txtPrefix.Text = "Text1"
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(8, 59)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(56, 12)
		Me.Label6.TabIndex = 12
		Me.Label6.Text = "Sufix Part"
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(320, 35)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(41, 12)
		Me.Label5.TabIndex = 11
		Me.Label5.Text = "Fromat"
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(216, 35)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(18, 12)
		Me.Label4.TabIndex = 10
		Me.Label4.Text = "To"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(96, 35)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(31, 12)
		Me.Label3.TabIndex = 9
		Me.Label3.Text = "From"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(8, 35)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(70, 12)
		Me.Label2.TabIndex = 8
		Me.Label2.Text = "Number Part"
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(8, 11)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(61, 12)
		Me.Label1.TabIndex = 7
		Me.Label1.Text = "Prefix Part"
		'
		'DialogComposeUrl
		'
		Me.AcceptButton = Me.cmdOk
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(440, 112)
		Me.ControlBox = False
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdCancel, Me.cmdOk, Me.txtSufix, Me.txtFormat, Me.txtNumberEnd, Me.txtNumberStart, Me.txtPrefix, Me.Label6, Me.Label5, Me.Label4, Me.Label3, Me.Label2, Me.Label1})
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "DialogComposeUrl"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Compose URL"
		Me.ResumeLayout(False)

	End Sub

End Class
