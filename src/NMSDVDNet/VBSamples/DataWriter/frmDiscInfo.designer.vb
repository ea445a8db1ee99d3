Imports System.ComponentModel
Imports System.Windows.Forms

Namespace NMSDVDNet.VBSamples.DataWriter
Partial Class frmDiscInfo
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents lblDiscContent As System.Windows.Forms.Label
    Public WithEvents lblValuePhysicalUsedSpace As System.Windows.Forms.Label
    Public WithEvents lblFreeSpace As System.Windows.Forms.Label
    Public WithEvents lblDiscStatus As System.Windows.Forms.Label
    Public WithEvents lblUsedSpace As System.Windows.Forms.Label
    Public WithEvents lblCapacity As System.Windows.Forms.Label
    Public WithEvents lblValueDiscStatus As System.Windows.Forms.Label
    Public WithEvents lblValuePhysicalFreeSpace As System.Windows.Forms.Label
    Public WithEvents lblValueCDDiscType As System.Windows.Forms.Label
    Public WithEvents lblValueLastSessionStatus As System.Windows.Forms.Label
    Public WithEvents lblValueSessions As System.Windows.Forms.Label
    Public WithEvents lblValuePhysicalCapacity As System.Windows.Forms.Label
    Public WithEvents lblCDDiscType As System.Windows.Forms.Label
    Public WithEvents lblSessionStatus As System.Windows.Forms.Label
    Public WithEvents lblSessions As System.Windows.Forms.Label
    Public WithEvents lblMediaType As System.Windows.Forms.Label
    Public WithEvents lblValueMediaType As System.Windows.Forms.Label
    Public WithEvents lblValueLogicalCapacity As System.Windows.Forms.Label
    Public WithEvents lblValueLogicalUsedSpace As System.Windows.Forms.Label
    Public WithEvents lblValueLogicalFreeSpace As System.Windows.Forms.Label
    Public WithEvents lblPhysical As System.Windows.Forms.Label
    Public WithEvents lblLogical As System.Windows.Forms.Label
    Public WithEvents lblValueIsOpen As System.Windows.Forms.Label
    Public WithEvents lblIsOpen As System.Windows.Forms.Label
    Friend WithEvents tvwDiscContent As System.Windows.Forms.TreeView
#End Region 
    
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdOK = New System.Windows.Forms.Button
        Me.lblDiscContent = New System.Windows.Forms.Label
        Me.lblValuePhysicalUsedSpace = New System.Windows.Forms.Label
        Me.lblFreeSpace = New System.Windows.Forms.Label
        Me.lblDiscStatus = New System.Windows.Forms.Label
        Me.lblUsedSpace = New System.Windows.Forms.Label
        Me.lblCapacity = New System.Windows.Forms.Label
        Me.lblValueDiscStatus = New System.Windows.Forms.Label
        Me.lblValuePhysicalFreeSpace = New System.Windows.Forms.Label
        Me.lblValueCDDiscType = New System.Windows.Forms.Label
        Me.lblValueLastSessionStatus = New System.Windows.Forms.Label
        Me.lblValueSessions = New System.Windows.Forms.Label
        Me.lblValuePhysicalCapacity = New System.Windows.Forms.Label
        Me.lblCDDiscType = New System.Windows.Forms.Label
        Me.lblSessionStatus = New System.Windows.Forms.Label
        Me.lblSessions = New System.Windows.Forms.Label
        Me.lblMediaType = New System.Windows.Forms.Label
        Me.lblValueMediaType = New System.Windows.Forms.Label
        Me.lblValueLogicalCapacity = New System.Windows.Forms.Label
        Me.lblValueLogicalUsedSpace = New System.Windows.Forms.Label
        Me.lblValueLogicalFreeSpace = New System.Windows.Forms.Label
        Me.lblPhysical = New System.Windows.Forms.Label
        Me.lblLogical = New System.Windows.Forms.Label
        Me.lblValueIsOpen = New System.Windows.Forms.Label
        Me.lblIsOpen = New System.Windows.Forms.Label
        Me.tvwDiscContent = New System.Windows.Forms.TreeView
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(179, 324)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(86, 25)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        '
        'lblDiscContent
        '
        Me.lblDiscContent.BackColor = System.Drawing.SystemColors.Control
        Me.lblDiscContent.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDiscContent.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDiscContent.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDiscContent.Location = New System.Drawing.Point(9, 144)
        Me.lblDiscContent.Name = "lblDiscContent"
        Me.lblDiscContent.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDiscContent.Size = New System.Drawing.Size(137, 17)
        Me.lblDiscContent.TabIndex = 25
        Me.lblDiscContent.Text = "Disc Content:"
        '
        'lblValuePhysicalUsedSpace
        '
        Me.lblValuePhysicalUsedSpace.BackColor = System.Drawing.SystemColors.Control
        Me.lblValuePhysicalUsedSpace.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblValuePhysicalUsedSpace.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValuePhysicalUsedSpace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblValuePhysicalUsedSpace.Location = New System.Drawing.Point(88, 104)
        Me.lblValuePhysicalUsedSpace.Name = "lblValuePhysicalUsedSpace"
        Me.lblValuePhysicalUsedSpace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblValuePhysicalUsedSpace.Size = New System.Drawing.Size(192, 16)
        Me.lblValuePhysicalUsedSpace.TabIndex = 24
        Me.lblValuePhysicalUsedSpace.Text = "N/A"
        Me.lblValuePhysicalUsedSpace.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblFreeSpace
        '
        Me.lblFreeSpace.BackColor = System.Drawing.SystemColors.Control
        Me.lblFreeSpace.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFreeSpace.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFreeSpace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFreeSpace.Location = New System.Drawing.Point(0, 88)
        Me.lblFreeSpace.Name = "lblFreeSpace"
        Me.lblFreeSpace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFreeSpace.Size = New System.Drawing.Size(74, 16)
        Me.lblFreeSpace.TabIndex = 23
        Me.lblFreeSpace.Text = "Free Space:"
        Me.lblFreeSpace.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDiscStatus
        '
        Me.lblDiscStatus.BackColor = System.Drawing.SystemColors.Control
        Me.lblDiscStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDiscStatus.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDiscStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDiscStatus.Location = New System.Drawing.Point(2, 24)
        Me.lblDiscStatus.Name = "lblDiscStatus"
        Me.lblDiscStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDiscStatus.Size = New System.Drawing.Size(74, 16)
        Me.lblDiscStatus.TabIndex = 22
        Me.lblDiscStatus.Text = "Disc Status:"
        Me.lblDiscStatus.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblUsedSpace
        '
        Me.lblUsedSpace.BackColor = System.Drawing.SystemColors.Control
        Me.lblUsedSpace.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUsedSpace.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUsedSpace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUsedSpace.Location = New System.Drawing.Point(0, 104)
        Me.lblUsedSpace.Name = "lblUsedSpace"
        Me.lblUsedSpace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUsedSpace.Size = New System.Drawing.Size(74, 16)
        Me.lblUsedSpace.TabIndex = 21
        Me.lblUsedSpace.Text = "Used Space:"
        Me.lblUsedSpace.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCapacity
        '
        Me.lblCapacity.BackColor = System.Drawing.SystemColors.Control
        Me.lblCapacity.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCapacity.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCapacity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCapacity.Location = New System.Drawing.Point(0, 120)
        Me.lblCapacity.Name = "lblCapacity"
        Me.lblCapacity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCapacity.Size = New System.Drawing.Size(74, 16)
        Me.lblCapacity.TabIndex = 20
        Me.lblCapacity.Text = "Capacity:"
        Me.lblCapacity.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblValueDiscStatus
        '
        Me.lblValueDiscStatus.BackColor = System.Drawing.SystemColors.Control
        Me.lblValueDiscStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblValueDiscStatus.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValueDiscStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblValueDiscStatus.Location = New System.Drawing.Point(83, 24)
        Me.lblValueDiscStatus.Name = "lblValueDiscStatus"
        Me.lblValueDiscStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblValueDiscStatus.Size = New System.Drawing.Size(101, 16)
        Me.lblValueDiscStatus.TabIndex = 19
        Me.lblValueDiscStatus.Text = "N/A"
        '
        'lblValuePhysicalFreeSpace
        '
        Me.lblValuePhysicalFreeSpace.BackColor = System.Drawing.SystemColors.Control
        Me.lblValuePhysicalFreeSpace.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblValuePhysicalFreeSpace.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValuePhysicalFreeSpace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblValuePhysicalFreeSpace.Location = New System.Drawing.Point(88, 88)
        Me.lblValuePhysicalFreeSpace.Name = "lblValuePhysicalFreeSpace"
        Me.lblValuePhysicalFreeSpace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblValuePhysicalFreeSpace.Size = New System.Drawing.Size(192, 16)
        Me.lblValuePhysicalFreeSpace.TabIndex = 18
        Me.lblValuePhysicalFreeSpace.Text = "N/A"
        Me.lblValuePhysicalFreeSpace.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblValueCDDiscType
        '
        Me.lblValueCDDiscType.BackColor = System.Drawing.SystemColors.Control
        Me.lblValueCDDiscType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblValueCDDiscType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValueCDDiscType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblValueCDDiscType.Location = New System.Drawing.Point(328, 40)
        Me.lblValueCDDiscType.Name = "lblValueCDDiscType"
        Me.lblValueCDDiscType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblValueCDDiscType.Size = New System.Drawing.Size(121, 16)
        Me.lblValueCDDiscType.TabIndex = 17
        Me.lblValueCDDiscType.Text = "N/A"
        '
        'lblValueLastSessionStatus
        '
        Me.lblValueLastSessionStatus.BackColor = System.Drawing.SystemColors.Control
        Me.lblValueLastSessionStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblValueLastSessionStatus.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValueLastSessionStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblValueLastSessionStatus.Location = New System.Drawing.Point(328, 24)
        Me.lblValueLastSessionStatus.Name = "lblValueLastSessionStatus"
        Me.lblValueLastSessionStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblValueLastSessionStatus.Size = New System.Drawing.Size(121, 16)
        Me.lblValueLastSessionStatus.TabIndex = 16
        Me.lblValueLastSessionStatus.Text = "N/A"
        '
        'lblValueSessions
        '
        Me.lblValueSessions.BackColor = System.Drawing.SystemColors.Control
        Me.lblValueSessions.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblValueSessions.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValueSessions.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblValueSessions.Location = New System.Drawing.Point(328, 8)
        Me.lblValueSessions.Name = "lblValueSessions"
        Me.lblValueSessions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblValueSessions.Size = New System.Drawing.Size(121, 16)
        Me.lblValueSessions.TabIndex = 15
        Me.lblValueSessions.Text = "N/A"
        '
        'lblValuePhysicalCapacity
        '
        Me.lblValuePhysicalCapacity.BackColor = System.Drawing.SystemColors.Control
        Me.lblValuePhysicalCapacity.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblValuePhysicalCapacity.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValuePhysicalCapacity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblValuePhysicalCapacity.Location = New System.Drawing.Point(88, 120)
        Me.lblValuePhysicalCapacity.Name = "lblValuePhysicalCapacity"
        Me.lblValuePhysicalCapacity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblValuePhysicalCapacity.Size = New System.Drawing.Size(192, 16)
        Me.lblValuePhysicalCapacity.TabIndex = 14
        Me.lblValuePhysicalCapacity.Text = "N/A"
        Me.lblValuePhysicalCapacity.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCDDiscType
        '
        Me.lblCDDiscType.BackColor = System.Drawing.SystemColors.Control
        Me.lblCDDiscType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCDDiscType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCDDiscType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCDDiscType.Location = New System.Drawing.Point(193, 40)
        Me.lblCDDiscType.Name = "lblCDDiscType"
        Me.lblCDDiscType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCDDiscType.Size = New System.Drawing.Size(127, 16)
        Me.lblCDDiscType.TabIndex = 13
        Me.lblCDDiscType.Text = "CD Disc Type:"
        Me.lblCDDiscType.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSessionStatus
        '
        Me.lblSessionStatus.BackColor = System.Drawing.SystemColors.Control
        Me.lblSessionStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSessionStatus.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSessionStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSessionStatus.Location = New System.Drawing.Point(196, 24)
        Me.lblSessionStatus.Name = "lblSessionStatus"
        Me.lblSessionStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSessionStatus.Size = New System.Drawing.Size(124, 16)
        Me.lblSessionStatus.TabIndex = 12
        Me.lblSessionStatus.Text = "Last Session Status:"
        Me.lblSessionStatus.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSessions
        '
        Me.lblSessions.BackColor = System.Drawing.SystemColors.Control
        Me.lblSessions.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSessions.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSessions.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSessions.Location = New System.Drawing.Point(196, 8)
        Me.lblSessions.Name = "lblSessions"
        Me.lblSessions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSessions.Size = New System.Drawing.Size(124, 16)
        Me.lblSessions.TabIndex = 11
        Me.lblSessions.Text = "Number of Sessions:"
        Me.lblSessions.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblMediaType
        '
        Me.lblMediaType.BackColor = System.Drawing.SystemColors.Control
        Me.lblMediaType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMediaType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMediaType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMediaType.Location = New System.Drawing.Point(3, 8)
        Me.lblMediaType.Name = "lblMediaType"
        Me.lblMediaType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMediaType.Size = New System.Drawing.Size(74, 16)
        Me.lblMediaType.TabIndex = 10
        Me.lblMediaType.Text = "Media Type:"
        Me.lblMediaType.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblValueMediaType
        '
        Me.lblValueMediaType.BackColor = System.Drawing.SystemColors.Control
        Me.lblValueMediaType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblValueMediaType.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValueMediaType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblValueMediaType.Location = New System.Drawing.Point(83, 8)
        Me.lblValueMediaType.Name = "lblValueMediaType"
        Me.lblValueMediaType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblValueMediaType.Size = New System.Drawing.Size(101, 16)
        Me.lblValueMediaType.TabIndex = 9
        Me.lblValueMediaType.Text = "N/A"
        '
        'lblValueLogicalCapacity
        '
        Me.lblValueLogicalCapacity.BackColor = System.Drawing.SystemColors.Control
        Me.lblValueLogicalCapacity.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblValueLogicalCapacity.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValueLogicalCapacity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblValueLogicalCapacity.Location = New System.Drawing.Point(262, 120)
        Me.lblValueLogicalCapacity.Name = "lblValueLogicalCapacity"
        Me.lblValueLogicalCapacity.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblValueLogicalCapacity.Size = New System.Drawing.Size(194, 16)
        Me.lblValueLogicalCapacity.TabIndex = 8
        Me.lblValueLogicalCapacity.Text = "N/A"
        Me.lblValueLogicalCapacity.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblValueLogicalUsedSpace
        '
        Me.lblValueLogicalUsedSpace.BackColor = System.Drawing.SystemColors.Control
        Me.lblValueLogicalUsedSpace.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblValueLogicalUsedSpace.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValueLogicalUsedSpace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblValueLogicalUsedSpace.Location = New System.Drawing.Point(262, 104)
        Me.lblValueLogicalUsedSpace.Name = "lblValueLogicalUsedSpace"
        Me.lblValueLogicalUsedSpace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblValueLogicalUsedSpace.Size = New System.Drawing.Size(194, 16)
        Me.lblValueLogicalUsedSpace.TabIndex = 7
        Me.lblValueLogicalUsedSpace.Text = "N/A"
        Me.lblValueLogicalUsedSpace.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblValueLogicalFreeSpace
        '
        Me.lblValueLogicalFreeSpace.BackColor = System.Drawing.SystemColors.Control
        Me.lblValueLogicalFreeSpace.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblValueLogicalFreeSpace.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValueLogicalFreeSpace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblValueLogicalFreeSpace.Location = New System.Drawing.Point(262, 88)
        Me.lblValueLogicalFreeSpace.Name = "lblValueLogicalFreeSpace"
        Me.lblValueLogicalFreeSpace.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblValueLogicalFreeSpace.Size = New System.Drawing.Size(194, 16)
        Me.lblValueLogicalFreeSpace.TabIndex = 6
        Me.lblValueLogicalFreeSpace.Text = "N/A"
        Me.lblValueLogicalFreeSpace.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblPhysical
        '
        Me.lblPhysical.BackColor = System.Drawing.SystemColors.Control
        Me.lblPhysical.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPhysical.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPhysical.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPhysical.Location = New System.Drawing.Point(89, 72)
        Me.lblPhysical.Name = "lblPhysical"
        Me.lblPhysical.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPhysical.Size = New System.Drawing.Size(158, 17)
        Me.lblPhysical.TabIndex = 5
        Me.lblPhysical.Text = "Physical:"
        '
        'lblLogical
        '
        Me.lblLogical.BackColor = System.Drawing.SystemColors.Control
        Me.lblLogical.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLogical.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogical.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLogical.Location = New System.Drawing.Point(296, 72)
        Me.lblLogical.Name = "lblLogical"
        Me.lblLogical.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLogical.Size = New System.Drawing.Size(158, 17)
        Me.lblLogical.TabIndex = 4
        Me.lblLogical.Text = "Logical:"
        '
        'lblValueIsOpen
        '
        Me.lblValueIsOpen.BackColor = System.Drawing.SystemColors.Control
        Me.lblValueIsOpen.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblValueIsOpen.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValueIsOpen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblValueIsOpen.Location = New System.Drawing.Point(83, 40)
        Me.lblValueIsOpen.Name = "lblValueIsOpen"
        Me.lblValueIsOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblValueIsOpen.Size = New System.Drawing.Size(101, 16)
        Me.lblValueIsOpen.TabIndex = 3
        Me.lblValueIsOpen.Text = "N/A"
        '
        'lblIsOpen
        '
        Me.lblIsOpen.BackColor = System.Drawing.SystemColors.Control
        Me.lblIsOpen.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblIsOpen.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIsOpen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblIsOpen.Location = New System.Drawing.Point(0, 40)
        Me.lblIsOpen.Name = "lblIsOpen"
        Me.lblIsOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblIsOpen.Size = New System.Drawing.Size(74, 16)
        Me.lblIsOpen.TabIndex = 2
        Me.lblIsOpen.Text = "Open:"
        Me.lblIsOpen.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tvwDiscContent
        '
        Me.tvwDiscContent.ImageIndex = -1
        Me.tvwDiscContent.Location = New System.Drawing.Point(8, 168)
        Me.tvwDiscContent.Name = "tvwDiscContent"
        Me.tvwDiscContent.SelectedImageIndex = -1
        Me.tvwDiscContent.Size = New System.Drawing.Size(458, 144)
        Me.tvwDiscContent.TabIndex = 29
        '
        'frmDiscInfo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(474, 352)
        Me.Controls.Add(Me.tvwDiscContent)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblDiscContent)
        Me.Controls.Add(Me.lblValuePhysicalUsedSpace)
        Me.Controls.Add(Me.lblFreeSpace)
        Me.Controls.Add(Me.lblDiscStatus)
        Me.Controls.Add(Me.lblUsedSpace)
        Me.Controls.Add(Me.lblCapacity)
        Me.Controls.Add(Me.lblValueDiscStatus)
        Me.Controls.Add(Me.lblValuePhysicalFreeSpace)
        Me.Controls.Add(Me.lblValueCDDiscType)
        Me.Controls.Add(Me.lblValueLastSessionStatus)
        Me.Controls.Add(Me.lblValueSessions)
        Me.Controls.Add(Me.lblValuePhysicalCapacity)
        Me.Controls.Add(Me.lblCDDiscType)
        Me.Controls.Add(Me.lblSessionStatus)
        Me.Controls.Add(Me.lblSessions)
        Me.Controls.Add(Me.lblMediaType)
        Me.Controls.Add(Me.lblValueMediaType)
        Me.Controls.Add(Me.lblValueLogicalCapacity)
        Me.Controls.Add(Me.lblValueLogicalUsedSpace)
        Me.Controls.Add(Me.lblValueLogicalFreeSpace)
        Me.Controls.Add(Me.lblPhysical)
        Me.Controls.Add(Me.lblLogical)
        Me.Controls.Add(Me.lblValueIsOpen)
        Me.Controls.Add(Me.lblIsOpen)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(288, 150)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDiscInfo"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Disc Information"
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
