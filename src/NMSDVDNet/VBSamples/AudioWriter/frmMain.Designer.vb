<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
#Region "Windows Form Designer generated code "
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdWriteDisc = New System.Windows.Forms.Button
        Me.cboDevices = New System.Windows.Forms.ComboBox
        Me.cboWriteSpeed = New System.Windows.Forms.ComboBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.chkDiscAtOnce = New System.Windows.Forms.CheckBox
        Me.chkUseBufferProtect = New System.Windows.Forms.CheckBox
        Me.chkTestMode = New System.Windows.Forms.CheckBox
        Me.chkCacheImage = New System.Windows.Forms.CheckBox
        Me.lblTrackWritten = New System.Windows.Forms.Label
        Me.lblTotalWritten = New System.Windows.Forms.Label
        Me.lblDevice = New System.Windows.Forms.Label
        Me.lblWriteSpeed = New System.Windows.Forms.Label
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuFileClear = New System.Windows.Forms.MenuItem
        Me.mnuFileRemove = New System.Windows.Forms.MenuItem
        Me.mnuFileSep2 = New System.Windows.Forms.MenuItem
        Me.mnuFileExit = New System.Windows.Forms.MenuItem
        Me.mnuDevice = New System.Windows.Forms.MenuItem
        Me.mnuDeviceEject = New System.Windows.Forms.MenuItem
        Me.mnuDeviceCloseTray = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuHelpAbout = New System.Windows.Forms.MenuItem
        Me.lblImageFileTitle = New System.Windows.Forms.Label
        Me.lvwAudioTracks = New System.Windows.Forms.ListView
        Me.colTrack = New System.Windows.Forms.ColumnHeader
        Me.colFileName = New System.Windows.Forms.ColumnHeader
        Me.colType = New System.Windows.Forms.ColumnHeader
        Me.colTime = New System.Windows.Forms.ColumnHeader
        Me.sbrStatus = New System.Windows.Forms.StatusBar
        Me.sbrPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.sbrPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.prgTotal = New System.Windows.Forms.ProgressBar
        Me.prgTrack = New System.Windows.Forms.ProgressBar
        Me.Frame1.SuspendLayout()
        CType(Me.sbrPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbrPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(11, 306)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(105, 25)
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdWriteDisc
        '
        Me.cmdWriteDisc.BackColor = System.Drawing.SystemColors.Control
        Me.cmdWriteDisc.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdWriteDisc.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdWriteDisc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdWriteDisc.Location = New System.Drawing.Point(117, 306)
        Me.cmdWriteDisc.Name = "cmdWriteDisc"
        Me.cmdWriteDisc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdWriteDisc.Size = New System.Drawing.Size(105, 25)
        Me.cmdWriteDisc.TabIndex = 9
        Me.cmdWriteDisc.Text = "&Write Disc"
        Me.cmdWriteDisc.UseVisualStyleBackColor = False
        '
        'cboDevices
        '
        Me.cboDevices.BackColor = System.Drawing.SystemColors.Window
        Me.cboDevices.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboDevices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDevices.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDevices.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboDevices.Location = New System.Drawing.Point(43, 5)
        Me.cboDevices.Name = "cboDevices"
        Me.cboDevices.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboDevices.Size = New System.Drawing.Size(276, 22)
        Me.cboDevices.TabIndex = 2
        '
        'cboWriteSpeed
        '
        Me.cboWriteSpeed.BackColor = System.Drawing.SystemColors.Window
        Me.cboWriteSpeed.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboWriteSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWriteSpeed.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboWriteSpeed.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboWriteSpeed.Location = New System.Drawing.Point(400, 5)
        Me.cboWriteSpeed.Name = "cboWriteSpeed"
        Me.cboWriteSpeed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboWriteSpeed.Size = New System.Drawing.Size(81, 22)
        Me.cboWriteSpeed.TabIndex = 0
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.chkDiscAtOnce)
        Me.Frame1.Controls.Add(Me.chkUseBufferProtect)
        Me.Frame1.Controls.Add(Me.chkTestMode)
        Me.Frame1.Controls.Add(Me.chkCacheImage)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(308, 229)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(175, 104)
        Me.Frame1.TabIndex = 11
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Write Options"
        '
        'chkDiscAtOnce
        '
        Me.chkDiscAtOnce.BackColor = System.Drawing.SystemColors.Control
        Me.chkDiscAtOnce.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDiscAtOnce.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDiscAtOnce.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDiscAtOnce.Location = New System.Drawing.Point(11, 80)
        Me.chkDiscAtOnce.Name = "chkDiscAtOnce"
        Me.chkDiscAtOnce.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDiscAtOnce.Size = New System.Drawing.Size(135, 16)
        Me.chkDiscAtOnce.TabIndex = 15
        Me.chkDiscAtOnce.Text = "Disc-at-Once"
        Me.chkDiscAtOnce.UseVisualStyleBackColor = False
        '
        'chkUseBufferProtect
        '
        Me.chkUseBufferProtect.BackColor = System.Drawing.SystemColors.Control
        Me.chkUseBufferProtect.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkUseBufferProtect.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseBufferProtect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUseBufferProtect.Location = New System.Drawing.Point(11, 60)
        Me.chkUseBufferProtect.Name = "chkUseBufferProtect"
        Me.chkUseBufferProtect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkUseBufferProtect.Size = New System.Drawing.Size(135, 16)
        Me.chkUseBufferProtect.TabIndex = 14
        Me.chkUseBufferProtect.Text = "Use Buffer Protection"
        Me.chkUseBufferProtect.UseVisualStyleBackColor = False
        '
        'chkTestMode
        '
        Me.chkTestMode.BackColor = System.Drawing.SystemColors.Control
        Me.chkTestMode.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkTestMode.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTestMode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkTestMode.Location = New System.Drawing.Point(11, 39)
        Me.chkTestMode.Name = "chkTestMode"
        Me.chkTestMode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkTestMode.Size = New System.Drawing.Size(135, 16)
        Me.chkTestMode.TabIndex = 13
        Me.chkTestMode.Text = "Test Mode "
        Me.chkTestMode.UseVisualStyleBackColor = False
        '
        'chkCacheImage
        '
        Me.chkCacheImage.BackColor = System.Drawing.SystemColors.Control
        Me.chkCacheImage.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkCacheImage.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCacheImage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCacheImage.Location = New System.Drawing.Point(11, 20)
        Me.chkCacheImage.Name = "chkCacheImage"
        Me.chkCacheImage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkCacheImage.Size = New System.Drawing.Size(135, 16)
        Me.chkCacheImage.TabIndex = 12
        Me.chkCacheImage.Text = "Cach files locally"
        Me.chkCacheImage.UseVisualStyleBackColor = False
        '
        'lblTrackWritten
        '
        Me.lblTrackWritten.BackColor = System.Drawing.SystemColors.Control
        Me.lblTrackWritten.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTrackWritten.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTrackWritten.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTrackWritten.Location = New System.Drawing.Point(8, 217)
        Me.lblTrackWritten.Name = "lblTrackWritten"
        Me.lblTrackWritten.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTrackWritten.Size = New System.Drawing.Size(123, 19)
        Me.lblTrackWritten.TabIndex = 7
        Me.lblTrackWritten.Text = "Track Written"
        '
        'lblTotalWritten
        '
        Me.lblTotalWritten.BackColor = System.Drawing.SystemColors.Control
        Me.lblTotalWritten.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTotalWritten.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalWritten.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTotalWritten.Location = New System.Drawing.Point(8, 261)
        Me.lblTotalWritten.Name = "lblTotalWritten"
        Me.lblTotalWritten.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTotalWritten.Size = New System.Drawing.Size(123, 19)
        Me.lblTotalWritten.TabIndex = 6
        Me.lblTotalWritten.Text = "Total Written"
        '
        'lblDevice
        '
        Me.lblDevice.BackColor = System.Drawing.SystemColors.Control
        Me.lblDevice.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDevice.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDevice.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDevice.Location = New System.Drawing.Point(-2, 7)
        Me.lblDevice.Name = "lblDevice"
        Me.lblDevice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDevice.Size = New System.Drawing.Size(47, 15)
        Me.lblDevice.TabIndex = 3
        Me.lblDevice.Text = "Device:"
        Me.lblDevice.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblWriteSpeed
        '
        Me.lblWriteSpeed.BackColor = System.Drawing.SystemColors.Control
        Me.lblWriteSpeed.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWriteSpeed.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWriteSpeed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWriteSpeed.Location = New System.Drawing.Point(318, 7)
        Me.lblWriteSpeed.Name = "lblWriteSpeed"
        Me.lblWriteSpeed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWriteSpeed.Size = New System.Drawing.Size(79, 17)
        Me.lblWriteSpeed.TabIndex = 1
        Me.lblWriteSpeed.Text = "Write Speed"
        Me.lblWriteSpeed.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuDevice, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileClear, Me.mnuFileRemove, Me.mnuFileSep2, Me.mnuFileExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuFileClear
        '
        Me.mnuFileClear.Index = 0
        Me.mnuFileClear.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.mnuFileClear.Text = "Clear Tracks"
        '
        'mnuFileRemove
        '
        Me.mnuFileRemove.Index = 1
        Me.mnuFileRemove.Text = "Remove Track"
        '
        'mnuFileSep2
        '
        Me.mnuFileSep2.Index = 2
        Me.mnuFileSep2.Text = "-"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = 3
        Me.mnuFileExit.Shortcut = System.Windows.Forms.Shortcut.CtrlX
        Me.mnuFileExit.Text = "Exit"
        '
        'mnuDevice
        '
        Me.mnuDevice.Index = 1
        Me.mnuDevice.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDeviceEject, Me.mnuDeviceCloseTray})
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
        'lblImageFileTitle
        '
        Me.lblImageFileTitle.BackColor = System.Drawing.SystemColors.Control
        Me.lblImageFileTitle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblImageFileTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblImageFileTitle.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImageFileTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblImageFileTitle.Location = New System.Drawing.Point(2, 32)
        Me.lblImageFileTitle.Name = "lblImageFileTitle"
        Me.lblImageFileTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblImageFileTitle.Size = New System.Drawing.Size(485, 18)
        Me.lblImageFileTitle.TabIndex = 19
        Me.lblImageFileTitle.Text = "Audio Tracks - Drag and Drop .wav, .mp3, or .wma  Files"
        '
        'lvwAudioTracks
        '
        Me.lvwAudioTracks.AllowDrop = True
        Me.lvwAudioTracks.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colTrack, Me.colFileName, Me.colType, Me.colTime})
        Me.lvwAudioTracks.FullRowSelect = True
        Me.lvwAudioTracks.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwAudioTracks.HideSelection = False
        Me.lvwAudioTracks.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1})
        Me.lvwAudioTracks.Location = New System.Drawing.Point(2, 54)
        Me.lvwAudioTracks.Name = "lvwAudioTracks"
        Me.lvwAudioTracks.Size = New System.Drawing.Size(485, 152)
        Me.lvwAudioTracks.TabIndex = 20
        Me.lvwAudioTracks.UseCompatibleStateImageBehavior = False
        Me.lvwAudioTracks.View = System.Windows.Forms.View.Details
        '
        'colTrack
        '
        Me.colTrack.Text = "Track"
        '
        'colFileName
        '
        Me.colFileName.Text = "File Name"
        Me.colFileName.Width = 260
        '
        'colType
        '
        Me.colType.Text = "Type"
        Me.colType.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'colTime
        '
        Me.colTime.Text = "Time"
        Me.colTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colTime.Width = 80
        '
        'sbrStatus
        '
        Me.sbrStatus.Location = New System.Drawing.Point(0, 338)
        Me.sbrStatus.Name = "sbrStatus"
        Me.sbrStatus.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbrPanel1, Me.sbrPanel2})
        Me.sbrStatus.ShowPanels = True
        Me.sbrStatus.Size = New System.Drawing.Size(494, 24)
        Me.sbrStatus.TabIndex = 21
        Me.sbrStatus.Text = "StatusBar1"
        '
        'sbrPanel1
        '
        Me.sbrPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.sbrPanel1.Name = "sbrPanel1"
        Me.sbrPanel1.Width = 258
        '
        'sbrPanel2
        '
        Me.sbrPanel2.Name = "sbrPanel2"
        Me.sbrPanel2.Width = 220
        '
        'prgTotal
        '
        Me.prgTotal.Location = New System.Drawing.Point(8, 280)
        Me.prgTotal.Name = "prgTotal"
        Me.prgTotal.Size = New System.Drawing.Size(288, 16)
        Me.prgTotal.TabIndex = 22
        '
        'prgTrack
        '
        Me.prgTrack.Location = New System.Drawing.Point(8, 238)
        Me.prgTrack.Name = "prgTrack"
        Me.prgTrack.Size = New System.Drawing.Size(288, 16)
        Me.prgTrack.TabIndex = 23
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(494, 362)
        Me.Controls.Add(Me.prgTrack)
        Me.Controls.Add(Me.prgTotal)
        Me.Controls.Add(Me.sbrStatus)
        Me.Controls.Add(Me.lvwAudioTracks)
        Me.Controls.Add(Me.lblImageFileTitle)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdWriteDisc)
        Me.Controls.Add(Me.cboDevices)
        Me.Controls.Add(Me.cboWriteSpeed)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.lblTrackWritten)
        Me.Controls.Add(Me.lblTotalWritten)
        Me.Controls.Add(Me.lblDevice)
        Me.Controls.Add(Me.lblWriteSpeed)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(10, 29)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "frmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "AudioWriter"
        Me.Frame1.ResumeLayout(False)
        CType(Me.sbrPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbrPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

	End Sub
#End Region 
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdWriteDisc As System.Windows.Forms.Button
    Public WithEvents cboDevices As System.Windows.Forms.ComboBox
    Public WithEvents cboWriteSpeed As System.Windows.Forms.ComboBox
    Public WithEvents chkDiscAtOnce As System.Windows.Forms.CheckBox
    Public WithEvents chkUseBufferProtect As System.Windows.Forms.CheckBox
    Public WithEvents chkTestMode As System.Windows.Forms.CheckBox
    Public WithEvents chkCacheImage As System.Windows.Forms.CheckBox
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents lblTrackWritten As System.Windows.Forms.Label
    Public WithEvents lblTotalWritten As System.Windows.Forms.Label
    Public WithEvents lblDevice As System.Windows.Forms.Label
    Public WithEvents lblWriteSpeed As System.Windows.Forms.Label
    Public WithEvents mnuFileClear As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileRemove As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileSep2 As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileExit As System.Windows.Forms.MenuItem
    Public WithEvents mnuFile As System.Windows.Forms.MenuItem
    Public WithEvents mnuDeviceEject As System.Windows.Forms.MenuItem
    Public WithEvents mnuDeviceCloseTray As System.Windows.Forms.MenuItem
    Public WithEvents mnuDevice As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelpAbout As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Public MainMenu1 As System.Windows.Forms.MainMenu
    Public WithEvents lblImageFileTitle As System.Windows.Forms.Label
    Friend WithEvents lvwAudioTracks As System.Windows.Forms.ListView
    Friend WithEvents sbrStatus As System.Windows.Forms.StatusBar
    Friend WithEvents sbrPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbrPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents prgTotal As System.Windows.Forms.ProgressBar
    Friend WithEvents prgTrack As System.Windows.Forms.ProgressBar
    Friend WithEvents colTrack As System.Windows.Forms.ColumnHeader
    Friend WithEvents colType As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents colFileName As System.Windows.Forms.ColumnHeader

End Class
