' Builds an audio CD image from dropped sound files and writes it to a CD writer the user picks,
' reporting progress in a status bar. Load creates the DVDEngine and one IAudioCDImage, wires the
' image's callbacks, then fills the device list; choosing a device sets mobjDevice and refreshes
' its write speeds and free space. Drag and drop and the File menu change the image's tracks,
' after which LoadTrackList rebuilds the list and status bar. A write is checked by
' CheckWriteDisc, configured from the check boxes and started with WriteDisc. Status callbacks are
' marshalled onto the UI thread and re-enable the form on completion, cancellation or error.
Imports SelviTor.NMSDVDNet

Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Starts True so the device selection handler does nothing before Load has created the engine;
    ''' Load clears it before LoadDeviceCombo so that setting the first device there does run the
    ''' handler.
    ''' </summary>
    Private mblnLoadingform As Boolean = True
	''' <summary>
	''' Whether the form may close; EnableForm sets it to False while a write runs and back to True
	''' afterwards, and frmMain_Closing cancels any close while it is False.
	''' </summary>
	Private mblnUnloadOk As Boolean
	''' <summary>
	''' Set only once the user picks a device; stays Nothing when no CD writer is listed, and
	''' EnableForm and UpdateImage check for that.
	''' </summary>
	Private mobjDVDEngine As DVDEngine
	Private mobjAudioImage As IAudioCDImage
	Private mobjDevice As IDevice
	
    ''' <summary>
    ''' Must run after CreateAudioCDImage and before any write, or the image has no handlers through
    ''' which to report status, errors or file warnings.
    ''' </summary>
    Private Sub AssignDelegateHandlers()

        mobjAudioImage.OnWriteStatusEvent = AddressOf OnWriteStatusHandler
        mobjAudioImage.OnWriteErrorEvent = AddressOf OnWriteErrorHandler
        mobjAudioImage.OnTrackFileWarningEvent = AddressOf OnTrackFileWarningHandler

    End Sub

    Private Sub OnTrackFileWarningHandler(ByVal eventSender As Object, ByVal eventArgs As OnTrackFileWarningEventArgs)
        ' The image may raise this from a thread other than the UI thread; Invoke re-enters this
        ' handler on the form's thread with the same arguments and waits for it to finish, so the
        ' UI code below runs on the UI thread.
        If Me.InvokeRequired Then
            Dim eventDelegate As OnTrackFileWarningEventHandler = AddressOf OnTrackFileWarningHandler
            Me.Invoke(eventDelegate, New Object() {eventSender, eventArgs})
        Else
            Dim strMsg As String

            ' Tells the image to carry on despite the warning; only the file name is shown, in the
            ' status bar.
            eventArgs.ignoreWarning = True

            strMsg = eventArgs.error.GetErrorMsg

            sbrStatus.Panels.Item(0).Text = "File Warning:" & eventArgs.error.GetFileName

        End If

    End Sub
	
    Private Sub OnWriteErrorHandler(ByVal eventSender As Object, ByVal eventArgs As OnWriteErrorEventArgs)

        ' Same marshalling as the warning handler, so the message box is shown from the form's
        ' thread.
        If Me.InvokeRequired Then
            Dim eventDelegate As OnWriteErrorEventHandler = AddressOf OnWriteErrorHandler
            Me.Invoke(eventDelegate, New Object() {eventSender, eventArgs})
        Else
            Dim strMsg As String

            ' imageID is the value given to ImageID before the write, which is always 1 here.
            strMsg = GetWriteErrorMsg(eventArgs.error, eventArgs.imageID)
            MsgBox(strMsg, MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub OnWriteStatusHandler(ByVal eventSender As Object, ByVal eventArgs As OnWriteStatusEventArgs)

        ' Callbacks may arrive off the UI thread, so they are re-run through Invoke before any
        ' control is touched.
        If Me.InvokeRequired Then
            Dim eventDelegate As OnWriteStatusEventHandler = AddressOf OnWriteStatusHandler
            Me.Invoke(eventDelegate, New Object() {eventSender, eventArgs})
        Else
            ' Each status code sets the status text and, for the stages that report progress, the
            ' track and image progress bars from the values supplied in the status.
            Select Case eventArgs.status.GetWriteStatusCode
                Case IWriteStatus.eWriteStatusCode.eWriteStatusCodeWaiting
                    sbrStatus.Panels.Item(0).Text = "Preparing Image...."

                Case IWriteStatus.eWriteStatusCode.eWriteStatusCodeCaching
                    prgTrack.Value = eventArgs.status.GetTrackProgress
                    prgTotal.Value = eventArgs.status.GetImageProgress
                    sbrStatus.Panels.Item(0).Text = "Caching Image... Track# " & Format(eventArgs.status.GetCurrentTrack, "00")

                Case IWriteStatus.eWriteStatusCode.eWriteStatusCodePreCache
                    prgTrack.Value = eventArgs.status.GetTrackProgress
                    sbrStatus.Panels.Item(0).Text = "Caching... Track# " & Format(eventArgs.status.GetCurrentTrack, "00")

                Case IWriteStatus.eWriteStatusCode.eWriteStatusCodeLeadIn
                    sbrStatus.Panels.Item(0).Text = "Writing Lead-in...."
                    prgTrack.Value = eventArgs.status.GetCurrentTrack

                Case IWriteStatus.eWriteStatusCode.eWriteStatusCodeWriting
                    prgTotal.Value = eventArgs.status.GetImageProgress
                    prgTrack.Value = eventArgs.status.GetTrackProgress
                    sbrStatus.Panels.Item(0).Text = "Writing Image... Track# " & Format(eventArgs.status.GetCurrentTrack, "00")

                Case IWriteStatus.eWriteStatusCode.eWriteStatusCodeLeadOut
                    sbrStatus.Panels.Item(0).Text = "Writing Lead-out...."
                    prgTrack.Value = eventArgs.status.GetTrackProgress

                Case IWriteStatus.eWriteStatusCode.eWriteStatusCodeUpdating
                    sbrStatus.Panels.Item(0).Text = "Updating Volume...."

                Case IWriteStatus.eWriteStatusCode.eWriteStatusCodeSessionClose
                    sbrStatus.Panels.Item(0).Text = "Closing Track...."
                ' Completed, Cancelled and Error are the codes that end a write, so each one calls
                ' EnableForm(True) to unlock the form, clear the wait cursor and allow closing
                ' again.
                Case IWriteStatus.eWriteStatusCode.eWriteStatusCodeCompleted
                    sbrStatus.Panels.Item(0).Text = "Write Completed!"
                    ' The disc is ejected only after a real write; a test-mode run leaves it in
                    ' the tray.
                    If Not mobjAudioImage.TestMode Then mobjDevice.Eject(True)
                    MsgBox("Write Complete!", MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name)
                    EnableForm(True)
                Case IWriteStatus.eWriteStatusCode.eWriteStatusCodeCancelled
                    sbrStatus.Panels.Item(0).Text = "Write Cancelled...."
                    MsgBox("Write Cancelled!", MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name)
                    EnableForm(True)
                Case IWriteStatus.eWriteStatusCode.eWriteStatusCodeError
                    sbrStatus.Panels.Item(0).Text = "Write Error!"
                    EnableForm(True)
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Lists only devices that report themselves as CD writers, each storing its engine index
    ''' rather than its place in the combo. For example, if device 0 is a reader and device 1 a
    ''' writer, combo item 0 holds the value 1, which cboDevices_SelectedIndexChanged passes back to
    ''' GetDevice.
    ''' </summary>
    Private Sub LoadDeviceCombo()

        Dim objDVDDevice As IDevice
        Dim intLoop As Short

        cboDevices.Items.Clear()

        For intLoop = 0 To mobjDVDEngine.GetDeviceCount - 1
            objDVDDevice = mobjDVDEngine.GetDevice(intLoop)
            If objDVDDevice.IsCDWriter Then
                cboDevices.Items.Add(New ValuePair(objDVDDevice.GetDeviceString, intLoop))
            End If
        Next

        If cboDevices.Items.Count > 0 Then
            ' Selecting the first writer raises SelectedIndexChanged, which sets mobjDevice; with
            ' no writers mobjDevice stays Nothing.
            cboDevices.SelectedIndex = 0
        Else
            MsgBox("There are no compatible devices reported." & vbNewLine & "Some older devices are not currently supported.", MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the speed list for mobjDevice; each item shows the display speed, such as "16.0x",
    ''' and holds the raw speed value that is later given to WriteSpeed.
    ''' </summary>
    Private Sub LoadWriteSpeedCombo()
        Dim intLoop As Short
        Dim dblWriteSpeed As Double
        Dim lngWriteSpeed As Integer
        Dim shtNumSpeeds As Short

        cboWriteSpeed.Items.Clear()
        ' Refreshes the device before reading its speed list.
        mobjDevice.Refresh(False)
        shtNumSpeeds = mobjDevice.GetWriteSpeedCount

        If shtNumSpeeds = 0 Then
            ' With no speeds reported, a single "MAX" entry with value 0 is offered, so
            ' cmdWriteDisc_Click always finds a selected item.
            cboWriteSpeed.Items.Add(New ValuePair("MAX", 0))
        Else
            For intLoop = 0 To shtNumSpeeds - 1
                lngWriteSpeed = mobjDevice.GetWriteSpeedValue(intLoop)
                dblWriteSpeed = mobjDevice.CalculateDisplaySpeed(lngWriteSpeed)
                cboWriteSpeed.Items.Add(New ValuePair(Format(dblWriteSpeed, "#.0") & "x", lngWriteSpeed))
            Next
        End If

        If cboWriteSpeed.Items.Count > 0 Then cboWriteSpeed.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Returns True only when the loaded disc is blank, open and large enough for the image;
    ''' otherwise it explains the problem in a message box and returns False so the write is not
    ''' started.
    ''' </summary>
    Private Function CheckWriteDisc() As Boolean

        Dim objDiscInfo As IDiscInfo
        Dim objFreeSpaceMSF As New MSF
        Dim objImageSizeMSF As New MSF
        Dim strMsg As String

        ' Refreshed so the disc information and free space describe the disc in the drive right
        ' now.
        mobjDevice.Refresh(False)

        objDiscInfo = mobjDevice.GetDiscInfo

        ' Plain Or evaluates all three tests; any one of them failing (no media, a closed disc, or
        ' a non-blank disc) rejects the write.
        If objDiscInfo.GetMediaType = IDiscInfo.eMediaType.eMediaTypeNone Or _
           Not objDiscInfo.IsOpen Or _
           objDiscInfo.GetDiscStatus <> IDiscInfo.eDiscStatus.eDiscStatusBlank Then
            MsgBox("Please insert a blank disc before continuing!", MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name)
            CheckWriteDisc = False
            Exit Function
        End If

        'Check Free Space
        objFreeSpaceMSF.Set(mobjDevice.GetFreeSpaceBlocks(False))
        ' Both block counts go into MSF objects so the message can show them as MSF strings, while
        ' the comparison uses their LBA values.
        objImageSizeMSF.Set(mobjAudioImage.GetImageSizeBlocks)

        If objFreeSpaceMSF.GetLBA < objImageSizeMSF.GetLBA Then
            strMsg = "Free Space on the loaded disc is " & objFreeSpaceMSF.GetMSFString & vbNewLine & _
                           "This audio image requires " & objImageSizeMSF.GetMSFString & " of Free Space!"
            MsgBox(strMsg, MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name)
            CheckWriteDisc = False
            Exit Function
        End If

        CheckWriteDisc = True

    End Function

    ''' <summary>
    ''' Rebuilds the list view from the image itself, so it always reflects the image's current
    ''' track order after inserts, removals or clears. Tracks are numbered from 1; each row shows
    ''' the track number padded to two digits, the file name, the file type and the length in MSF
    ''' form.
    ''' </summary>
    Private Sub LoadTrackList()

        Dim shtTrackID As Short
        Dim shtNumTracks As Short
        Dim clsLsvItem As ListViewItem
        Dim objTrackLen As New MSF
        Dim strFileType As String

        shtNumTracks = mobjAudioImage.GetTrackCount

        'clear the list
        lvwAudioTracks.Items.Clear()
        strFileType = ""

        'Load the audio tracks into the list

        For shtTrackID = 1 To shtNumTracks
            Select Case mobjAudioImage.GetTrackAudioFileType(shtTrackID)
                Case IAudioCDImage.eAudioFileType.eAudioFileTypeMP3
                    strFileType = "MP3"
                Case IAudioCDImage.eAudioFileType.eAudioFileTypeOGG
                    strFileType = "OGG"
                Case IAudioCDImage.eAudioFileType.eFileTypeWAV
                    strFileType = "WAV"
                Case IAudioCDImage.eAudioFileType.eAudioFileTypeWMA
                    strFileType = "WMA"
            End Select

            objTrackLen.Set(mobjAudioImage.GetTrackSizeBlocks(shtTrackID))
            clsLsvItem = lvwAudioTracks.Items.Add(Format(shtTrackID, "00"))
            clsLsvItem.SubItems.Add(mobjAudioImage.GetTrackFileName(shtTrackID))
            clsLsvItem.SubItems.Add(strFileType)
            clsLsvItem.SubItems.Add(objTrackLen.GetMSFString)
        Next

        ' Refresh the status bar after every change to the list, so track count and space used
        ' stay current.
        UpdateImage()

    End Sub

    ''' <summary>
    ''' Shows the track count and how much of the disc's free space the image uses; with no device
    ''' selected the free-space MSF is left as newly constructed.
    ''' </summary>
    Private Sub UpdateImage()
        Dim objImageSizeMSF As New MSF
        Dim objFreeSpaceMSF As New MSF

        'Load free space (none without a writer)
        If mobjDevice IsNot Nothing Then mobjDevice.Refresh(False)

        objImageSizeMSF.Set(mobjAudioImage.GetImageSizeBlocks)
        If mobjDevice IsNot Nothing Then objFreeSpaceMSF.Set(mobjDevice.GetFreeSpaceBlocks(False))

        sbrStatus.Panels.Item(0).Text = mobjAudioImage.GetTrackCount & " Audio Tracks"
        sbrStatus.Panels.Item(1).Text = objImageSizeMSF.GetMSFString & " of " & objFreeSpaceMSF.GetMSFString & " Used"

    End Sub

    ''' <summary>
    ''' Tests the directory bit of the path's file attributes, so drag and drop can skip dropped
    ''' folders.
    ''' </summary>
    Private Function IsPathDirectory(ByRef strPath As String) As Boolean
        If (GetAttr(strPath) And vbDirectory) = vbDirectory Then
            IsPathDirectory = True
        Else
            IsPathDirectory = False
        End If
    End Function

    ''' <summary>
    ''' Passing False locks the form for a write: every input control is disabled, only Cancel is
    ''' enabled, closing is refused and the wait cursor is shown; True reverses this.
    ''' </summary>
    Private Sub EnableForm(ByRef blnEnable As Boolean)

        mnuFile.Enabled = blnEnable
        ' The Device menu and Write button also need a selected device, so they stay disabled when
        ' there is no writer.
        mnuDevice.Enabled = blnEnable And mobjDevice IsNot Nothing
        mnuHelp.Enabled = blnEnable
        cboDevices.Enabled = blnEnable
        cboWriteSpeed.Enabled = blnEnable
        cmdWriteDisc.Enabled = blnEnable And mobjDevice IsNot Nothing
        chkCacheImage.Enabled = blnEnable
        chkTestMode.Enabled = blnEnable
        chkDiscAtOnce.Enabled = blnEnable
        lvwAudioTracks.Enabled = blnEnable

        ' AndAlso keeps IsFeatureSupported from being called when no device is selected; buffer
        ' protection is offered only if the device supports it and the form is being enabled.
        If mobjDevice IsNot Nothing AndAlso mobjDevice.IsFeatureSupported(IDevice.eFeatures.eFeatureBufferProtect) And blnEnable Then
            chkUseBufferProtect.Enabled = True
        Else
            chkUseBufferProtect.Enabled = False
        End If
        cmdCancel.Enabled = Not blnEnable

        mblnUnloadOk = blnEnable

        If blnEnable Then
            Cursor = System.Windows.Forms.Cursors.Default
        Else
            Cursor = System.Windows.Forms.Cursors.WaitCursor
        End If

    End Sub

    ''' <summary>
    ''' The order matters: the image must exist and have its handlers before LoadDeviceCombo,
    ''' because selecting the first device calls UpdateImage, which reads the image.
    ''' </summary>
    Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        mblnLoadingform = False
        mobjDVDEngine = New DVDEngine

        'Display the version information in the form caption
        Me.Text = "AudioWriter (VB.NET) NMSDVD Burning SDK for .NET - Version " & mobjDVDEngine.GetVersion

        'Initialize the device list
        If Not mobjDVDEngine.Initialize(False) = True Then
            MsgBox("Devices Cannot be initialized...Contact support!")
            End
        End If

        mobjAudioImage = mobjDVDEngine.CreateAudioCDImage
        AssignDelegateHandlers()
        LoadDeviceCombo()

        ' Also sets mblnUnloadOk, which is False until this point, so the form can be closed from
        ' here on.
        EnableForm(True)
    End Sub

    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Refuses to close while a write is running, as EnableForm(False) has cleared
        ' mblnUnloadOk.
        e.Cancel = Not mblnUnloadOk
    End Sub

    ''' <summary>
    ''' Only asks the image to stop; the form stays locked until the Cancelled status arrives and
    ''' the status handler re-enables it.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        mobjAudioImage.CancelWrite()
        sbrStatus.Panels.Item(0).Text = "Aborting Write...Please Wait!"
    End Sub

    ''' <summary>
    ''' Copies the user's options into the image and starts the write; if WriteDisc returns False
    ''' the form stays enabled, otherwise it is locked until a final status arrives.
    ''' </summary>
    Private Sub cmdWriteDisc_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdWriteDisc.Click
        Dim objWriteSpeed As ValuePair

        If Not CheckWriteDisc() Then Exit Sub

        With mobjAudioImage
            ' This ID is what the error handler receives back as imageID.
            .ImageID = 1
            ' The combo always has a selection here because LoadWriteSpeedCombo adds at least one
            ' entry and selects the first; a value of 0 comes from the "MAX" entry.
            objWriteSpeed = cboWriteSpeed.Items(cboWriteSpeed.SelectedIndex)
            .WriteSpeed = objWriteSpeed.Value
            .CacheMode = chkCacheImage.CheckState = System.Windows.Forms.CheckState.Checked
            .TestMode = chkTestMode.CheckState = System.Windows.Forms.CheckState.Checked
            .BufferProtect = chkUseBufferProtect.CheckState = System.Windows.Forms.CheckState.Checked
            ' The Disc-at-once box chooses DAO; otherwise tracks are written with TAO.
            If chkDiscAtOnce.CheckState = System.Windows.Forms.CheckState.Checked Then
                .AudioWriteMode = IAudioCDImage.eAudioWriteMode.eWriteModeDAO
            Else
                .AudioWriteMode = IAudioCDImage.eAudioWriteMode.eWriteModeTAO
            End If
        End With


        If Not mobjAudioImage.WriteDisc(mobjDevice) Then
            MsgBox("Disc Write could not be started.", MsgBoxStyle.Critical, Reflection.Assembly.GetExecutingAssembly.GetName.Name)
        Else
            EnableForm(False)
        End If

    End Sub

    ''' <summary>
    ''' Each Popup handler below simply runs the matching Click handler, so both events do the same
    ''' thing.
    ''' </summary>
    Public Sub mnuDeviceCloseTray_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceCloseTray.Popup
        mnuDeviceCloseTray_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuDeviceCloseTray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceCloseTray.Click
        ' Closes the tray of the selected device.
        mobjDevice.Load(True)
    End Sub

    Public Sub mnuDeviceEject_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceEject.Popup
        mnuDeviceEject_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuDeviceEject_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDeviceEject.Click
        mobjDevice.Eject(True)
    End Sub

    Public Sub mnuFileClear_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileClear.Popup
        mnuFileClear_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuFileClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileClear.Click
        ' Empties the image, then rebuilds the list and status bar to match.
        mobjAudioImage.ClearTracks()
        LoadTrackList()
    End Sub

    Public Sub mnuFileExit_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileExit.Popup
        mnuFileExit_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuFileExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub

    Public Sub mnuFileRemove_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileRemove.Popup
        mnuFileRemove_Click(eventSender, eventArgs)
    End Sub
    ''' <summary>
    ''' Removes the first selected row's track; list rows are 0-based and tracks 1-based, so the
    ''' third row (index 2) removes track 3.
    ''' </summary>
    Public Sub mnuFileRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileRemove.Click

        If lvwAudioTracks.SelectedItems.Count = 0 Then Exit Sub

        mobjAudioImage.RemoveTrack(lvwAudioTracks.SelectedItems.Item(0).Index + 1)
        LoadTrackList()
    End Sub

    ''' <summary>
    ''' Only file drops get the Copy effect; any other data keeps the default effect, so it cannot
    ''' be dropped.
    ''' </summary>
    Private Sub lvwAudioTracks_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvwAudioTracks.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy
    End Sub

    ''' <summary>
    ''' Inserts each dropped audio file into the image, starting at the selected row's track number
    ''' or at track 1 when nothing is selected. The position is advanced only after a successful
    ''' insert, so the files keep their dropped order: with row 2 selected, dropping A then B gives
    ''' A as track 2 and B as track 3.
    ''' </summary>
    Private Sub lvwAudioTracks_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvwAudioTracks.DragDrop

        Dim strFilePath As String
        Dim strFileType As String
        Dim intTrackID As Short
        Dim blnValidType As Boolean
        Dim objFiles() As String

        If Not e.Data.GetDataPresent(DataFormats.FileDrop, True) Then
            Exit Sub
        End If

        objFiles = CType(e.Data.GetData(DataFormats.FileDrop), String())

        ' From here on, a failing statement such as GetAttr on a bad path is skipped and execution
        ' carries on with the next one instead of raising an error.
        On Error Resume Next


        If lvwAudioTracks.SelectedItems.Count <> 0 Then
            intTrackID = lvwAudioTracks.SelectedItems.Item(0).Index + 1
        Else
            intTrackID = 1
        End If

        Cursor = Cursors.WaitCursor

        For Each strFilePath In objFiles
            ' Dropped folders are skipped without any message.
            If Not IsPathDirectory(strFilePath) Then
                ' The type is taken from the last three characters of the path, upper-cased, so
                ' "song.mp3" gives "MP3"; a four-letter extension does not match any accepted
                ' type.
                strFileType = UCase(strFilePath.Substring(strFilePath.Length - 3))

                Select Case strFileType
                    Case "WAV", "MP3", "WMA"
                        blnValidType = True
                    Case Else
                        blnValidType = False
                End Select

                If blnValidType = False Then
                    MsgBox("Only .wav, .wma, or .mp3  files are allowed for an audio disc.", MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name)
                Else
                    ' The image may still reject a file of an accepted type; that file is reported
                    ' and the insert position is left unchanged.
                    If mobjAudioImage.InsertTrack(strFilePath, intTrackID) = False Then
                        MsgBox("Invalid Audio Format...High quality audio files only!", MsgBoxStyle.Information, Reflection.Assembly.GetExecutingAssembly.GetName.Name)
                    Else
                        intTrackID = intTrackID + 1
                    End If
                End If

            End If
        Next

        ' Rebuilds the list once, after all the files have been tried.
        LoadTrackList()

        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Switches the form to the chosen writer, reloads its write speeds, sets the buffer-protection
    ''' box from what the device supports, and refreshes the free space shown.
    ''' </summary>
    Private Sub cboDevices_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboDevices.SelectedIndexChanged
        Dim objSelDevice As ValuePair

        If mblnLoadingform Then Exit Sub

        objSelDevice = cboDevices.Items.Item(cboDevices.SelectedIndex)
        ' The ValuePair holds the engine's device index stored by LoadDeviceCombo, not the combo
        ' position.
        mobjDevice = mobjDVDEngine.GetDevice(objSelDevice.Value)

        LoadWriteSpeedCombo()

        ' Buffer protection is switched on by default when the device supports it, and switched
        ' off and locked when it does not.
        If mobjDevice.IsFeatureSupported(IDevice.eFeatures.eFeatureBufferProtect) Then
            chkUseBufferProtect.Enabled = True
            chkUseBufferProtect.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            chkUseBufferProtect.Enabled = False
            chkUseBufferProtect.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

        UpdateImage()

    End Sub
End Class
