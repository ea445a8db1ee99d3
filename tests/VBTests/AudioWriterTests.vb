''' <summary>
''' Drives the audio disc writer's main window by calling its event handlers directly, then checks
''' the track list, the status bar, the message boxes and the recorder's disc. Start, used by most
''' tests, gets a new root from Ui.NewDrives before showing the form and keeps it in mRoot. Dispose,
''' which xUnit runs after each test, deletes that root and the "-audio" folder that Wav fills. Wav
''' and Mp3 supply input files, and Drop hands them to the list as a file drag. Rows and Status read
''' the results back, and Disc opens a separate engine on device 1 to see what a write left on the
''' disc.
''' </summary>
Public Class AudioWriterTests
    Implements IDisposable
    Const FormType As String = "NMSDVDNet.VBSamples.AudioWriter.frmMain"
    Const Program As String = "AudioWriterVB"
    Private mRoot As String
    ''' <summary>
    ''' Counts the WAV files made by this instance. xUnit builds a new instance for each test, so
    ''' the first Wav call in a test names tone1.wav, and the row expectations rely on this.
    ''' </summary>
    Private mFiles As Integer

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Each folder is checked first because a test can end before either one exists. The
        ' recursive Delete also removes the folder's contents.
        For Each folder As String In {mRoot, mRoot & "-audio"}
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Next
    End Sub

    ''' <summary>A mono PCM RIFF WAVE file of the given length, rate and bits (8 or 16).</summary>
    Private Function Wav(seconds As Double, Optional rate As Integer = 44100, Optional bits As Short = 16) As String
        mFiles += 1
        Dim file As String = Path.Combine(mRoot & "-audio", "tone" & mFiles & ".wav")
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        ' The payload is whole samples times bytes per sample, less one for the VB upper bound.
        ' Wav(0.4) gives CInt(17640) * 2 = 35280 bytes, and Wav(2, 8000, 8) gives 16000 bytes.
        Dim data(CInt(seconds * rate) * (bits \ 8) - 1) As Byte
        For i As Integer = 0 To data.Length - 1
            data(i) = CByte(i * 7 Mod 256)
        Next
        Using w As New BinaryWriter(IO.File.Create(file))
            ' The RIFF size is 36 plus the payload, which covers the WAVE tag (4), the 24-byte fmt
            ' chunk and the 8-byte data chunk header written after it.
            w.Write("RIFF".ToCharArray()) : w.Write(36 + data.Length) : w.Write("WAVEfmt ".ToCharArray())
            ' The fmt chunk holds size 16, format 1 (PCM) and one channel, then the byte rate
            ' ((44100 * 16) \ 8 = 88200 by default), the block align and the bits. Because bits is
            ' a Short, it is written as two bytes.
            w.Write(16) : w.Write(1S) : w.Write(1S) : w.Write(rate) : w.Write(rate * bits \ 8) : w.Write(CShort(bits \ 8)) : w.Write(bits)
            w.Write("data".ToCharArray()) : w.Write(data.Length) : w.Write(data)
        End Using
        Return file
    End Function

    ''' <summary>A 0.2 s mono MP3 (32 kHz, 32 kbit/s) kept with the tests.</summary>
    Private Shared Function Mp3(<Runtime.CompilerServices.CallerFilePath> Optional source As String = "") As String
        ' CallerFilePath fills source with this test file's path when it compiles, so the MP3 is
        ' found in a data folder next to the source rather than in the build output.
        Return Path.Combine(Path.GetDirectoryName(source), "data", "tone.mp3")
    End Function

    Private Function Start() As Form
        mRoot = Ui.NewDrives()
        Return Ui.Show(FormType, Program)
    End Function

    Private Shared Sub Drop(form As Form, ParamArray files() As String)
        ' Calls the list view's DragDrop handler directly with a FileDrop DataObject, zero key
        ' state and position, and Copy as both the allowed and the chosen effect, so no real drag
        ' is needed.
        Ui.Call(form, "lvwAudioTracks_DragDrop", Ui.Get(form, "lvwAudioTracks"), New DragEventArgs(New DataObject(DataFormats.FileDrop, files), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
    End Sub

    ''' <summary>The track list rows as "number file type length", the file without its folder.</summary>
    Private Shared Function Rows(form As Form) As String()
        ' The folder is stripped because each test's files sit under a different root.
        Return CType(Ui.Get(form, "lvwAudioTracks"), ListView).Items.Cast(Of ListViewItem)().Select(
            Function(r) String.Join(" ", r.Text, Path.GetFileName(r.SubItems(1).Text), r.SubItems(2).Text, r.SubItems(3).Text)).ToArray()
    End Function

    Private Shared Function Status(form As Form, panel As Integer) As String
        Return CType(Ui.Get(form, "sbrStatus"), StatusBar).Panels(panel).Text
    End Function

    Private Shared Sub Check(form As Form, box As String, value As Boolean)
        CType(Ui.Get(form, box), CheckBox).Checked = value
    End Sub

    ''' <summary>The disc in the CD-RW recorder as a fresh engine sees it: tray open or not, then (tray closed) its audio tracks and CDDB id.</summary>
    Private Shared Function Disc() As String
        Dim engine As New SelviTor.NMSDVDNet.DVDEngine()
        engine.Initialize(False)
        Dim device As SelviTor.NMSDVDNet.IDevice = engine.GetDevice(1)
        ' The media type is read before Load, and a type of 0 is reported as "open". Load(True)
        ' comes next so that the TOC can be read.
        Dim tray As String = If(device.GetDiscInfo().GetMediaType() = 0, "open", "closed")
        device.Load(True)
        Dim toc As New SelviTor.NMSDVDNet.Toc()
        ' A TOC that cannot be read is reported as blank, so test-mode, cancelled and refused
        ' writes all show "closed blank".
        If Not device.ReadToc(toc) Then Return tray & " blank"
        Dim info As New SelviTor.NMSDVDNet.TrackInfo()
        ' Counts the tracks from 1 to the TOC's count whose info reads and is audio. One TrackInfo
        ' is reused because Count checks the tracks one after another. An empty TOC gives 0.
        Dim audio As Integer = Enumerable.Range(1, toc.GetTrackCount()).Count(Function(t) device.ReadTrackInfo(info, t) AndAlso info.IsAudio())
        Return tray & " " & audio & " audio " & toc.GetCDDBID()
    End Function

    <Fact>
    Public Sub StartListsWritersWithSpeedsAndFreeSpace()
        Using form As Form = Start()
            Dim devices As ComboBox = CType(Ui.Get(form, "cboDevices"), ComboBox)
            Dim speeds As ComboBox = CType(Ui.Get(form, "cboWriteSpeed"), ComboBox)
            Assert.Contains("Version", form.Text)
            Assert.Equal(New String() {"Virtual CD-RW Recorder", "Virtual DVD+RW Recorder"}, devices.Items.Cast(Of Object)().Select(Function(i) i.ToString()))
            Assert.Equal(New String() {"8.0x", "16.0x", "24.0x", "48.0x"}, speeds.Items.Cast(Of Object)().Select(Function(i) i.ToString()))
            Assert.Equal("0 Audio Tracks", Status(form, 0))
            Assert.Equal("00:00:00 of 74:00:00 Used", Status(form, 1))
            ' Choosing the second recorder refills the speed list and changes the capacity shown
            ' in panel 1.
            devices.SelectedIndex = 1
            Assert.Equal("4.0x", speeds.Items(0).ToString())
            Assert.Equal("00:00:00 of 510:01:29 Used", Status(form, 1))
        End Using
    End Sub

    <Fact>
    Public Sub NoWriterIsRefusedAndTheWindowStillCloses()
        ' Kept in mRoot so Dispose removes it. The form is shown directly, not through Start,
        ' which would call Ui.NewDrives instead.
        mRoot = Ui.ReaderOnly()
        Using form As Form = Ui.Show(FormType, Program)
            Ui.WaitMessage("There are no compatible devices reported.")
            Ui.AssertOff(form, "cmdWriteDisc", "mnuDevice")
            Ui.Call(form, "mnuFileClear_Click")
            Assert.Equal("0 Audio Tracks", Status(form, 0))
            Ui.Call(form, "mnuFileExit_Click")
            Assert.False(form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub DropAddsTracksAtTheSelectedRow()
        Using form As Form = Start()
            Drop(form, Wav(0.4), Mp3())
            ' With the MP3 row selected, the next drop inserts before it: tone2.wav becomes 02 and
            ' the MP3 moves to 03.
            CType(Ui.Get(form, "lvwAudioTracks"), ListView).Items(1).Selected = True
            Drop(form, Wav(0.8))
            ' Lengths read as minutes:seconds:frames at 75 frames per second, so 0.4 s gives 30
            ' frames and 0.8 s gives 60. The total 00:01:34 is 30 + 60 + 19 = 109 frames, which is
            ' one second and 34 frames.
            Assert.Equal(New String() {"01 tone1.wav WAV 00:00:30", "02 tone2.wav WAV 00:00:60", "03 tone.mp3 MP3 00:00:19"}, Rows(form))
            Assert.Equal("3 Audio Tracks", Status(form, 0))
            Assert.Equal("00:01:34 of 74:00:00 Used", Status(form, 1))
            Assert.Empty(Ui.Messages)
        End Using
    End Sub

    <Theory>
    <InlineData("notes.txt", "Only .wav, .wma, or .mp3  files are allowed for an audio disc.")>
    <InlineData("noise.wav", "Invalid Audio Format...High quality audio files only!")>
    Public Sub DropIsRefused(name As String, message As String)
        Using form As Form = Start()
            ' The file sits under mRoot so Dispose removes it. The .txt row fails on its
            ' extension, while the .wav row passes that check but fails on its text content.
            Dim file As String = Path.Combine(mRoot, name)
            IO.File.WriteAllText(file, "not audio")
            Drop(form, file)
            Assert.Equal(New String() {message}, Ui.Messages)
            Assert.Empty(Rows(form))
        End Using
    End Sub

    <Fact>
    Public Sub RemoveTakesOutTheSelectedTrack()
        Using form As Form = Start()
            Drop(form, Wav(0.4), Wav(0.8))
            CType(Ui.Get(form, "lvwAudioTracks"), ListView).Items(0).Selected = True
            Ui.Call(form, "mnuFileRemove_Click")
            Assert.Equal(New String() {"01 tone2.wav WAV 00:00:60"}, Rows(form))
            Assert.Equal("1 Audio Tracks", Status(form, 0))
        End Using
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheList()
        Using form As Form = Start()
            Drop(form, Wav(0.4), Mp3())
            Ui.Call(form, "mnuFileClear_Click")
            Assert.Empty(Rows(form))
            Assert.Equal("0 Audio Tracks", Status(form, 0))
            Assert.Equal("00:00:00 of 74:00:00 Used", Status(form, 1))
        End Using
    End Sub

    <Theory>
    <InlineData(True, False, True)>
    <InlineData(False, True, False)>
    Public Sub WriteDiscBurnsTheAudioTracks(cache As Boolean, testMode As Boolean, discAtOnce As Boolean)
        Using form As Form = Start()
            Drop(form, Wav(0.4), Mp3())
            Dim speeds As ComboBox = CType(Ui.Get(form, "cboWriteSpeed"), ComboBox)
            speeds.SelectedIndex = speeds.Items.Count - 1
            Check(form, "chkCacheImage", cache)
            Check(form, "chkTestMode", testMode)
            Check(form, "chkUseBufferProtect", Not testMode)
            Check(form, "chkDiscAtOnce", discAtOnce)
            Ui.Call(form, "cmdWriteDisc_Click")
            ' Cancel is enabled right after the click, which shows the write goes on after the
            ' handler returns. WaitMessage then waits for it to end.
            Assert.True(CType(Ui.Get(form, "cmdCancel"), Button).Enabled)
            Ui.WaitMessage("Write Complete!")
            ' The status text reads "Completed" and the message box reads "Complete", so the two
            ' are checked separately.
            Assert.Equal("Write Completed!", Status(form, 0))
            Assert.Equal(100, CType(Ui.Get(form, "prgTotal"), ProgressBar).Value)
            Assert.True(CType(Ui.Get(form, "cmdWriteDisc"), Button).Enabled)
            ' A real write leaves the tray open with both tracks on the disc. Test mode leaves the
            ' tray closed and the disc blank.
            Assert.Equal(If(testMode, "closed blank", "open 2 audio 04000002"), Disc())
        End Using
    End Sub

    <Fact>
    Public Sub CancelStopsTheWrite()
        Using form As Form = Start()
            Drop(form, Wav(0.4), Mp3())
            Ui.Call(form, "cmdWriteDisc_Click")
            ' Waiting until panel 0 reports the image write means the cancel lands during the
            ' write, not before it starts.
            Ui.Pump(Function() Status(form, 0).StartsWith("Writing Image"))
            Ui.Call(form, "cmdCancel_Click")
            Ui.WaitMessage("Write Cancelled!")
            Assert.Equal("Write Cancelled....", Status(form, 0))
            Assert.True(CType(Ui.Get(form, "cmdWriteDisc"), Button).Enabled)
            Assert.Equal("closed blank", Disc())
        End Using
    End Sub

    <Theory>
    <InlineData(False, "Please insert a blank disc before continuing!")>
    <InlineData(True, "Free Space on the loaded disc is 00:01:00" & vbNewLine & "This audio image requires 00:02:00 of Free Space!")>
    Public Sub WriteIsRefused(tooLarge As Boolean, message As String)
        Using form As Form = Start()
            If tooLarge Then
                ' The value adds a blocks=75 line after "false". The expected message gives that
                ' disc 00:01:00 free, against the 00:02:00 the two-second WAV needs.
                Ui.SetRecorder(mRoot, "1", "finalized", "false" & vbLf & "blocks=75")
                Drop(form, Wav(2, 8000, 8))
            Else
                Drop(form, Wav(0.4))
                ' Here the disc is marked finalized only after the drop, so it is the write
                ' command that refuses.
                Ui.SetRecorder(mRoot, "1", "finalized", "true")
            End If
            Ui.Call(form, "cmdWriteDisc_Click")
            Ui.Call(form, "mnuFileClear_Click")
            Assert.Equal(New String() {message}, Ui.Messages)
            Assert.Equal("closed blank", Disc())
        End Using
    End Sub

    <Fact>
    Public Sub EjectAndCloseTrayMoveTheTray()
        Using form As Form = Start()
            ' After each tray move, Clear runs before panel 1 is read. The capacity reads 00:00:00
            ' with the tray open and returns to 74:00:00 once it is closed.
            Ui.Call(form, "mnuDeviceEject_Click")
            Ui.Call(form, "mnuFileClear_Click")
            Assert.Equal("00:00:00 of 00:00:00 Used", Status(form, 1))
            Ui.Call(form, "mnuDeviceCloseTray_Click")
            Ui.Call(form, "mnuFileClear_Click")
            Assert.Equal("00:00:00 of 74:00:00 Used", Status(form, 1))
        End Using
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindowExceptWhileWriting()
        Using form As Form = Start()
            Drop(form, Wav(0.4))
            Ui.Call(form, "cmdWriteDisc_Click")
            ' Exit is refused while the write runs, so the form stays visible. After completion
            ' the same command hides it.
            Ui.Call(form, "mnuFileExit_Click")
            Assert.True(form.Visible)
            Ui.WaitMessage("Write Complete!")
            Ui.Call(form, "mnuFileExit_Click")
            Assert.False(form.Visible)
        End Using
    End Sub
End Class
