' Builds a queue of local files and writes them to a disc in an incremental session, and also
' erases, ejects and loads discs in a chosen writer drive. On load the form initialises the
' engine, creates a dynamic data image and resets its file layout. It then fills the device combo,
' whose selection change picks the drive, attaches the erase handlers, refreshes free space and
' write speeds, and can import the last session. Add File and Add Folder record FileItem entries
' in mclnFilesToWrite and keep running totals; Write Disc checks the media and free space, then
' WriteDisc opens a session, streams each file through the image in chunks and closes the session.
' The flags mblnUnloadOk and mbCancelWrite are shared by the handlers: the first controls whether
' the form may close, the second stops the write loops.
Imports SelviTor.NMSDVDNet

Namespace NMSDVDNet.VBSamples.DynamicDataWriter

Friend Class frmMain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When False, frmMain_Closing cancels the close. EnableForm sets it to the enabled state, and
    ''' the erase status and error handlers set it True again when an erase ends.
    ''' </summary>
    Dim mblnUnloadOk As Boolean
	Private mobjDVDEngine As DVDEngine
	Private mobjDevice As IDevice
	Private mobjDataImage As IDynamicDataImage
	Private mobjFileLayout As IFileLayout
	''' <summary>
	''' FileItem entries in the order they were added, and WriteDisc writes them in that order.
	''' ResetImage replaces it with an empty collection, and ResetImage runs at the end of
	''' frmMain_Load, so the collection exists before any add.
	''' </summary>
	Private mclnFilesToWrite As Collection
	''' <summary>
	''' Byte sum of FileItem.FileSize for queued files only; items brought in by an imported session
	''' are not counted. CheckWriteDisc compares it with the disc's free space.
	''' </summary>
	Private mulngTotalFileSize As ULong
	''' <summary>
	''' Set to zero at the start of each WriteDisc and increased by each chunk in
	''' WriteDynamicFileData.
	''' </summary>
	Private mulngTotalBytesWritten As ULong
	Private mlngTotalFileCount As Integer
    ''' <summary>
    ''' Set by the Cancel button and cleared at the start of WriteDisc. Cancel is enabled only while
    ''' the form is disabled, so the click reaches this flag through the DoEvents calls inside the
    ''' write loops.
    ''' </summary>
    Dim mbCancelWrite As Boolean

	''' <summary>
	''' Needs mobjDataImage and mobjDevice to be set first. The erase handlers attach to the
	''' selected device; cboDevices_SelectedIndexChanged calls this again for each newly selected
	''' one. With no writer there is no device to attach them to.
	''' </summary>
	Private Sub AssignDelegateHandlers()
		mobjDataImage.FileLayout_OnItemAddedEvent = AddressOf OnItemAddedHandler
		mobjDataImage.FileLayout_OnLayoutResetEvent = AddressOf OnLayoutResetHandler
		If mobjDevice Is Nothing Then Exit Sub
		mobjDevice.OnEraseStatusEvent = AddressOf OnEraseStatusHandler
		mobjDevice.OnEraseErrorEvent = AddressOf OnEraseErrorHandler
	End Sub
	
	''' <summary>
	''' Only items whose IsImported is true are listed here. Files queued by this form are put in
	''' the list by AddDynmaicFileToListView instead.
	''' </summary>
	Private Sub OnItemAddedHandler(ByVal eventSender As Object, ByVal eventArgs As FileLayout_DataItemEventArgs)
		Dim objItem As ListViewItem
		Dim strImagePath As String
			
		If eventArgs.dataItem.IsImported() = False Then
			Exit Sub
		End If
		
		strImagePath = eventArgs.dataItem.GetImagePath()
	
		' Folders use small image 0 and a blank size cell; files use image 1, as in
		' AddDynmaicFileToListView.
		If eventArgs.dataItem.IsFolder() Then
			objItem = lvwItems.Items.Add(strImagePath, 0)
			objItem.SubItems.Add("")
			objItem.SubItems.Add(String.Format("{0:MM/dd/yyyy HH:mm:ss tt}", eventArgs.dataItem.GetFileTime()))
		Else
			objItem = lvwItems.Items.Add(strImagePath, 1)
			' The size is shown in KB with two decimals. For example, 1536 bytes / 1024 = 1.5,
			' which prints as "01.50 KB" because the "0,0" pattern keeps at least two integer
			' digits.
			objItem.SubItems.Add(String.Format("{0:0,0.00} KB", eventArgs.dataItem.GetFileSize() / 1024))
			objItem.SubItems.Add(String.Format("{0:MM/dd/yyyy HH:mm:ss tt}", eventArgs.dataItem.GetFileTime()))
		End If
		
		sbrStatus.Panels(1).Text = "Adding...." & eventArgs.dataItem.GetSourceFilePath
	End Sub
	
	''' <summary>
	''' Resetting the image's file layout also clears the form's list, totals and queue through
	''' ResetImage.
	''' </summary>
	Private Sub OnLayoutResetHandler(ByVal eventSender As Object, ByVal eventArgs As ImageIDEventArgs)
        ResetImage()
	End Sub
	
	''' <summary>
	''' Erase events may arrive on a thread other than the UI thread. When InvokeRequired is true,
	''' the handler calls itself again through Invoke with the same arguments, so the message box
	''' and flag update run on the form's thread.
	''' </summary>
	Private Sub OnEraseErrorHandler(ByVal eventSender As Object, ByVal eventArgs As OnEraseErrorEventArgs)
		Dim strError As String
		If Me.InvokeRequired Then
			Dim d As New OnEraseErrorEventHandler(AddressOf OnEraseErrorHandler)
			Me.Invoke(d, New Object() {eventSender, eventArgs})
		Else
			strError = "Device Error: (" & eventArgs.error.GetDeviceErrorCode() & ")   " & eventArgs.error.GetErrorContextMsg() & vbNewLine & "(" & eventArgs.error.GetSenseString() & ") " & eventArgs.error.GetSenseErrorMsg()
			MsgBox(strError, MsgBoxStyle.Critical)
			mblnUnloadOk = True
		End If
	End Sub
	
	''' <summary>
	''' Moved to the UI thread in the same way as OnEraseErrorHandler before any control is touched.
	''' </summary>
	Private Sub OnEraseStatusHandler(ByVal eventSender As Object, ByVal eventArgs As OnEraseStatusEventArgs)
		If Me.InvokeRequired Then
			Dim d As New OnEraseStatusEventHandler(AddressOf OnEraseStatusHandler)
			Me.Invoke(d, New Object() {eventSender, eventArgs})
		Else
    		
			' BEGINING disables the form and blocks closing; COMPLETED and ERROR re-enable it.
			' Progress values fit the 0 to 100 range that mnuDeviceErase_Click sets before
			' EraseDisc.
			Select Case eventArgs.status
				Case OnEraseStatusEventArgs.eEraseStatusCode.ERASE_STATUS_BEGINING
					mblnUnloadOk = False
					sbrStatus.Panels(0).Text = "Erasing Disc...Please Wait!!"
					EnableForm((False))
					prgTotalProgress.Value = eventArgs.progress
				Case OnEraseStatusEventArgs.eEraseStatusCode.ERASE_STATUS_COMPLETED
					sbrStatus.Panels(0).Text = "Erase operation complete!!!"
					MsgBox("Erase Completed!!!", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
					EnableForm((True))
					mblnUnloadOk = True
				Case OnEraseStatusEventArgs.eEraseStatusCode.ERASE_STATUS_ERROR
					sbrStatus.Panels(0).Text = "Error Erasing Disc!!!"
					EnableForm((True))
					mblnUnloadOk = True
				Case OnEraseStatusEventArgs.eEraseStatusCode.ERASE_STATUS_PROGRESS
					prgTotalProgress.Value = eventArgs.progress
			End Select
		End If
	End Sub
	
	''' <summary>
	''' Only writer drives are listed, and each entry keeps the engine's device index, not its combo
	''' position. For example, with a reader at index 0 and a writer at index 1, the first combo
	''' entry holds 1. Setting SelectedIndex to 0 raises cboDevices_SelectedIndexChanged, which sets
	''' mobjDevice. With no writer, mobjDevice stays Nothing, which EnableForm and
	''' AssignDelegateHandlers check for.
	''' </summary>
	Private Sub LoadDeviceCombo()
		Dim objTmpDev As IDevice
		Dim index As Short
		
		cboDevices.Items.Clear()
		
		For index = 0 To (mobjDVDEngine.GetDeviceCount() - 1)
			objTmpDev = mobjDVDEngine.GetDevice(index)
			
			If objTmpDev.IsWriter Then
				cboDevices.Items.Add(New ValuePair(objTmpDev.GetDeviceString(), index))
			End If
		Next 
		
		If cboDevices.Items.Count > 0 Then
			cboDevices.SelectedIndex = 0
		Else
			MsgBox("There are no compatible devices reported." & vbNewLine & "Some older devices are not currently supported.", MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
		End If
	End Sub
	
	''' <summary>
	''' Each entry shows a display speed and keeps the raw speed value, which cmdWriteDisc_Click
	''' passes on as WriteSpeed. A drive that reports no speeds gets a single "MAX" entry with value
	''' 0, so the combo is never empty after a device is selected.
	''' </summary>
	Private Sub LoadWriteSpeedCombo()
		Dim index As Short
		Dim intWriteSpeed As Integer
		Dim dblDisplaySpeed As Double
		Dim lngCount As Short
		
		cboWriteSpeed.Items.Clear()
		
		lngCount = mobjDevice.GetWriteSpeedCount()
		
		If lngCount = 0 Then
			cboWriteSpeed.Items.Add(New ValuePair("MAX", 0))
		Else
			For index = 0 To (lngCount - 1)
				intWriteSpeed = mobjDevice.GetWriteSpeedValue(index)
				
				dblDisplaySpeed = mobjDevice.CalculateDisplaySpeed(intWriteSpeed)
				
				' The "#.0" pattern gives "8.0x" for 8, but ".5x" for 0.5, because "#" drops a
				' leading zero.
				cboWriteSpeed.Items.Add(New ValuePair(String.Format("{0:#.0}x", dblDisplaySpeed), intWriteSpeed))
			Next 
		End If
		
		If cboWriteSpeed.Items.Count > 0 Then
			cboWriteSpeed.SelectedIndex = 0
		End If
	End Sub
	
	''' <summary>
	''' Free bytes are free blocks times the image's block size. For example, 1000 free blocks of
	''' 2048 bytes give 2,048,000 bytes. Refresh(True) runs first so the disc figures are current.
	''' </summary>
	Private Sub UpdateFreeSpace()
		Dim ulngFreeSpace As ULong
		
		mobjDevice.Refresh(True)
		
		ulngFreeSpace = mobjDevice.GetFreeSpaceBlocks(True) * mobjDataImage.GetBlockSize()
		
		sbrStatus.Panels(2).Text = "Free Space:" & ConvertBytesToMBString(ulngFreeSpace)
	End Sub
	
	''' <summary>
	''' Shows the totals of queued files only; ResetImage and the add handlers keep these fields up
	''' to date.
	''' </summary>
	Private Sub RecalcImageSize()
		sbrStatus.Panels(0).Text = "Data Image Size: " & ConvertBytesToMBString(mulngTotalFileSize)
		sbrStatus.Panels(1).Text = "Files: " & mlngTotalFileCount
	End Sub
	
	''' <summary>
	''' Two checks run in order, and each shows a message and returns False when it fails. First,
	''' media must be present and IsOpen must be true. Second, free bytes must be at least the
	''' queued total; an exactly equal amount passes.
	''' </summary>
	Private Function CheckWriteDisc() As Boolean
		Dim strMessage As String
		Dim objDisc As IDiscInfo
		Dim ulngAvailableSpace As ULong
		
		
		mobjDevice.Refresh(True)
		objDisc = mobjDevice.GetDiscInfo()
		
		If (objDisc.GetMediaType() = IDiscInfo.eMediaType.MEDIA_NONE) Or (objDisc.IsOpen() = False) Then
			MsgBox("Please Insert Writable Media before continuing!", vbInformation, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
			CheckWriteDisc = False
			Exit Function
		End If
		
		ulngAvailableSpace = mobjDevice.GetFreeSpaceBlocks(True) * mobjDataImage.GetBlockSize()
		
		If ulngAvailableSpace < mulngTotalFileSize Then
			strMessage = "Free Space on the loaded disc is " & ConvertBytesToMBString(ulngAvailableSpace) & " MB!" & vbNewLine & "This data image requires " & ConvertBytesToMBString(mulngTotalFileSize) & " MB of Free Space!"
			MsgBox(strMessage, MsgBoxStyle.Information, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
			CheckWriteDisc = False
			Exit Function
		End If
		
		CheckWriteDisc = True
	End Function
	
	''' <summary>
	''' Clears only the form's side: the list, the totals and the queue. The volume ID is reloaded
	''' from the image. The image's layout itself is reset by callers through ResetLayout.
	''' </summary>
	Private Sub ResetImage()
		lvwItems.Items.Clear()
		txtVolIdentifier.Text = mobjDataImage.GetVolumeInfo().VolumeID
		
		mulngTotalFileSize = 0
		mlngTotalFileCount = 0
		mclnFilesToWrite = Nothing
		mclnFilesToWrite = New Collection
		
		RecalcImageSize()
	End Sub
	
	''' <summary>
	''' Tests the Directory bit of the path's attributes with a bitwise And.
	''' </summary>
	Private Function IsPathDirectory(ByRef strPath As String) As Boolean
		If (GetAttr(strPath) And FileAttribute.Directory) = FileAttribute.Directory Then
			IsPathDirectory = True
		Else
			IsPathDirectory = False
		End If
	End Function
	
	''' <summary>
	''' Cancel is enabled exactly when everything else is disabled. mblnUnloadOk follows blnEnable,
	''' so the form cannot close while a write or erase keeps it disabled. DoEvents lets the changes
	''' paint before long work begins.
	''' </summary>
	Private Sub EnableForm(ByRef blnEnable As Boolean)
		mnuFile.Enabled = blnEnable
		' Without a writer there is no device for the device menu, the write or the import.
		mnuDevice.Enabled = blnEnable And mobjDevice IsNot Nothing
		cboDevices.Enabled = blnEnable
		cboWriteSpeed.Enabled = blnEnable
		cmdWriteDisc.Enabled = blnEnable And mobjDevice IsNot Nothing
		txtVolIdentifier.Enabled = blnEnable
		cmdAddFolder.Enabled = blnEnable
		cmdAddFile.Enabled = blnEnable
		chkImportLast.Enabled = blnEnable And mobjDevice IsNot Nothing
		cmdCancelWrite.Enabled = Not blnEnable
		
		mblnUnloadOk = blnEnable
		
		If blnEnable Then
			Me.Cursor = System.Windows.Forms.Cursors.Default
		Else
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		End If
		
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	''' <summary>
	''' InStrRev gives the 1-based position of the last directory separator ("\" on Windows, "/"
	''' on Linux), and Substring is 0-based, so the separator is skipped. For example,
	''' "C:\data\a.txt" gives position 8 and "a.txt". With no separator the position is 0 and the
	''' whole string is returned.
	''' </summary>
	Private Function GetLastPathItem(ByRef strPath As String) As String
		Dim strTmp As String
		Dim intPos As Short
		
		intPos = InStrRev(strPath, System.IO.Path.DirectorySeparatorChar)
		strTmp = strPath.Substring(intPos)
		GetLastPathItem = strTmp
	End Function
	
	''' <summary>
	''' The order matters. The data image must exist before LoadDeviceCombo, because selecting the
	''' first device runs cboDevices_SelectedIndexChanged, and through it AssignDelegateHandlers and
	''' UpdateFreeSpace, which all use mobjDataImage. The later AssignDelegateHandlers call attaches
	''' the layout handlers even when there is no writer, and ResetImage creates the file queue.
	''' </summary>
	Private Sub frmMain_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		mblnUnloadOk = True
		
		mobjDVDEngine = New DVDEngine
		
		Me.Text = "DynamicDataWriter (VB.NET) NMSDVD Burning SDK for .NET - Version " & mobjDVDEngine.GetVersion
		
		' End stops the application at once, so nothing below runs without an initialised engine.
		If mobjDVDEngine.Initialize(False) = False Then
			MsgBox("Devices Cannot be initialized...Contact support!")
            End
        End If
		
		mobjDataImage = mobjDVDEngine.CreateDynamicDataImage
		
		mobjFileLayout = mobjDataImage.GetFileLayout()
		' The layout handlers are not attached yet at this point, so ResetImage at the end of the
		' method does the form-side reset.
		mobjFileLayout.ResetLayout()
		
		mobjDataImage.VolumeType = IDataImage.eVolumeType.VOLUME_TYPE_ISO_ROCKBRIDGE
		mobjDataImage.ISOLevel = IDataImage.eISOLevel.ISO_LEVEL_1
		mobjDataImage.UseFileDates = True
		
		LoadDeviceCombo()
		
		lvwItems.SmallImageList = ImageList1
		
		EnableForm((True))
		
		AssignDelegateHandlers()
		ResetImage()
	End Sub
	
	''' <summary>
	''' Stops the close while mblnUnloadOk is False, that is, during a write or an erase.
	''' </summary>
	Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		e.Cancel = Not mblnUnloadOk
	End Sub

    Private Sub cmdAddFile_Click(ByVal eventSender As Object, _
                                 ByVal eventArgs As System.EventArgs) _
                                 Handles cmdAddFile.Click
        Dim objDiaResult As System.Windows.Forms.DialogResult
        Dim strFilePath As String
        Dim strImagePath As String

        OpenFileDialog1.Title = "Add File to Write Dynamically to the CD/DVD Image..."
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "Files (*.*)|*.*"
        OpenFileDialog1.Multiselect = False

        objDiaResult = OpenFileDialog1.ShowDialog()

        If objDiaResult = Windows.Forms.DialogResult.Cancel Then
            MsgBox("A file was not added.", vbInformation)
        Else
            strFilePath = OpenFileDialog1.FileName

            ' The file goes in the image root under its own name. For example, "C:\data\a.txt"
            ' becomes "\a.txt".
            strImagePath = "\" & GetLastPathItem(strFilePath)

            AddDynamicFileItem(strFilePath, strImagePath)

            RecalcImageSize()
        End If
    End Sub

    ''' <summary>
    ''' Only the files directly inside the chosen folder are queued, without its subfolders, each
    ''' under a folder of the same name. For example, "C:\data" holding "a.txt" gives "\data\a.txt".
    ''' An empty selected path shows a message and queues nothing.
    ''' </summary>
    Private Sub cmdAddFolder_Click(ByVal eventSender As Object, _
                                   ByVal eventArgs As System.EventArgs) _
                                   Handles cmdAddFolder.Click
        Dim objDiaResult As System.Windows.Forms.DialogResult
        Dim strDirectoryPath As String
        Dim objDirInfo As System.IO.DirectoryInfo
        Dim objFileInfo As System.IO.FileInfo
        Dim strImagePath As String

        FolderBrowserDialog1.ShowNewFolderButton = False
        FolderBrowserDialog1.Description = "Add Files from Folder to Dynamic CD/DVD image"

        objDiaResult = FolderBrowserDialog1.ShowDialog()

        If objDiaResult = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        strDirectoryPath = FolderBrowserDialog1.SelectedPath
        If Len(strDirectoryPath) > 0 Then
            objDirInfo = New System.IO.DirectoryInfo(strDirectoryPath)

            For Each objFileInfo In objDirInfo.GetFiles()
                strImagePath = "\" & objDirInfo.Name & "\" & objFileInfo.Name
                AddDynamicFileItem(objFileInfo.FullName, strImagePath)
            Next objFileInfo
        Else
            MsgBox("A Folder was not selected.", vbInformation)
            Exit Sub
        End If

        RecalcImageSize()
    End Sub
	
	''' <summary>
	''' Settings are applied to the image before WriteDisc opens the session. ImageID 1 is the value
	''' WriteDisc later passes to GetWriteErrorMsg.
	''' </summary>
	Private Sub cmdWriteDisc_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdWriteDisc.Click
		Dim objWriteSpeed As ValuePair
		
		If CheckWriteDisc = False Then
			Exit Sub
		End If
		
		mobjDataImage.GetVolumeInfo().VolumeID = txtVolIdentifier.Text
		
		With mobjDataImage
			.ImageID = 1
			' LoadWriteSpeedCombo always adds at least one entry and selects index 0, so
			' SelectedIndex is valid here once a device has been chosen.
			objWriteSpeed = cboWriteSpeed.Items(cboWriteSpeed.SelectedIndex)
			.WriteSpeed = objWriteSpeed.Value
			' Buffer protection is turned on only when the drive reports the buffer underrun
			' feature.
			.BufferProtect = mobjDevice.IsFeatureSupported(IDevice.eFeatures.DEVICE_FEATURE_BUFFER_UNDERRUN)
			.DynamicWriteMode = IDynamicDataImage.eDynamicWriteMode.DYNAMIC_WRITE_INCREMENTAL
		End With
		
		WriteDisc()
	End Sub

    Private Sub cmdCancelWrite_Click(ByVal eventSender As Object, _
                                     ByVal eventArgs As System.EventArgs) _
                                     Handles cmdCancelWrite.Click
        mbCancelWrite = True
    End Sub
	
	Public Sub mnuDeviceErase_Popup(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceErase.Popup
		mnuDeviceErase_Click(eventSender, eventArgs)
	End Sub
	
	''' <summary>
	''' Erasing needs three things, checked in order: media present, media erasable, and a matching
	''' drive-feature and media-type pair. Each failure shows a message and stops. EraseDisc only
	''' starts the erase; progress and the outcome arrive through OnEraseStatusHandler and
	''' OnEraseErrorHandler.
	''' </summary>
	Public Sub mnuDeviceErase_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceErase.Click
		Dim blnCanErase As Boolean
		Dim objDisc As IDiscInfo
		Dim eMedia As IDiscInfo.eMediaType
		
		mobjDevice.Refresh(False)
		
		objDisc = mobjDevice.GetDiscInfo
		eMedia = objDisc.GetMediaType
		
		If eMedia = IDiscInfo.eMediaType.MEDIA_NONE Then
			MsgBox("No Media Loaded.", vbInformation, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
			Exit Sub
		End If
		
		If objDisc.IsErasable = False Then
			MsgBox("The current media is not re-writable.", vbInformation, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
			Exit Sub
		End If
		
		blnCanErase = False
		
		' The first branch whose feature and media type both match allows the erase. Any other
		' combination ends with a message and no erase.
		If (mobjDevice.IsFeatureSupported(IDevice.eFeatures.DEVICE_FEATURE_MODE_2_FORM2_WRITE) And (eMedia = IDiscInfo.eMediaType.MEDIA_DVD_PLUS_RW)) Then
			blnCanErase = True
		ElseIf (mobjDevice.IsFeatureSupported(IDevice.eFeatures.DEVICE_FEATURE_RANDOM_WRITES) And (eMedia = IDiscInfo.eMediaType.MEDIA_DVD_RW)) Then 
			blnCanErase = True
		ElseIf (mobjDevice.IsFeatureSupported(IDevice.eFeatures.DEVICE_FEATURE_CD_RW_WRITE) And (eMedia = IDiscInfo.eMediaType.MEDIA_CD_RW)) Then 
			blnCanErase = True
		ElseIf (mobjDevice.IsFeatureSupported(IDevice.eFeatures.DEVICE_FEATURE_DVD_MINUS_RW_DL_WRITE) And (eMedia = IDiscInfo.eMediaType.MEDIA_DVD_MINUS_RW_DL)) Then 
			blnCanErase = True
		ElseIf (mobjDevice.IsFeatureSupported(IDevice.eFeatures.DEVICE_FEATURE_BD_RE) And (eMedia = IDiscInfo.eMediaType.MEDIA_BD_RE)) Then 
			blnCanErase = True
		Else
			MsgBox("Selected drive does not support re-writable discs of this format.", vbInformation, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
			Exit Sub
		End If
		
		'Set progress bar range
		prgTotalProgress.Minimum = 0
		prgTotalProgress.Maximum = 100
		prgTotalProgress.Value = 0
		
		If mobjDevice.EraseDisc(True, mobjDevice.GetMaxWriteSpeed()) = False Then
			MsgBox("Could not start Erase operation!!!", MsgBoxStyle.Critical, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
		End If
	End Sub
	
	Public Sub mnuDeviceCloseTray_Popup(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceCloseTray.Popup
		mnuDeviceCloseTray_Click(eventSender, eventArgs)
	End Sub
	
	Public Sub mnuDeviceCloseTray_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceCloseTray.Click
		mobjDevice.Load(True)
	End Sub
	
	Public Sub mnuDeviceEject_Popup(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceEject.Popup
		mnuDeviceEject_Click(eventSender, eventArgs)
	End Sub
	
	Public Sub mnuDeviceEject_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceEject.Click
		mobjDevice.Eject(True)
	End Sub
	
	Public Sub mnuFileClear_Popup(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mnuFileClear.Popup
		mnuFileClear_Click(eventSender, eventArgs)
	End Sub
	
	''' <summary>
	''' Both resets are needed because the form's queue and totals are kept apart from the image's
	''' layout.
	''' </summary>
	Public Sub mnuFileClear_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mnuFileClear.Click
		mobjFileLayout.ResetLayout()
		ResetImage()
	End Sub
	
	Public Sub mnuFileExit_Popup(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mnuFileExit.Popup
		mnuFileExit_Click(eventSender, eventArgs)
	End Sub
	
	Public Sub mnuFileExit_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles mnuFileExit.Click
		Me.Close()
	End Sub

    ''' <summary>
    ''' The item's Value is the engine device index stored by LoadDeviceCombo. Free space, write
    ''' speeds and, when the box is checked, the session import are all redone for the new drive.
    ''' </summary>
    Private Sub cboDevices_SelectedIndexChanged(ByVal eventSender As Object, _
                                                ByVal eventArgs As System.EventArgs) _
                                                Handles cboDevices.SelectedIndexChanged
        Dim objSelDevice As ValuePair

        objSelDevice = cboDevices.Items(cboDevices.SelectedIndex)
        mobjDevice = mobjDVDEngine.GetDevice(objSelDevice.Value)
        ' Each drive has its own erase events, so the newly selected one gets the handlers too.
        AssignDelegateHandlers()

        UpdateFreeSpace()
        LoadWriteSpeedCombo()
        chkImportLast_CheckStateChanged(chkImportLast, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' Unchecking does nothing. Checking it imports the previous session from the disc in the
    ''' current drive, and the imported items are listed through OnItemAddedHandler. The volume ID
    ''' is taken from the imported session, while the size and file totals still count queued files
    ''' only.
    ''' </summary>
    Private Sub chkImportLast_CheckStateChanged(ByVal eventSender As Object, _
                                                ByVal eventArgs As System.EventArgs) _
                                                Handles chkImportLast.CheckStateChanged
        If chkImportLast.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            Exit Sub
        End If
        mobjDevice.Refresh(False)
        If mobjDevice.GetDiscInfo().GetMediaType() = IDiscInfo.eMediaType.MEDIA_NONE Then
            MsgBox("Please Insert a disc before importing!", vbInformation, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
            Exit Sub
        End If
        sbrStatus.Panels(1).Text = "Importing Previous Session..."
        If mobjDataImage.ImportDiscSession(mobjDevice, IDataImage.eVolumeType.VOLUME_TYPE_UNDEFINED, 0) = False Then
            MsgBox("Previous Session could not be imported!", MsgBoxStyle.Critical, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)
            Exit Sub
        End If
        txtVolIdentifier.Text = mobjDataImage.GetVolumeInfo().VolumeID
        RecalcImageSize()
    End Sub

    ''' <summary>
    ''' Opens the session, writes each queued file, and, once the open has succeeded, always closes
    ''' the session, even after a file error or a cancel. It then reports a single outcome, in this
    ''' priority: file error, then close error, then cancel, then success. The progress bar counts
    ''' files, not bytes, and the form is re-enabled on every path.
    ''' </summary>
    Private Sub WriteDisc()
        Dim blnBadFiles As Boolean = False
        Dim blnCloseFailed As Boolean = False
        mbCancelWrite = False
        Dim objFile As FileItem
        Dim strError As String = ""
        Dim strCloseError As String = ""
        Dim strBadFiles As String = ""
        mulngTotalBytesWritten = 0
        EnableForm((False))
        sbrStatus.Panels(0).Text = "Opening Session..."
        System.Windows.Forms.Application.DoEvents()

        If mobjDataImage.OpenDiscSession(mobjDevice) = False Then
            strError = GetWriteErrorMsg(mobjDataImage.GetWriteError(), mobjDataImage.ImageID)

            MsgBox("Error opening dynamic session:" & vbNewLine & strError)

            EnableForm((True))
        Else
            sbrStatus.Panels(0).Text = "Writing dynamic files..."
            System.Windows.Forms.Application.DoEvents()

            'Set progress bar range
            prgTotalProgress.Minimum = 0
            prgTotalProgress.Maximum = mclnFilesToWrite.Count
            prgTotalProgress.Value = 0

            ' Stops at the first file that fails and takes the image's write error right away,
            ' before CloseDiscSession can change it.
            For Each objFile In mclnFilesToWrite
                If WriteDynamicFile(objFile) = False Then
                    strBadFiles = GetWriteErrorMsg(mobjDataImage.GetWriteError(), mobjDataImage.ImageID)
                    blnBadFiles = True
                    Exit For
                End If

                prgTotalProgress.Value = prgTotalProgress.Value + 1

                If mbCancelWrite Then
                    Exit For
                End If
            Next objFile

            sbrStatus.Panels(0).Text = "Closing the dynamic session..."
            System.Windows.Forms.Application.DoEvents()

            If mobjDataImage.CloseDiscSession(False) = False Then
                blnCloseFailed = True
                strCloseError = GetWriteErrorMsg(mobjDataImage.GetWriteError(), mobjDataImage.ImageID)
            End If
            System.Windows.Forms.Application.DoEvents()

            If blnBadFiles Then
                sbrStatus.Panels(0).Text = "Error writing dynamic files..."
                MsgBox("Error writng the dynamically created file:" & vbNewLine & strBadFiles)
            ElseIf blnCloseFailed Then
                sbrStatus.Panels(0).Text = "Error closing the dynamic session..."
                MsgBox("Error closing the dynamic session:" & vbNewLine & strCloseError)
            ElseIf mbCancelWrite Then
                sbrStatus.Panels(0).Text = "Cancelled..."
                MsgBox("Write was cancelled!")
            Else
                sbrStatus.Panels(0).Text = "Completed!"
                MsgBox("Write is completed!")
            End If

            EnableForm((True))
        End If
    End Sub

    ''' <summary>
    ''' Each file goes through create, write data and close. Any step that fails returns False, and
    ''' WriteDisc then reads the image's write error.
    ''' </summary>
    Private Function WriteDynamicFile(ByRef objFile As FileItem) As Boolean
        ' The created item is kept on the FileItem for the data and close calls. Nothing means
        ' creation failed.
        objFile.DataItem = mobjDataImage.CreateDataFile(objFile.ImageFilePath, objFile.FileTime)

        If objFile.DataItem Is Nothing Then
            Return False
        End If
        If WriteDynamicFileData(objFile) = False Then
            Return False
        End If
        If mobjDataImage.CloseDataFile(objFile.DataItem) = False Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Reads the source in chunks of at most 4096 bytes and passes each one to WriteDataFile. For
    ''' example, a 10000-byte file is sent as 4096, 4096 and 1808 bytes, after which the remaining
    ''' count of 0 ends the loop. An empty file skips the loop and returns True without writing
    ''' data. A cancel exits after the current chunk and still returns True, and WriteDisc's loop
    ''' then sees the same flag.
    ''' </summary>
    Private Function WriteDynamicFileData(ByRef objFile As FileItem) As Boolean
        Dim bytes(4096) As Byte
        Dim objBinReader As System.IO.BinaryReader
        Dim objFileStream As System.IO.FileStream
        Dim lngToRead As Long
        Dim lngAmountRead As Long
        Dim lngFileLength As Long
        Dim lngTmp As Long

        lngAmountRead = 0
        ' The length is read once, when writing starts, and the chunk sizes are based on it.
        lngFileLength = FileLen(objFile.SourceFilePath)

        lngTmp = lngFileLength

        lngToRead = IIf(lngTmp > 4096, 4096, lngTmp)

        sbrStatus.Panels(0).Text = "Writing - " & objFile.SourceFilePath

        objFileStream = New System.IO.FileStream(objFile.SourceFilePath, System.IO.FileMode.Open, System.IO.FileAccess.Read)

        objBinReader = New System.IO.BinaryReader(objFileStream)

        While lngToRead > 0
            bytes = objBinReader.ReadBytes(lngToRead)

            ' A failed chunk ends the file; WriteDisc reports the image's write error.
            If mobjDataImage.WriteDataFile(objFile.DataItem, bytes, lngToRead) = False Then
                objBinReader.Close()
                objFileStream.Close()
                Return False
            End If

            lngAmountRead = lngAmountRead + lngToRead

            lngTmp = lngFileLength - lngAmountRead
            mulngTotalBytesWritten = mulngTotalBytesWritten + lngToRead

            lngToRead = lngTmp
            lngToRead = IIf(lngToRead > 4096, 4096, lngToRead)

            If mbCancelWrite Then
                Exit While
            End If

            sbrStatus.Panels(1).Text = String.Format("{0:00000000} of {1:00000000} Written", lngAmountRead, lngFileLength)
            ' DoEvents lets the Cancel click and status text get through between chunks.
            System.Windows.Forms.Application.DoEvents()
        End While

        objBinReader.Close()
        objFileStream.Close()

        Return True
    End Function

	
	''' <summary>
	''' Size and time are read from the source file when it is added. FileTime is later the date
	''' given to CreateDataFile, and FileSize feeds the total checked by CheckWriteDisc.
	''' </summary>
	Private Sub AddDynamicFileItem(ByRef strSourcePath As String, ByRef strImagePath As String)
		Dim objFile As FileItem
		
		objFile = New FileItem
		
		objFile.FileSize = FileLen(strSourcePath)
		objFile.FileTime = FileDateTime(strSourcePath)
		objFile.ImageFilePath = strImagePath
		objFile.SourceFilePath = strSourcePath
		
		mclnFilesToWrite.Add(objFile)
		
		AddDynmaicFileToListView(objFile)
		
		mulngTotalFileSize = mulngTotalFileSize + objFile.FileSize
		mlngTotalFileCount = mlngTotalFileCount + 1
	End Sub
	
	''' <summary>
	''' Uses the same row layout as the file rows in OnItemAddedHandler: image path, size in KB and
	''' file time.
	''' </summary>
	Private Sub AddDynmaicFileToListView(ByRef objFile As FileItem)
		Dim objItem As ListViewItem
		objItem = lvwItems.Items.Add(objFile.ImageFilePath, 1)
		objItem.SubItems.Add(String.Format("{0:0,0.00} KB", objFile.FileSize / 1024))
		objItem.SubItems.Add(String.Format("{0:MM/dd/yyyy HH:mm:ss tt}", objFile.FileTime))
	End Sub
End Class
End Namespace
