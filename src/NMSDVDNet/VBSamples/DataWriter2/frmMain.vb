' A Windows Forms window that builds a data disc image from chosen files and folders and burns it
' to a selected writer drive, with drive erase, eject, tray close and import of a disc's previous
' session. Load creates the engine, the data image and its file layout, then fills the drive list,
' whose first selection binds mobjDevice, the speed list and the free-space display. The engine
' reports progress through callbacks assigned in AssignDelegateHandlers, and most of them
' re-invoke themselves on the UI thread before touching controls. EnableForm switches between idle
' and busy, and mblnUnloadOk, which it also sets, decides whether Closing lets the window close
' during a write or erase.
Option Strict Off
Option Explicit On
Imports SelviTor.NMSDVDNet
Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' True until Load begins; the drive and import-checkbox handlers return at once while it is
	''' set, so events raised before Load do nothing.
	''' </summary>
	Private mblnLoadingform As Boolean = True 'Used to prevent coding of default formatting
	''' <summary>
	''' Read by frmMain_Closing, where False cancels the close; EnableForm and the erase handlers
	''' keep it False while a write or erase runs.
	''' </summary>
	Private mblnUnloadOk As Boolean
	Private mobjDVDEngine As DVDEngine
	''' <summary>
	''' The currently selected writer, or Nothing when LoadDeviceCombo found none; every device menu
	''' action and the write use it.
	''' </summary>
	Private mobjDevice As IDevice
	Private mobjDataImage As IDataImage
	''' <summary>
	''' Obtained from the data image in Load, so items added through it change the image size that
	''' RecalcImageSize and CheckWriteDisc read.
	''' </summary>
	Private mobjFileLayout As IFileLayout
	
	''' <summary>
	''' Called from Load and again on every drive change; the image and layout callbacks are set to
	''' the same methods each time, while the erase callbacks go onto whichever device is current.
	''' </summary>
	Private Sub AssignDelegateHandlers()
		'DOcumented Events for DataImage
		mobjDataImage.OnWriteStatusEvent = AddressOf OnWriteStatusHandler
		mobjDataImage.OnWriteErrorEvent = AddressOf OnWriteErrorHandler
		mobjDataImage.OnTrackFileStatusEvent = AddressOf OnTrackFileStatusHandler
		mobjDataImage.OnTrackFileWarningEvent = AddressOf OnTrackFileWarningHandler
		'Documented Events for FileLayout
		mobjDataImage.FileLayout_OnItemAddedEvent = AddressOf OnItemAddedHandler
		mobjDataImage.FileLayout_OnLayoutResetEvent = AddressOf OnLayoutResetHandler
		'Documented Events for Device
		If mobjDevice Is Nothing Then Exit Sub
		mobjDevice.OnEraseStatusEvent = AddressOf OnEraseStatusHandler
		mobjDevice.OnEraseErrorEvent = AddressOf OnEraseErrorHandler
	End Sub
	
	''' <summary>
	''' Maps each write phase code either to status bar text or to the progress bar, and the three
	''' final codes (complete, cancelled, error) re-enable the form.
	''' </summary>
	Private Sub OnWriteStatusHandler(ByVal eventSender As Object, ByVal eventArgs As OnWriteStatusEventArgs)
		' The engine may raise this on another thread; Invoke runs this same method on the UI
		' thread with the same arguments, and Exit Sub keeps the body from also running on the
		' calling thread.
		If Me.InvokeRequired Then
			Dim d As OnWriteStatusEventHandler = AddressOf OnWriteStatusHandler
			Invoke(d, New Object() {eventSender, eventArgs})
			Exit Sub
		End If
		
		With eventArgs.status
			'Purpose book-keeping Events.
			Select Case .GetWriteStatusCode
				Case IWriteStatus.eWriteStatusCode.writeStatus_PreparingImage
					sbrStatus.Panels(0).Text = "Preparing Image...."
					
				Case IWriteStatus.eWriteStatusCode.writeStatus_VerifyLeadinData
					' GetImageProgress must lie within prgTotal's Minimum to Maximum range, since
					' ProgressBar.Value throws ArgumentOutOfRangeException outside it.
					prgTotal.Value = eventArgs.status.GetImageProgress
					
				Case IWriteStatus.eWriteStatusCode.writeStatus_VerifyFileData
					prgTotal.Value = eventArgs.status.GetImageProgress
					
				Case IWriteStatus.eWriteStatusCode.writeStatus_WriteLeadinData
					'show curr leadin status
					sbrStatus.Panels(0).Text = "Writing Lead-in...."
					
				Case IWriteStatus.eWriteStatusCode.writeStatus_WriteFileData
					'show progress
					prgTotal.Value = eventArgs.status.GetImageProgress
					
				Case IWriteStatus.eWriteStatusCode.writeStatus_WriteLeadoutData
					'show curr leadout status
					sbrStatus.Panels(0).Text = "Writing Lead-out...."
					
				Case IWriteStatus.eWriteStatusCode.writeStatus_CloseDisc
					sbrStatus.Panels(0).Text = "Updating Volume...."
					
				Case IWriteStatus.eWriteStatusCode.writeStatus_CloseTrack
					sbrStatus.Panels(0).Text = "Closing Track...."
					
				Case IWriteStatus.eWriteStatusCode.writeStatus_WriteComplete
					sbrStatus.Panels(0).Text = "Write Completed!"
					' The message depends on whether the image was set to verify after writing.
					If mobjDataImage.VerifyData Then
						MsgBox("Write and Verify Complete!", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
					Else
						MsgBox("Write Complete!", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
					End If
					' Re-enabling also sets mblnUnloadOk, so the window may be closed again.
					EnableForm(True)
					
				Case IWriteStatus.eWriteStatusCode.writeStatus_WriteCanceled
					sbrStatus.Panels(0).Text = "Write Cancelled...."
					MsgBox("Write Cancelled!", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
					EnableForm(True)
					
				Case IWriteStatus.eWriteStatusCode.writeStatus_WriteError
					' The error text goes to panel 1, so panel 0 keeps the last phase text shown
					' before the error.
					sbrStatus.Panels(1).Text = "Write Error!"
					EnableForm(True)
			End Select
			
		End With
		
	End Sub
	
	''' <summary>
	''' Only reports the error; the controls are re-enabled by the writeStatus_WriteError case of
	''' OnWriteStatusHandler, not here.
	''' </summary>
	Private Sub OnWriteErrorHandler(ByVal eventSender As Object, ByVal eventArgs As OnWriteErrorEventArgs)
		If Me.InvokeRequired Then
			Dim d As OnWriteErrorEventHandler = AddressOf OnWriteErrorHandler
			Invoke(d, New Object() {eventSender, eventArgs})
			Exit Sub
		End If
		
		Dim strMsg As String
		With eventArgs
			strMsg = GetWriteErrorMsg(.error, eventArgs.imageID)
		End With
		'Do we want it to abort ???
		MsgBox(strMsg, MsgBoxStyle.Critical)
	End Sub
	
	''' <summary>
	''' Shows which file of which track is being read; track 3, file index 12, "a.txt" gives "Track
	''' 03 - Reading...12 - a.txt", as {0:00} pads the track to two digits.
	''' </summary>
	Private Sub OnTrackFileStatusHandler(ByVal eventSender As Object, ByVal eventArgs As OnTrackFileStatusEventArgs)
		If Me.InvokeRequired Then
			Dim d As OnTrackFileStatusEventHandler = AddressOf OnTrackFileStatusHandler
			Invoke(d, New Object() {eventSender, eventArgs})
			Exit Sub
		End If
		With eventArgs.status
			'Purpose book-keeping Events.
			sbrStatus.Panels(0).Text = String.Format("Track {0:00} - Reading...{1} - {2}", .GetTrackNumber, .GetFileIndex, .GetFileName)
		End With
	End Sub
	
	''' <summary>
	''' Marks the warning as ignored before the box is shown, and the box's OK or Cancel answer is
	''' not read, so the write goes on whatever the user picks.
	''' </summary>
	Private Sub OnTrackFileWarningHandler(ByVal eventSender As Object, ByVal eventArgs As OnTrackFileWarningEventArgs)
		If Me.InvokeRequired Then
			Dim d As OnTrackFileWarningEventHandler = AddressOf OnTrackFileWarningHandler
			Invoke(d, New Object() {eventSender, eventArgs})
			Exit Sub
		End If
		eventArgs.ignoreWarning = True 'don't care for this sample (for now)
		Dim strMsg As String
		With eventArgs.error
			'Purpose book-keeping Events.
			strMsg = "File Warning(" & .GetFileErrorCode & "):" & .GetFileName & vbCrLf & .GetErrorMsg
		End With
		MsgBox(strMsg, MsgBoxStyle.Critical Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
	End Sub
	
	''' <summary>
	''' Adds one list row per item the layout reports; icon 0 of ImageList1 marks a folder and icon
	''' 2 a file, and folders get an empty size column.
	''' </summary>
	Private Sub OnItemAddedHandler(ByVal eventSender As Object, ByVal eventArgs As FileLayout_DataItemEventArgs)
		Dim objItem As System.Windows.Forms.ListViewItem
		Dim strItem As String
		
		strItem = eventArgs.dataItem.GetImagePath
		If eventArgs.dataItem.IsFolder Then
			objItem = lvwItems.Items.Add(strItem, 0)
			objItem.SubItems.Add("")
			' HH is the 24-hour hour, so an afternoon time shows as "13:05:00 PM".
			objItem.SubItems.Add(String.Format("{0:MM/dd/yyyy HH:mm:ss tt}", eventArgs.dataItem.GetFileTime))
		Else
			objItem = lvwItems.Items.Add(strItem, 2)
			' The "/" is floating-point division, so fractions of a KB survive; with en-US
			' formatting 2,048,000 bytes give "2,000.00 KB" and 512 bytes give "00.50 KB", because
			' "0,0" demands at least two integer digits.
			objItem.SubItems.Add(String.Format("{0:0,0.00} KB", eventArgs.dataItem.GetFileSize / 1024))
			objItem.SubItems.Add(String.Format("{0:MM/dd/yyyy HH:mm:ss tt}", eventArgs.dataItem.GetFileTime))
		End If
		sbrStatus.Panels(0).Text = "Adding...." & eventArgs.dataItem.GetSourceFilePath
	End Sub
	
	''' <summary>
	''' Rebuilds the list, volume ID and size display whenever the layout reports a reset.
	''' </summary>
	Private Sub OnLayoutResetHandler(ByVal eventSender As Object, ByVal eventArgs As ImageIDEventArgs)
		ResetImage()
	End Sub
	
	'events from a device
	
	Private Sub OnEraseErrorHandler(ByVal eventSender As Object, ByVal eventArgs As OnEraseErrorEventArgs)
		If Me.InvokeRequired Then
			Dim d As OnEraseErrorEventHandler = AddressOf OnEraseErrorHandler
			Invoke(d, New Object() {eventSender, eventArgs})
			Exit Sub
		End If
		
		' Does not re-enable the controls; it only allows the window to close again.
		Dim strMsg As String
		
		'Oh Shit, bummer event - tell the caller
		strMsg = "Device Error: (" & eventArgs.error.GetDeviceErrorCode & ")   " & eventArgs.error.GetErrorContextMsg
		' The message reads "Device Error: (code)   context", a line break, then "(sense string)
		' sense message".
		strMsg = strMsg & vbCrLf & "(" & eventArgs.error.GetSenseString & ") " & eventArgs.error.GetSenseErrorMsg
		
		MsgBox(strMsg, MsgBoxStyle.Critical)
		mblnUnloadOk = True
	End Sub
	
	''' <summary>
	''' Nothing disables the form when an erase is started, so the first DEVICE_ERASING event does
	''' it and blocks closing; the complete and error codes undo both.
	''' </summary>
	Private Sub OnEraseStatusHandler(ByVal eventSender As Object, ByVal eventArgs As OnEraseStatusEventArgs)
		If Me.InvokeRequired Then
			Dim d As OnEraseStatusEventHandler = AddressOf OnEraseStatusHandler
			Invoke(d, New Object() {eventSender, eventArgs})
			Exit Sub
		End If
		With eventArgs
			Select Case .status
				Case OnEraseStatusEventArgs.eEraseStatusCode.DEVICE_ERASING
					mblnUnloadOk = False
					sbrStatus.Panels(0).Text = "Erasing Disc...Please Wait!!"
					EnableForm(False)
					prgTotal.Value = .progress
					
				Case OnEraseStatusEventArgs.eEraseStatusCode.DEVICE_ERASE_COMPLETE
					sbrStatus.Panels(0).Text = "Erase operation complete!!!"
					MsgBox("Erase Completed!!!", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
					EnableForm(True)
					mblnUnloadOk = True
					
				Case OnEraseStatusEventArgs.eEraseStatusCode.DEVICE_ERASE_ERROR
					sbrStatus.Panels(0).Text = "Error Erasing Disc!!!"
					EnableForm(True)
					mblnUnloadOk = True
					
					'aggregated event
				Case OnEraseStatusEventArgs.eEraseStatusCode.DEVICE_PROGRESS
					prgTotal.Value = .progress
					
			End Select
			
		End With
	End Sub
	
	''' <summary>
	''' Lists only writers, storing each one's engine index with its text, so combo positions map
	''' back to engine indices; with a reader at 0 and a writer at 1, combo item 0 holds 1.
	''' </summary>
	Private Sub LoadDeviceCombo()
		Dim objDevice As IDevice
		Dim intCount As Short
		
		cboDevices.Items.Clear()
		
		' With no devices the loop runs zero times (0 To -1).
		For intCount = 0 To mobjDVDEngine.GetDeviceCount - 1
			
			objDevice = mobjDVDEngine.GetDevice(intCount)
			If objDevice.IsWriter Then
				cboDevices.Items.Add(New ValuePair(objDevice.GetDeviceString, intCount))
			End If
		Next intCount
		If cboDevices.Items.Count > 0 Then
			' Setting the index raises SelectedIndexChanged, which binds mobjDevice and fills the
			' speed list.
			cboDevices.SelectedIndex = 0
		Else
			MsgBox("There are no compatible devices reported." & vbNewLine & "Some older devices are not currently supported.", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
		End If
	End Sub
	
	''' <summary>
	''' Each entry shows the speed from CalculateDisplaySpeed but keeps the drive's raw value, which
	''' cmdWriteDisc_Click passes as WriteSpeed.
	''' </summary>
	Private Sub LoadWriteSpeedCombo()
		Dim dblSpeed As Double
		Dim intCount As Short
		Dim intWriteSpeed As Integer
		Dim intSpeedCount As Short
		
		cboWriteSpeed.Items.Clear()
		
		intSpeedCount = CShort(mobjDevice.GetWriteSpeedCount)
		
		' A drive reporting no speeds gets one "MAX" entry with value 0.
		If intSpeedCount = 0 Then
			cboWriteSpeed.Items.Add(New ValuePair("MAX", 0))
			'implied max write
		Else
			For intCount = 0 To intSpeedCount - 1
				intWriteSpeed = CInt(mobjDevice.GetWriteSpeedValue(intCount))
				dblSpeed = mobjDevice.CalculateDisplaySpeed(CUInt(intWriteSpeed))
				
				' "#.0" makes the leading digit optional: 8 gives "8.0x", 2.4 gives "2.4x" and 0.5
				' gives ".5x".
				cboWriteSpeed.Items.Add(New ValuePair(String.Format("{0:#.0}x", dblSpeed), intWriteSpeed))
			Next intCount
		End If
		If cboWriteSpeed.Items.Count > 0 Then
			cboWriteSpeed.SelectedIndex = 0
		End If
	End Sub
	
	''' <summary>
	''' Called at Load, on the layout reset callback and by File &gt; Clear.
	''' </summary>
	Private Sub ResetImage()
		'Clear the Image
		lvwItems.Items.Clear()
		'Set the VolumeID text
		txtVolIdentifier.Text = mobjDataImage.GetVolumeInfo.VolumeID
		
		RecalcImageSize()
	End Sub
	
	''' <summary>
	''' Free bytes are free blocks times the image block size; if GetBlockSize returned 2048, 1000
	''' blocks would give 2,048,000 bytes.
	''' </summary>
	Private Sub UpdateFreeSpace()
		Dim intBlocks As Integer
		Dim ulFreeSpace As ULong
		
		' Refreshing first makes the block count reflect the disc now in the drive.
		mobjDevice.Refresh(True)
		intBlocks = CInt(mobjDevice.GetFreeSpaceBlocks(True))
		ulFreeSpace = (intBlocks * mobjDataImage.GetBlockSize)
		sbrStatus.Panels(2).Text = "Free Space:" & ConvertBytesToMBString(ulFreeSpace)
	End Sub
	
	Private Sub RecalcImageSize()
		'Get the current Image Size
		Dim ulImageSize As ULong
		
		ulImageSize = mobjDataImage.GetImageSizeBytes
		' Panel 0 is later overwritten by add, write and erase status text.
		sbrStatus.Panels(0).Text = "Data Image Size: " & ConvertBytesToMBString(ulImageSize)
		sbrStatus.Panels(1).Text = "Files: " & CStr(mobjFileLayout.GetFileCount()) & " Folders: " & mobjFileLayout.GetFolderCount()
	End Sub
	
	''' <summary>
	''' Returns True only when media is present and open and its free space is at least the image
	''' size; each refusal shows its own message first.
	''' </summary>
	Private Function CheckWriteDisc() As Boolean
		Dim ulFreeSpace, ulImageSize As ULong
		Dim strMsg As String
		
		mobjDevice.Refresh(True)
		With mobjDevice.GetDiscInfo
			' Or evaluates both sides; either no media or a disc that is not open stops the write.
			If .GetMediaType = IDiscInfo.eMediaType.MEDIA_NO_MEDIA Or Not .IsOpen Then
				'Must have open media
				MsgBox("Please Insert Writable Media before continuing!", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
				CheckWriteDisc = False
				Exit Function
			End If
		End With
		
		'Check for FreeSpace
		ulFreeSpace = (mobjDevice.GetFreeSpaceBlocks(True) * CShort(mobjDataImage.GetBlockSize))
		ulImageSize = mobjDataImage.GetImageSizeBytes
		' Equal sizes count as enough space.
		If (ulFreeSpace < ulImageSize) Then
			strMsg = "Free Space on the loaded disc is " & ConvertBytesToMBString(ulFreeSpace) & " MB!" & vbNewLine & "This data image requires " & ConvertBytesToMBString(ulImageSize) & " MB of Free Space!"
			MsgBox(strMsg, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
			CheckWriteDisc = False
		Else
			CheckWriteDisc = True
		End If
		
	End Function
	
	Private Function GetLastPathItem(ByRef strPath As String) As String
		Dim intPos As Short
		
		' InStrRev gives the 1-based position of the last directory separator ("\" on Windows, "/"
		' on Linux), which as a 0-based Substring start skips the separator itself.
		' "C:\Data\a.txt" gives 8, so the result is "a.txt". "C:\"
		' gives 3, so the result is "" and the image item becomes "\". With no separator it gives
		' 0, so the whole string comes back.
		intPos = CShort(InStrRev(strPath, System.IO.Path.DirectorySeparatorChar))
		GetLastPathItem = strPath.Substring(intPos)
	End Function
	
	''' <summary>
	''' GetAttr returns the file attribute flags, and masking with Directory tests that one bit;
	''' GetAttr throws for a path that does not exist.
	''' </summary>
	Private Function IsPathDirectory(ByRef strPath As String) As Boolean
		'-The path is a drive letter and SLASH (to refer to the root of the that drive)
		'--use this to differentiate pwd-- in functions such as GetAttr.
		'-Finds out if the path is a directory.
		
		If ((GetAttr(strPath) And FileAttribute.Directory) = FileAttribute.Directory) Then
			IsPathDirectory = True
		Else : IsPathDirectory = False
		End If
	End Function
	
	''' <summary>
	''' Switches every input between idle (True) and busy (False); the cancel button always takes
	''' the opposite state.
	''' </summary>
	Private Sub EnableForm(ByRef blnEnable As Boolean)
		mnuFile.Enabled = blnEnable
		' Without a writer there is no device for the device menu, the write or the import.
		mnuDevice.Enabled = blnEnable And mobjDevice IsNot Nothing
		cboDevices.Enabled = blnEnable
		cmdWriteDisc.Enabled = blnEnable And mobjDevice IsNot Nothing
		txtVolIdentifier.Enabled = blnEnable
		cmdAddFolder.Enabled = blnEnable
		cmdAddFile.Enabled = blnEnable
		chkImportLast.Enabled = blnEnable And mobjDevice IsNot Nothing
		cboWriteSpeed.Enabled = blnEnable
		lvwItems.Enabled = blnEnable
		cmdCancelWrite.Enabled = Not blnEnable
		' This ties the close permission to the idle state.
		mblnUnloadOk = blnEnable
		
		If (blnEnable) Then
			Me.Cursor = Cursors.Default
		Else
			Me.Cursor = Cursors.WaitCursor
		End If
		' Processes pending messages so the new enabled state and cursor appear before a long call
		' starts.
		Application.DoEvents()
	End Sub
	
	''' <summary>
	''' Order matters: the flag is cleared first, the engine must initialize before anything uses
	''' it, and the image exists before the drive list and handlers are set.
	''' </summary>
	Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Clearing it before LoadDeviceCombo lets the first drive selection reach
		' cboDevices_SelectedIndexChanged.
		mblnLoadingform = False 'Turn off placeholder SelectedIndexChanged code
		
		'Initialize Engine
		mobjDVDEngine = New DVDEngine
		Me.Text = "DataWriter2 (VB.NET) NMSDVD Burning SDK for .NET - Version " & mobjDVDEngine.GetVersion
		
		' End stops the application at once, so none of the later Load steps run.
		If Not mobjDVDEngine.Initialize(False) Then
			MsgBox("Devices Cannot be initialized...Contact support!")
			End
		End If
		
		'Initialize DataImage
		mobjDataImage = mobjDVDEngine.CreateDataImage
		mobjFileLayout = mobjDataImage.GetFileLayout
		' These image settings stay fixed for every write from this window.
		mobjDataImage.VolumeType = IDataImage.eVolumeType.DATA_VOLUME_BOTH
		mobjDataImage.ISOLevel = IDataImage.eISOLevel.ISO_LEVEL_2
		mobjDataImage.UseFileDates = True
		
		'Load Device Combo
		LoadDeviceCombo()
		
		' This must run after LoadDeviceCombo. Selecting the first drive there is what assigns
		' mobjDevice, and the erase handlers below are hooked on that object (a drive selected
		' later is hooked in cboDevices_SelectedIndexChanged).
		AssignDelegateHandlers()
		'Optionally load an Image here....
		
		'Assign the ImageList to the ListView on the DLG
		lvwItems.SmallImageList = ImageList1
		'Open Enabled
		EnableForm(True)
		'Init the Layout
		ResetImage()
		
	End Sub
	
	''' <summary>
	''' Refuses to close while a write or erase keeps mblnUnloadOk False.
	''' </summary>
	Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		'Clean up code if needed
		e.Cancel = Not mblnUnloadOk
	End Sub
	
	''' <summary>
	''' Adds one chosen file at the root of the image, then refreshes the size and counts.
	''' </summary>
	Private Sub cmdAddFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddFile.Click
		Dim strFile, strItem As String
		Dim objDataItem As IDataItem
		
		On Error GoTo ErrHandler
		OpenFileDialog1.Title = "Add Files to CD/DVD Image..."
		OpenFileDialog1.FileName = ""
		OpenFileDialog1.Filter = "Files (*.*)|*.*"
		OpenFileDialog1.Multiselect = False
		If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
			Exit Sub
		End If
		strFile = OpenFileDialog1.FileName
		' "C:\Data\a.txt" becomes image item "\a.txt".
		strItem = "\" & GetLastPathItem(strFile)
		objDataItem = mobjFileLayout.AddItem(strFile, strItem)
		' AddItem returning Nothing means the layout rejected the file; the size is still
		' recalculated.
		If objDataItem Is Nothing Then 'file is invalid
			'Sometimes it makes sense to add some validation messages
			MsgBox("Could not add '" & strFile & "' to the Image!", MsgBoxStyle.Critical)
		End If
		RecalcImageSize()
		Exit Sub
		
		'If the user got here they didn't select a document!
ErrHandler:
		' Any run-time error after On Error lands here, and the size display is then not
		' recalculated.
		MsgBox("A file was not added.", MsgBoxStyle.Information)
	End Sub
	
	''' <summary>
	''' Adds the chosen folder under its own name at the image root, passing a wildcard so the
	''' folder's contents are taken.
	''' </summary>
	Private Sub cmdAddFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddFolder.Click
		Dim strItem, strPath As String
		Dim objDataItem As IDataItem
		
		FolderBrowserDialog1.ShowNewFolderButton = False
		FolderBrowserDialog1.Description = "Add Folder to CD/DVD image"
		If FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
		strPath = FolderBrowserDialog1.SelectedPath
		
		If Len(strPath) > 0 Then
			strItem = "\" & GetLastPathItem(strPath)
			'Add the root slash if needed
			If Len(strPath) > 3 Then
				strPath = strPath & "\*.*"
			Else
				strPath = strPath & "*.*"
			End If
			objDataItem = mobjFileLayout.AddFolder(strPath, strItem)
			If objDataItem Is Nothing Then
				'Sometimes it makes sense to add some validation messages
				MsgBox("'" & strPath & "' could not be added to the CD/DVD image.", MsgBoxStyle.Critical)
				'Continue on!
			End If
		Else
			MsgBox("A Folder was not selected.", MsgBoxStyle.Information)
			Exit Sub
		End If
		RecalcImageSize()
	End Sub
	
	''' <summary>
	''' Only requests the cancel; the form stays disabled until the writeStatus_WriteCanceled status
	''' re-enables it.
	''' </summary>
	Private Sub cmdCancelWrite_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancelWrite.Click
		mobjDataImage.CancelWrite()
		sbrStatus.Panels(0).Text = "Aborting Write...Please Wait!"
	End Sub
	
	''' <summary>
	''' Checks the disc, copies the volume ID into the image, applies fixed write settings and
	''' starts the write; progress then arrives through the write callbacks.
	''' </summary>
	Private Sub cmdWriteDisc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdWriteDisc.Click
		Dim objvpSpeed As ValuePair
		
		If Not CheckWriteDisc Then Exit Sub
		
		'Setup for Write
		mobjDataImage.GetVolumeInfo.VolumeID = txtVolIdentifier.Text
		With mobjDataImage
			.ImageID = 1
			' Option Strict Off allows this implicit cast from Object; the "MAX" entry gives a
			' speed of 0.
			objvpSpeed = cboWriteSpeed.Items(cboWriteSpeed.SelectedIndex)
			.WriteSpeed = CUInt(objvpSpeed.Value)
			.Mode2XA = False
			.CloseDisc = False
			' Buffer underrun protection is switched on only when the drive reports that feature.
			.BufferProtect = mobjDevice.IsFeatureSupported(IDevice.eFeatures.FEATURE_BUFFER_UNDERRUN_PROTECTION)
			.DataWriteMode = IDataImage.eDataWriteMode.WRITE_MODE_DAO
		End With
		
		' A False return means the write never started, so the form stays enabled.
		If Not mobjDataImage.WriteDisc(mobjDevice) Then
			'Sometimes it makes sense to add some validation messages
			MsgBox("Disc Write could not be started.", MsgBoxStyle.Critical, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
			Exit Sub
		Else
			'Disable the Form until write/erase complete
			EnableForm(False)
		End If
		
	End Sub
	
	''' <summary>
	''' Each Popup handler below just runs the matching Click handler.
	''' </summary>
	Sub mnuDeviceErase_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceErase.Popup
		mnuDeviceErase_Click(eventSender, eventArgs)
	End Sub
	
	''' <summary>
	''' Checks for loaded, erasable media and picks a quick erase only when the drive supports the
	''' feature matching the media type; otherwise it does a full erase.
	''' </summary>
	Sub mnuDeviceErase_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceErase.Click
		Dim objDiscInfo As IDiscInfo
		Dim lMediaType As IDiscInfo.eMediaType
		Dim blnQuickErase As Boolean
		
		mobjDevice.Refresh(False)
		objDiscInfo = mobjDevice.GetDiscInfo
		lMediaType = objDiscInfo.GetMediaType
		
		If (lMediaType = IDiscInfo.eMediaType.MEDIA_NO_MEDIA) Then
			MsgBox("No Media Loaded.", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
			Exit Sub
		End If
		'If the media is erasable
		If Not objDiscInfo.IsErasable Then
			MsgBox("The current media is not re-writable.", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
		Else
			'Default to full-erase
			blnQuickErase = False
			
			'The DDS Quick Erase Media Types
			'This Hardware supports Quick Erase
			If (mobjDevice.IsFeatureSupported(IDevice.eFeatures.FEATURE_DVD_RW_LM) And (lMediaType = IDiscInfo.eMediaType.MEDIA_DVD_RW_LM)) Then
				blnQuickErase = True
			ElseIf (mobjDevice.IsFeatureSupported(IDevice.eFeatures.FEATURE_DVD_RW_DL) And (lMediaType = IDiscInfo.eMediaType.MEDIA_DVD_RW_DL)) Then 
				blnQuickErase = True
			ElseIf (mobjDevice.IsFeatureSupported(IDevice.eFeatures.FEATURE_DDCDRW_CAV) And (lMediaType = IDiscInfo.eMediaType.MEDIA_DDCD_RW_CAV)) Then 
				blnQuickErase = True
			ElseIf (mobjDevice.IsFeatureSupported(IDevice.eFeatures.FEATURE_DDCDRW_CLV) And (lMediaType = IDiscInfo.eMediaType.MEDIA_DDCD_RW_CLV)) Then 
				blnQuickErase = True
				'I't's a DVD+RW Disc (same as DVD-RW disc)
			ElseIf (mobjDevice.IsFeatureSupported(IDevice.eFeatures.FEATURE_DVD_PLUS_RW) And (lMediaType = IDiscInfo.eMediaType.MEDIA_DVD_PLUS_RW)) Then 
				blnQuickErase = True
			End If
			
			' Erases at the drive's maximum write speed; the erase status callbacks then drive the
			' form state.
			If Not mobjDevice.EraseDisc(blnQuickErase, mobjDevice.GetMaxWriteSpeed) Then
				MsgBox("Could not start Erase operation!!!", MsgBoxStyle.Critical, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
			End If
		End If
		
	End Sub
	
	Sub mnuDeviceCloseTray_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceCloseTray.Popup
		mnuDeviceCloseTray_Click(eventSender, eventArgs)
	End Sub
	
	Sub mnuDeviceCloseTray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceCloseTray.Click
		mobjDevice.Load(True)
	End Sub
	
	Sub mnuDeviceEject_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceEject.Popup
		mnuDeviceEject_Click(eventSender, eventArgs)
	End Sub
	
	Sub mnuDeviceEject_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceEject.Click
		mobjDevice.Eject(True)
	End Sub
	
	Sub mnuFileClear_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileClear.Popup
		mnuFileClear_Click(eventSender, eventArgs)
	End Sub
	
	''' <summary>
	''' ResetImage also runs here directly, so the list and size are refreshed right after the
	''' layout is cleared.
	''' </summary>
	Sub mnuFileClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileClear.Click
		mobjFileLayout.ResetLayout()
		ResetImage()
	End Sub
	
	Sub mnuFileExit_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileExit.Popup
		mnuFileExit_Click(eventSender, eventArgs)
	End Sub
	
	Sub mnuFileExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileExit.Click
		' Closing still refuses while a write or erase is running.
		Me.Close()
	End Sub
	
	''' <summary>
	''' Rebinds everything tied to the drive: the device object, its callbacks, free space, the
	''' speed list, and a rerun of the import check so a ticked box imports from the new drive.
	''' </summary>
	Private Sub cboDevices_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboDevices.SelectedIndexChanged
		Dim objvpDevice As ValuePair
		
		If mblnLoadingform Then  'if the form is still loading, then return.
			Exit Sub ' standard VB code coming here is needed, DON'T change this code
		End If
		
		' The stored value is the engine index saved by LoadDeviceCombo, not the combo position.
		objvpDevice = cboDevices.Items(cboDevices.SelectedIndex)
		mobjDevice = mobjDVDEngine.GetDevice(CShort(objvpDevice.Value))
		' Each drive has its own erase events, so the newly selected one gets the handlers too.
		AssignDelegateHandlers()
		UpdateFreeSpace()
		LoadWriteSpeedCombo()
		Call chkImportLast_CheckStateChanged(chkImportLast, New System.EventArgs())
	End Sub
	
	''' <summary>
	''' Imports the loaded disc's previous session into the image only when the box becomes ticked;
	''' unticking leaves the image as it is.
	''' </summary>
	Private Sub chkImportLast_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkImportLast.CheckStateChanged
		If mblnLoadingform Then Exit Sub ' standard VB code coming here is needed, DON'T change this code
		
		If chkImportLast.CheckState = CheckState.Unchecked Then Exit Sub
		
		
		mobjDevice.Refresh(False) 'Just to always show current state
		
		'Make sure there is a disc already loaded
		If mobjDevice.GetDiscInfo.GetMediaType = IDiscInfo.eMediaType.MEDIA_NO_MEDIA Then
			MsgBox("Please Insert a disc before importing!", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
		Else
			sbrStatus.Panels(0).Text = "Importing Previous Session..."
			' On success the image takes the imported session's volume ID and size, shown by the
			' next two steps.
			If mobjDataImage.ImportDiscSession(mobjDevice, IDataImage.eVolumeType.DATA_VOLUME_DEFAULT, 0) = False Then
				MsgBox("Previous Session could not be imported!", MsgBoxStyle.Critical, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
				Exit Sub
			End If
			
			'Set the VolumeID text
			txtVolIdentifier.Text = mobjDataImage.GetVolumeInfo.VolumeID
			RecalcImageSize()
		End If
	End Sub
End Class
