Namespace NMSDVDNet.VBSamples.DataWriter
Partial Public Class frmBoot
#Region "Windows Form Designer generated code "
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Private components As System.ComponentModel.IContainer
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.fraOptions = New System.Windows.Forms.GroupBox
		Me.chkAllowLongJolietNames = New System.Windows.Forms.CheckBox
		Me.cboISOLevel = New System.Windows.Forms.ComboBox
		Me.chkDisableISODelimiters = New System.Windows.Forms.CheckBox
		Me.txtSectors = New System.Windows.Forms.TextBox
		Me.txtPlatform = New System.Windows.Forms.TextBox
		Me.txtLoadSegment = New System.Windows.Forms.TextBox
		Me.cboEmulationType = New System.Windows.Forms.ComboBox
		Me.cmdBootFile = New System.Windows.Forms.Button
		Me.txtBootImageFile = New System.Windows.Forms.TextBox
		Me.lblISOLevel = New System.Windows.Forms.Label
		Me.lblPlatform = New System.Windows.Forms.Label
		Me.lblSectors = New System.Windows.Forms.Label
		Me.lblLoadSegment = New System.Windows.Forms.Label
		Me.lblEmulationType = New System.Windows.Forms.Label
		Me.chkEnableBootable = New System.Windows.Forms.CheckBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
		Me.fraOptions.SuspendLayout()
		Me.SuspendLayout()
		'
		'fraOptions
		'
		Me.fraOptions.BackColor = System.Drawing.SystemColors.Control
		Me.fraOptions.Controls.Add(Me.chkAllowLongJolietNames)
		Me.fraOptions.Controls.Add(Me.cboISOLevel)
		Me.fraOptions.Controls.Add(Me.chkDisableISODelimiters)
		Me.fraOptions.Controls.Add(Me.txtSectors)
		Me.fraOptions.Controls.Add(Me.txtPlatform)
		Me.fraOptions.Controls.Add(Me.txtLoadSegment)
		Me.fraOptions.Controls.Add(Me.cboEmulationType)
		Me.fraOptions.Controls.Add(Me.cmdBootFile)
		Me.fraOptions.Controls.Add(Me.txtBootImageFile)
		Me.fraOptions.Controls.Add(Me.lblISOLevel)
		Me.fraOptions.Controls.Add(Me.lblPlatform)
		Me.fraOptions.Controls.Add(Me.lblSectors)
		Me.fraOptions.Controls.Add(Me.lblLoadSegment)
		Me.fraOptions.Controls.Add(Me.lblEmulationType)
		Me.fraOptions.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraOptions.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraOptions.Location = New System.Drawing.Point(8, 33)
		Me.fraOptions.Name = "fraOptions"
		Me.fraOptions.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraOptions.Size = New System.Drawing.Size(344, 217)
		Me.fraOptions.TabIndex = 3
		Me.fraOptions.TabStop = False
		Me.fraOptions.Text = "Boot Image Properties"
		'
		'chkAllowLongJolietNames
		'
		Me.chkAllowLongJolietNames.BackColor = System.Drawing.SystemColors.Control
		Me.chkAllowLongJolietNames.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkAllowLongJolietNames.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAllowLongJolietNames.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAllowLongJolietNames.Location = New System.Drawing.Point(54, 192)
		Me.chkAllowLongJolietNames.Name = "chkAllowLongJolietNames"
		Me.chkAllowLongJolietNames.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkAllowLongJolietNames.Size = New System.Drawing.Size(237, 17)
		Me.chkAllowLongJolietNames.TabIndex = 17
		Me.chkAllowLongJolietNames.Text = "Allow Long Joliet Names"
		'
		'cboISOLevel
		'
		Me.cboISOLevel.BackColor = System.Drawing.SystemColors.Window
		Me.cboISOLevel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboISOLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboISOLevel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboISOLevel.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboISOLevel.Location = New System.Drawing.Point(104, 136)
		Me.cboISOLevel.Name = "cboISOLevel"
		Me.cboISOLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboISOLevel.Size = New System.Drawing.Size(224, 22)
		Me.cboISOLevel.TabIndex = 15
		'
		'chkDisableISODelimiters
		'
		Me.chkDisableISODelimiters.BackColor = System.Drawing.SystemColors.Control
		Me.chkDisableISODelimiters.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkDisableISODelimiters.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkDisableISODelimiters.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkDisableISODelimiters.Location = New System.Drawing.Point(54, 169)
		Me.chkDisableISODelimiters.Name = "chkDisableISODelimiters"
		Me.chkDisableISODelimiters.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkDisableISODelimiters.Size = New System.Drawing.Size(237, 17)
		Me.chkDisableISODelimiters.TabIndex = 14
		Me.chkDisableISODelimiters.Text = "Disable ISO File Delimeters (;1)"
		'
		'txtSectors
		'
		Me.txtSectors.AcceptsReturn = True
		Me.txtSectors.AutoSize = False
		Me.txtSectors.BackColor = System.Drawing.SystemColors.Window
		Me.txtSectors.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtSectors.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSectors.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtSectors.Location = New System.Drawing.Point(272, 80)
		Me.txtSectors.MaxLength = 0
		Me.txtSectors.Name = "txtSectors"
		Me.txtSectors.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtSectors.Size = New System.Drawing.Size(55, 22)
		Me.txtSectors.TabIndex = 9
		Me.txtSectors.Text = ""
		'
		'txtPlatform
		'
		Me.txtPlatform.AcceptsReturn = True
		Me.txtPlatform.AutoSize = False
		Me.txtPlatform.BackColor = System.Drawing.SystemColors.Control
		Me.txtPlatform.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtPlatform.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtPlatform.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtPlatform.Location = New System.Drawing.Point(104, 109)
		Me.txtPlatform.MaxLength = 0
		Me.txtPlatform.Name = "txtPlatform"
		Me.txtPlatform.ReadOnly = True
		Me.txtPlatform.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtPlatform.Size = New System.Drawing.Size(224, 22)
		Me.txtPlatform.TabIndex = 8
		Me.txtPlatform.Text = ""
		'
		'txtLoadSegment
		'
		Me.txtLoadSegment.AcceptsReturn = True
		Me.txtLoadSegment.AutoSize = False
		Me.txtLoadSegment.BackColor = System.Drawing.SystemColors.Window
		Me.txtLoadSegment.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtLoadSegment.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtLoadSegment.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtLoadSegment.Location = New System.Drawing.Point(104, 83)
		Me.txtLoadSegment.MaxLength = 0
		Me.txtLoadSegment.Name = "txtLoadSegment"
		Me.txtLoadSegment.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtLoadSegment.Size = New System.Drawing.Size(105, 22)
		Me.txtLoadSegment.TabIndex = 7
		Me.txtLoadSegment.Text = ""
		'
		'cboEmulationType
		'
		Me.cboEmulationType.BackColor = System.Drawing.SystemColors.Window
		Me.cboEmulationType.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboEmulationType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboEmulationType.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboEmulationType.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboEmulationType.Location = New System.Drawing.Point(104, 58)
		Me.cboEmulationType.Name = "cboEmulationType"
		Me.cboEmulationType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboEmulationType.Size = New System.Drawing.Size(224, 22)
		Me.cboEmulationType.TabIndex = 6
		'
		'cmdBootFile
		'
		Me.cmdBootFile.BackColor = System.Drawing.SystemColors.Control
		Me.cmdBootFile.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdBootFile.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdBootFile.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdBootFile.Location = New System.Drawing.Point(11, 25)
		Me.cmdBootFile.Name = "cmdBootFile"
		Me.cmdBootFile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdBootFile.Size = New System.Drawing.Size(43, 21)
		Me.cmdBootFile.TabIndex = 5
		Me.cmdBootFile.Text = "..."
		'
		'txtBootImageFile
		'
		Me.txtBootImageFile.AcceptsReturn = True
		Me.txtBootImageFile.AutoSize = False
		Me.txtBootImageFile.BackColor = System.Drawing.SystemColors.Window
		Me.txtBootImageFile.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtBootImageFile.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtBootImageFile.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtBootImageFile.Location = New System.Drawing.Point(56, 25)
		Me.txtBootImageFile.MaxLength = 0
		Me.txtBootImageFile.Name = "txtBootImageFile"
		Me.txtBootImageFile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtBootImageFile.Size = New System.Drawing.Size(272, 22)
		Me.txtBootImageFile.TabIndex = 4
		Me.txtBootImageFile.Text = ""
		'
		'lblISOLevel
		'
		Me.lblISOLevel.BackColor = System.Drawing.SystemColors.Control
		Me.lblISOLevel.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblISOLevel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblISOLevel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblISOLevel.Location = New System.Drawing.Point(8, 138)
		Me.lblISOLevel.Name = "lblISOLevel"
		Me.lblISOLevel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblISOLevel.Size = New System.Drawing.Size(88, 18)
		Me.lblISOLevel.TabIndex = 16
		Me.lblISOLevel.Text = "ISO Level:"
		Me.lblISOLevel.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblPlatform
		'
		Me.lblPlatform.BackColor = System.Drawing.SystemColors.Control
		Me.lblPlatform.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPlatform.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblPlatform.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPlatform.Location = New System.Drawing.Point(8, 113)
		Me.lblPlatform.Name = "lblPlatform"
		Me.lblPlatform.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPlatform.Size = New System.Drawing.Size(88, 18)
		Me.lblPlatform.TabIndex = 13
		Me.lblPlatform.Text = "Platform:"
		Me.lblPlatform.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblSectors
		'
		Me.lblSectors.BackColor = System.Drawing.SystemColors.Control
		Me.lblSectors.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSectors.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSectors.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSectors.Location = New System.Drawing.Point(216, 87)
		Me.lblSectors.Name = "lblSectors"
		Me.lblSectors.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSectors.Size = New System.Drawing.Size(49, 18)
		Me.lblSectors.TabIndex = 12
		Me.lblSectors.Text = "Sectors:"
		Me.lblSectors.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblLoadSegment
		'
		Me.lblLoadSegment.BackColor = System.Drawing.SystemColors.Control
		Me.lblLoadSegment.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLoadSegment.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblLoadSegment.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLoadSegment.Location = New System.Drawing.Point(8, 87)
		Me.lblLoadSegment.Name = "lblLoadSegment"
		Me.lblLoadSegment.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLoadSegment.Size = New System.Drawing.Size(88, 25)
		Me.lblLoadSegment.TabIndex = 11
		Me.lblLoadSegment.Text = "Load Segment:"
		Me.lblLoadSegment.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblEmulationType
		'
		Me.lblEmulationType.BackColor = System.Drawing.SystemColors.Control
		Me.lblEmulationType.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblEmulationType.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblEmulationType.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblEmulationType.Location = New System.Drawing.Point(8, 60)
		Me.lblEmulationType.Name = "lblEmulationType"
		Me.lblEmulationType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblEmulationType.Size = New System.Drawing.Size(88, 18)
		Me.lblEmulationType.TabIndex = 10
		Me.lblEmulationType.Text = "Emulation type:"
		Me.lblEmulationType.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'chkEnableBootable
		'
		Me.chkEnableBootable.BackColor = System.Drawing.SystemColors.Control
		Me.chkEnableBootable.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkEnableBootable.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkEnableBootable.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkEnableBootable.Location = New System.Drawing.Point(12, 10)
		Me.chkEnableBootable.Name = "chkEnableBootable"
		Me.chkEnableBootable.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkEnableBootable.Size = New System.Drawing.Size(132, 19)
		Me.chkEnableBootable.TabIndex = 2
		Me.chkEnableBootable.Text = "Make Disc bootable"
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(185, 260)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(81, 25)
		Me.cmdCancel.TabIndex = 1
		Me.cmdCancel.Text = "Cancel"
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(97, 260)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(81, 25)
		Me.cmdOK.TabIndex = 0
		Me.cmdOK.Text = "OK"
		'
		'frmBoot
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(362, 290)
		Me.Controls.Add(fraOptions)
		Me.Controls.Add(chkEnableBootable)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(cmdOK)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(184, 250)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmBoot"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Boot Settings..."
		Me.fraOptions.ResumeLayout(False)
		Me.ResumeLayout(False)
	End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents chkAllowLongJolietNames As System.Windows.Forms.CheckBox
	Public WithEvents cboISOLevel As System.Windows.Forms.ComboBox
	Public WithEvents chkDisableISODelimiters As System.Windows.Forms.CheckBox
	Public WithEvents txtSectors As System.Windows.Forms.TextBox
	Public WithEvents txtPlatform As System.Windows.Forms.TextBox
	Public WithEvents txtLoadSegment As System.Windows.Forms.TextBox
	Public WithEvents cboEmulationType As System.Windows.Forms.ComboBox
	Public WithEvents cmdBootFile As System.Windows.Forms.Button
	Public WithEvents txtBootImageFile As System.Windows.Forms.TextBox
	Public WithEvents lblISOLevel As System.Windows.Forms.Label
	Public WithEvents lblPlatform As System.Windows.Forms.Label
	Public WithEvents lblSectors As System.Windows.Forms.Label
	Public WithEvents lblLoadSegment As System.Windows.Forms.Label
	Public WithEvents lblEmulationType As System.Windows.Forms.Label
	Public WithEvents fraOptions As System.Windows.Forms.GroupBox
	Public WithEvents chkEnableBootable As System.Windows.Forms.CheckBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
#End Region 
End Class
End Namespace
