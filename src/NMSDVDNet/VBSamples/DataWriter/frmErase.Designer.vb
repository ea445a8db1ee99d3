Namespace NMSDVDNet.VBSamples.DataWriter
Partial Class frmErase
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.chkQuikErase = New System.Windows.Forms.CheckBox()
		Me.cmdErase = New System.Windows.Forms.Button()
		Me.lblStatus = New System.Windows.Forms.Label()
		Me.lblEraseMsg = New System.Windows.Forms.Label()
		Me.prgErase = New System.Windows.Forms.ProgressBar()
		Me.SuspendLayout()
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Location = New System.Drawing.Point(271, 35)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(81, 25)
		Me.cmdCancel.TabIndex = 4
		Me.cmdCancel.Text = "&Cancel"
		Me.chkQuikErase.BackColor = System.Drawing.SystemColors.Control
		Me.chkQuikErase.Checked = True
		Me.chkQuikErase.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkQuikErase.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkQuikErase.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkQuikErase.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkQuikErase.Location = New System.Drawing.Point(20, 12)
		Me.chkQuikErase.Name = "chkQuikErase"
		Me.chkQuikErase.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkQuikErase.Size = New System.Drawing.Size(144, 15)
		Me.chkQuikErase.TabIndex = 1
		Me.chkQuikErase.Text = "Perform Quick Erase"
		Me.cmdErase.BackColor = System.Drawing.SystemColors.Control
		Me.cmdErase.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdErase.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdErase.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdErase.Location = New System.Drawing.Point(271, 5)
		Me.cmdErase.Name = "cmdErase"
		Me.cmdErase.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdErase.Size = New System.Drawing.Size(81, 25)
		Me.cmdErase.TabIndex = 0
		Me.cmdErase.Text = "&Erase"
		Me.lblStatus.BackColor = System.Drawing.SystemColors.Control
		Me.lblStatus.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStatus.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStatus.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblStatus.Location = New System.Drawing.Point(87, 105)
		Me.lblStatus.Name = "lblStatus"
		Me.lblStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStatus.Size = New System.Drawing.Size(214, 16)
		Me.lblStatus.TabIndex = 3
		Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.lblEraseMsg.BackColor = System.Drawing.SystemColors.Control
		Me.lblEraseMsg.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblEraseMsg.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblEraseMsg.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblEraseMsg.Location = New System.Drawing.Point(19, 33)
		Me.lblEraseMsg.Name = "lblEraseMsg"
		Me.lblEraseMsg.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblEraseMsg.Size = New System.Drawing.Size(235, 64)
		Me.lblEraseMsg.TabIndex = 2
		Me.lblEraseMsg.Text = "NOTE: If not performing a quick erase, it could take several minutes to complete" & "ly erase the disc. This operation cannot be cancelled. A quick erase will erase " & "the table of contents, but not the actual data."
		Me.prgErase.Location = New System.Drawing.Point(8, 136)
		Me.prgErase.Name = "prgErase"
		Me.prgErase.Size = New System.Drawing.Size(352, 24)
		Me.prgErase.TabIndex = 6
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(366, 166)
		Me.Controls.Add(prgErase)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(chkQuikErase)
		Me.Controls.Add(cmdErase)
		Me.Controls.Add(lblStatus)
		Me.Controls.Add(lblEraseMsg)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(184, 250)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmErase"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Erase Re-Writable CD/DVD"
		Me.ResumeLayout(False)
	End Sub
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
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents chkQuikErase As System.Windows.Forms.CheckBox
	Public WithEvents cmdErase As System.Windows.Forms.Button
	Public WithEvents lblStatus As System.Windows.Forms.Label
	Public WithEvents lblEraseMsg As System.Windows.Forms.Label
	Friend WithEvents prgErase As System.Windows.Forms.ProgressBar
#End Region
End Class
End Namespace
