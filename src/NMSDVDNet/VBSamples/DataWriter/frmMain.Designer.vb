Namespace NMSDVDNet.VBSamples.DataWriter
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso Not components Is Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub
	
	Private components As System.ComponentModel.IContainer
	
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkUseBufferProtect = New System.Windows.Forms.CheckBox
        Me.chkCacheImage = New System.Windows.Forms.CheckBox
        Me.chkFinalizeDisc = New System.Windows.Forms.CheckBox
        Me.chkTestWrite = New System.Windows.Forms.CheckBox
        Me.chkAutoVerify = New System.Windows.Forms.CheckBox
        Me.chkUseMode2XA = New System.Windows.Forms.CheckBox
        Me.chkUseFileDates = New System.Windows.Forms.CheckBox
        Me.chkDiscAtOnce = New System.Windows.Forms.CheckBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.txtVolIdentifier = New System.Windows.Forms.TextBox
        Me.cboVolumeType = New System.Windows.Forms.ComboBox
        Me.cmdWriteDisc = New System.Windows.Forms.Button
        Me.cboDevices = New System.Windows.Forms.ComboBox
        Me.cboWriteSpeed = New System.Windows.Forms.ComboBox
        Me.lblVolIdentifier = New System.Windows.Forms.Label
        Me.lblVolType = New System.Windows.Forms.Label
        Me.lblWriteSpeed = New System.Windows.Forms.Label
        Me.lblDevice = New System.Windows.Forms.Label
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuFileClear = New System.Windows.Forms.MenuItem
        Me.mnuFileSep1 = New System.Windows.Forms.MenuItem
        Me.mnuFileRemoveFolder = New System.Windows.Forms.MenuItem
        Me.mnuFileRenameFolder = New System.Windows.Forms.MenuItem
        Me.mnuFileRemoveFile = New System.Windows.Forms.MenuItem
        Me.mnuFileRenameFile = New System.Windows.Forms.MenuItem
        Me.mnuFileSep2 = New System.Windows.Forms.MenuItem
        Me.mnuFileSaveImageAsISO = New System.Windows.Forms.MenuItem
        Me.mnuFileWriteDiscFromISO = New System.Windows.Forms.MenuItem
        Me.mnuFileSep3 = New System.Windows.Forms.MenuItem
        Me.mnuFileAddDVDVideo = New System.Windows.Forms.MenuItem
        Me.mnuFileBootOptions = New System.Windows.Forms.MenuItem
        Me.mnuFileImportLastSession = New System.Windows.Forms.MenuItem
        Me.mnuFileSep4 = New System.Windows.Forms.MenuItem
        Me.mnuFileExit = New System.Windows.Forms.MenuItem
        Me.mnuDevice = New System.Windows.Forms.MenuItem
        Me.mnuDeviceEject = New System.Windows.Forms.MenuItem
        Me.mnuDeviceCloseTray = New System.Windows.Forms.MenuItem
        Me.mnuDeviceDiscInfo = New System.Windows.Forms.MenuItem
        Me.mnuDeviceEraseDisc = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuHelpAbout = New System.Windows.Forms.MenuItem
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.prgTotal = New System.Windows.Forms.ProgressBar
        Me.sbrStatus = New System.Windows.Forms.StatusBar
        Me.sbrPanel0 = New System.Windows.Forms.StatusBarPanel
        Me.sbrPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.sbrPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.tvwFolders = New System.Windows.Forms.TreeView
        Me.lvwImageFiles = New System.Windows.Forms.ListView
        Me.colFileName = New System.Windows.Forms.ColumnHeader
        Me.colSize = New System.Windows.Forms.ColumnHeader
        Me.colDate = New System.Windows.Forms.ColumnHeader
        Me.lblImageFileTitle = New System.Windows.Forms.Label
        CType(Me.sbrPanel0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbrPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbrPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkUseBufferProtect
        '
        Me.chkUseBufferProtect.BackColor = System.Drawing.SystemColors.Control
        Me.chkUseBufferProtect.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkUseBufferProtect.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseBufferProtect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUseBufferProtect.Location = New System.Drawing.Point(272, 312)
        Me.chkUseBufferProtect.Name = "chkUseBufferProtect"
        Me.chkUseBufferProtect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkUseBufferProtect.Size = New System.Drawing.Size(139, 21)
        Me.chkUseBufferProtect.TabIndex = 15
        Me.chkUseBufferProtect.Text = "Use Buffer Protection"
        Me.ToolTip1.SetToolTip(Me.chkUseBufferProtect, "Eliminates buffer underrun problems.")
        Me.chkUseBufferProtect.UseVisualStyleBackColor = False
        '
        'chkCacheImage
        '
        Me.chkCacheImage.BackColor = System.Drawing.SystemColors.Control
        Me.chkCacheImage.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCacheImage.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCacheImage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCacheImage.Location = New System.Drawing.Point(272, 258)
        Me.chkCacheImage.Name = "chkCacheImage"
        Me.chkCacheImage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCacheImage.Size = New System.Drawing.Size(139, 21)
        Me.chkCacheImage.TabIndex = 14
        Me.chkCacheImage.Text = "Cache Image"
        Me.ToolTip1.SetToolTip(Me.chkCacheImage, "Not needed for DVD formats...Use for CDR/W only.")
        Me.chkCacheImage.UseVisualStyleBackColor = False
        '
        'chkFinalizeDisc
        '
        Me.chkFinalizeDisc.BackColor = System.Drawing.SystemColors.Control
        Me.chkFinalizeDisc.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkFinalizeDisc.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFinalizeDisc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkFinalizeDisc.Location = New System.Drawing.Point(272, 276)
        Me.chkFinalizeDisc.Name = "chkFinalizeDisc"
        Me.chkFinalizeDisc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkFinalizeDisc.Size = New System.Drawing.Size(139, 21)
        Me.chkFinalizeDisc.TabIndex = 13
        Me.chkFinalizeDisc.Text = "Finalize Disc"
        Me.ToolTip1.SetToolTip(Me.chkFinalizeDisc, "Not valid for DVD+RW and DVD-RAM formats.")
        Me.chkFinalizeDisc.UseVisualStyleBackColor = False
        '
        'chkTestWrite
        '
        Me.chkTestWrite.BackColor = System.Drawing.SystemColors.Control
        Me.chkTestWrite.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkTestWrite.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTestWrite.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTestWrite.Location = New System.Drawing.Point(272, 294)
        Me.chkTestWrite.Name = "chkTestWrite"
        Me.chkTestWrite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkTestWrite.Size = New System.Drawing.Size(139, 21)
        Me.chkTestWrite.TabIndex = 12
        Me.chkTestWrite.Text = "Test Write"
        Me.ToolTip1.SetToolTip(Me.chkTestWrite, "Not valid for DVD formats.")
        Me.chkTestWrite.UseVisualStyleBackColor = False
        '
        'chkAutoVerify
        '
        Me.chkAutoVerify.BackColor = System.Drawing.SystemColors.Control
        Me.chkAutoVerify.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkAutoVerify.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutoVerify.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkAutoVerify.Location = New System.Drawing.Point(413, 294)
        Me.chkAutoVerify.Name = "chkAutoVerify"
        Me.chkAutoVerify.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkAutoVerify.Size = New System.Drawing.Size(131, 21)
        Me.chkAutoVerify.TabIndex = 11
        Me.chkAutoVerify.Text = "Auto-Verify Data"
        Me.ToolTip1.SetToolTip(Me.chkAutoVerify, "Eliminates buffer underrun problems.")
        Me.chkAutoVerify.UseVisualStyleBackColor = False
        '
        'chkUseMode2XA
        '
        Me.chkUseMode2XA.BackColor = System.Drawing.SystemColors.Control
        Me.chkUseMode2XA.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkUseMode2XA.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseMode2XA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUseMode2XA.Location = New System.Drawing.Point(413, 257)
        Me.chkUseMode2XA.Name = "chkUseMode2XA"
        Me.chkUseMode2XA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkUseMode2XA.Size = New System.Drawing.Size(131, 21)
        Me.chkUseMode2XA.TabIndex = 9
        Me.chkUseMode2XA.Text = "Mode2XA (CD Only)"
        Me.ToolTip1.SetToolTip(Me.chkUseMode2XA, "Please see help file for details on Mode2XA")
        Me.chkUseMode2XA.UseVisualStyleBackColor = False
        '
        'chkUseFileDates
        '
        Me.chkUseFileDates.BackColor = System.Drawing.SystemColors.Control
        Me.chkUseFileDates.Checked = True
        Me.chkUseFileDates.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseFileDates.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkUseFileDates.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseFileDates.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUseFileDates.Location = New System.Drawing.Point(413, 276)
        Me.chkUseFileDates.Name = "chkUseFileDates"
        Me.chkUseFileDates.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkUseFileDates.Size = New System.Drawing.Size(131, 21)
        Me.chkUseFileDates.TabIndex = 8
        Me.chkUseFileDates.Text = "Use File Dates"
        Me.ToolTip1.SetToolTip(Me.chkUseFileDates, "Please see help file for details on Mode2XA")
        Me.chkUseFileDates.UseVisualStyleBackColor = False
        '
        'chkDiscAtOnce
        '
        Me.chkDiscAtOnce.BackColor = System.Drawing.SystemColors.Control
        Me.chkDiscAtOnce.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDiscAtOnce.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDiscAtOnce.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDiscAtOnce.Location = New System.Drawing.Point(413, 312)
        Me.chkDiscAtOnce.Name = "chkDiscAtOnce"
        Me.chkDiscAtOnce.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDiscAtOnce.Size = New System.Drawing.Size(131, 21)
        Me.chkDiscAtOnce.TabIndex = 7
        Me.chkDiscAtOnce.Text = "Disc-At-Once"
        Me.ToolTip1.SetToolTip(Me.chkDiscAtOnce, "Eliminates buffer underrun problems.")
        Me.chkDiscAtOnce.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(110, 336)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(100, 25)
        Me.cmdCancel.TabIndex = 22
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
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
        'txtVolIdentifier
        '
        Me.txtVolIdentifier.AcceptsReturn = True
        Me.txtVolIdentifier.BackColor = System.Drawing.SystemColors.Window
        Me.txtVolIdentifier.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtVolIdentifier.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVolIdentifier.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtVolIdentifier.Location = New System.Drawing.Point(78, 262)
        Me.txtVolIdentifier.MaxLength = 32
        Me.txtVolIdentifier.Name = "txtVolIdentifier"
        Me.txtVolIdentifier.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtVolIdentifier.Size = New System.Drawing.Size(178, 20)
        Me.txtVolIdentifier.TabIndex = 10
        Me.txtVolIdentifier.Text = "New Disc"
        '
        'cboVolumeType
        '
        Me.cboVolumeType.BackColor = System.Drawing.SystemColors.Window
        Me.cboVolumeType.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboVolumeType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVolumeType.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboVolumeType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboVolumeType.Location = New System.Drawing.Point(78, 293)
        Me.cboVolumeType.Name = "cboVolumeType"
        Me.cboVolumeType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboVolumeType.Size = New System.Drawing.Size(178, 22)
        Me.cboVolumeType.TabIndex = 6
        '
        'cmdWriteDisc
        '
        Me.cmdWriteDisc.BackColor = System.Drawing.SystemColors.Control
        Me.cmdWriteDisc.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdWriteDisc.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdWriteDisc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdWriteDisc.Location = New System.Drawing.Point(6, 336)
        Me.cmdWriteDisc.Name = "cmdWriteDisc"
        Me.cmdWriteDisc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdWriteDisc.Size = New System.Drawing.Size(100, 25)
        Me.cmdWriteDisc.TabIndex = 3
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
        Me.cboDevices.Location = New System.Drawing.Point(45, 4)
        Me.cboDevices.Name = "cboDevices"
        Me.cboDevices.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboDevices.Size = New System.Drawing.Size(264, 22)
        Me.cboDevices.TabIndex = 1
        '
        'cboWriteSpeed
        '
        Me.cboWriteSpeed.BackColor = System.Drawing.SystemColors.Window
        Me.cboWriteSpeed.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboWriteSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWriteSpeed.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboWriteSpeed.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboWriteSpeed.Location = New System.Drawing.Point(409, 3)
        Me.cboWriteSpeed.Name = "cboWriteSpeed"
        Me.cboWriteSpeed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboWriteSpeed.Size = New System.Drawing.Size(87, 22)
        Me.cboWriteSpeed.TabIndex = 0
        '
        'lblVolIdentifier
        '
        Me.lblVolIdentifier.BackColor = System.Drawing.SystemColors.Control
        Me.lblVolIdentifier.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVolIdentifier.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVolIdentifier.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVolIdentifier.Location = New System.Drawing.Point(13, 266)
        Me.lblVolIdentifier.Name = "lblVolIdentifier"
        Me.lblVolIdentifier.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVolIdentifier.Size = New System.Drawing.Size(67, 17)
        Me.lblVolIdentifier.TabIndex = 17
        Me.lblVolIdentifier.Text = "Volume ID:"
        Me.lblVolIdentifier.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblVolType
        '
        Me.lblVolType.BackColor = System.Drawing.SystemColors.Control
        Me.lblVolType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblVolType.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVolType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVolType.Location = New System.Drawing.Point(2, 295)
        Me.lblVolType.Name = "lblVolType"
        Me.lblVolType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblVolType.Size = New System.Drawing.Size(78, 17)
        Me.lblVolType.TabIndex = 16
        Me.lblVolType.Text = "Volume Type:"
        Me.lblVolType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblWriteSpeed
        '
        Me.lblWriteSpeed.BackColor = System.Drawing.SystemColors.Control
        Me.lblWriteSpeed.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWriteSpeed.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWriteSpeed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWriteSpeed.Location = New System.Drawing.Point(328, 6)
        Me.lblWriteSpeed.Name = "lblWriteSpeed"
        Me.lblWriteSpeed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWriteSpeed.Size = New System.Drawing.Size(78, 17)
        Me.lblWriteSpeed.TabIndex = 5
        Me.lblWriteSpeed.Text = "Write Speed:"
        Me.lblWriteSpeed.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDevice
        '
        Me.lblDevice.BackColor = System.Drawing.SystemColors.Control
        Me.lblDevice.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDevice.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDevice.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDevice.Location = New System.Drawing.Point(-3, 7)
        Me.lblDevice.Name = "lblDevice"
        Me.lblDevice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDevice.Size = New System.Drawing.Size(48, 15)
        Me.lblDevice.TabIndex = 4
        Me.lblDevice.Text = "Device:"
        Me.lblDevice.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuDevice, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileClear, Me.mnuFileSep1, Me.mnuFileRemoveFolder, Me.mnuFileRenameFolder, Me.mnuFileRemoveFile, Me.mnuFileRenameFile, Me.mnuFileSep2, Me.mnuFileSaveImageAsISO, Me.mnuFileWriteDiscFromISO, Me.mnuFileSep3, Me.mnuFileAddDVDVideo, Me.mnuFileBootOptions, Me.mnuFileImportLastSession, Me.mnuFileSep4, Me.mnuFileExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuFileClear
        '
        Me.mnuFileClear.Index = 0
        Me.mnuFileClear.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.mnuFileClear.Text = "Clear All Items"
        '
        'mnuFileSep1
        '
        Me.mnuFileSep1.Index = 1
        Me.mnuFileSep1.Text = "-"
        '
        'mnuFileRemoveFolder
        '
        Me.mnuFileRemoveFolder.Index = 2
        Me.mnuFileRemoveFolder.Text = "Remove Folder"
        '
        'mnuFileRenameFolder
        '
        Me.mnuFileRenameFolder.Index = 3
        Me.mnuFileRenameFolder.Text = "Rename Folder"
        '
        'mnuFileRemoveFile
        '
        Me.mnuFileRemoveFile.Index = 4
        Me.mnuFileRemoveFile.Text = "Remove File"
        '
        'mnuFileRenameFile
        '
        Me.mnuFileRenameFile.Index = 5
        Me.mnuFileRenameFile.Text = "Rename File"
        '
        'mnuFileSep2
        '
        Me.mnuFileSep2.Index = 6
        Me.mnuFileSep2.Text = "-"
        '
        'mnuFileSaveImageAsISO
        '
        Me.mnuFileSaveImageAsISO.Index = 7
        Me.mnuFileSaveImageAsISO.Text = "&Save Image as ISO File..."
        '
        'mnuFileWriteDiscFromISO
        '
        Me.mnuFileWriteDiscFromISO.Index = 8
        Me.mnuFileWriteDiscFromISO.Text = "&Write Disc from ISO File..."
        '
        'mnuFileSep3
        '
        Me.mnuFileSep3.Index = 9
        Me.mnuFileSep3.Text = "-"
        '
        'mnuFileAddDVDVideo
        '
        Me.mnuFileAddDVDVideo.Index = 10
        Me.mnuFileAddDVDVideo.Text = "Add DVD-Video Layout..."
        '
        'mnuFileBootOptions
        '
        Me.mnuFileBootOptions.Index = 11
        Me.mnuFileBootOptions.Text = "BootOptions..."
        '
        'mnuFileImportLastSession
        '
        Me.mnuFileImportLastSession.Index = 12
        Me.mnuFileImportLastSession.Text = "Import Last Session"
        '
        'mnuFileSep4
        '
        Me.mnuFileSep4.Index = 13
        Me.mnuFileSep4.Text = "-"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = 14
        Me.mnuFileExit.Shortcut = System.Windows.Forms.Shortcut.AltF4
        Me.mnuFileExit.Text = "Exit"
        '
        'mnuDevice
        '
        Me.mnuDevice.Index = 1
        Me.mnuDevice.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDeviceEject, Me.mnuDeviceCloseTray, Me.mnuDeviceDiscInfo, Me.mnuDeviceEraseDisc})
        Me.mnuDevice.Text = "&Device"
        '
        'mnuDeviceEject
        '
        Me.mnuDeviceEject.Index = 0
        Me.mnuDeviceEject.Shortcut = System.Windows.Forms.Shortcut.CtrlJ
        Me.mnuDeviceEject.Text = "Eject"
        '
        'mnuDeviceCloseTray
        '
        Me.mnuDeviceCloseTray.Index = 1
        Me.mnuDeviceCloseTray.Shortcut = System.Windows.Forms.Shortcut.CtrlT
        Me.mnuDeviceCloseTray.Text = "Close Tray"
        '
        'mnuDeviceDiscInfo
        '
        Me.mnuDeviceDiscInfo.Index = 2
        Me.mnuDeviceDiscInfo.Text = "Disc Information..."
        '
        'mnuDeviceEraseDisc
        '
        Me.mnuDeviceEraseDisc.Index = 3
        Me.mnuDeviceEraseDisc.Text = "Erase Disc..."
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 2
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpAbout})
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Index = 0
        Me.mnuHelpAbout.Text = "About"
        '
        'prgTotal
        '
        Me.prgTotal.Location = New System.Drawing.Point(256, 340)
        Me.prgTotal.Name = "prgTotal"
        Me.prgTotal.Size = New System.Drawing.Size(288, 20)
        Me.prgTotal.TabIndex = 26
        '
        'sbrStatus
        '
        Me.sbrStatus.Location = New System.Drawing.Point(0, 365)
        Me.sbrStatus.Name = "sbrStatus"
        Me.sbrStatus.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbrPanel0, Me.sbrPanel1, Me.sbrPanel2})
        Me.sbrStatus.ShowPanels = True
        Me.sbrStatus.Size = New System.Drawing.Size(546, 24)
        Me.sbrStatus.TabIndex = 27
        Me.sbrStatus.Text = "StatusBar1"
        '
        'sbrPanel0
        '
        Me.sbrPanel0.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.sbrPanel0.Name = "sbrPanel0"
        Me.sbrPanel0.Width = 170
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
        'tvwFolders
        '
        Me.tvwFolders.AllowDrop = True
        Me.tvwFolders.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwFolders.LabelEdit = True
        Me.tvwFolders.Location = New System.Drawing.Point(8, 56)
        Me.tvwFolders.Name = "tvwFolders"
        Me.tvwFolders.Size = New System.Drawing.Size(184, 192)
        Me.tvwFolders.TabIndex = 30
        '
        'lvwImageFiles
        '
        Me.lvwImageFiles.AllowDrop = True
        Me.lvwImageFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colFileName, Me.colSize, Me.colDate})
        Me.lvwImageFiles.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwImageFiles.FullRowSelect = True
        Me.lvwImageFiles.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwImageFiles.HideSelection = False
        Me.lvwImageFiles.LabelEdit = True
        Me.lvwImageFiles.Location = New System.Drawing.Point(198, 56)
        Me.lvwImageFiles.MultiSelect = False
        Me.lvwImageFiles.Name = "lvwImageFiles"
        Me.lvwImageFiles.Size = New System.Drawing.Size(344, 192)
        Me.lvwImageFiles.SmallImageList = Me.ImageList1
        Me.lvwImageFiles.TabIndex = 29
        Me.lvwImageFiles.UseCompatibleStateImageBehavior = False
        Me.lvwImageFiles.View = System.Windows.Forms.View.Details
        '
        'colFileName
        '
        Me.colFileName.Text = "FileName"
        Me.colFileName.Width = 160
        '
        'colSize
        '
        Me.colSize.Text = "File Size"
        Me.colSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colSize.Width = 80
        '
        'colDate
        '
        Me.colDate.Text = "Date/Time"
        Me.colDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colDate.Width = 80
        '
        'lblImageFileTitle
        '
        Me.lblImageFileTitle.BackColor = System.Drawing.SystemColors.Control
        Me.lblImageFileTitle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblImageFileTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblImageFileTitle.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImageFileTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblImageFileTitle.Location = New System.Drawing.Point(8, 32)
        Me.lblImageFileTitle.Name = "lblImageFileTitle"
        Me.lblImageFileTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblImageFileTitle.Size = New System.Drawing.Size(534, 18)
        Me.lblImageFileTitle.TabIndex = 28
        Me.lblImageFileTitle.Text = "Image Files - Drag and Drop Files or Folders"
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(546, 389)
        Me.Controls.Add(Me.tvwFolders)
        Me.Controls.Add(Me.lvwImageFiles)
        Me.Controls.Add(Me.lblImageFileTitle)
        Me.Controls.Add(Me.sbrStatus)
        Me.Controls.Add(Me.prgTotal)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.chkUseBufferProtect)
        Me.Controls.Add(Me.chkCacheImage)
        Me.Controls.Add(Me.chkFinalizeDisc)
        Me.Controls.Add(Me.chkTestWrite)
        Me.Controls.Add(Me.chkAutoVerify)
        Me.Controls.Add(Me.txtVolIdentifier)
        Me.Controls.Add(Me.chkUseFileDates)
        Me.Controls.Add(Me.chkUseMode2XA)
        Me.Controls.Add(Me.cboVolumeType)
        Me.Controls.Add(Me.cmdWriteDisc)
        Me.Controls.Add(Me.cboDevices)
        Me.Controls.Add(Me.cboWriteSpeed)
        Me.Controls.Add(Me.chkDiscAtOnce)
        Me.Controls.Add(Me.lblVolIdentifier)
        Me.Controls.Add(Me.lblVolType)
        Me.Controls.Add(Me.lblWriteSpeed)
        Me.Controls.Add(Me.lblDevice)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(250, 196)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "frmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "DataWriter"
        CType(Me.sbrPanel0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbrPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbrPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
	#End Region 
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents chkUseBufferProtect As System.Windows.Forms.CheckBox
	Public WithEvents chkCacheImage As System.Windows.Forms.CheckBox
	Public WithEvents chkFinalizeDisc As System.Windows.Forms.CheckBox
	Public WithEvents chkTestWrite As System.Windows.Forms.CheckBox
	Public WithEvents chkAutoVerify As System.Windows.Forms.CheckBox
	Public WithEvents txtVolIdentifier As System.Windows.Forms.TextBox
	Public WithEvents chkUseMode2XA As System.Windows.Forms.CheckBox
	Public WithEvents chkUseFileDates As System.Windows.Forms.CheckBox
	Public WithEvents cboVolumeType As System.Windows.Forms.ComboBox
	Public WithEvents cmdWriteDisc As System.Windows.Forms.Button
	Public WithEvents cboDevices As System.Windows.Forms.ComboBox
	Public WithEvents cboWriteSpeed As System.Windows.Forms.ComboBox
	Public WithEvents chkDiscAtOnce As System.Windows.Forms.CheckBox
	Public WithEvents lblVolIdentifier As System.Windows.Forms.Label
	Public WithEvents lblVolType As System.Windows.Forms.Label
	Public WithEvents lblWriteSpeed As System.Windows.Forms.Label
	Public WithEvents lblDevice As System.Windows.Forms.Label
	Public WithEvents mnuFileClear As System.Windows.Forms.MenuItem
	Public WithEvents mnuFileSep1 As System.Windows.Forms.MenuItem
	Public WithEvents mnuFileRemoveFolder As System.Windows.Forms.MenuItem
	Public WithEvents mnuFileRenameFolder As System.Windows.Forms.MenuItem
	Public WithEvents mnuFileRemoveFile As System.Windows.Forms.MenuItem
	Public WithEvents mnuFileRenameFile As System.Windows.Forms.MenuItem
	Public WithEvents mnuFileSep2 As System.Windows.Forms.MenuItem
	Public WithEvents mnuFileSaveImageAsISO As System.Windows.Forms.MenuItem
	Public WithEvents mnuFileWriteDiscFromISO As System.Windows.Forms.MenuItem
	Public WithEvents mnuFileSep3 As System.Windows.Forms.MenuItem
	Public WithEvents mnuFileAddDVDVideo As System.Windows.Forms.MenuItem
	Public WithEvents mnuFileBootOptions As System.Windows.Forms.MenuItem
	Public WithEvents mnuFileImportLastSession As System.Windows.Forms.MenuItem
	Public WithEvents mnuFileSep4 As System.Windows.Forms.MenuItem
	Public WithEvents mnuFileExit As System.Windows.Forms.MenuItem
	Public WithEvents mnuFile As System.Windows.Forms.MenuItem
	Public WithEvents mnuDeviceEject As System.Windows.Forms.MenuItem
	Public WithEvents mnuDeviceCloseTray As System.Windows.Forms.MenuItem
	Public WithEvents mnuDeviceDiscInfo As System.Windows.Forms.MenuItem
	Public WithEvents mnuDeviceEraseDisc As System.Windows.Forms.MenuItem
	Public WithEvents mnuDevice As System.Windows.Forms.MenuItem
	Public WithEvents mnuHelpAbout As System.Windows.Forms.MenuItem
	Public WithEvents mnuHelp As System.Windows.Forms.MenuItem
	Public MainMenu1 As System.Windows.Forms.MainMenu
	Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
	Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
	Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
	Friend WithEvents prgTotal As System.Windows.Forms.ProgressBar
	Friend WithEvents sbrStatus As System.Windows.Forms.StatusBar
	Friend WithEvents sbrPanel0 As System.Windows.Forms.StatusBarPanel
	Friend WithEvents sbrPanel1 As System.Windows.Forms.StatusBarPanel
	Friend WithEvents sbrPanel2 As System.Windows.Forms.StatusBarPanel
	Friend WithEvents tvwFolders As System.Windows.Forms.TreeView
	Friend WithEvents lvwImageFiles As System.Windows.Forms.ListView
	Friend WithEvents colFileName As System.Windows.Forms.ColumnHeader
	Friend WithEvents colSize As System.Windows.Forms.ColumnHeader
	Friend WithEvents colDate As System.Windows.Forms.ColumnHeader
    Public WithEvents lblImageFileTitle As System.Windows.Forms.Label
End Class
End Namespace
