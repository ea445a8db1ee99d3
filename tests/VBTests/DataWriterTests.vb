''' <summary>P6 DataWriter (VB) driven through its own frmMain and dialogs on the virtual CD-RW recorder "1".</summary>
Public Class DataWriterTests
    ''' <summary>
    ''' Set by Open. mSrc holds the files dropped into the layout, and tests also write their ISO
    ''' images there.
    ''' </summary>
    Private mRoot, mSrc As String

    ''' <summary>Fresh recorders, a source folder (Docs\a.txt, Docs\Sub\b.txt, c.txt) and the main form.</summary>
    Private Function Open() As Form
        mRoot = Ui.NewDrives()
        mSrc = mRoot & "-src"
        ' Creating Docs\Sub makes both folders at once. With a.txt, b.txt and c.txt, the layout
        ' has three files in two folders.
        Directory.CreateDirectory(Path.Combine(mSrc, "Docs", "Sub"))
        File.WriteAllText(Path.Combine(mSrc, "Docs", "a.txt"), "hello a!")
        File.WriteAllText(Path.Combine(mSrc, "Docs", "Sub", "b.txt"), "hello b")
        File.WriteAllText(Path.Combine(mSrc, "c.txt"), "hello c")
        Return Ui.Show("NMSDVDNet.VBSamples.DataWriter.frmMain", "DataWriterVB")
    End Function

    ''' <summary>
    ''' Shared and Friend so that any test in the assembly can use it. It calls the handler named
    ''' control &amp; "_DragDrop", with the control as sender, so one helper serves both the tree
    ''' and the list.
    ''' </summary>
    Friend Shared Sub Drop(form As Form, control As String, ParamArray paths() As String)
        Dim target As Object = Ui.Get(form, control)
        Ui.Call(form, control & "_DragDrop", target, New DragEventArgs(New DataObject(DataFormats.FileDrop, paths), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
    End Sub

    ''' <summary>
    ''' Also used by DataWriter2Tests, whose status bar is read the same way.
    ''' </summary>
    Friend Shared Function Panel(form As Form, i As Integer) As String
        Return CType(Ui.Get(form, "sbrStatus"), StatusBar).Panels(i).Text
    End Function

    Private Function Rows(form As Form) As String
        Return String.Join("|", CType(Ui.Get(form, "lvwImageFiles"), ListView).Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
    End Function

    Private Shared Function Tree(node As TreeNode) As String
        ' Renders a node as its text with its children in parentheses, recursively, and no
        ' parentheses for a leaf: New Disc(Docs(Sub)). Files never appear, because only folders
        ' are nodes.
        Return node.Text & If(node.Nodes.Count = 0, "", "(" & String.Join(",", node.Nodes.Cast(Of TreeNode)().Select(AddressOf Tree)) & ")")
    End Function

    Private Shared Function Root(form As Form) As TreeNode
        Return CType(Ui.Get(form, "tvwFolders"), TreeView).Nodes(0)
    End Function

    ''' <summary>Tracks of a recorder's disc as "session:file".</summary>
    Friend Shared Function Tracks(root As String, Optional recorder As String = "1") As String()
        ' Lines starting with "#" are skipped. The rest are split on single spaces and field 1
        ' joined to field 5, so "1 1 data 0 10 none.iso" becomes "1:none.iso".
        Return File.ReadAllLines(Path.Combine(root, recorder, "tracks.txt")).Where(Function(l) Not l.StartsWith("#")).Select(Function(l) l.Split(" "c)(1) & ":" & l.Split(" "c)(5)).ToArray()
    End Function

    ''' <summary>The files of an ISO image as "path=content".</summary>
    Friend Shared Function IsoFiles(iso As String) As String()
        Using stream As FileStream = File.OpenRead(iso), reader As New DiscUtils.Iso9660.CDReader(stream, True)
            ' Searches every folder from the root and cuts the ISO 9660 ";" version suffix from
            ' each name. Sorting the "path=content" strings makes the result independent of the
            ' order in which the image lists its entries.
            Return reader.GetFiles("", "*.*", SearchOption.AllDirectories).Select(Function(f) f.Split(";"c)(0) & "=" & New StreamReader(reader.OpenFile(f, FileMode.Open)).ReadToEnd()).OrderBy(Function(f) f).ToArray()
        End Using
    End Function

    Private Shared Function Check(form As Form, name As String) As CheckBox
        Return CType(Ui.Get(form, name), CheckBox)
    End Function

    <Fact>
    Public Sub NoWriterIsRefusedAndTheDeviceCommandsAreOff()
        Ui.ReaderOnly()
        Using form As Form = Ui.Show("NMSDVDNet.VBSamples.DataWriter.frmMain", "DataWriterVB")
            Ui.WaitMessage("There are no compatible devices reported.")
            ' With only a reader, the device menu, the import command and the write button are all
            ' disabled.
            Ui.AssertOff(form, "mnuDevice", "mnuFileImportLastSession", "cmdWriteDisc")
        End Using
    End Sub

    <Fact>
    Public Sub LayoutFollowsDropsRenamesRemovalsVolumeIdAndClear()
        Using form As Form = Open()
            ' The folder goes onto the tree and the file onto the list. The list then shows c.txt
            ' in the root folder.
            Drop(form, "tvwFolders", Path.Combine(mSrc, "Docs"))
            Drop(form, "lvwImageFiles", Path.Combine(mSrc, "c.txt"))
            Assert.Equal("New Disc(Docs(Sub))", Tree(Root(form)))
            Assert.Equal("c.txt", Rows(form))
            ' The counts cover the whole layout: three files, plus Docs and Sub.
            Assert.Equal("Files: 3|Folders: 2", Panel(form, 1) & "|" & Panel(form, 2))
            Assert.StartsWith("Data Image Size: ", Panel(form, 0))
            Dim tvw As TreeView = CType(Ui.Get(form, "tvwFolders"), TreeView)
            Dim lvw As ListView = CType(Ui.Get(form, "lvwImageFiles"), ListView)
            Dim docs As TreeNode = Root(form).Nodes(0)
            ' Selecting a folder makes the list show that folder's files.
            tvw.SelectedNode = docs
            Assert.Equal("a.txt", Rows(form))
            lvw.Items(0).Selected = True
            ' The rename goes through AfterLabelEdit with item index 0 and the new label, as the
            ' ListView would raise it.
            Ui.Call(form, "lvwImageFiles_AfterLabelEdit", lvw, New LabelEditEventArgs(0, "d.txt"))
            Assert.Equal("d.txt", Rows(form))
            ' Renaming a folder rewrites the Tag paths of both the folder and its subfolder, so
            ' tags hold full layout paths.
            Ui.Call(form, "tvwFolders_AfterLabelEdit", tvw, New NodeLabelEditEventArgs(docs, "Papers"))
            Assert.Equal("\Papers|\Papers\Sub", docs.Tag & "|" & docs.Nodes(0).Tag)
            lvw.Items(0).Selected = True
            ' Removing d.txt, then Sub with b.txt inside, leaves c.txt and the renamed folder: one
            ' file and one folder.
            Ui.Call(form, "mnuFileRemoveFile_Click")
            tvw.SelectedNode = docs.Nodes(0)
            Ui.Call(form, "mnuFileRemoveFolder_Click")
            Assert.Equal(0, docs.Nodes.Count)
            Assert.Equal("Files: 1|Folders: 1", Panel(form, 1) & "|" & Panel(form, 2))
            ' Typing a volume id renames the root node at once.
            CType(Ui.Get(form, "txtVolIdentifier"), TextBox).Text = "MyDisc"
            Assert.Equal("MyDisc", Root(form).Text)
            Ui.Call(form, "mnuFileClear_Click")
            Assert.Equal("New Disc", Tree(Root(form)))
            Assert.Equal("Files: 0|Folders: 0", Panel(form, 1) & "|" & Panel(form, 2))
            Assert.Empty(Ui.Messages)
        End Using
    End Sub

    <Theory>
    <InlineData(True, False, False, "Write and Verify Complete!", "1:track01.iso", "false")>
    <InlineData(False, True, False, "Write Complete!", "1:track01.iso", "true")>
    <InlineData(False, False, True, "Write Complete!", "", "false")>
    Public Sub WriteDiscWritesOneSession(verify As Boolean, finalize As Boolean, test As Boolean, message As String, disc As String, finalized As String)
        Using form As Form = Open()
            ' Docs and c.txt arrive in one drop onto the tree, giving the three files the verify
            ' count expects.
            Drop(form, "tvwFolders", Path.Combine(mSrc, "Docs"), Path.Combine(mSrc, "c.txt"))
            Check(form, "chkAutoVerify").Checked = verify
            Check(form, "chkFinalizeDisc").Checked = finalize
            Check(form, "chkTestWrite").Checked = test
            Dim verified As New List(Of String)
            Dim image As SelviTor.NMSDVDNet.IDataImage = Ui.Get(form, "mobjDataImage")
            ' Delegate.Combine appends the lambda to the image's existing delegate, so the form's
            ' handler runs first. The lambda records panel 0 as it stands each time a file verify
            ' completes.
            image.OnFileVerifyCompleteEvent = [Delegate].Combine(image.OnFileVerifyCompleteEvent, New SelviTor.NMSDVDNet.OnFileVerifyCompleteEventHandler(Sub(s, e) verified.Add(Panel(form, 0))))
            Ui.Call(form, "cmdWriteDisc_Click")
            Ui.WaitMessage(message)
            Assert.Equal(New String() {message}, Ui.Messages)
            ' With verify on, exactly one completion is recorded, with all three files matched.
            ' Without verify, nothing is recorded.
            Assert.Equal(If(verify, New String() {"Auto-Verify...Complete (3 of 3 MATCHED)"}, New String() {}), verified)
            Assert.Equal(100, CType(Ui.Get(form, "prgTotal"), ProgressBar).Value)
            ' Test mode writes no track, so the disc stays empty; otherwise track01.iso is session
            ' 1. The finalized flag follows the finalize box.
            Assert.Equal(disc, String.Join(",", Tracks(mRoot)))
            Assert.Contains("finalized=" & finalized, File.ReadAllText(Path.Combine(mRoot, "1", "recorder.txt")))
            ' Skipped in test mode, where no image exists. Otherwise the image must hold all three
            ' files at their layout paths with their contents.
            If Not test Then Assert.Equal({"\c.txt=hello c", "\Docs\a.txt=hello a!", "\Docs\Sub\b.txt=hello b"}, IsoFiles(Path.Combine(mRoot, "1", "track01.iso")))
        End Using
    End Sub

    <Theory>
    <InlineData("none", "false", 0, "Please Insert Writable Media before continuing!")>
    <InlineData("CD-RW", "true", 10, "Please Insert Writable Media before continuing!")>
    <InlineData("CD-RW", "false", 332999, "Free Space on the loaded disc is ")>
    Public Sub WriteDiscIsRefused(media As String, finalized As String, usedBlocks As Integer, message As String)
        Using form As Form = Open()
            Drop(form, "tvwFolders", Path.Combine(mSrc, "c.txt"))
            ' Each row breaks one condition: no media, a finalized disc, or a used-block track
            ' line large enough to trigger the free-space refusal.
            Ui.SetRecorder(mRoot, "1", "media", media)
            Ui.SetRecorder(mRoot, "1", "finalized", finalized)
            ' Appended only when blocks are given, so the first row keeps the disc's track list as
            ' it was.
            If usedBlocks > 0 Then File.AppendAllText(Path.Combine(mRoot, "1", "tracks.txt"), "1 1 data 0 " & usedBlocks & " none.iso" & vbLf)
            Ui.Call(form, "cmdWriteDisc_Click")
            Assert.Single(Ui.Messages)
            Assert.StartsWith(message, Ui.Messages(0))
            ' A refused write leaves the write button enabled for another try.
            Assert.True(CType(Ui.Get(form, "cmdWriteDisc"), Button).Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub VerifyReportsAFileChangedDuringTheWrite()
        Using form As Form = Open()
            Dim a As String = Path.Combine(mSrc, "Docs", "a.txt")
            Drop(form, "tvwFolders", Path.Combine(mSrc, "Docs"))
            Check(form, "chkAutoVerify").Checked = True
            Dim image As SelviTor.NMSDVDNet.IDataImage = Ui.Get(form, "mobjDataImage")
            ' Rewrites a.txt each time the image reports a track file status during the write. The
            ' verify pass then compares the disc copy with the changed source.
            image.OnTrackFileStatusEvent = [Delegate].Combine(image.OnTrackFileStatusEvent, New SelviTor.NMSDVDNet.OnTrackFileStatusEventHandler(Sub(s, e) File.WriteAllText(a, "changed!")))
            Ui.Call(form, "cmdWriteDisc_Click")
            Ui.WaitMessage("Write and Verify Complete!")
            ' There are two messages: the mismatch first, naming the disc path and the source path
            ' on separate lines, then the final completion message.
            Assert.Equal(2, Ui.Messages.Count)
            Assert.StartsWith("Verify Error - Source and Destination file did not match: " & vbCrLf & "\Docs\a.txt (disc)" & vbCrLf & a & " (source)", Ui.Messages(0))
        End Using
    End Sub

    <Fact>
    Public Sub ExitIsRefusedWhileWritingAndCancelStopsTheWrite()
        Using form As Form = Open()
            Drop(form, "tvwFolders", Path.Combine(mSrc, "Docs"))
            Ui.Call(form, "cmdWriteDisc_Click")
            Ui.Call(form, "mnuFileExit_Click")
            Assert.True(form.Visible)
            ' Cancel is pressed while the write is still running, so no track is recorded and Exit
            ' works afterwards.
            Ui.Call(form, "cmdCancel_Click")
            Ui.WaitMessage("Write Cancelled!")
            Assert.Empty(Tracks(mRoot))
            Ui.CutKeepsTheWindowOpen(form, "txtVolIdentifier")
            Ui.Call(form, "mnuFileExit_Click")
            Assert.False(form.Visible)
        End Using
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub SaveImageAsIsoWritesTheLayoutWithItsVolumeId(useDates As Boolean)
        Using form As Form = Open()
            Dim stamp As New Date(2001, 2, 3, 4, 5, 6, DateTimeKind.Local)
            ' The source's write time is set before the drop so that the date stored in the ISO
            ' can be compared with it.
            File.SetLastWriteTime(Path.Combine(mSrc, "c.txt"), stamp)
            Drop(form, "lvwImageFiles", Path.Combine(mSrc, "c.txt"))
            CType(Ui.Get(form, "txtVolIdentifier"), TextBox).Text = "SAVED"
            ' CheckState is set explicitly, so each row's case holds whatever state the box
            ' started in.
            Check(form, "chkUseFileDates").CheckState = If(useDates, CheckState.Checked, CheckState.Unchecked)
            Dim iso As String = Path.Combine(mSrc, "out.iso")
            ' Choose supplies this path to the save dialog that the next command opens.
            Ui.Choose(iso)
            Ui.Call(form, "mnuFileSaveImageAsISO_Click")
            Ui.WaitMessage("Write Complete!")
            Assert.Equal({"\c.txt=hello c"}, IsoFiles(iso))
            Using stream As FileStream = File.OpenRead(iso), reader As New DiscUtils.Iso9660.CDReader(stream, True)
                Assert.Equal("SAVED", reader.VolumeLabel)
                ' The stored date for c.txt equals the source time, compared in UTC, only when
                ' file dates are used.
                Assert.Equal(useDates, reader.GetLastWriteTimeUtc("c.txt") = stamp.ToUniversalTime())
            End Using
            ' Saving to a file leaves the recorder without tracks.
            Assert.Empty(Tracks(mRoot))
        End Using
    End Sub

    <Fact>
    Public Sub WriteDiscFromIsoMakesItTheNewDataTrack()
        Using form As Form = Open()
            Dim iso As String = Path.Combine(mSrc, "in.iso")
            ' A small Joliet image with one file and its own volume id serves as the source.
            Dim builder As New DiscUtils.Iso9660.CDBuilder With {.UseJoliet = True, .VolumeIdentifier = "FROMISO"}
            builder.AddFile("x.txt", System.Text.Encoding.ASCII.GetBytes("x"))
            builder.Build(iso)
            Ui.Choose(iso)
            Ui.Call(form, "mnuFileWriteDiscFromISO_Click")
            Ui.WaitMessage("Write Complete!")
            Assert.Equal({"1:track01.iso"}, Tracks(mRoot))
            ' The new track must be a byte-for-byte copy of the chosen image.
            Assert.Equal(File.ReadAllBytes(iso), File.ReadAllBytes(Path.Combine(mRoot, "1", "track01.iso")))
        End Using
    End Sub

    <Theory>
    <InlineData("VIDEO_TS.IFO", "")>
    <InlineData("a.txt", "Error Adding DVD-Video Layout (2)")>
    Public Sub AddDvdVideoLayout(file As String, message As String)
        Using form As Form = Open()
            Dim folder As String = Path.Combine(mSrc, "VIDEO_TS")
            Directory.CreateDirectory(folder)
            ' The VIDEO_TS folder holds a single file, and that file's name decides whether the
            ' layout is accepted.
            IO.File.WriteAllText(Path.Combine(folder, file), "ifo")
            Ui.Choose(folder)
            Ui.Call(form, "mnuFileAddDVDVideo_Click")
            Assert.Equal(message, String.Join("|", Ui.Messages))
            ' If accepted, the tree gains VIDEO_TS and the count shows one file. If refused, the
            ' layout stays empty.
            Assert.Equal(If(message = "", "New Disc(VIDEO_TS)|Files: 1", "New Disc|Files: 0"), Tree(Root(form)) & "|" & Panel(form, 1))
        End Using
    End Sub

    <Theory>
    <InlineData(True, "Boot options set!")>
    <InlineData(False, "Boot options could not be set...Please check options!")>
    Public Sub BootOptionsMakeTheNextImageBootable(bootFileExists As Boolean, message As String)
        Using form As Form = Open()
            Dim bootFile As String = Path.Combine(mSrc, "boot.img")
            ' A zeroed 2048-byte image is made only in the first row. The second row names a file
            ' that does not exist.
            If bootFileExists Then File.WriteAllBytes(bootFile, New Byte(2047) {})
            Ui.Call(form, "mnuFileBootOptions_Click")
            ' The boot dialog is the last open form named frmBoot. Its fields are filled and OK is
            ' pressed directly.
            Dim boot As Form = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.Name = "frmBoot")
            CType(Ui.Get(boot, "txtBootImageFile"), TextBox).Text = bootFile
            ' Eight sectors, which the boot catalog entry is checked for afterwards.
            CType(Ui.Get(boot, "txtSectors"), TextBox).Text = "8"
            Check(boot, "chkEnableBootable").Checked = True
            Ui.Call(boot, "cmdOK_Click")
            Assert.Equal({message}, Ui.Messages)
            Dim iso As String = Path.Combine(mSrc, "boot.iso")
            Ui.Choose(iso)
            Ui.Call(form, "mnuFileSaveImageAsISO_Click")
            Ui.WaitMessage("Write Complete!")
            Using stream As FileStream = File.OpenRead(iso), reader As New DiscUtils.Iso9660.CDReader(stream, True)
                ' The saved image has a boot image only if the options were accepted.
                Assert.Equal(bootFileExists, reader.HasBootImage)
                If bootFileExists Then
                    ' The boot catalog's sector is at 0x47 of the boot record (sector 17); its initial entry's sector count at 32 + 6.
                    Dim field(3) As Byte
                    ' 17 * 2048 + &H47 is byte 34887 of the image. The four bytes there hold the
                    ' catalog's sector number.
                    stream.Position = 17 * 2048 + &H47 : stream.Read(field, 0, 4)
                    ' Multiplying by 2048L makes the offset a Long. 38 bytes further on, the
                    ' two-byte sector count is read into the start of the same buffer.
                    stream.Position = BitConverter.ToUInt32(field, 0) * 2048L + 38 : stream.Read(field, 0, 2)
                    Assert.Equal(8US, BitConverter.ToUInt16(field, 0))
                End If
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ImportLastSessionThenWriteASecondSession()
        Using form As Form = Open()
            ' The first session on the disc holds a.txt and b.txt.
            Ui.AddDataSession(mRoot, "1", 1, "a.txt", "b.txt")
            Ui.Call(form, "mnuFileImportLastSession_Click")
            Assert.Equal("SESSION1", Root(form).Text)
            Assert.Equal("a.txt|b.txt", Rows(form))
            ' a.txt clashes with an imported name and produces the single message naming it. c.txt
            ' is new and is added without one.
            Drop(form, "lvwImageFiles", Path.Combine(mSrc, "Docs", "a.txt"), Path.Combine(mSrc, "c.txt"))
            Assert.Single(Ui.Messages)
            Assert.StartsWith("Imported file from the last session on this disc: " & vbCrLf & "\a.txt", Ui.Messages(0))
            Ui.Call(form, "cmdWriteDisc_Click")
            Ui.WaitMessage("Write Complete!")
            Assert.Equal({"1:track01.iso", "2:track02.iso"}, Tracks(mRoot))
            ' Session 2 holds b.txt with its first-session content, a.txt replaced by the dropped
            ' source, and c.txt.
            Assert.Equal({"\a.txt=hello a!", "\b.txt=data of b.txt", "\c.txt=hello c"}, IsoFiles(Path.Combine(mRoot, "1", "track02.iso")))
        End Using
    End Sub

    <Fact>
    Public Sub DiscInfoDialogShowsTheDisc()
        Using form As Form = Open()
            Ui.AddDataSession(mRoot, "1", 1, "a.txt")
            Ui.Call(form, "mnuDeviceDiscInfo_Click")
            Using info As Form = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.Name = "frmDiscInfo")
                ' The labels show status, media type and session count for the one-session disc.
                ' The dialog is disposed by Using.
                Assert.Equal("Incomplete Disc.|CD-R/W|1", Ui.Text(info, "lblValueDiscStatus") & "|" & Ui.Text(info, "lblValueMediaType") & "|" & Ui.Text(info, "lblValueSessions"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub EraseDialogEmptiesTheDisc()
        Using form As Form = Open()
            Ui.AddDataSession(mRoot, "1", 1, "a.txt")
            ' The step presses Erase in the dialog passed to it and returns True; it is registered
            ' before the menu command that opens the dialog.
            Ui.DialogSteps.Add(Function(dlg)
                                   Ui.Call(dlg, "cmdErase_Click")
                                   Return True
                               End Function)
            Ui.Call(form, "mnuDeviceEraseDisc_Click")
            Assert.Equal({"Erase Completed!!!"}, Ui.Messages)
            ' The disc ends with no tracks.
            Assert.Empty(Tracks(mRoot))
        End Using
    End Sub

    <Fact>
    Public Sub EjectHidesTheDiscUntilTheTrayCloses()
        Using form As Form = Open()
            Ui.AddDataSession(mRoot, "1", 1, "a.txt")
            Ui.Call(form, "mnuDeviceEject_Click")
            ' With the tray open, the import is refused with one message. After CloseTray, the
            ' same command lists a.txt.
            Ui.Call(form, "mnuFileImportLastSession_Click")
            Ui.Call(form, "mnuDeviceCloseTray_Click")
            Ui.Call(form, "mnuFileImportLastSession_Click")
            Assert.Equal({"Please Insert a disc before continuing!"}, Ui.Messages)
            Assert.Equal("a.txt", Rows(form))
        End Using
    End Sub
End Class
