''' <summary>
''' Drives the DynamicDataWriter sample's main form through listing writers and speeds, queueing
''' files through its file and folder dialogs, importing the last session, writing, cancelling and
''' erasing, along with the messages that refuse each of these. Source files live in a sibling
''' "-src" folder apart from the recorder folders, and each dialog is answered by a step that
''' Ui.Choose queues before the handler opens it. After a write, DiscFiles opens recorder 1 through
''' a separate engine and reads the last track image back with DiscUtils. The tests therefore check
''' the bytes that reached the disc rather than the form's list.
''' </summary>
Public Class DynamicDataWriterTests
    Const FormType As String = "NMSDVDNet.VBSamples.DynamicDataWriter.frmMain"
    Const Program As String = "DynamicDataWriterVB"
    ''' <summary>
    ''' Expected both for a finalized or read-only disc and for an ejected tray.
    ''' </summary>
    Const NoMedia As String = "Please Insert Writable Media before continuing!"

    ''' <summary>A source file of this size (bytes 0, 1, 2, ...) in a folder beside the recorders.</summary>
    Private Shared Function NewFile(root As String, name As String, size As Integer) As String
        ' The folder is root plus "-src", beside the recorder folders rather than inside one;
        ' names may hold subfolders such as "Docs/Sub/c.txt", which CreateDirectory makes first.
        Dim file As String = Path.Combine(root & "-src", name)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllBytes(file, Enumerable.Range(0, size).Select(Function(i) CByte(i Mod 251)).ToArray())
        Return file
    End Function

    Private Shared Sub AddFile(form As Form, file As String)
        ' The step is queued before the handler runs because the handler opens the dialog, and the
        ' list is already updated when the call returns.
        Ui.Choose(file)
        Ui.Call(form, "cmdAddFile_Click")
    End Sub

    ''' <summary>Checks the box as a click does (Mono raises CheckStateChanged for CheckState, not for Checked).</summary>
    Private Shared Sub Import(form As Form)
        CType(Ui.Get(form, "chkImportLast"), CheckBox).CheckState = CheckState.Checked
    End Sub

    Private Shared Function Rows(form As Form) As String()
        ' Each row reads as the item text and its second column, for example "\x.bin 09.77 KB".
        Return CType(Ui.Get(form, "lvwItems"), ListView).Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & " " & i.SubItems(1).Text).ToArray()
    End Function

    Private Shared Function Status(form As Form) As String
        Return String.Join("|", CType(Ui.Get(form, "sbrStatus"), StatusBar).Panels.Cast(Of StatusBarPanel)().Select(Function(p) p.Text))
    End Function

    ''' <summary>Reads recorder 1's disc back: its sessions, an ISO 9660 + Joliet last track with this volume ID, and that track's files.</summary>
    Private Shared Function DiscFiles(root As String, sessions As Integer, volume As String) As Dictionary(Of String, Byte())
        ' A separate engine from the form's, initialized the same way; Refresh makes it read the
        ' recorder folder as it is now, after the form's write.
        Dim engine As New SelviTor.NMSDVDNet.DVDEngine()
        engine.Initialize(False)
        Dim device As SelviTor.NMSDVDNet.IDevice = engine.GetDevice(1)
        device.Refresh(False)
        ' Only the last track is read: after an import, the new session's image also holds the
        ' earlier files, as the write test checks for a.txt.
        Dim track As Integer = device.GetDiscInfo().GetLastTrackNumber()
        Assert.Equal(sessions, device.GetDiscInfo().GetSessionCount())
        Assert.Equal(3UI, device.GetLogicalVolumeTypes(track))
        Dim files As New Dictionary(Of String, Byte())
        Using stream As Stream = IO.File.OpenRead(Path.Combine(root, "1", "track" & track.ToString("00") & ".iso")),
              reader As New DiscUtils.Iso9660.CDReader(stream, True, True)
            Assert.Equal(volume, reader.VolumeLabel)
            For Each name As String In reader.GetFiles("", "*.*", SearchOption.AllDirectories)
                Using data As Stream = reader.OpenFile(name, FileMode.Open), copy As New MemoryStream()
                    data.CopyTo(copy)
                    ' Keys drop the leading backslash, so "\Docs\x.bin" is stored as "Docs\x.bin".
                    files(name.TrimStart("\"c)) = copy.ToArray()
                End Using
            Next
        End Using
        Return files
    End Function

    <Fact>
    Public Sub StartListsWritersWithSpeedsAndFreeSpace()
        Ui.NewDrives()
        Using form As Form = Ui.Show(FormType, Program)
            Dim devices As ComboBox = CType(Ui.Get(form, "cboDevices"), ComboBox)
            Dim speeds As ComboBox = CType(Ui.Get(form, "cboWriteSpeed"), ComboBox)
            Assert.Contains("Version", form.Text)
            Assert.Equal(New String() {"Virtual CD-RW Recorder", "Virtual DVD+RW Recorder"}, devices.Items.Cast(Of Object)().Select(Function(i) i.ToString()))
            ' This is the CD recorder's speed list; selecting the DVD recorder changes the shown
            ' speed to 4.0x.
            Assert.Equal(New String() {"8.0x", "16.0x", "24.0x", "48.0x"}, speeds.Items.Cast(Of Object)().Select(Function(i) i.ToString()))
            Assert.Equal("Data Image Size: 0.00 MB|Files: 0|Free Space:650.39 MB", Status(form))
            devices.SelectedIndex = 1
            Assert.Equal("4.0x", speeds.Text)
            ' 2,295,104 free blocks of 2048 bytes divided by 1,048,576 give 4482.63 MB, the same
            ' block count DiscInfo shows as this DVD's logical capacity.
            Assert.EndsWith("|Free Space:4482.63 MB", Status(form))
        End Using
    End Sub

    <Fact>
    Public Sub NoWriterIsRefusedAndTheDeviceCommandsAreOff()
        Ui.ReaderOnly()
        Using form As Form = Ui.Show(FormType, Program)
            Ui.WaitMessage("There are no compatible devices reported.")
            Assert.Empty(CType(Ui.Get(form, "cboDevices"), ComboBox).Items)
            Ui.AssertOff(form, "mnuDevice", "cmdWriteDisc", "chkImportLast")
        End Using
    End Sub

    <Fact>
    Public Sub AddFileAndAddFolderQueueFilesInTheListAndStatusBar()
        Dim root As String = Ui.NewDrives()
        NewFile(root, "Docs/a.txt", 1536)
        NewFile(root, "Docs/b.txt", 1536)
        ' The file in Docs\Sub is never listed below, so Add Folder queues only the folder's own
        ' files.
        NewFile(root, "Docs/Sub/c.txt", 10)
        Using form As Form = Ui.Show(FormType, Program)
            AddFile(form, NewFile(root, "x.bin", 10000))
            Assert.Equal(New String() {"\x.bin 09.77 KB"}, Rows(form))
            ' 10,000 bytes show as 9.77 KB in the list and round to 0.01 MB in the status bar.
            Assert.Equal("Data Image Size: 0.01 MB|Files: 1|Free Space:650.39 MB", Status(form))
            Ui.Choose(Path.Combine(root & "-src", "Docs"))
            Ui.Call(form, "cmdAddFolder_Click")
            ' Sorted ordinally so the check does not depend on the order Add Folder adds files in;
            ' the image size stays 0.01 MB since 13,072 bytes round the same way.
            Assert.Equal(New String() {"\Docs\a.txt 01.50 KB", "\Docs\b.txt 01.50 KB", "\x.bin 09.77 KB"}, Rows(form).OrderBy(Function(r) r, StringComparer.Ordinal))
            Assert.Equal("Data Image Size: 0.01 MB|Files: 3|Free Space:650.39 MB", Status(form))
        End Using
    End Sub

    <Fact>
    Public Sub ImportListsTheLastSessionAndTakesItsVolumeID()
        Dim root As String = Ui.NewDrives()
        Using form As Form = Ui.Show(FormType, Program)
            Ui.AddDataSession(root, "1", 1, "old.txt")
            Ui.AddDataSession(root, "1", 2, "a.txt", "b.txt")
            ' Only the last session's files are listed, not old.txt. Each holds the 13 bytes of
            ' "data of a.txt" or "data of b.txt", shown as 00.01 KB, and the volume ID is
            ' AddDataSession's "SESSION" plus the session number.
            Import(form)
            Assert.Equal(New String() {"\a.txt 00.01 KB", "\b.txt 00.01 KB"}, Rows(form))
            Assert.Equal("SESSION2", Ui.Text(form, "txtVolIdentifier"))
            Assert.Empty(Ui.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub ImportIsRefusedWithNoDisc()
        Dim root As String = Ui.NewDrives()
        Using form As Form = Ui.Show(FormType, Program)
            Ui.SetRecorder(root, "1", "media", "none")
            Import(form)
            Assert.Equal(New String() {"Please Insert a disc before importing!"}, Ui.Messages)
            Assert.Empty(Rows(form))
        End Using
    End Sub

    <Fact>
    Public Sub WriteDiscAddsASessionWithTheImportedAndQueuedFiles()
        Dim root As String = Ui.NewDrives()
        Using form As Form = Ui.Show(FormType, Program)
            Ui.AddDataSession(root, "1", 1, "a.txt")
            Import(form)
            Dim file As String = NewFile(root, "Docs/x.bin", 10000)
            ' Add Folder on Docs queues x.bin as \Docs\x.bin, and Add File queues the same source
            ' again at the root as \x.bin.
            Ui.Choose(Path.GetDirectoryName(file))
            Ui.Call(form, "cmdAddFolder_Click")
            AddFile(form, file)
            Ui.Call(form, "cmdWriteDisc_Click")
            Assert.Equal(New String() {"Write is completed!"}, Ui.Messages)
            Assert.StartsWith("Completed!|00010000 of 00010000 Written|", Status(form))
            ' The write makes a second session that keeps the imported volume ID SESSION1 and
            ' still holds a.txt with its original content.
            Dim files As Dictionary(Of String, Byte()) = DiscFiles(root, 2, "SESSION1")
            Assert.Equal(New String() {"Docs\x.bin", "a.txt", "x.bin"}, files.Keys.OrderBy(Function(k) k, StringComparer.Ordinal))
            Assert.Equal(IO.File.ReadAllBytes(file), files("Docs\x.bin"))
            Assert.Equal("data of a.txt", System.Text.Encoding.ASCII.GetString(files("a.txt")))
            Assert.Equal(IO.File.ReadAllBytes(file), files("x.bin"))
        End Using
    End Sub

    <Fact>
    Public Sub CancelStopsTheWriteAfterTheCurrentChunk()
        Dim root As String = Ui.NewDrives()
        Using form As Form = Ui.Show(FormType, Program)
            AddFile(form, NewFile(root, "x.bin", 10000))
            AddFile(form, NewFile(root, "y.bin", 100))
            ' Clicked as soon as the write lets the window react (Cancel is enabled by then).
            form.BeginInvoke(New MethodInvoker(Sub() CType(Ui.Get(form, "cmdCancelWrite"), Button).PerformClick()))
            Ui.Call(form, "cmdWriteDisc_Click")
            Assert.Equal(New String() {"Write was cancelled!"}, Ui.Messages)
            Dim files As Dictionary(Of String, Byte()) = DiscFiles(root, 1, "New Disc")
            ' The cancelled write still leaves one session with the default volume name; x.bin
            ' holds 4096 of its 10,000 bytes and y.bin is absent.
            Assert.Equal(New String() {"x.bin"}, files.Keys)
            Assert.Equal(4096, files("x.bin").Length)
        End Using
    End Sub

    <Theory>
    <InlineData("finalized", "true", 0, NoMedia)>
    <InlineData("media", "CD-ROM", 0, NoMedia)>
    <InlineData("media", "CD-RW", 332999, "This data image requires 0.01 MB MB of Free Space!")>
    Public Sub WriteDiscIsRefused(key As String, value As String, usedBlocks As Integer, message As String)
        Dim root As String = Ui.NewDrives()
        Using form As Form = Ui.Show(FormType, Program)
            AddFile(form, NewFile(root, "x.bin", 10000))
            Ui.SetRecorder(root, "1", key, value)
            ' The third row appends a track line in AddDataSession's format (track, session, data,
            ' start, blocks, file). It uses 332,999 of the CD's 333,000 blocks, leaving one
            ' 2048-byte block for a 10,000-byte image; the named track file is never created.
            If usedBlocks > 0 Then IO.File.AppendAllText(Path.Combine(root, "1", "tracks.txt"), "1 1 data 0 " & usedBlocks & " track01.iso" & vbLf)
            Ui.Call(form, "cmdWriteDisc_Click")
            ' Single also requires that exactly one message box was shown.
            Assert.Contains(message, Ui.Messages.Single())
            Assert.False(IO.File.Exists(Path.Combine(root, "1", "track01.iso")))
        End Using
    End Sub

    <Fact>
    Public Sub FailedOpenShowsTheWriteError()
        Dim root As String = Ui.NewDrives()
        Using form As Form = Ui.Show(FormType, Program)
            AddFile(form, NewFile(root, "x.bin", 10000))
            ' Another program finalizes the disc just as the write starts: after the check, before the open.
            form.BeginInvoke(New MethodInvoker(Sub() Ui.SetRecorder(root, "1", "finalized", "true")))
            Ui.Call(form, "cmdWriteDisc_Click")
            Assert.Equal(New String() {"Error opening dynamic session:" & vbNewLine & "Device Error: (48)   Open Session" & vbCrLf & "The disc cannot take another session - 05/30/00"}, Ui.Messages)
            ' After the failed open the Write button is enabled again.
            Assert.True(CType(Ui.Get(form, "cmdWriteDisc"), Button).Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ClearResetsTheLayout()
        Dim root As String = Ui.NewDrives()
        Using form As Form = Ui.Show(FormType, Program)
            Ui.AddDataSession(root, "1", 1, "a.txt")
            Import(form)
            AddFile(form, NewFile(root, "x.bin", 10000))
            ' Clear drops the queued and imported files and the imported volume ID, as the write
            ' below shows: its second session holds only y.bin under New Disc.
            Ui.Call(form, "mnuFileClear_Click")
            Assert.Empty(Rows(form))
            Assert.Equal("New Disc", Ui.Text(form, "txtVolIdentifier"))
            Assert.StartsWith("Data Image Size: 0.00 MB|Files: 0|", Status(form))
            AddFile(form, NewFile(root, "y.bin", 100))
            Ui.Call(form, "cmdWriteDisc_Click")
            Assert.Equal(New String() {"y.bin"}, DiscFiles(root, 2, "New Disc").Keys)
        End Using
    End Sub

    <Fact>
    Public Sub EraseShowsProgressInTheWindowAndEmptiesTheDisc()
        Dim root As String = Ui.NewDrives()
        Using form As Form = Ui.Show(FormType, Program)
            Ui.AddDataSession(root, "1", 1, "a.txt")
            ' Unlike in DiscInfo, this call returns while the erase is still running, so Pump
            ' waits for the File menu to be disabled and WaitMessage for the completion message.
            Ui.Call(form, "mnuDeviceErase_Click")
            Ui.Pump(Function() Not CType(Ui.Get(form, "mnuFile"), MenuItem).Enabled)
            ' Exit during the erase leaves the form shown.
            Ui.Call(form, "mnuFileExit_Click")
            Assert.True(form.Visible)
            Ui.WaitMessage("Erase Completed!!!")
            Assert.Equal(100, CType(Ui.Get(form, "prgTotalProgress"), ProgressBar).Value)
            Assert.StartsWith("Erase operation complete!!!|", Status(form))
            Assert.False(IO.File.Exists(Path.Combine(root, "1", "track01.iso")))
            ' Ctrl+X in the volume box must not close the window either.
            Ui.CutKeepsTheWindowOpen(form, "txtVolIdentifier")
            Ui.Call(form, "mnuFileExit_Click")
            Assert.False(form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub EraseOnTheSecondWriterShowsItsProgress()
        Dim root As String = Ui.NewDrives()
        Using form As Form = Ui.Show(FormType, Program)
            Ui.AddDataSession(root, "2", 1, "a.txt")
            ' Index 1 selects the second recorder, whose folder "2" holds the disc to erase.
            CType(Ui.Get(form, "cboDevices"), ComboBox).SelectedIndex = 1
            Ui.Call(form, "mnuDeviceErase_Click")
            Ui.WaitMessage("Erase Completed!!!")
            Assert.Equal(100, CType(Ui.Get(form, "prgTotalProgress"), ProgressBar).Value)
            Assert.False(IO.File.Exists(Path.Combine(root, "2", "track01.iso")))
        End Using
    End Sub

    <Theory>
    <InlineData("media", "none", "No Media Loaded.")>
    <InlineData("media", "CD-R", "The current media is not re-writable.")>
    <InlineData("features", "FT_BUFFER_PROTECTION", "Selected drive does not support re-writable discs of this format.")>
    Public Sub EraseIsRefused(key As String, value As String, message As String)
        Dim root As String = Ui.NewDrives()
        Using form As Form = Ui.Show(FormType, Program)
            Ui.SetRecorder(root, "1", key, value)
            ' No dialog step is queued here; each row's refusal is the only message.
            Ui.Call(form, "mnuDeviceErase_Click")
            Assert.Equal(New String() {message}, Ui.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub EjectRefusesWritesUntilTheTrayIsClosed()
        Dim root As String = Ui.NewDrives()
        Using form As Form = Ui.Show(FormType, Program)
            AddFile(form, NewFile(root, "x.bin", 100))
            ' Eject makes the next write fail with NoMedia; after Close Tray the same queued file
            ' is written.
            Ui.Call(form, "mnuDeviceEject_Click")
            Ui.Call(form, "cmdWriteDisc_Click")
            Ui.Call(form, "mnuDeviceCloseTray_Click")
            Ui.Call(form, "cmdWriteDisc_Click")
            Assert.Equal(New String() {NoMedia, "Write is completed!"}, Ui.Messages)
        End Using
    End Sub
End Class
