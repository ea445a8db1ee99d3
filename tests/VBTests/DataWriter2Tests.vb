''' <summary>P8 DataWriter2 (VB) driven through its own frmMain; the write and layout paths it shares with P6 are tested in DataWriterTests.</summary>
Public Class DataWriter2Tests
    ''' <summary>
    ''' Set by Open. mSrc is mRoot with "-src" appended, and it holds the files added to the layout.
    ''' </summary>
    Private mRoot, mSrc As String

    ''' <summary>Fresh recorders, a source folder (Docs\a.txt, c.txt) and the main form.</summary>
    Private Function Open() As Form
        mRoot = Ui.NewDrives()
        mSrc = mRoot & "-src"
        Directory.CreateDirectory(Path.Combine(mSrc, "Docs"))
        File.WriteAllText(Path.Combine(mSrc, "Docs", "a.txt"), "hello a")
        File.WriteAllText(Path.Combine(mSrc, "c.txt"), "hello c")
        Return Ui.Show("NMSDVDNet.VBSamples.DataWriter2.frmMain", "DataWriter2VB")
    End Function

    Private Shared Function Rows(form As Form) As String
        ' The item texts are joined with "|", so an empty list gives an empty string.
        Return String.Join("|", CType(Ui.Get(form, "lvwItems"), ListView).Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
    End Function

    ''' <summary>Add File (typed into the file dialog) and Add Folder (the folder dialog opened at Docs).</summary>
    Private Sub AddFileAndFolder(form As Form)
        ' Each Choose is queued before the click whose dialog it answers. The folder dialog gets
        ' Docs, which adds the folder and its a.txt.
        Ui.Choose(Path.Combine(mSrc, "c.txt"))
        Ui.Call(form, "cmdAddFile_Click")
        Ui.Choose(Path.Combine(mSrc, "Docs"))
        Ui.Call(form, "cmdAddFolder_Click")
    End Sub

    Private Shared Sub Import(form As Form, check As Boolean)
        ' Changing CheckState starts the import, so importing again needs an uncheck first, as
        ' EjectHidesTheDiscUntilTheTrayCloses does.
        CType(Ui.Get(form, "chkImportLast"), CheckBox).CheckState = If(check, CheckState.Checked, CheckState.Unchecked)
    End Sub

    <Fact>
    Public Sub AddFileAndFolderListTheLayoutAndClearEmptiesIt()
        Using form As Form = Open()
            AddFileAndFolder(form)
            ' A folder gets its own row before its files. The counts cover the whole layout: two
            ' files (c.txt and a.txt) and one folder.
            Assert.Equal("\c.txt|\Docs|\Docs\a.txt", Rows(form))
            Assert.Equal("Files: 2 Folders: 1", DataWriterTests.Panel(form, 1))
            Assert.StartsWith("Data Image Size: ", DataWriterTests.Panel(form, 0))
            Ui.Call(form, "mnuFileClear_Click")
            Assert.Equal("", Rows(form))
            Assert.Equal("Files: 0 Folders: 0", DataWriterTests.Panel(form, 1))
            Assert.Empty(Ui.Messages)
        End Using
    End Sub

    <Theory>
    <InlineData("CD-RW", "", "SESSION1|\a.txt")>
    <InlineData("none", "Please Insert a disc before importing!", "New Disc|")>
    Public Sub ImportLastSession(media As String, message As String, layout As String)
        Using form As Form = Open()
            ' Both rows start from a one-session disc that holds a.txt; only the media type
            ' differs.
            Ui.AddDataSession(mRoot, "1", 1, "a.txt")
            Ui.SetRecorder(mRoot, "1", "media", media)
            Import(form, True)
            Assert.Equal(message, String.Join("|", Ui.Messages))
            ' With media, the volume id takes the session's name and a.txt is listed. With no
            ' media, the id stays "New Disc" and the list stays empty.
            Assert.Equal(layout, Ui.Text(form, "txtVolIdentifier") & "|" & Rows(form))
        End Using
    End Sub

    <Fact>
    Public Sub WriteDiscLeavesTheDiscOpenForTheNextSession()
        Using form As Form = Open()
            AddFileAndFolder(form)
            Ui.Call(form, "cmdWriteDisc_Click")
            Ui.WaitMessage("Write Complete!")
            ' The same layout is written a second time after the first write completes. Pump waits
            ' until the second message has arrived as well.
            Ui.Call(form, "cmdWriteDisc_Click")
            Ui.Pump(Function() Ui.Messages.Count = 2)
            Assert.Equal({"Write Complete!", "Write Complete!"}, Ui.Messages)
            Assert.Equal({"1:track01.iso", "2:track02.iso"}, DataWriterTests.Tracks(mRoot))
            ' The second session holds the whole layout again, and recorder.txt still says
            ' finalized=false, so the disc stays open.
            Assert.Equal({"\c.txt=hello c", "\Docs\a.txt=hello a"}, DataWriterTests.IsoFiles(Path.Combine(mRoot, "1", "track02.iso")))
            Assert.Contains("finalized=false", File.ReadAllText(Path.Combine(mRoot, "1", "recorder.txt")))
        End Using
    End Sub

    <Theory>
    <InlineData("finalized", "true", "Please Insert Writable Media before continuing!")>
    <InlineData("used", "332999", "Free Space on the loaded disc is ")>
    Public Sub WriteDiscIsRefused(key As String, value As String, message As String)
        Using form As Form = Open()
            AddFileAndFolder(form)
            ' The "used" row appends a track line in the format Tracks parses (field 1 the
            ' session, field 5 the file), which leads to the free-space refusal. The other row
            ' marks the disc finalized.
            If key = "used" Then File.AppendAllText(Path.Combine(mRoot, "1", "tracks.txt"), "1 1 data 0 " & value & " none.iso" & vbLf) Else Ui.SetRecorder(mRoot, "1", key, value)
            Ui.Call(form, "cmdWriteDisc_Click")
            Assert.Single(Ui.Messages)
            ' Only the start is compared, because the free-space message goes on to give sizes.
            Assert.StartsWith(message, Ui.Messages(0))
        End Using
    End Sub

    <Fact>
    Public Sub NoWriterIsRefusedTheDeviceCommandsAreOffAndExitStillCloses()
        Ui.ReaderOnly()
        Using form As Form = Ui.Show("NMSDVDNet.VBSamples.DataWriter2.frmMain", "DataWriter2VB")
            Ui.WaitMessage("There are no compatible devices reported.")
            ' Without a writer, the device menu, the write button and the import check box are all
            ' disabled, and Exit still hides the form.
            Ui.AssertOff(form, "mnuDevice", "cmdWriteDisc", "chkImportLast")
            Ui.Call(form, "mnuFileExit_Click")
            Assert.False(form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ExitIsRefusedWhileWritingAndCancelStopsTheWrite()
        Using form As Form = Open()
            AddFileAndFolder(form)
            Ui.Call(form, "cmdWriteDisc_Click")
            Ui.Call(form, "mnuFileExit_Click")
            Assert.True(form.Visible)
            ' The cancel button here is cmdCancelWrite. A write cancelled this early leaves no
            ' track on the recorder.
            Ui.Call(form, "cmdCancelWrite_Click")
            Ui.WaitMessage("Write Cancelled!")
            Assert.Empty(DataWriterTests.Tracks(mRoot))
            Ui.CutKeepsTheWindowOpen(form, "txtVolIdentifier")
            Ui.Call(form, "mnuFileExit_Click")
            Assert.False(form.Visible)
        End Using
    End Sub

    <Theory>
    <InlineData("1")>
    <InlineData("2")>
    Public Sub EraseInTheMainWindowEmptiesTheCdrwOrTheDvd(recorder As String)
        Using form As Form = Open()
            Ui.AddDataSession(mRoot, recorder, 1, "a.txt")
            ' The combo index is the recorder number minus one, so "1" selects the first device
            ' and "2" the second.
            CType(Ui.Get(form, "cboDevices"), ComboBox).SelectedIndex = CInt(recorder) - 1
            Ui.Call(form, "mnuDeviceErase_Click")
            Ui.WaitMessage("Erase Completed!!!")
            Assert.Equal(100, CType(Ui.Get(form, "prgTotal"), ProgressBar).Value)
            Assert.Equal("Erase operation complete!!!", DataWriterTests.Panel(form, 0))
            Assert.Empty(DataWriterTests.Tracks(mRoot, recorder))
        End Using
    End Sub

    <Fact>
    Public Sub EjectHidesTheDiscUntilTheTrayCloses()
        Using form As Form = Open()
            Ui.AddDataSession(mRoot, "1", 1, "a.txt")
            Ui.Call(form, "mnuDeviceEject_Click")
            Import(form, True)
            ' Unchecking while the tray is open lets the check after CloseTray change the state
            ' again and import a.txt. The open-tray check gave the only message.
            Import(form, False)
            Ui.Call(form, "mnuDeviceCloseTray_Click")
            Import(form, True)
            Assert.Equal({"Please Insert a disc before importing!"}, Ui.Messages)
            Assert.Equal("\a.txt", Rows(form))
        End Using
    End Sub
End Class
