' Shows the writer drives reported by a DVD engine and describes the disc in the chosen drive: its
' status, CD type, media type, last session, session count, open flag, block counts and a tree of
' sessions and tracks. The form's Load event creates and initializes the engine, then fills the
' device combo. Setting the combo's selection raises SelectedIndexChanged, which stores the chosen
' device in mobjDevice and calls PopulateDiscInfo. PopulateDiscInfo ends by calling
' PopulateTrackInfo, and the Refresh button runs the same path again. The Device menu handlers act
' on mobjDevice.
Imports System.Reflection
Imports SelviTor.NMSDVDNet

Namespace NMSDVDNet.VBSamples.DiscInfo
Friend Class frmMain
	Inherits System.Windows.Forms.Form

	Dim mblnLoadingform As Boolean
	''' <summary>
	''' Set only when a combo entry is selected. With no writers listed it stays Nothing, and
	''' Refresh and the device menu actions then do nothing.
	''' </summary>
	Dim mobjDevice As IDevice
	''' <summary>
	''' Created in the Load handler, which must run before the combo and selection handlers, since
	''' both read devices through it.
	''' </summary>
	Dim mobjDVDEngine As DVDEngine
	
	''' <summary>
	''' Lists only writer drives, each paired with its engine device index, so a combo position and
	''' a device index can differ. For example, if device 0 is a reader and device 1 a writer, combo
	''' entry 0 holds Value 1.
	''' </summary>
	Private Sub LoadDeviceCombo()
		
		Dim objItem As ValuePair
		
		Dim objDevice As IDevice
        Dim i As Short
		
		cboDevices.Items.Clear()
		
		' With a device count of zero the loop body never runs, and the message below is shown.
		For i = 0 To mobjDVDEngine.GetDeviceCount() - 1
			
			objDevice = mobjDVDEngine.GetDevice(i)
			
			If objDevice.IsWriter() = True Then
				objItem = New ValuePair(objDevice.GetDeviceString, i)
				cboDevices.Items.Add(objItem)
			End If
			
		Next i
		
		If cboDevices.Items.Count > 0 Then
			' After Clear the selection is -1, so setting it to 0 raises SelectedIndexChanged, and
			' that handler loads the first writer's disc details.
			cboDevices.SelectedIndex = 0
		Else
			MsgBox("There are no compatible devices reported." & vbCrLf & "Some older devices are not currently supported.", MsgBoxStyle.Information + MsgBoxStyle.OKOnly, Assembly.GetExecutingAssembly.GetName.Name)
		End If
		
	End Sub
	
	''' <summary>
	''' Refreshes the device before reading its disc info, fills every label, then rebuilds the
	''' track tree. Returns at once when no device is selected.
	''' </summary>
	Private Sub PopulateDiscInfo()
		
		Dim objDiscInfo As IDiscInfo
        Dim u32Ret As UInteger = 0
        Dim u64Ret As ULong = 0
		
		If mobjDevice Is Nothing Then Exit Sub
		mobjDevice.Refresh(True)
		objDiscInfo = mobjDevice.GetDiscInfo
		
		Select Case objDiscInfo.GetDiscStatus
			
			Case IDiscInfo.eDiscStatus.NMS_DISC_STATUS_BLANK_DISC
				lblValueDiscStatus.Text = "Empty Disc."
				
			Case IDiscInfo.eDiscStatus.NMS_DISC_STATUS_INCOMPLETE
				lblValueDiscStatus.Text = "Incomplete Disc."
				
			Case IDiscInfo.eDiscStatus.NMS_DISC_STATUS_COMPLETE
				lblValueDiscStatus.Text = "Completed Disc."
				
			Case IDiscInfo.eDiscStatus.NMS_DISC_STATUS_APPEND_ONLY
				'Open Session
				lblValueDiscStatus.Text = "Open Session."
				
			Case Else
				lblValueDiscStatus.Text = "Unknown Status."
				
		End Select
		
		' Any value other than the four listed, shows as "N/A.".
		Dim eCDDiscType As IDiscInfo.eCDDiscType = objDiscInfo.GetCDDiscType
		
		If eCDDiscType = IDiscInfo.eCDDiscType.NMS_CD_DISC_TYPE_CDROM_DA Then
			lblValueCDDiscType.Text = "CDROM / CDDA Format."
		ElseIf eCDDiscType = IDiscInfo.eCDDiscType.NMS_CD_DISC_TYPE_CDI Then 
			lblValueCDDiscType.Text = "CDI Format."
		ElseIf eCDDiscType = IDiscInfo.eCDDiscType.NMS_CD_DISC_TYPE_CDROM_XA Then 
			lblValueCDDiscType.Text = "CDROM XA Format."
		ElseIf eCDDiscType = IDiscInfo.eCDDiscType.NMS_CD_DISC_TYPE_UNKNOWN Then 
			lblValueCDDiscType.Text = "Unknown"
		Else
			lblValueCDDiscType.Text = "N/A."
		End If
		
		Dim eMedia As IDiscInfo.eMediaType = objDiscInfo.GetMediaType
		
		' The engine's UNKNOWN media value is displayed as "CDROM", while any value not listed
		' here falls through to "Unknown".
		If eMedia = IDiscInfo.eMediaType.NMS_MEDIA_TYPE_UNKNOWN Then
			lblValueMediaType.Text = "CDROM"
		ElseIf eMedia = IDiscInfo.eMediaType.NMS_MEDIA_TYPE_CD_R Then 
			lblValueMediaType.Text = "CD-R"
		ElseIf eMedia = IDiscInfo.eMediaType.NMS_MEDIA_TYPE_CD_RW Then 
			lblValueMediaType.Text = "CD-R/W"
		ElseIf eMedia = IDiscInfo.eMediaType.NMS_MEDIA_TYPE_DVD_ROM Then 
			lblValueMediaType.Text = "DVD-ROM"
		ElseIf eMedia = IDiscInfo.eMediaType.NMS_MEDIA_TYPE_DVD_RAM Then 
			lblValueMediaType.Text = "DVD-RAM"
		ElseIf eMedia = IDiscInfo.eMediaType.NMS_MEDIA_TYPE_DVD_R Then 
			lblValueMediaType.Text = "DVD-R"
		ElseIf eMedia = IDiscInfo.eMediaType.NMS_MEDIA_TYPE_DVD_RW Then 
			lblValueMediaType.Text = "DVD-R/W"
		ElseIf eMedia = IDiscInfo.eMediaType.NMS_MEDIA_TYPE_DVD_R_DL Then 
			lblValueMediaType.Text = "DVD-R Dual Layer"
		ElseIf eMedia = IDiscInfo.eMediaType.NMS_MEDIA_TYPE_DVD_PLUS_RW Then 
			lblValueMediaType.Text = "DVD+R/W"
		ElseIf eMedia = IDiscInfo.eMediaType.NMS_MEDIA_TYPE_DVD_PLUS_R Then 
			lblValueMediaType.Text = "DVD+R"
		ElseIf eMedia = IDiscInfo.eMediaType.NMS_MEDIA_TYPE_DVD_PLUS_R_DL Then 
			lblValueMediaType.Text = "DVD+R Dual Layer"
		ElseIf eMedia = IDiscInfo.eMediaType.NMS_MEDIA_TYPE_NONE Then 
			lblValueMediaType.Text = "No Media"
		ElseIf eMedia = IDiscInfo.eMediaType.NMS_MEDIA_TYPE_BLURAY_R Then 
            lblValueMediaType.Text = "BD-R(Blu-Ray)"
        ElseIf eMedia = IDiscInfo.eMediaType.NMS_MEDIA_TYPE_BLURAY_RE Then
            lblValueMediaType.Text = "BD-RE(Blu-Ray)"
        ElseIf eMedia = IDiscInfo.eMediaType.NMS_MEDIA_TYPE_BLURAY_ROM Then
            lblValueMediaType.Text = "BD-ROM(Blu-Ray)"
        Else
            lblValueMediaType.Text = "Unknown"
        End If
		
		Select Case objDiscInfo.GetLastSessionStatus
			
			Case IDiscInfo.eSessionStatus.NMS_SESSION_STATUS_EMPTY
				lblValueLastSessionStatus.Text = "Empty Session."
				
			Case IDiscInfo.eSessionStatus.NMS_SESSION_STATUS_INCOMPLETE
				lblValueLastSessionStatus.Text = "Incomplete Session."
				
			Case IDiscInfo.eSessionStatus.NMS_SESSION_STATUS_RESERVED
				lblValueLastSessionStatus.Text = "Reserved Session."
				
			Case IDiscInfo.eSessionStatus.NMS_SESSION_STATUS_COMPLETE
				lblValueLastSessionStatus.Text = "Complete Session."
				
			Case Else
				lblValueLastSessionStatus.Text = "Status Unknown."
				
		End Select
		
		lblValueSessions.Text = CStr(objDiscInfo.GetSessionCount())
		
		If objDiscInfo.IsOpen = True Then
			lblValueIsOpen.Text = "Yes"
		Else
			lblValueIsOpen.Text = "No"
		End If
		
		' Each figure is read in blocks and converted to bytes at 2048 bytes per block. The False
		' result fills the Physical label and the True result fills the Logical label.
		u32Ret = mobjDevice.GetFreeSpaceBlocks(False)
		' Widening to Long before multiplying keeps large discs from overflowing. For example,
		' 2,295,104 blocks times 2048 is 4,700,372,992 bytes, which is above the UInteger maximum
		' of 4,294,967,295.
		u64Ret = CULng(CLng(u32Ret) * 2048)
		' The block count is zero-padded to eight digits, so 1234 shows as "00001234 Blocks".
		lblValuePhysicalFreeSpace.Text = ConvertBytesToMBString(u64Ret) & String.Format(" ({0:00000000} Blocks)", u32Ret)
		
		u32Ret = mobjDevice.GetFreeSpaceBlocks(True)
		u64Ret = CULng(CLng(u32Ret) * 2048)
		lblValueLogicalFreeSpace.Text = ConvertBytesToMBString(u64Ret) & String.Format(" ({0:00000000} Blocks)", u32Ret)
		
		u32Ret = mobjDevice.GetUsedSpaceBlocks(False)
		u64Ret = CULng(CLng(u32Ret) * 2048)
		lblValuePhysicalUsedSpace.Text = ConvertBytesToMBString(u64Ret) & String.Format(" ({0:00000000} Blocks)", u32Ret)
		
		u32Ret = mobjDevice.GetUsedSpaceBlocks(True)
		u64Ret = CULng(CLng(u32Ret) * 2048)
		lblValueLogicalUsedSpace.Text = ConvertBytesToMBString(u64Ret) & String.Format(" ({0:00000000} Blocks)", u32Ret)
		
		u32Ret = mobjDevice.GetCapacityBlocks(False)
		u64Ret = CULng(CLng(u32Ret) * 2048)
		lblValuePhysicalCapacity.Text = ConvertBytesToMBString(u64Ret) & String.Format(" ({0:00000000} Blocks)", u32Ret)
		
		u32Ret = mobjDevice.GetCapacityBlocks(True)
		u64Ret = CULng(CLng(u32Ret) * 2048)
		lblValueLogicalCapacity.Text = ConvertBytesToMBString(u64Ret) & String.Format(" ({0:00000000} Blocks)", u32Ret)
		
		PopulateTrackInfo()
		
	End Sub
	
	''' <summary>
	''' Clears the tree and builds a "DISC" root. A new session node is added each time a track's
	''' session number differs from the previous track's, and each track goes under the latest
	''' session node. One TrackInfo object is reused for every read.
	''' </summary>
	Private Sub PopulateTrackInfo()
		
		Dim s32VolumeTypes As Integer
		Dim s16SessionNum As Short
		Dim s16CurrentSession As Short
		Dim s16TrackNum As Short
		
		Dim objNode As System.Windows.Forms.TreeNode
		Dim objNodeSession As System.Windows.Forms.TreeNode
		Dim objTrackInfo As New TrackInfo
		Dim objDiscInfo As IDiscInfo
		Dim strText As String
		
		Dim objToc As New Toc
		
		Dim objSessionInfo As New SessionInfo
		
		s16SessionNum = 0
		' s16SessionNum starts at 0, so a first track whose session number is not 0 always opens a
		' session node. Session numbers 1, 1, 2 give Session 01 holding tracks 1 and 2, and
		' Session 02 holding track 3.
		s16CurrentSession = 1
		
		tvwDiscContent.Nodes.Clear()
		
		objNode = tvwDiscContent.Nodes.Add("DISC")
		
		objNodeSession = Nothing
		
		objDiscInfo = mobjDevice.GetDiscInfo
		
		For s16TrackNum = 1 To objDiscInfo.GetLastTrackNumber
			
			' Stops listing at the first track that cannot be read, so later tracks are left out
			' of the tree.
			If mobjDevice.ReadTrackInfo(objTrackInfo, s16TrackNum) = False Then
				Exit For
			End If
			
			s16CurrentSession = objTrackInfo.GetSessionNumber
			
			If s16SessionNum <> s16CurrentSession Then
				
				s16SessionNum = s16CurrentSession
				strText = String.Format("Session {0:00}", s16SessionNum)
				objNodeSession = objNode.Nodes.Add(strText)
				
			End If
			
			strText = "Track " & String.Format("{0:00}", s16TrackNum)
			strText = strText & " - LBA:" & String.Format("{0:00000000}", objTrackInfo.GetStartLBA)
			strText = strText & " Size:" & String.Format("{0:00000000}", objTrackInfo.GetSizeBlocks)
			
			If objTrackInfo.IsAudio = True Then
				strText = strText & "(Audio)"
			Else
				
				strText = strText & "(Data)"
				
				' Volume types are bit flags for one data track. Each And below is nonzero when
				' its flag is set, so a track can show several formats, such as ISO9660 and JOLIET
				' together.
				s32VolumeTypes = mobjDevice.GetLogicalVolumeTypes(s16TrackNum)
				
				If (s32VolumeTypes And IDevice.eLogicalVolumeTypes.NMS_LOGICAL_VOLUME_ISO9660) Then
					strText = strText & " ISO9660 "
				End If
				
				If (s32VolumeTypes And IDevice.eLogicalVolumeTypes.NMS_LOGICAL_VOLUME_JOLIET) Then
					strText = strText & " JOLIET "
				End If
				
				If (s32VolumeTypes And IDevice.eLogicalVolumeTypes.NMS_LOGICAL_VOLUME_UDF) Then
					strText = strText & " UDF "
				End If
				
			End If
			
			' Blank tracks get " Empty " appended after the audio or data text.
			If objTrackInfo.IsBlank = True Then
				strText = strText & " Empty "
			End If
			
			' A track is added only once a session node exists. If the first track reports session
			' 0, no node was made and that track is not shown.
			If objNodeSession Is Nothing = False Then
				objNodeSession.Nodes.Add(strText)
			End If
			
		Next s16TrackNum
		
		If mobjDevice.ReadToc(objToc) = True Then
			strText = objToc.GetCDDBID
			
            For s16TrackNum = 1 To objToc.GetTrackCount
			Next s16TrackNum
		End If
		
		If mobjDevice.ReadSessionInfo(objSessionInfo) = True Then
			'There are assorted other Session Info details available.
		End If
		
		' Expands the new nodes so every session and track is visible without clicking.
		Me.tvwDiscContent.ExpandAll()
		
	End Sub
	
	''' <summary>
	''' Creates the engine and puts its version in the title. If Initialize fails, the message is
	''' shown and End stops the whole application, so LoadDeviceCombo runs only with an initialized
	''' engine.
	''' </summary>
	Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		mblnLoadingform = False
		
		mobjDVDEngine = New DVDEngine
		Me.Text = "DiscInfo(VB.NET) NMSDVD Burning SDK for .NET - Version " & mobjDVDEngine.GetVersion
		
		If mobjDVDEngine.Initialize(False) = False Then
			MsgBox("Devices Cannot be initialized...Contact support!")
			End
		End If
		
		LoadDeviceCombo()
		
	End Sub
	
	Private Sub cmdRefresh_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRefresh.Click
		PopulateDiscInfo()
	End Sub
	
	''' <summary>
	''' Each Popup handler in this form forwards to its matching Click handler, so the menu action
	''' also runs when the item's Popup event fires.
	''' </summary>
	Public Sub mnuDeviceCloseTray_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceCloseTray.Popup
		mnuDeviceCloseTray_Click(eventSender, eventArgs)
	End Sub	
	
	''' <summary>
	''' Calls Load(True) on the selected device, matching the Close Tray menu item.
	''' </summary>
	Public Sub mnuDeviceCloseTray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceCloseTray.Click
		
		If mobjDevice Is Nothing Then Exit Sub
		
		mobjDevice.Load(True)
		
	End Sub	
	
	Public Sub mnuDeviceEject_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceEject.Popup
		mnuDeviceEject_Click(eventSender, eventArgs)
	End Sub	

    ''' <summary>
    ''' Calls Eject(True) on the selected device. Does nothing when no writer has been selected.
    ''' </summary>
    Public Sub mnuDeviceEject_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceEject.Click
		
		If mobjDevice Is Nothing Then Exit Sub
		
		mobjDevice.Eject(True)
		
	End Sub	
	
	Public Sub mnuDeviceErase_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceErase.Popup
		mnuDeviceErase_Click(eventSender, eventArgs)
	End Sub	
	
	''' <summary>
	''' Passes the selected device to the erase form.
	''' </summary>
	Public Sub mnuDeviceErase_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceErase.Click
		
		If mobjDevice Is Nothing Then Exit Sub
		frmErase.ShowErase(mobjDevice)
		
	End Sub
	
	Public Sub mnuFileExit_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileExit.Popup
		mnuFileExit_Click(eventSender, eventArgs)
	End Sub	
	
	''' <summary>
	''' Closes this form.
	''' </summary>
	Public Sub mnuFileExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileExit.Click
		Me.Close()
	End Sub
	
	''' <summary>
	''' The stored Value is the engine device index saved by LoadDeviceCombo, not the combo
	''' position. That index is used to fetch the device, so the two must stay paired.
	''' </summary>
	Private Sub cboDevices_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboDevices.SelectedIndexChanged
		
		Dim objValuePair As ValuePair
		
		objValuePair = CType(cboDevices.Items(cboDevices.SelectedIndex), ValuePair)
		mobjDevice = mobjDVDEngine.GetDevice(objValuePair.Value)
		PopulateDiscInfo()
		
	End Sub
End Class
End Namespace
