Partial Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
    '
    ' ** Windows Form Designer support is limited to following changes:
    ' 1) Use Windows Form Designer to add controls to this form.
    ' 2) Move any form initialization code into the InitializeComponent() procedure.
    ' 3) Do not delete or modify any code within "InitializeComponent" procedure.  
    '   Windows Form Designer will recreate any modified code within this procedure 
    '   for subsequent display and use within the designer.
    '

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private WithEvents txtPassWord As System.Windows.Forms.TextBox
    Private WithEvents txtUserName As System.Windows.Forms.TextBox
    Private WithEvents chkAutoShutDown As System.Windows.Forms.CheckBox
    Private WithEvents tmrDownload As System.Windows.Forms.Timer
    Private WithEvents cboURL As System.Windows.Forms.ComboBox
    Private WithEvents cmdDLJpgAut As System.Windows.Forms.Button
    Private WithEvents cmdDLJpgMan As System.Windows.Forms.Button
    Private WithEvents Frame1 As System.Windows.Forms.GroupBox
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdSize As System.Windows.Forms.Button
    Private WithEvents txtHeader As System.Windows.Forms.TextBox
    Private WithEvents cmdGO As System.Windows.Forms.Button
    Private WithEvents lblQueCount As System.Windows.Forms.Label
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents lblStatus As System.Windows.Forms.Label
    Private WithEvents lblFileDisplay As System.Windows.Forms.Label
    Private WithEvents picDownLoaded As System.Windows.Forms.PictureBox
    Private WithEvents pbaDownload As System.Windows.Forms.ProgressBar
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnuSave As System.Windows.Forms.MenuItem
    Private WithEvents rtxHTML As System.Windows.Forms.TextBox
    'フォームが Dispose され、コンポーネント一覧を消去するために
    'Windows フォーム デザイナにより必要とされます。
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.txtPassWord = New System.Windows.Forms.TextBox
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.chkAutoShutDown = New System.Windows.Forms.CheckBox
        Me.tmrDownload = New System.Windows.Forms.Timer(Me.components)
        Me.cboURL = New System.Windows.Forms.ComboBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.cmdDLJpgAut = New System.Windows.Forms.Button
        Me.cmdDLJpgMan = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdSize = New System.Windows.Forms.Button
        Me.txtHeader = New System.Windows.Forms.TextBox
        Me.cmdGO = New System.Windows.Forms.Button
        Me.lblQueCount = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.lblFileDisplay = New System.Windows.Forms.Label
        Me.picDownLoaded = New System.Windows.Forms.PictureBox
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.cmnuSave = New System.Windows.Forms.MenuItem
        Me.pbaDownload = New System.Windows.Forms.ProgressBar
        Me.rtxHTML = New System.Windows.Forms.TextBox
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtPassWord
        '
        Me.txtPassWord.AcceptsReturn = True
        Me.txtPassWord.AutoSize = False
        Me.txtPassWord.BackColor = System.Drawing.SystemColors.Window
        Me.txtPassWord.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPassWord.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPassWord.Location = New System.Drawing.Point(392, 296)
        Me.txtPassWord.MaxLength = 0
        Me.txtPassWord.Name = "txtPassWord"
        Me.txtPassWord.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassWord.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPassWord.Size = New System.Drawing.Size(89, 18)
        Me.txtPassWord.TabIndex = 17
        Me.txtPassWord.Text = ""
        '
        'txtUserName
        '
        Me.txtUserName.AcceptsReturn = True
        Me.txtUserName.AutoSize = False
        Me.txtUserName.BackColor = System.Drawing.SystemColors.Window
        Me.txtUserName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUserName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUserName.Location = New System.Drawing.Point(392, 272)
        Me.txtUserName.MaxLength = 0
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUserName.Size = New System.Drawing.Size(89, 18)
        Me.txtUserName.TabIndex = 16
        Me.txtUserName.Text = ""
        '
        'chkAutoShutDown
        '
        Me.chkAutoShutDown.BackColor = System.Drawing.SystemColors.Control
        Me.chkAutoShutDown.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAutoShutDown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAutoShutDown.Location = New System.Drawing.Point(392, 128)
        Me.chkAutoShutDown.Name = "chkAutoShutDown"
        Me.chkAutoShutDown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAutoShutDown.Size = New System.Drawing.Size(105, 17)
        Me.chkAutoShutDown.TabIndex = 15
        Me.chkAutoShutDown.Text = "Auto Shut Down"
        '
        'tmrDownload
        '
        Me.tmrDownload.Interval = 50
        '
        'cboURL
        '
        Me.cboURL.AllowDrop = True
        Me.cboURL.BackColor = System.Drawing.SystemColors.Window
        Me.cboURL.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboURL.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboURL.Location = New System.Drawing.Point(56, 8)
        Me.cboURL.Name = "cboURL"
        Me.cboURL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboURL.Size = New System.Drawing.Size(329, 20)
        Me.cboURL.TabIndex = 0
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmdDLJpgAut, Me.cmdDLJpgMan})
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(392, 40)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(120, 81)
        Me.Frame1.TabIndex = 10
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Download JPG"
        '
        'cmdDLJpgAut
        '
        Me.cmdDLJpgAut.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDLJpgAut.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDLJpgAut.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDLJpgAut.Location = New System.Drawing.Point(8, 16)
        Me.cmdDLJpgAut.Name = "cmdDLJpgAut"
        Me.cmdDLJpgAut.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDLJpgAut.Size = New System.Drawing.Size(104, 25)
        Me.cmdDLJpgAut.TabIndex = 2
        Me.cmdDLJpgAut.Text = "&Auto"
        '
        'cmdDLJpgMan
        '
        Me.cmdDLJpgMan.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDLJpgMan.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDLJpgMan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDLJpgMan.Location = New System.Drawing.Point(8, 48)
        Me.cmdDLJpgMan.Name = "cmdDLJpgMan"
        Me.cmdDLJpgMan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDLJpgMan.Size = New System.Drawing.Size(104, 25)
        Me.cmdDLJpgMan.TabIndex = 3
        Me.cmdDLJpgMan.Text = "&Manual"
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(456, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(56, 25)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdSize
        '
        Me.cmdSize.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSize.Location = New System.Drawing.Point(392, 152)
        Me.cmdSize.Name = "cmdSize"
        Me.cmdSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSize.Size = New System.Drawing.Size(120, 25)
        Me.cmdSize.TabIndex = 4
        Me.cmdSize.Text = "Small/Large"
        '
        'txtHeader
        '
        Me.txtHeader.AcceptsReturn = True
        Me.txtHeader.AcceptsTab = True
        Me.txtHeader.AutoSize = False
        Me.txtHeader.BackColor = System.Drawing.SystemColors.Window
        Me.txtHeader.Location = New System.Drawing.Point(56, 32)
        Me.txtHeader.MaxLength = 0
        Me.txtHeader.Multiline = True
        Me.txtHeader.Name = "txtHeader"
        Me.txtHeader.ReadOnly = True
        Me.txtHeader.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtHeader.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtHeader.Size = New System.Drawing.Size(329, 121)
        Me.txtHeader.TabIndex = 6
        Me.txtHeader.TabStop = False
        Me.txtHeader.Text = ""
        Me.txtHeader.WordWrap = False
        '
        'cmdGO
        '
        Me.cmdGO.BackColor = System.Drawing.SystemColors.Control
        Me.cmdGO.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdGO.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGO.Location = New System.Drawing.Point(392, 8)
        Me.cmdGO.Name = "cmdGO"
        Me.cmdGO.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdGO.Size = New System.Drawing.Size(56, 25)
        Me.cmdGO.TabIndex = 1
        Me.cmdGO.Text = "&GO"
        '
        'lblQueCount
        '
        Me.lblQueCount.BackColor = System.Drawing.SystemColors.Control
        Me.lblQueCount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblQueCount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblQueCount.Location = New System.Drawing.Point(352, 160)
        Me.lblQueCount.Name = "lblQueCount"
        Me.lblQueCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblQueCount.Size = New System.Drawing.Size(25, 17)
        Me.lblQueCount.TabIndex = 14
        Me.lblQueCount.Text = "0"
        Me.lblQueCount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Header"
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
        Me.Label1.Size = New System.Drawing.Size(27, 12)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "URL"
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.SystemColors.Control
        Me.lblStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStatus.Location = New System.Drawing.Point(8, 162)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStatus.Size = New System.Drawing.Size(225, 12)
        Me.lblStatus.TabIndex = 9
        Me.lblStatus.Text = "Label1"
        '
        'lblFileDisplay
        '
        Me.lblFileDisplay.BackColor = System.Drawing.SystemColors.Control
        Me.lblFileDisplay.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFileDisplay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFileDisplay.Location = New System.Drawing.Point(392, 464)
        Me.lblFileDisplay.Name = "lblFileDisplay"
        Me.lblFileDisplay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFileDisplay.Size = New System.Drawing.Size(105, 12)
        Me.lblFileDisplay.TabIndex = 8
        Me.lblFileDisplay.Text = "Label1"
        '
        'picDownLoaded
        '
        Me.picDownLoaded.ContextMenu = Me.ContextMenu1
        Me.picDownLoaded.Cursor = System.Windows.Forms.Cursors.Default
        Me.picDownLoaded.Location = New System.Drawing.Point(8, 184)
        Me.picDownLoaded.Name = "picDownLoaded"
        Me.picDownLoaded.Size = New System.Drawing.Size(377, 296)
        Me.picDownLoaded.TabIndex = 20
        Me.picDownLoaded.TabStop = False
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuSave})
        '
        'cmnuSave
        '
        Me.cmnuSave.Index = 0
        Me.cmnuSave.Text = "Save"
        '
        'pbaDownload
        '
        Me.pbaDownload.Location = New System.Drawing.Point(240, 160)
        Me.pbaDownload.Name = "pbaDownload"
        Me.pbaDownload.Size = New System.Drawing.Size(104, 16)
        Me.pbaDownload.TabIndex = 21
        Me.pbaDownload.Value = 100
        '
        'rtxHTML
        '
        Me.rtxHTML.AcceptsReturn = True
        Me.rtxHTML.AcceptsTab = True
        Me.rtxHTML.AutoSize = False
        Me.rtxHTML.BackColor = System.Drawing.SystemColors.Window
        Me.rtxHTML.Location = New System.Drawing.Point(8, 184)
        Me.rtxHTML.Multiline = True
        Me.rtxHTML.Name = "rtxHTML"
        Me.rtxHTML.ReadOnly = True
        Me.rtxHTML.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.rtxHTML.Size = New System.Drawing.Size(376, 296)
        Me.rtxHTML.TabIndex = 22
        Me.rtxHTML.TabStop = False
        Me.rtxHTML.Text = ""
        Me.rtxHTML.WordWrap = False
        '
        'frmMain
        '
        Me.AcceptButton = Me.cmdGO
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(514, 483)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.rtxHTML, Me.pbaDownload, Me.txtPassWord, Me.txtUserName, Me.chkAutoShutDown, Me.cboURL, Me.Frame1, Me.cmdCancel, Me.cmdSize, Me.txtHeader, Me.cmdGO, Me.lblQueCount, Me.Label2, Me.Label1, Me.lblStatus, Me.lblFileDisplay, Me.picDownLoaded})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.Text = "Form1"
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
