<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmMain
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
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
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cboWriteSpeed = New System.Windows.Forms.ComboBox
		Me.cmdCancelWrite = New System.Windows.Forms.Button
		Me.cmdAddFolder = New System.Windows.Forms.Button
		Me.txtVolIdentifier = New System.Windows.Forms.TextBox
		Me.cmdAddFile = New System.Windows.Forms.Button
		Me.cmdWriteDisc = New System.Windows.Forms.Button
		Me.cboDevices = New System.Windows.Forms.ComboBox
		Me.chkImportLast = New System.Windows.Forms.CheckBox
		Me.lblDevice = New System.Windows.Forms.Label
		Me.lblWriteSpeed = New System.Windows.Forms.Label
		Me.lblVolIdentifier = New System.Windows.Forms.Label
		Me.MainMenu1 = New System.Windows.Forms.MainMenu(components)
		Me.mnuFile = New System.Windows.Forms.MenuItem
		Me.mnuFileClear = New System.Windows.Forms.MenuItem
		Me.mnuFileSep1 = New System.Windows.Forms.MenuItem
		Me.mnuFileExit = New System.Windows.Forms.MenuItem
		Me.mnuDevice = New System.Windows.Forms.MenuItem
		Me.mnuDeviceErase = New System.Windows.Forms.MenuItem
		Me.mnuDeviceEject = New System.Windows.Forms.MenuItem
		Me.mnuDeviceCloseTray = New System.Windows.Forms.MenuItem
		Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
		Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
		Me.ImageList1 = New System.Windows.Forms.ImageList(components)
		Me.prgTotal = New System.Windows.Forms.ProgressBar
		Me.sbrStatus = New System.Windows.Forms.StatusBar
		Me.sbrPanel0 = New System.Windows.Forms.StatusBarPanel
		Me.sbrPanel1 = New System.Windows.Forms.StatusBarPanel
		Me.sbrPanel2 = New System.Windows.Forms.StatusBarPanel
		Me.lvwItems = New System.Windows.Forms.ListView
		Me.colItemPath = New System.Windows.Forms.ColumnHeader
		Me.colSize = New System.Windows.Forms.ColumnHeader
		Me.coldDateTime = New System.Windows.Forms.ColumnHeader
		CType(Me.sbrPanel0, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.sbrPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.sbrPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'cboWriteSpeed
		'
		Me.cboWriteSpeed.BackColor = System.Drawing.SystemColors.Window
		Me.cboWriteSpeed.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboWriteSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboWriteSpeed.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboWriteSpeed.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboWriteSpeed.Location = New System.Drawing.Point(446, 4)
		Me.cboWriteSpeed.Name = "cboWriteSpeed"
		Me.cboWriteSpeed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboWriteSpeed.Size = New System.Drawing.Size(100, 22)
		Me.cboWriteSpeed.TabIndex = 11
		'
		'cmdCancelWrite
		'
		Me.cmdCancelWrite.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancelWrite.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancelWrite.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancelWrite.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancelWrite.Location = New System.Drawing.Point(108, 272)
		Me.cmdCancelWrite.Name = "cmdCancelWrite"
		Me.cmdCancelWrite.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancelWrite.Size = New System.Drawing.Size(100, 25)
		Me.cmdCancelWrite.TabIndex = 9
		Me.cmdCancelWrite.Text = "Cancel"
		Me.cmdCancelWrite.UseVisualStyleBackColor = False
		'
		'cmdAddFolder
		'
		Me.cmdAddFolder.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAddFolder.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAddFolder.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAddFolder.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAddFolder.Location = New System.Drawing.Point(223, 32)
		Me.cmdAddFolder.Name = "cmdAddFolder"
		Me.cmdAddFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAddFolder.Size = New System.Drawing.Size(93, 24)
		Me.cmdAddFolder.TabIndex = 8
		Me.cmdAddFolder.Text = "Add Folder..."
		Me.cmdAddFolder.UseVisualStyleBackColor = False
		'
		'txtVolIdentifier
		'
		Me.txtVolIdentifier.AcceptsReturn = True
		Me.txtVolIdentifier.BackColor = System.Drawing.SystemColors.Window
		Me.txtVolIdentifier.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtVolIdentifier.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtVolIdentifier.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtVolIdentifier.Location = New System.Drawing.Point(64, 32)
		Me.txtVolIdentifier.MaxLength = 32
		Me.txtVolIdentifier.Name = "txtVolIdentifier"
		Me.txtVolIdentifier.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtVolIdentifier.Size = New System.Drawing.Size(144, 22)
		Me.txtVolIdentifier.TabIndex = 5
		Me.txtVolIdentifier.Text = "New Disc"
		'
		'cmdAddFile
		'
		Me.cmdAddFile.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAddFile.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAddFile.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdAddFile.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAddFile.Location = New System.Drawing.Point(320, 32)
		Me.cmdAddFile.Name = "cmdAddFile"
		Me.cmdAddFile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAddFile.Size = New System.Drawing.Size(93, 24)
		Me.cmdAddFile.TabIndex = 4
		Me.cmdAddFile.Text = "Add File..."
		Me.cmdAddFile.UseVisualStyleBackColor = False
		'
		'cmdWriteDisc
		'
		Me.cmdWriteDisc.BackColor = System.Drawing.SystemColors.Control
		Me.cmdWriteDisc.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdWriteDisc.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdWriteDisc.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdWriteDisc.Location = New System.Drawing.Point(5, 272)
		Me.cmdWriteDisc.Name = "cmdWriteDisc"
		Me.cmdWriteDisc.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdWriteDisc.Size = New System.Drawing.Size(100, 25)
		Me.cmdWriteDisc.TabIndex = 2
		Me.cmdWriteDisc.Text = "&Write Disc"
		Me.cmdWriteDisc.UseVisualStyleBackColor = False
		'
		'cboDevices
		'
		Me.cboDevices.BackColor = System.Drawing.SystemColors.Window
		Me.cboDevices.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboDevices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboDevices.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cboDevices.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboDevices.Location = New System.Drawing.Point(64, 2)
		Me.cboDevices.Name = "cboDevices"
		Me.cboDevices.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboDevices.Size = New System.Drawing.Size(259, 22)
		Me.cboDevices.TabIndex = 0
		'
		'chkImportLast
		'
		Me.chkImportLast.BackColor = System.Drawing.SystemColors.Control
		Me.chkImportLast.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkImportLast.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkImportLast.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkImportLast.Location = New System.Drawing.Point(419, 38)
		Me.chkImportLast.Name = "chkImportLast"
		Me.chkImportLast.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkImportLast.Size = New System.Drawing.Size(138, 15)
		Me.chkImportLast.TabIndex = 13
		Me.chkImportLast.Text = "Import Last Session"
		Me.chkImportLast.UseVisualStyleBackColor = False
		'
		'lblDevice
		'
		Me.lblDevice.BackColor = System.Drawing.SystemColors.Control
		Me.lblDevice.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblDevice.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblDevice.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblDevice.Location = New System.Drawing.Point(13, 5)
		Me.lblDevice.Name = "lblDevice"
		Me.lblDevice.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblDevice.Size = New System.Drawing.Size(48, 15)
		Me.lblDevice.TabIndex = 3
		Me.lblDevice.Text = "Device:"
		Me.lblDevice.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblWriteSpeed
		'
		Me.lblWriteSpeed.BackColor = System.Drawing.SystemColors.Control
		Me.lblWriteSpeed.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblWriteSpeed.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblWriteSpeed.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblWriteSpeed.Location = New System.Drawing.Point(352, 6)
		Me.lblWriteSpeed.Name = "lblWriteSpeed"
		Me.lblWriteSpeed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblWriteSpeed.Size = New System.Drawing.Size(88, 17)
		Me.lblWriteSpeed.TabIndex = 12
		Me.lblWriteSpeed.Text = "Write Speed:"
		Me.lblWriteSpeed.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblVolIdentifier
		'
		Me.lblVolIdentifier.BackColor = System.Drawing.SystemColors.Control
		Me.lblVolIdentifier.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblVolIdentifier.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblVolIdentifier.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblVolIdentifier.Location = New System.Drawing.Point(-7, 36)
		Me.lblVolIdentifier.Name = "lblVolIdentifier"
		Me.lblVolIdentifier.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblVolIdentifier.Size = New System.Drawing.Size(68, 15)
		Me.lblVolIdentifier.TabIndex = 6
		Me.lblVolIdentifier.Text = "Volume ID:"
		Me.lblVolIdentifier.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'MainMenu1
		'
		Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuDevice})
		'
		'mnuFile
		'
		Me.mnuFile.Index = 0
		Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileClear, Me.mnuFileSep1, Me.mnuFileExit})
		Me.mnuFile.Text = "&File"
		'
		'mnuFileClear
		'
		Me.mnuFileClear.Index = 0
		Me.mnuFileClear.Shortcut = System.Windows.Forms.Shortcut.CtrlC
		Me.mnuFileClear.Text = "Clear"
		'
		'mnuFileSep1
		'
		Me.mnuFileSep1.Index = 1
		Me.mnuFileSep1.Text = "-"
		'
		'mnuFileExit
		'
		Me.mnuFileExit.Index = 2
		Me.mnuFileExit.Shortcut = System.Windows.Forms.Shortcut.AltF4
		Me.mnuFileExit.Text = "Exit"
		'
		'mnuDevice
		'
		Me.mnuDevice.Index = 1
		Me.mnuDevice.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDeviceErase, Me.mnuDeviceEject, Me.mnuDeviceCloseTray})
		Me.mnuDevice.Text = "&Device"
		'
		'mnuDeviceErase
		'
		Me.mnuDeviceErase.Index = 0
		Me.mnuDeviceErase.Text = "Quick Erase"
		'
		'mnuDeviceEject
		'
		Me.mnuDeviceEject.Index = 1
		Me.mnuDeviceEject.Shortcut = System.Windows.Forms.Shortcut.CtrlJ
		Me.mnuDeviceEject.Text = "Eject"
		'
		'mnuDeviceCloseTray
		'
		Me.mnuDeviceCloseTray.Index = 2
		Me.mnuDeviceCloseTray.Shortcut = System.Windows.Forms.Shortcut.CtrlT
		Me.mnuDeviceCloseTray.Text = "Close Tray"
		'
		'ImageList1
		'
		Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
		Me.ImageList1.Images.SetKeyName(0, "")
		Me.ImageList1.Images.SetKeyName(1, "")
		Me.ImageList1.Images.SetKeyName(2, "")
		Me.ImageList1.Images.SetKeyName(3, "")
		'
		'prgTotal
		'
		Me.prgTotal.Location = New System.Drawing.Point(214, 272)
		Me.prgTotal.Name = "prgTotal"
		Me.prgTotal.Size = New System.Drawing.Size(331, 24)
		Me.prgTotal.TabIndex = 15
		'
		'sbrStatus
		'
		Me.sbrStatus.Location = New System.Drawing.Point(0, 307)
		Me.sbrStatus.Name = "sbrStatus"
		Me.sbrStatus.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbrPanel0, Me.sbrPanel1, Me.sbrPanel2})
		Me.sbrStatus.ShowPanels = True
		Me.sbrStatus.Size = New System.Drawing.Size(553, 24)
		Me.sbrStatus.TabIndex = 28
		Me.sbrStatus.Text = "sbrStatus"
		'
		'sbrPanel0
		'
		Me.sbrPanel0.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
		Me.sbrPanel0.Name = "sbrPanel0"
		Me.sbrPanel0.Width = 177
		'
		'sbrPanel1
		'
		Me.sbrPanel1.Name = "sbrPanel1"
		Me.sbrPanel1.Width = 180
		'
		'sbrPanel2
		'
		Me.sbrPanel2.Name = "sbrPanel2"
		Me.sbrPanel2.Width = 180
		'
		'lvwItems
		'
		Me.lvwItems.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colItemPath, Me.colSize, Me.coldDateTime})
		Me.lvwItems.FullRowSelect = True
		Me.lvwItems.HideSelection = False
		Me.lvwItems.Location = New System.Drawing.Point(4, 64)
		Me.lvwItems.MultiSelect = False
		Me.lvwItems.Name = "lvwItems"
		Me.lvwItems.Size = New System.Drawing.Size(544, 200)
		Me.lvwItems.SmallImageList = Me.ImageList1
		Me.lvwItems.TabIndex = 29
		Me.lvwItems.UseCompatibleStateImageBehavior = False
		Me.lvwItems.View = System.Windows.Forms.View.Details
		'
		'colItemPath
		'
		Me.colItemPath.Text = "Image Items"
		Me.colItemPath.Width = 300
		'
		'colSize
		'
		Me.colSize.Text = "Size"
		Me.colSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.colSize.Width = 80
		'
		'coldDateTime
		'
		Me.coldDateTime.Text = "Date/Time"
		Me.coldDateTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.coldDateTime.Width = 160
		'
		'frmMain
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(553, 331)
		Me.Controls.Add(Me.lvwItems)
		Me.Controls.Add(Me.sbrStatus)
		Me.Controls.Add(Me.prgTotal)
		Me.Controls.Add(Me.cboWriteSpeed)
		Me.Controls.Add(Me.cmdCancelWrite)
		Me.Controls.Add(Me.cmdAddFolder)
		Me.Controls.Add(Me.txtVolIdentifier)
		Me.Controls.Add(Me.cmdAddFile)
		Me.Controls.Add(Me.cmdWriteDisc)
		Me.Controls.Add(Me.cboDevices)
		Me.Controls.Add(Me.chkImportLast)
		Me.Controls.Add(Me.lblDevice)
		Me.Controls.Add(Me.lblWriteSpeed)
		Me.Controls.Add(Me.lblVolIdentifier)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(275, 238)
		Me.MaximizeBox = False
		Me.Menu = Me.MainMenu1
		Me.Name = "frmMain"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "DataWriter2"
		CType(Me.sbrPanel0, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.sbrPanel1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.sbrPanel2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cboWriteSpeed As System.Windows.Forms.ComboBox
	Public WithEvents cmdCancelWrite As System.Windows.Forms.Button
	Public WithEvents cmdAddFolder As System.Windows.Forms.Button
	Public WithEvents txtVolIdentifier As System.Windows.Forms.TextBox
	Public WithEvents cmdAddFile As System.Windows.Forms.Button
	Public WithEvents cmdWriteDisc As System.Windows.Forms.Button
	Public WithEvents cboDevices As System.Windows.Forms.ComboBox
	Public WithEvents chkImportLast As System.Windows.Forms.CheckBox
	Public WithEvents lblDevice As System.Windows.Forms.Label
	Public WithEvents lblWriteSpeed As System.Windows.Forms.Label
	Public WithEvents lblVolIdentifier As System.Windows.Forms.Label
	Public WithEvents mnuFileClear As System.Windows.Forms.MenuItem
	Public WithEvents mnuFileSep1 As System.Windows.Forms.MenuItem
	Public WithEvents mnuFileExit As System.Windows.Forms.MenuItem
	Public WithEvents mnuFile As System.Windows.Forms.MenuItem
	Public WithEvents mnuDeviceErase As System.Windows.Forms.MenuItem
	Public WithEvents mnuDeviceEject As System.Windows.Forms.MenuItem
	Public WithEvents mnuDeviceCloseTray As System.Windows.Forms.MenuItem
	Public WithEvents mnuDevice As System.Windows.Forms.MenuItem
	Public MainMenu1 As System.Windows.Forms.MainMenu
	Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
	Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
	Friend WithEvents prgTotal As System.Windows.Forms.ProgressBar
	Friend WithEvents sbrStatus As System.Windows.Forms.StatusBar
	Friend WithEvents sbrPanel0 As System.Windows.Forms.StatusBarPanel
	Friend WithEvents sbrPanel1 As System.Windows.Forms.StatusBarPanel
	Friend WithEvents sbrPanel2 As System.Windows.Forms.StatusBarPanel
	Friend WithEvents lvwItems As System.Windows.Forms.ListView
	Friend WithEvents colItemPath As System.Windows.Forms.ColumnHeader
	Friend WithEvents colSize As System.Windows.Forms.ColumnHeader
	Friend WithEvents coldDateTime As System.Windows.Forms.ColumnHeader
#End Region 
End Class
