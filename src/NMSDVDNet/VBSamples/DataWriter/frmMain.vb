' Drives a disc-burning form: the user builds a file layout by dragging files and folders onto a
' folder tree and file list, picks a writer, speed and volume options, then burns the layout to
' disc, saves it as an ISO file, or burns an existing ISO file. The form holds one engine, one
' data image and that image's file layout, and the image and layout report back through the
' delegates set in AssignDelegateHandlers; those callbacks are what keep the tree, list, status
' bar and progress bar in step. Tree nodes and list items carry the item's image path in Tag, with
' "\" for the root, and lookups, renames and removals go by that path. Write callbacks can arrive
' off the UI thread, so they re-enter through Invoke. Starting a write disables the form, and a
' completed, cancelled or failed write status re-enables it and allows closing again.
Option Strict Off
Option Explicit On 
Imports SelviTor.NMSDVDNet
Imports System
Imports System.IO
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.Reflection

Namespace NMSDVDNet.VBSamples.DataWriter
Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Stays True until Load begins, so control events raised before then, when mobjDataImage and
	''' the tree root do not yet exist, return early.
	''' </summary>
	Private mblnLoadingform As Boolean = True
	''' <summary>
	''' Read by frmMain_Closing to refuse closing; EnableForm sets it, so it is False while a write
	''' runs.
	''' </summary>
	Private mblnUnloadOk As Boolean
	Private mobjDVDEngine As DVDEngine
	Private mobjDevice As IDevice
	Private mobjDataImage As IDataImage
	''' <summary>
	''' Taken from mobjDataImage in Load, so both fields describe the same layout.
	''' </summary>
	Private mobjFileLayout As IFileLayout
	
	
	''' <summary>
	''' Must run after mobjDataImage is created; until then no callbacks reach this form, which is
	''' why Load calls ResetImage itself.
	''' </summary>
	Private Sub AssignDelegateHandlers()
		'FILE WRITE PROGRESS STATUS
		mobjDataImage.OnWriteStatusEvent = AddressOf OnWriteStatusHandler
		mobjDataImage.OnWriteErrorEvent = AddressOf OnWriteErrorHandler
		
		'TRACK FILE WRITE STATUS
		mobjDataImage.OnTrackFileStatusEvent = AddressOf OnTrackFileStatusHandler
		mobjDataImage.OnTrackFileWarningEvent = AddressOf OnTrackFileWarningHandler
		
		'FILE VERIFY EVENTS
		mobjDataImage.OnFileVerifyStartEvent = AddressOf OnFileVerifyStartHandler
		mobjDataImage.OnFileVerifyEvent = AddressOf OnFileVerifyHandler
		mobjDataImage.OnFileVerifyCompleteEvent = AddressOf OnFileVerifyCompleteHandler
		
		'FILE LAYOUT EVENTS
		mobjDataImage.FileLayout_OnItemAddedEvent = AddressOf OnItemAddedHandler
		mobjDataImage.FileLayout_OnItemEnumEvent = AddressOf OnItemEnumHandler
		mobjDataImage.FileLayout_OnItemImagePathChangedEvent = AddressOf OnItemImagePathChangedHandler
		mobjDataImage.FileLayout_OnItemRemovedEvent = AddressOf OnItemRemovedHandler
		mobjDataImage.FileLayout_OnItemRenamedEvent = AddressOf OnItemRenamedHandler
		mobjDataImage.FileLayout_OnItemReplaceFileEnumEvent = AddressOf OnItemReplaceFileHandler
		mobjDataImage.FileLayout_OnLayoutResetEvent = AddressOf OnLayoutResetHandler
	End Sub
	
	
	
	''' <summary>
	''' Maps each write stage to a status text or a progress value; only the complete, cancelled and
	''' error codes call EnableForm(True), so any other code leaves the form disabled.
	''' </summary>
	Private Sub OnWriteStatusHandler( ByVal eventSender As System.Object,  ByVal eventArgs As OnWriteStatusEventArgs)
		' On a non-UI thread the call is re-posted through Invoke and this copy exits, so the
		' controls are only touched by the copy running on the UI thread.
		If Me.InvokeRequired Then
			Dim d As OnWriteStatusEventHandler
			d = New OnWriteStatusEventHandler(AddressOf OnWriteStatusHandler)
			Me.Invoke(d, New Object() {eventSender, eventArgs})
			Exit Sub
		End If
		Select Case eventArgs.status.GetWriteStatusCode
		Case IWriteStatus.eWriteStatusCode.WS_PREPARING_IMAGE
			sbrStatus.Panels(0).Text = "Preparing Image...."
			
		Case IWriteStatus.eWriteStatusCode.WS_TRACK_PREPARED
			prgTotal.Value = eventArgs.status.GetImageProgress
			
		Case IWriteStatus.eWriteStatusCode.WS_TRACK_WRITE_COMPLETED
			prgTotal.Value = eventArgs.status.GetImageProgress
			
		Case IWriteStatus.eWriteStatusCode.WS_WRITE_LEADIN
			sbrStatus.Panels(0).Text = "Writing Lead-in...."
			
		Case IWriteStatus.eWriteStatusCode.WS_LEADIN_WRITE_COMPLETED
			prgTotal.Value = eventArgs.status.GetImageProgress
			
		Case IWriteStatus.eWriteStatusCode.WS_WRITE_LEADOUT
			sbrStatus.Panels(0).Text = "Writing Lead-out...."
			
		Case IWriteStatus.eWriteStatusCode.WS_UPDATE_VOLUME
			sbrStatus.Panels(0).Text = "Updating Volume...."
			
		Case IWriteStatus.eWriteStatusCode.WS_CLOSE_TRACK
			sbrStatus.Panels(0).Text = "Closing Track...."
			
		Case IWriteStatus.eWriteStatusCode.WS_WRITE_COMPLETE
			sbrStatus.Panels(0).Text = "Write Completed!"
			' VerifyData was copied from the check box when the write started, so it decides which
			' completion message fits.
			If mobjDataImage.VerifyData Then
				MsgBox("Write and Verify Complete!", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
			Else
				MsgBox("Write Complete!", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
			End If
			EnableForm(True)
			
		Case IWriteStatus.eWriteStatusCode.WS_CANCELLED_BY_USER
			sbrStatus.Panels(0).Text = "Write Cancelled...."
			MsgBox("Write Cancelled!", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
			EnableForm(True)
			
		Case IWriteStatus.eWriteStatusCode.WS_ERROR_COMPLETE
			sbrStatus.Panels(0).Text = "Write Error!"
			EnableForm(True)
			
		End Select
	End Sub
	
	
	''' <summary>
	''' Converts the engine's error code and image ID to text through GetWriteErrorMsg and shows it;
	''' re-enabling the form is left to the WS_ERROR_COMPLETE status.
	''' </summary>
	Private Sub OnWriteErrorHandler( ByVal eventSender As System.Object,  ByVal eventArgs As OnWriteErrorEventArgs)
		If Me.InvokeRequired Then
			Dim d As OnWriteErrorEventHandler
			d = New OnWriteErrorEventHandler(AddressOf OnWriteErrorHandler)
			Me.Invoke(d, New Object() {eventSender, eventArgs})
		Else
			Dim strErrMsg As String
			
			'Translate the error code to a displayable message
			strErrMsg = GetWriteErrorMsg(eventArgs.error, eventArgs.imageID)
			MsgBox(strErrMsg, MsgBoxStyle.Critical)
		End If
	End Sub
	
	Private Sub OnTrackFileStatusHandler( ByVal eventSender As System.Object,  ByVal eventArgs As OnTrackFileStatusEventArgs)
		If Me.InvokeRequired Then
			Dim d As OnTrackFileStatusEventHandler
			d = New OnTrackFileStatusEventHandler(AddressOf OnTrackFileStatusHandler)
			Me.Invoke(d, New Object() {eventSender, eventArgs})
		Else
			' "{0:00}" pads the track number to two digits, so track 3 shows as "Track 03".
			sbrStatus.Panels(0).Text = String.Format("Track {0:00} - Reading...{1} - {2}", eventArgs.status.GetTrackNumber, eventArgs.status.GetFileIndex, eventArgs.status.GetFileName)
		End If
	End Sub
	
	''' <summary>
	''' The warning is ignored before the message box is shown and the box's result is not read, so
	''' the write always goes on whichever button is pressed.
	''' </summary>
	Private Sub OnTrackFileWarningHandler( ByVal eventSender As System.Object,  ByVal eventArgs As OnTrackFileWarningEventArgs)
		If Me.InvokeRequired Then
			Dim d As OnTrackFileWarningEventHandler
			d = New OnTrackFileWarningEventHandler(AddressOf OnTrackFileWarningHandler)
			Me.Invoke(d, New Object() {eventSender, eventArgs})
		Else
			'ELIMINATES PROBLEMS WITH THE TEST WRITE.
			eventArgs.ignoreWarning = True
			
			Dim strMsg As String = "File Warning(" & CStr(eventArgs.error.GetFileErrorCode) & "):" & eventArgs.error.GetFileName & vbCrLf & eventArgs.error.GetErrorMsg
			MsgBox(strMsg, MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
			sbrStatus.Panels(0).Text = "File Warning!"
		End If
	End Sub
	
	Private Sub OnFileVerifyStartHandler( ByVal eventSender As System.Object,  ByVal eventArgs As DataImage_OnFileVerifyStartEventArgs)
		If Me.InvokeRequired Then
			Dim d As OnFileVerifyStartEventHandler
			d = New OnFileVerifyStartEventHandler(AddressOf OnFileVerifyStartHandler)
			Me.Invoke(d, New Object() {eventSender, eventArgs})
		Else
			sbrStatus.Panels(0).Text = "Auto-Verify... " & eventArgs.fileCount & " new files."
		End If
	End Sub
	
	''' <summary>
	''' The first two status codes fall through with no message; every code still updates the status
	''' text and progress.
	''' </summary>
	Private Sub OnFileVerifyHandler( ByVal eventSender As System.Object,  ByVal eventArgs As DataImage_OnFileVerifyEventArgs)
		If Me.InvokeRequired Then
			Dim d As OnFileVerifyEventHandler
			d = New OnFileVerifyEventHandler(AddressOf OnFileVerifyHandler)
			Me.Invoke(d, New Object() {eventSender, eventArgs})
		Else
			Dim strImageFile As String = eventArgs.dataItem.GetImagePath
			Dim strSourceFile As String = eventArgs.dataItem.GetSourceFilePath()
			Select Case eventArgs.fvStatus
			Case DataImage_OnFileVerifyEventArgs.eFileVerifyStatusCode.FVS_INTERNAL_ERROR
			Case DataImage_OnFileVerifyEventArgs.eFileVerifyStatusCode.FVS_VERIFY_STEP_1_COMPLETE
			Case DataImage_OnFileVerifyEventArgs.eFileVerifyStatusCode.FVS_VERIFY_STEP_1_FILE_SIZE_ERROR
				MsgBox("Verify Error - Size of Source and Destination file did not match: " & vbCrLf & strImageFile & " (disc)" & vbCrLf & strSourceFile & " (source)")
			Case DataImage_OnFileVerifyEventArgs.eFileVerifyStatusCode.FVS_VERIFY_STEP_2_FILE_CONTENT_ERROR
				MsgBox("Verify Error - Source and Destination file did not match: " & vbCrLf & strImageFile & " (disc)" & vbCrLf & strSourceFile & " (source)")
			Case DataImage_OnFileVerifyEventArgs.eFileVerifyStatusCode.FVS_VERIFY_STEP_2_READ_IMAGE_ERROR
				MsgBox("Verify Error - Could not read Destination file from disc: " & vbCrLf & strImageFile & " (disc)" & vbCrLf & strSourceFile & " (source)")
			Case DataImage_OnFileVerifyEventArgs.eFileVerifyStatusCode.FVS_VERIFY_STEP_2_READ_SOURCE_ERROR
				MsgBox("Verify Error - Could not read Source file from disc: " & vbCrLf & strImageFile & " (disc)" & vbCrLf & strSourceFile & " (source)")
			End Select
			
			'UPDATE THE STATUS
			sbrStatus.Panels(0).Text = "Auto-Verify... " & strImageFile
			
			'UPDATE THE PROGRESS
			Dim iImageProgressPercent As Short = eventArgs.fileIndex / eventArgs.fileCount * 100.0#
			prgTotal.Value = iImageProgressPercent
		End If
	End Sub
	
	Private Sub OnFileVerifyCompleteHandler( ByVal eventSender As System.Object,  ByVal eventArgs As DataImage_OnFileVerifyCompleteEventArgs)
		If Me.InvokeRequired Then
			Dim d As OnFileVerifyCompleteEventHandler
			d = New OnFileVerifyCompleteEventHandler(AddressOf OnFileVerifyCompleteHandler)
			Me.Invoke(d, New Object() {eventSender, eventArgs})
		Else
			sbrStatus.Panels(0).Text = "Auto-Verify...Complete (" & eventArgs.matchedFiles & " of " & eventArgs.fileCount & " MATCHED)"
		End If
	End Sub
	
	''' <summary>
	''' Only folders become tree nodes; files appear in the list only when a folder's contents are
	''' enumerated.
	''' </summary>
	Private Sub OnItemAddedHandler( ByVal eventSender As System.Object,  ByVal eventArgs As FileLayout_DataItemEventArgs)
		Dim oNode As New System.Windows.Forms.TreeNode
		Dim item As IDataItem = eventArgs.dataItem
		If eventArgs.dataItem.IsFolder() Then
			oNode.Text = item.GetImageName()
			oNode.Tag = item.GetImagePath
			oNode.ImageIndex = 0
			oNode.SelectedImageIndex = 1
			' The parent is found by matching the parent folder's image path against node Tags
			' from the root down; if no node matches, the new node is not added to the tree.
			Dim oParent As System.Windows.Forms.TreeNode = FindTreeItem(tvwFolders.Nodes(0), item.GetParentFolder.GetImagePath)
			If Not IsNothing(oParent) Then
				oParent.Nodes.Add(oNode)
			End If
			sbrStatus.Panels(0).Text = "Adding... " & item.GetImagePath()
			' Lets the form repaint between items while a large folder is being added.
			System.Windows.Forms.Application.DoEvents()
		End If
	End Sub
	
	''' <summary>
	''' Called once per item during EnumerateItems; folders are skipped because they are already
	''' shown in the tree.
	''' </summary>
	Private Sub OnItemEnumHandler( ByVal eventSender As System.Object,  ByVal eventArgs As FileLayout_DataItemEventArgs)
		If eventArgs.dataItem.IsFolder() = False Then
			'FILE
			Dim oItem As System.Windows.Forms.ListViewItem
			oItem = lvwImageFiles.Items.Add(eventArgs.dataItem.GetImageName(), 2)
			oItem.Tag = eventArgs.dataItem.GetImagePath()
			' The size is shown in KB with grouping: 2,097,152 bytes gives 2048 and prints
			' "2,048.00 KB".
			oItem.SubItems.Add(String.Format("{0:0,0.00} KB", eventArgs.dataItem.GetFileSize / 1024.0#))
			' HH is the 24-hour hour, so the tt designator is printed alongside a 24-hour time.
			oItem.SubItems.Add(String.Format("{0:MM/dd/yyyy HH:mm:ss tt}", eventArgs.dataItem.GetFileTime))
		End If
	End Sub
	
	''' <summary>
	''' Only the Tag changes here; the node's text was already changed by the label edit that caused
	''' the rename, and keeping the Tag current is what lets later lookups find the node.
	''' </summary>
	Private Sub OnItemImagePathChangedHandler( ByVal eventSender As System.Object,  ByVal eventArgs As FileLayout_DataItemEventArgs)
		'OCCURS WHEN A FOLDER IS RENAMED
		If eventArgs.dataItem.IsFolder Then
			Dim oItem As System.Windows.Forms.TreeNode = FindTreeItem(tvwFolders.Nodes(0), eventArgs.dataItem.GetPreviousImagePath)
			If Not IsNothing(oItem) Then
				oItem.Tag = eventArgs.dataItem.GetImagePath
			End If
		End If
	End Sub
	
	Private Sub OnItemRemovedHandler( ByVal eventSender As System.Object,  ByVal eventArgs As FileLayout_DataItemEventArgs)
		If eventArgs.dataItem.IsFolder Then
			' Located by the removed folder's image path, so the Tag must still match the layout's
			' path at this point.
			Dim oItem As System.Windows.Forms.TreeNode = FindTreeItem(tvwFolders.Nodes(0), eventArgs.dataItem.GetImagePath)
			If Not IsNothing(oItem) Then
				' TreeNode.Remove detaches the node, with its children, from whatever parent
				' it has (Mono's root collection Remove only finds top-level nodes).
				oItem.Remove()
			End If
		End If
	End Sub
	
	Private Sub OnItemRenamedHandler( ByVal eventSender As System.Object,  ByVal eventArgs As FileLayout_DataItemEventArgs)
		'do nothing here - drag and drop supports
	End Sub
	
	''' <summary>
	''' The dialog's result decides whether the imported file is replaced: Cancel keeps it, OK
	''' replaces it.
	''' </summary>
	Private Sub OnItemReplaceFileHandler( ByVal eventSender As System.Object,  ByVal eventArgs As FileLayout_ItemReplaceFileEventArgs)
		'You can also substitute your own modal dialog...
		Dim intRet As Short = MsgBox("Imported file from the last session on this disc: " & vbCrLf & eventArgs.dataItem.GetImagePath & vbCrLf & "Would you like to replace it with: " & vbCrLf & eventArgs.newSourcePath & " ?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "Replace imported file...")
		If intRet = MsgBoxResult.Cancel Then
			eventArgs.replace = False
		Else
			eventArgs.replace = True
		End If
	End Sub
	
	''' <summary>
	''' Raised when the layout is cleared, such as by the Clear menu, so the tree and list are
	''' rebuilt with only the root node.
	''' </summary>
	Private Sub OnLayoutResetHandler( ByVal eventSender As System.Object,  ByVal eventArgs As ImageIDEventArgs)
		ResetImage()
	End Sub
	
	Private Sub chkUseFileDates_CheckStateChanged( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles chkUseFileDates.CheckStateChanged
		If mblnLoadingform = True Then Exit Sub
		mobjDataImage.UseFileDates = chkUseFileDates.CheckState = CheckState.Checked
	End Sub
	
	Private Sub cmdCancel_Click( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		mobjDataImage.CancelWrite()
		sbrStatus.Panels(0).Text = "Aborting Write...Please Wait!"
	End Sub
	
	''' <summary>
	''' CheckWriteDisc must pass before any settings are copied; on success every option is read
	''' from the controls into the image, and the form stays disabled until a final write status
	''' arrives.
	''' </summary>
	Private Sub cmdWriteDisc_Click( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles cmdWriteDisc.Click
		If (CheckWriteDisc() = False) Then Exit Sub
		
		mobjDataImage.GetVolumeInfo.VolumeID = txtVolIdentifier.Text
		
		With mobjDataImage
			Dim vpItem As ValuePair
			' The same image ID 1 is used for every write started from this form.
			.ImageID = 1
			vpItem = cboWriteSpeed.Items.Item(cboWriteSpeed.SelectedIndex)
			.WriteSpeed = vpItem.Value
			vpItem = cboVolumeType.Items.Item(cboVolumeType.SelectedIndex)
			.VolumeType = vpItem.Value
			.VerifyData = chkAutoVerify.CheckState = CheckState.Checked
			.Mode2XA = chkUseMode2XA.CheckState = CheckState.Checked
			.CacheMode = chkCacheImage.CheckState = CheckState.Checked
			.TestMode = chkTestWrite.CheckState = CheckState.Checked
			.CloseDisc = chkFinalizeDisc.CheckState = CheckState.Checked
			.BufferProtect = chkUseBufferProtect.CheckState = CheckState.Checked
			If chkDiscAtOnce.CheckState = CheckState.Checked Then
				.DataWriteMode = IDataImage.eDataWriteMode.DWRITE_DISC_AT_ONCE
			Else
				.DataWriteMode = IDataImage.eDataWriteMode.DWRITE_TRACK_AT_ONCE
			End If
		End With
		
		If (mobjDataImage.WriteDisc(mobjDevice) = False) Then
			MsgBox("Disc Write could not be started.", MsgBoxStyle.Critical, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
		Else
			EnableForm(False)
		End If
	End Sub
	
	''' <summary>
	''' Order matters: the engine must initialize before devices or images are requested, the device
	''' combo selects a writer and so sets mobjDevice, and the delegates are assigned before
	''' ResetImage and EnableForm build the starting view.
	''' </summary>
	Private Sub frmMain_Load( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		mblnLoadingform = False
		mobjDVDEngine = New DVDEngine
		Me.Text = "DataWriter(VB.NET) NMSDVD Burning SDK for .NET - Version " & mobjDVDEngine.GetVersion()
		
		' A failed initialization ends the program at once with End, since nothing else on the
		' form can work without the engine.
		If mobjDVDEngine.Initialize(False) = False Then
			MsgBox("Devices Cannot be initialized...Contact support!")
			End
		End If
		
		mobjDataImage = mobjDVDEngine.CreateDataImage
		
		mobjFileLayout = mobjDataImage.GetFileLayout()
		
		LoadDeviceCombo()
		
		'ASSIGN THE IMAGE LISTS
		tvwFolders.ImageList = ImageList1
		lvwImageFiles.SmallImageList = ImageList1
		
		'MAKE SURE THE LAYOUT IS CLEARED.
		mobjFileLayout.ResetLayout()
		
		cboVolumeType.Items.Add(New ValuePair("ISO9660", 1))
		cboVolumeType.Items.Add(New ValuePair("UDF", 4))
		cboVolumeType.Items.Add(New ValuePair("ISO9660/Joliet Bridge", 3))
		cboVolumeType.Items.Add(New ValuePair("ISO9660/UDF (DVDVideo) Bridge", 5))
		cboVolumeType.Items.Add(New ValuePair("ISO9660/Joliet/UDF Bridge", 7))
		' Index 4 is the fifth entry, the ISO9660/Joliet/UDF bridge with value 7, which is then
		' copied into the image so the image and combo agree from the start.
		cboVolumeType.SelectedIndex = 4
		Dim vpItem As ValuePair = cboVolumeType.Items.Item(cboVolumeType.SelectedIndex)
		mobjDataImage.VolumeType = vpItem.Value
		mobjDataImage.ISOLevel = IDataImage.eISOLevel.ISO_LEVEL_2
		mobjDataImage.UseFileDates = True
		
		AssignDelegateHandlers()
		ResetImage()
		EnableForm(True)
		
	End Sub
	
	Private Sub frmMain_Closing( ByVal sender As Object,  ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		' Blocks closing while a write is running, since mblnUnloadOk is False between
		' EnableForm(False) and EnableForm(True).
		e.Cancel = Not mblnUnloadOk
	End Sub
	
	''' <summary>
	''' Each Popup handler in this file runs the same action as its Click handler.
	''' </summary>
	Public Sub mnuDeviceCloseTray_Popup( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuDeviceCloseTray.Popup
		mnuDeviceCloseTray_Click(eventSender, eventArgs)
	End Sub
	
	
	Public Sub mnuDeviceCloseTray_Click( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuDeviceCloseTray.Click
		mobjDevice.Load(True) 'close the tray
	End Sub
	
	Public Sub mnuDeviceDiscInfo_Popup( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuDeviceDiscInfo.Popup
		mnuDeviceDiscInfo_Click(eventSender, eventArgs)
	End Sub
	
	
	Public Sub mnuDeviceDiscInfo_Click( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuDeviceDiscInfo.Click
		Call frmDiscInfo.ShowDiscInfo(mobjDevice, Me)
	End Sub
	
	Public Sub mnuDeviceEject_Popup( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuDeviceEject.Popup
		mnuDeviceEject_Click(eventSender, eventArgs)
	End Sub
	
	
	Public Sub mnuDeviceEject_Click( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuDeviceEject.Click
		mobjDevice.Eject(True) 'eject the tray
	End Sub
	
	Public Sub mnuDeviceEraseDisc_Popup( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuDeviceEraseDisc.Popup
		mnuDeviceEraseDisc_Click(eventSender, eventArgs)
	End Sub
	
	
	Public Sub mnuDeviceEraseDisc_Click( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuDeviceEraseDisc.Click
		Call frmErase.ShowErase(mobjDevice)
	End Sub
	
	
	Public Sub mnuFileAddDVDVideo_Popup( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuFileAddDVDVideo.Popup
		mnuFileAddDVDVideo_Click(eventSender, eventArgs)
	End Sub
	
	
	''' <summary>
	''' On success the folder's structure is added and the volume type is set to the DVD-Video
	''' bridge; the type is set even when AddDVDVideoLayout reports an error.
	''' </summary>
	Public Sub mnuFileAddDVDVideo_Click( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuFileAddDVDVideo.Click
		Dim strPath As String
		'------------------------------------------------------------------------------------------
		'AddDVDVideoLayout is used to add an existing DVD-Video disc structure to the image
		'------------------------------------------------------------------------------------------
		FolderBrowserDialog1.ShowNewFolderButton = False
		FolderBrowserDialog1.Description = "Select VIDEO_TS folder..."
		If (FolderBrowserDialog1.ShowDialog() = DialogResult.Cancel) Then Exit Sub
		strPath = FolderBrowserDialog1.SelectedPath
		If Len(strPath) > 0 Then
			If Not mobjDataImage.AddDVDVideoLayout(strPath) Then
				MsgBox("Error Adding DVD-Video Layout (" & CStr(mobjDataImage.GetDVDLayoutError) & ")", MsgBoxStyle.Critical)
			End If
			'Mark the image as an ISO9660/UDF (DVDVideo) Bridge
			mobjDataImage.VolumeType = IDataImage.eVolumeType.VTYPE_ISO9660_DVDVIDEO_BRIDGE
		Else
			MsgBox("A Folder was not selected.", MsgBoxStyle.Information)
			Exit Sub
		End If
		RecalcImageSize()
	End Sub
	
	
	Public Sub mnuFileClear_Popup( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuFileClear.Popup
		mnuFileClear_Click(eventSender, eventArgs)
	End Sub
	
	
	''' <summary>
	''' The layout's reset event reaches OnLayoutResetHandler, which rebuilds the tree and list.
	''' </summary>
	Public Sub mnuFileClear_Click( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuFileClear.Click
		mobjFileLayout.ResetLayout()
	End Sub
	
	Public Sub mnuFileExit_Popup( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuFileExit.Popup
		mnuFileExit_Click(eventSender, eventArgs)
	End Sub
	
	
	Public Sub mnuFileExit_Click( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuFileExit.Click
		Me.Close()
	End Sub
	
	Public Sub mnuFileImportLastSession_Popup( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuFileImportLastSession.Popup
		mnuFileImportLastSession_Click(eventSender, eventArgs)
	End Sub
	
	
	''' <summary>
	''' The drive is refreshed first so the media check sees the disc now in the tray; with no disc
	''' the import is not attempted.
	''' </summary>
	Public Sub mnuFileImportLastSession_Click( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuFileImportLastSession.Click
		
		mobjDevice.Refresh(False)
		If mobjDevice.GetDiscInfo.GetMediaType = IDiscInfo.eMediaType.MEDIA_NONE Then
			MsgBox("Please Insert a disc before continuing!", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
			Exit Sub
		End If
		
		sbrStatus.Panels(0).Text = "Importing Previous Session..."
		If mobjDataImage.ImportDiscSession(mobjDevice, IDataImage.eVolumeType.VTYPE_NONE, 0) = False Then
			MsgBox("Previous Session could not be imported" & vbCrLf & "Only ISO/Joliet tracks (Mode1) can be imported.", MsgBoxStyle.Critical, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
		Else
			' Setting the text box also renames the root node through
			' txtVolIdentifier_TextChanged.
			txtVolIdentifier.Text = mobjDataImage.GetVolumeInfo.VolumeID
			If tvwFolders.GetNodeCount(True) > 0 Then
				tvwFolders.ExpandAll()
			End If
			UpdateImage()
		End If
	End Sub
	
	Public Sub mnuFileRemoveFolder_Popup( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuFileRemoveFolder.Popup
		mnuFileRemoveFolder_Click(eventSender, eventArgs)
	End Sub
	
	
	''' <summary>
	''' The tree node itself is removed by OnItemRemovedHandler when the layout reports the removal;
	''' the Root's Tag "\" is passed on like any other and the layout decides whether it can go.
	''' </summary>
	Public Sub mnuFileRemoveFolder_Click( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuFileRemoveFolder.Click
		Dim nodHit As System.Windows.Forms.TreeNode
		Dim strTag As String
		
		nodHit = tvwFolders.SelectedNode
		
		If nodHit Is Nothing Then
			MsgBox("No Item Selected.", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
			Exit Sub
		End If
		
		strTag = nodHit.Tag
		'CHECK THAT THE ITEM IS VALID
		If Not mobjFileLayout.RemoveItem(strTag) Then
			MsgBox("Item could not be removed.", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
		End If
		UpdateImage()
	End Sub
	
	
	Public Sub mnuFileRemoveFile_Popup( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuFileRemoveFile.Popup
		mnuFileRemoveFile_Click(eventSender, eventArgs)
	End Sub
	
	
	''' <summary>
	''' Only the first selected file is removed, found by its Tag.
	''' </summary>
	Public Sub mnuFileRemoveFile_Click( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuFileRemoveFile.Click
		Dim lsiHit As System.Windows.Forms.ListViewItem
		
		If lvwImageFiles.SelectedItems.Count = 0 Then
			MsgBox("No Item Selected.", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
			Exit Sub
		End If
		'GET THE SELECTED ITEM
		lsiHit = lvwImageFiles.SelectedItems.Item(0)
		'CHECK THAT THE ITEM IS VALID
		If Not mobjFileLayout.RemoveItem(lsiHit.Tag) Then
			MsgBox("Item could not be removed.", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
		End If
		
		UpdateImage()
	End Sub
	
	
	Public Sub mnuFileRenameFolder_Popup( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuFileRenameFolder.Popup
		mnuFileRenameFolder_Click(eventSender, eventArgs)
	End Sub
	
	
	''' <summary>
	''' Starting the edit raises BeforeLabelEdit, which refuses the root, and then AfterLabelEdit,
	''' which applies the rename to the layout.
	''' </summary>
	Public Sub mnuFileRenameFolder_Click( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuFileRenameFolder.Click
		Dim nodHit As System.Windows.Forms.TreeNode
		
		nodHit = tvwFolders.SelectedNode
		
		If nodHit Is Nothing Then
			MsgBox("No Item Selected.", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
			Exit Sub
		End If
		
		tvwFolders.SelectedNode.BeginEdit()
	End Sub
	
	
	Public Sub mnuFileRenameFile_Popup( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuFileRenameFile.Popup
		mnuFileRenameFile_Click(eventSender, eventArgs)
	End Sub
	
	
	Public Sub mnuFileRenameFile_Click( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuFileRenameFile.Click
		If lvwImageFiles.SelectedItems.Count = 0 Then
			MsgBox("No Item Selected.", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
			Exit Sub
		End If
		
		lvwImageFiles.SelectedItems.Item(0).BeginEdit()
	End Sub
	
	Public Sub mnuFileSaveImageAsISO_Popup( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuFileSaveImageAsISO.Popup
		mnuFileSaveImageAsISO_Click(eventSender, eventArgs)
	End Sub
	
	''' <summary>
	''' Any runtime error jumps to ErrProcess, which re-enables the form; only the volume ID, volume
	''' type and verify setting are refreshed from the controls, other image options keep their last
	''' values.
	''' </summary>
	Public Sub mnuFileSaveImageAsISO_Click( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuFileSaveImageAsISO.Click
		On Error GoTo ErrProcess
		SaveFileDialog1.Title = "Save as ISO File"
		SaveFileDialog1.FileName = "Test.iso"
		SaveFileDialog1.Filter = "ISO file (*.iso)|*.iso"
		If SaveFileDialog1.ShowDialog = DialogResult.Cancel Then
			Exit Sub
		End If
		mobjDataImage.GetVolumeInfo.VolumeID = txtVolIdentifier.Text
		With mobjDataImage
			Dim vpItem As ValuePair
			.ImageID = 1
			vpItem = cboVolumeType.Items.Item(cboVolumeType.SelectedIndex)
			.VolumeType = vpItem.Value
			.VerifyData = chkAutoVerify.CheckState = CheckState.Checked
		End With
		'START WRITING THE IMAGE FILE
		If (mobjDataImage.SaveImageFile(SaveFileDialog1.FileName) = False) Then
			MsgBox("Image Write could not be started.", MsgBoxStyle.Critical, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
		Else
			EnableForm(False)
		End If
		Exit Sub
		
ErrProcess: 
		'_ ERROR PROCESS CODE _
		EnableForm(True)
	End Sub
	
	Public Sub mnuFileWriteDiscFromISO_Popup( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuFileWriteDiscFromISO.Popup
		mnuFileWriteDiscFromISO_Click(eventSender, eventArgs)
	End Sub
	
	''' <summary>
	''' Verify, cache mode and finalize are forced here whatever the check boxes say; test mode,
	''' buffer protection, speed and write mode still come from the form.
	''' </summary>
	Public Sub mnuFileWriteDiscFromISO_Click( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuFileWriteDiscFromISO.Click
		On Error GoTo ErrProcess
		OpenFileDialog1.Title = "Write ISO File to Disc"
		OpenFileDialog1.FileName = "Test.iso"
		OpenFileDialog1.Filter = "ISO file (*.iso)|*.iso"
		OpenFileDialog1.Multiselect = False
		If OpenFileDialog1.ShowDialog = DialogResult.Cancel Then
			Exit Sub
		End If
		
		Dim strSourceFilePath As String = OpenFileDialog1.FileName
		Dim diWriteDevice As IDiscInfo
		
		mobjDevice.Refresh(True)
		diWriteDevice = mobjDevice.GetDiscInfo
		' The media must be present and open; a missing disc or one reported as not open stops the
		' burn before any settings change.
		If diWriteDevice.GetMediaType = IDiscInfo.eMediaType.MEDIA_NONE Or Not diWriteDevice.IsOpen Then
			MsgBox("Please Insert Writable Media before continuing!", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
			Exit Sub
		End If
		
		With mobjDataImage
			Dim vpItem As ValuePair
			.ImageID = 1
			vpItem = cboWriteSpeed.Items.Item(cboWriteSpeed.SelectedIndex)
			.WriteSpeed = vpItem.Value
			.VerifyData = False
			.CacheMode = False
			.TestMode = chkTestWrite.CheckState = CheckState.Checked
			.CloseDisc = True
			.BufferProtect = chkUseBufferProtect.CheckState = CheckState.Checked
			If chkDiscAtOnce.CheckState = CheckState.Checked Then
				.DataWriteMode = IDataImage.eDataWriteMode.DWRITE_DISC_AT_ONCE
			Else
				.DataWriteMode = IDataImage.eDataWriteMode.DWRITE_TRACK_AT_ONCE
			End If
		End With
		
		'START BURNING THE IMAGE
		If (mobjDataImage.WriteDiscFromImageFile(strSourceFilePath, mobjDevice) = False) Then
			MsgBox("Disc Write could not be started.", MsgBoxStyle.Critical, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
		Else
			EnableForm(False)
		End If
		Exit Sub
		
ErrProcess: 
		EnableForm(True)
	End Sub
	
	
	Public Sub mnuFileBootOptions_Popup( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuFileBootOptions.Popup
		mnuFileBootOptions_Click(eventSender, eventArgs)
	End Sub
	
	
	Public Sub mnuFileBootOptions_Click( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles mnuFileBootOptions.Click
		Call frmBoot.ShowBootOptions(mobjDataImage, Me)
	End Sub
	
	
	''' <summary>
	''' The combo item's value is the engine's device number, not the combo index, because
	''' non-writers are left out of the list.
	''' </summary>
	Private Sub cboDevices_SelectedIndexChanged( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles cboDevices.SelectedIndexChanged
		Dim shtDeviceNumber As Short
		With cboDevices
			shtDeviceNumber = CType(.Items.Item(.SelectedIndex), ValuePair).Value
		End With
		mobjDevice = mobjDVDEngine.GetDevice(shtDeviceNumber)
		LoadWriteSpeedCombo()
		
		' The buffer protection box follows the new device: enabled and checked when the feature
		' is supported, disabled and unchecked when not.
		If mobjDevice.IsFeatureSupported(IDevice.eFeatures.FT_BUFFER_PROTECTION) Then
			chkUseBufferProtect.Enabled = True
			chkUseBufferProtect.CheckState = CheckState.Checked
		Else
			chkUseBufferProtect.Enabled = False
			chkUseBufferProtect.CheckState = CheckState.Unchecked
		End If
	End Sub
	
	Private Sub txtVolIdentifier_TextChanged( ByVal eventSender As System.Object,  ByVal eventArgs As System.EventArgs) Handles txtVolIdentifier.TextChanged
		If mblnLoadingform = True Then Exit Sub
		' The root node is Nodes(0), so the volume name shows as the tree's top label.
		Me.tvwFolders.Nodes.Item(0).Text = txtVolIdentifier.Text
	End Sub
	
	Private Sub lvwImageFiles_AfterLabelEdit( ByVal sender As System.Object,  ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lvwImageFiles.AfterLabelEdit
		' The list item's Tag holds the file's old image path, which the layout needs to find the
		' file.
		Dim strFile As String = lvwImageFiles.SelectedItems(0).Tag
		If Not mobjDataImage.GetFileLayout().RenameFile(strFile, e.Label) Then
			MsgBox("File could not be renamed.", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
		End If
		UpdateImage()
	End Sub
	
	Private Sub lvwImageFiles_DragEnter( ByVal sender As System.Object,  ByVal e As System.Windows.Forms.DragEventArgs) Handles lvwImageFiles.DragEnter
		' Only file drops get the Copy effect; for anything else the effect is left as it is and
		' DragDrop is not reached.
		If e.Data.GetDataPresent(DataFormats.FileDrop) = True Then
			e.Effect = DragDropEffects.Copy
		End If
	End Sub
	
	Private Sub lvwImageFiles_DragDrop( ByVal sender As System.Object,  ByVal e As System.Windows.Forms.DragEventArgs) Handles lvwImageFiles.DragDrop
		DoItemDrop(e)
	End Sub
	
	Private Sub tvwFolders_BeforeLabelEdit( ByVal sender As System.Object,  ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvwFolders.BeforeLabelEdit
		'CHECK IF THE ROOT DIRECTORY IS SELECTED - THIS SHOULD NOT BE RENAMED
		If CStr(tvwFolders.SelectedNode.Tag) = "\" Then
			MsgBox("Root directory can not be renamed.", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
			e.CancelEdit = True
		End If
	End Sub
	
	Private Sub tvwFolders_DragEnter( ByVal sender As System.Object,  ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwFolders.DragEnter
		If e.Data.GetDataPresent(DataFormats.FileDrop) = True Then
			e.Effect = DragDropEffects.Copy
		End If
	End Sub
	
	Private Sub tvwFolders_DragDrop( ByVal sender As System.Object,  ByVal e As System.Windows.Forms.DragEventArgs) Handles tvwFolders.DragDrop
		DoItemDrop(e)
	End Sub
	
	Private Sub tvwFolders_AfterSelect( ByVal sender As System.Object,  ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwFolders.AfterSelect
		' Selecting a folder lists its files through LoadFileList and the enumeration callbacks.
		LoadFileList(tvwFolders.SelectedNode.Tag)
	End Sub
	
	Private Sub tvwFolders_AfterLabelEdit( ByVal sender As System.Object,  ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvwFolders.AfterLabelEdit
		
		' The layout is asked to rename by the node's current Tag; when it succeeds,
		' OnItemImagePathChangedHandler updates the Tag to the new path.
		If Not mobjFileLayout.RenameFolder(tvwFolders.SelectedNode.Tag, e.Label) Then
			MsgBox("Folder could not be renamed.", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
		End If
		
		UpdateImage()
	End Sub
	
	
	''' <summary>
	''' Walks every device the engine reports and lists only writers; selecting index 0 raises
	''' SelectedIndexChanged, which sets mobjDevice. With no writers mobjDevice stays Nothing and
	''' EnableForm keeps the device-dependent controls off.
	''' </summary>
	Private Sub LoadDeviceCombo()
		Dim oDevice As IDevice
		Dim shtDeviceNumber As Short
		Dim vpItem As ValuePair
		
		cboDevices.Items.Clear()
		For shtDeviceNumber = 0 To mobjDVDEngine.GetDeviceCount - 1
			oDevice = mobjDVDEngine.GetDevice(shtDeviceNumber)
			'ADD OUR DISPLAY STRING.
			If oDevice.IsWriter() Then
				' Keeps the engine's device number: if device 0 is not a writer and device 1 is,
				' combo index 0 holds the value 1.
				vpItem = New ValuePair(oDevice.GetDeviceString(), shtDeviceNumber)
				cboDevices.Items.Add(vpItem)
			End If
		Next shtDeviceNumber
		If cboDevices.Items.Count > 0 Then
			cboDevices.SelectedIndex = 0
		Else
			MsgBox("There are no compatible devices reported." & vbCrLf & "Some older devices are not currently supported.", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
		End If
	End Sub
	
	''' <summary>
	''' Lists the selected device's write speeds, each shown as a multiple and stored as the raw
	''' value passed to WriteSpeed.
	''' </summary>
	Private Sub LoadWriteSpeedCombo()
		Dim shtSpeed As Short
		Dim shtSpeedCount As Short
		Dim vpItem As ValuePair
		Dim dblDisplaySpeed As Double
		
		cboWriteSpeed.Items.Clear()
		mobjDevice.Refresh(False)
		shtSpeedCount = mobjDevice.GetWriteSpeedCount
		If shtSpeedCount = 0 Then
			' With no speeds reported, a single "MAX" entry with value 0 is offered so the combo
			' always has a selection.
			cboWriteSpeed.Items.Add(New ValuePair("MAX", 0))
		Else
			For shtSpeed = 0 To shtSpeedCount - 1
				Dim lngSpeed As Integer = mobjDevice.GetWriteSpeedValue(shtSpeed)
				dblDisplaySpeed = mobjDevice.CalculateDisplaySpeed(lngSpeed)
				' "{0:#.0}" keeps one decimal place and drops a leading zero, so 4.0 prints "4.0x"
				' and 0.5 prints ".5x".
				vpItem = New ValuePair(String.Format("{0:#.0}x", dblDisplaySpeed), lngSpeed)
				cboWriteSpeed.Items.Add(vpItem)
			Next shtSpeed
		End If
		If cboWriteSpeed.Items.Count > 0 Then
			cboWriteSpeed.SelectedIndex = 0
		End If
	End Sub
	
	''' <summary>
	''' Returns False, after telling the user, when no open writable disc is loaded or the image is
	''' larger than the free space.
	''' </summary>
	Private Function CheckWriteDisc() As Boolean
		Dim strMsg As String
		Dim iSizeBytes As ULong
		Dim iFreeBytes As ULong
		Dim diWriteDevice As IDiscInfo
		
		mobjDevice.Refresh(True)
		diWriteDevice = mobjDevice.GetDiscInfo
		If diWriteDevice.GetMediaType = IDiscInfo.eMediaType.MEDIA_NONE Or Not diWriteDevice.IsOpen Then
			MsgBox("Please Insert Writable Media before continuing!", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
			Return False
		End If
		
		'CHECK IF THE IMAGE WILL FIT ON THE SELECTED DISC.
		iFreeBytes = mobjDevice.GetFreeSpaceBlocks(True) * mobjDataImage.GetBlockSize
		iSizeBytes = mobjDataImage.GetImageSizeBytes
		If iFreeBytes < iSizeBytes Then
			strMsg = "Free Space on the loaded disc is " & ConvertBytesToMBString(iFreeBytes) & " MB!" & vbCrLf & "This data image requires " & ConvertBytesToMBString(iSizeBytes) & " MB of Free Space!"
			MsgBox(strMsg, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
			Return False
		End If
		Return True
	End Function
	
	''' <summary>
	''' Depth-first search from sourceNode, checking the node itself, then each child and that
	''' child's subtree in order; the first node whose Tag equals strImagePath is returned, or
	''' Nothing if none does.
	''' </summary>
	Private Function FindTreeItem(ByVal sourceNode As System.Windows.Forms.TreeNode,  ByVal strImagePath As String) As System.Windows.Forms.TreeNode
		Dim nodChild As System.Windows.Forms.TreeNode
		'CHECK IF THE SOURCE NODE IS THE DESIRED ONE.
		If (CStr(sourceNode.Tag) = strImagePath) Then
			Return sourceNode
		End If
		'ITERATE THROUGH EACH SUBNODE.
		For	Each nodChild In sourceNode.Nodes
			If (CStr(nodChild.Tag) = strImagePath) Then
				Return nodChild
			Else
				Dim oRet As System.Windows.Forms.TreeNode = FindTreeItem(nodChild, strImagePath)
				If Not IsNothing(oRet) Then
					Return oRet
				End If
			End If
		Next nodChild
		
		Return Nothing
	End Function
	
	''' <summary>
	''' Rebuilds the view for an empty image: a single root node tagged "\" named "New Disc", with
	''' the same name written to the text box and the volume ID.
	''' </summary>
	Private Sub ResetImage()
		Dim oNode As New System.Windows.Forms.TreeNode
		Dim strName As String
		
		lvwImageFiles.Items.Clear()
		tvwFolders.Nodes.Clear()
		
		strName = "New Disc"
		oNode.Text = strName
		oNode.ImageIndex = 3
		oNode.SelectedImageIndex = 3
		oNode.Tag = "\"
		tvwFolders.ShowRootLines = False
		' The root must be added before the text box changes, because its TextChanged handler
		' writes to Nodes(0).
		tvwFolders.Nodes.Add(oNode)
		txtVolIdentifier.Text = strName
		mobjDataImage.GetVolumeInfo.VolumeID = strName
		RecalcImageSize()
	End Sub
	
	''' <summary>
	''' Tests the Directory bit of the path's attributes; a path that does not exist raises an error
	''' from GetAttr.
	''' </summary>
	Private Function IsPathDirectory( ByRef strPath As String) As Boolean
		Dim fa As Microsoft.VisualBasic.FileAttribute
		
		fa = GetAttr(strPath)
		If (fa And FileAttribute.Directory) = FileAttribute.Directory Then
			Return True
		Else
			Return False
		End If
	End Function
	
	''' <summary>
	''' Clears the list, then EnumerateItems fills it again through OnItemEnumHandler for each file
	''' in the folder.
	''' </summary>
	Private Sub LoadFileList( ByVal strCurrentDestPath As String)
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		lvwImageFiles.Items.Clear()
		mobjFileLayout.EnumerateItems(strCurrentDestPath)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' Turns the editing controls on or off together; Cancel is the opposite, so it is only usable
	''' while a write runs, and mblnUnloadOk follows the same flag.
	''' </summary>
	Private Sub EnableForm( ByRef blnEnable As Boolean)
		mnuFile.Enabled = blnEnable
		' Without a writer there is no device for the device menu, the import or the write.
		mnuDevice.Enabled = blnEnable And Not mobjDevice Is Nothing
		' This item does not follow blnEnable, but the whole File menu is disabled while a write
		' runs.
		mnuFileImportLastSession.Enabled = Not mobjDevice Is Nothing
		mnuHelp.Enabled = blnEnable
		cboDevices.Enabled = blnEnable
		cboWriteSpeed.Enabled = blnEnable
		lvwImageFiles.Enabled = blnEnable
		tvwFolders.Enabled = blnEnable
		cmdWriteDisc.Enabled = blnEnable And Not mobjDevice Is Nothing
		chkCacheImage.Enabled = blnEnable
		chkFinalizeDisc.Enabled = blnEnable
		chkTestWrite.Enabled = blnEnable
		cboVolumeType.Enabled = blnEnable
		txtVolIdentifier.Enabled = blnEnable
		chkUseMode2XA.Enabled = blnEnable
		chkAutoVerify.Enabled = blnEnable
		chkUseFileDates.Enabled = blnEnable
		chkDiscAtOnce.Enabled = blnEnable
		' Buffer protection stays off when there is no device or the device lacks the feature,
		' even when the form is enabled.
		If ((Not mobjDevice Is Nothing AndAlso mobjDevice.IsFeatureSupported(IDevice.eFeatures.FT_BUFFER_PROTECTION)) And blnEnable) Then
			chkUseBufferProtect.Enabled = True
		Else
			chkUseBufferProtect.Enabled = False
		End If
		cmdCancel.Enabled = Not blnEnable
		mblnUnloadOk = blnEnable
		If blnEnable = True Then
			Me.Cursor = System.Windows.Forms.Cursors.Default
		Else
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		End If
		' Lets the enabled states and cursor show at once, before a long-running call continues.
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	''' <summary>
	''' Adds each dropped path under the selected folder: a folder is added with its contents as
	''' "\*.*", a file as a single item.
	''' </summary>
	Private Sub DoItemDrop( ByRef e As System.Windows.Forms.DragEventArgs)
		Dim vStringArray As String()
		Dim strSourcePath As String
		Dim strItemName As String
		Dim blnDir As Boolean
		Dim strDestPath As String = ""
		
		If Not e.Data.GetDataPresent(DataFormats.FileDrop, True) Then Exit Sub
		'Get the data in string array format
		vStringArray = e.Data.GetData(DataFormats.FileDrop)
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		If Not tvwFolders.SelectedNode Is Nothing Then
			' The root's Tag "\" becomes an empty prefix so paths start with a single "\": with
			' Tag "\Docs", dropping "C:\x\a.txt" adds "\Docs\a.txt", and with the root selected it
			' adds "\a.txt".
			If CStr(tvwFolders.SelectedNode.Tag) <> "\" Then
				strDestPath = tvwFolders.SelectedNode.Tag
			End If
		End If
		For	Each strSourcePath In vStringArray
			strItemName = GetLastPathItem(strSourcePath)
			
			blnDir = IsPathDirectory(strSourcePath)
			If blnDir = True Then
				mobjFileLayout.AddFolder(strSourcePath & "\*.*", strDestPath & "\" & strItemName)
			Else
				mobjFileLayout.AddItem(strSourcePath, strDestPath & "\" & strItemName)
			End If
		Next strSourcePath
		UpdateImage()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' Refreshes the file list for the selected folder, or for the root when nothing is selected,
	''' then recomputes the size shown in the status bar.
	''' </summary>
	Private Sub UpdateImage()
		If Not tvwFolders.SelectedNode Is Nothing Then
			LoadFileList(tvwFolders.SelectedNode.Tag)
			tvwFolders.SelectedNode.Expand()
		Else
			LoadFileList("\")
			tvwFolders.ExpandAll()
		End If
		RecalcImageSize()
	End Sub
	
	''' <summary>
	''' Panel 0 gets the image size, panels 1 and 2 the layout's file and folder counts; panel 0 is
	''' shared with the write status text, so this overwrites any earlier message.
	''' </summary>
	Private Sub RecalcImageSize()
		Dim iSizeBytes As ULong
		Dim strSize As String
		
		iSizeBytes = mobjDataImage.GetImageSizeBytes()
		strSize = "Data Image Size: " & ConvertBytesToMBString(iSizeBytes)
		sbrStatus.Panels(0).Text = strSize
		sbrStatus.Panels(1).Text = "Files: " & mobjFileLayout.GetFileCount
		sbrStatus.Panels(2).Text = "Folders: " & mobjFileLayout.GetFolderCount
	End Sub
	
	Private Function GetLastPathItem( ByRef strPath As String) As String
		' InStrRev returns a 1-based position, which works as a 0-based Substring start just past
		' the directory separator ("\" on Windows, "/" on Linux). Example: "C:\x\a.txt" gives 5
		' and then "a.txt". With no separator the result is 0, and the whole string is returned.
		' "D:\" gives an empty name.
		Dim shtPos As Short = InStrRev(strPath, System.IO.Path.DirectorySeparatorChar)
		Dim strRet As String = strPath.Substring(shtPos)
		Return strRet
	End Function
End Class
End Namespace
