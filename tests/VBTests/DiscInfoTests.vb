''' <summary>
''' Drives the DiscInfo sample's main form against fresh virtual recorder folders and checks what
''' its labels, device list and disc tree show. Each test calls Ui.NewDrives or Ui.ReaderOnly first,
''' which clears the recorded messages and dialog steps. It then shows the form so its Load runs,
''' and changes the recorder folder or calls handlers by name. Tree flattens the disc tree for
''' comparison, and EraseInDialog queues the answer to the erase dialog before the menu handler that
''' opens it.
''' </summary>
Public Class DiscInfoTests
    Const FormType As String = "NMSDVDNet.VBSamples.DiscInfo.frmMain"
    Const Program As String = "DiscInfoVB"

    ''' <summary>
    ''' Flattens tvwDiscContent into session and track captions joined by "|", skipping the
    ''' disc-level nodes themselves; a disc with no sessions yields an empty string.
    ''' </summary>
    Private Shared Function Tree(form As Form) As String
        Dim lines As New List(Of String)
        For Each disc As TreeNode In CType(Ui.Get(form, "tvwDiscContent"), TreeView).Nodes
            For Each session As TreeNode In disc.Nodes
                lines.Add(session.Text)
                lines.AddRange(session.Nodes.Cast(Of TreeNode)().Select(Function(t) t.Text))
            Next
        Next
        Return String.Join("|", lines)
    End Function

    <Fact>
    Public Sub StartListsOnlyWritersAndShowsTheBlankCDRW()
        Ui.NewDrives()
        Using form As Form = Ui.Show(FormType, Program)
            Dim combo As ComboBox = CType(Ui.Get(form, "cboDevices"), ComboBox)
            Assert.Equal(New String() {"Virtual CD-RW Recorder", "Virtual DVD+RW Recorder"}, combo.Items.Cast(Of Object)().Select(Function(i) i.ToString()))
            Assert.Contains("Version", form.Text)
            Assert.Equal("Empty Disc.", Ui.Text(form, "lblValueDiscStatus"))
            Assert.Equal("CD-R/W", Ui.Text(form, "lblValueMediaType"))
            Assert.Equal("Yes", Ui.Text(form, "lblValueIsOpen"))
            ' 333000 blocks of 2048 bytes are 681,984,000 bytes, which divided by 1,048,576 gives
            ' 650.39 MB.
            Assert.Equal("650.39 MB (00333000 Blocks)", Ui.Text(form, "lblValuePhysicalFreeSpace"))
            ' Changing the selection alone refreshes the labels for the second recorder, with no
            ' call to cmdRefresh_Click.
            combo.SelectedIndex = 1
            Assert.Equal("DVD+R/W", Ui.Text(form, "lblValueMediaType"))
            Assert.EndsWith("(02295104 Blocks)", Ui.Text(form, "lblValueLogicalCapacity"))
        End Using
    End Sub

    <Fact>
    Public Sub NoWriterIsRefusedAndTheDeviceCommandsDoNothing()
        Ui.ReaderOnly()
        Using form As Form = Ui.Show(FormType, Program)
            Ui.WaitMessage("There are no compatible devices reported.")
            For Each command As String In {"cmdRefresh_Click", "mnuDeviceEject_Click", "mnuDeviceCloseTray_Click", "mnuDeviceErase_Click"}
                Ui.Call(form, command)
            Next
            ' Only the startup refusal is recorded; none of the four handlers opens another
            ' message box.
            Assert.Equal(1, Ui.Messages.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ShowsDataTracksOfTwoSessionsAndRefreshRereads()
        Dim root As String = Ui.NewDrives()
        Using form As Form = Ui.Show(FormType, Program)
            ' The sessions are added after the form has loaded, so the labels still show the old
            ' disc until Refresh rereads the recorder folder.
            Ui.AddDataSession(root, "1", 1, "a.txt")
            Ui.AddDataSession(root, "1", 2, "a.txt", "b.txt")
            Assert.Equal("0", Ui.Text(form, "lblValueSessions"))
            Ui.Call(form, "cmdRefresh_Click")
            Assert.Equal("Incomplete Disc.", Ui.Text(form, "lblValueDiscStatus"))
            Assert.Equal("2", Ui.Text(form, "lblValueSessions"))
            Assert.Equal("Complete Session.", Ui.Text(form, "lblValueLastSessionStatus"))
            ' Track 2's LBA is track 1's start plus its block count, as AddDataSession computes
            ' it, so only its last digits are left open; the double space and the trailing space
            ' belong to the expected caption.
            Assert.Matches("^Session 01\|Track 01 - LBA:00000000 Size:000000\d\d\(Data\) ISO9660  JOLIET \|Session 02\|Track 02 - LBA:000000\d\d Size:000000\d\d\(Data\) ISO9660  JOLIET $", Tree(form))
            Assert.DoesNotContain("(00000000 Blocks)", Ui.Text(form, "lblValuePhysicalUsedSpace"))
        End Using
    End Sub

    <Fact>
    Public Sub EjectHidesTheDiscUntilTheTrayClosesThenExit()
        Ui.NewDrives()
        Using form As Form = Ui.Show(FormType, Program)
            Ui.Call(form, "mnuDeviceEject_Click")
            Ui.Call(form, "cmdRefresh_Click")
            Assert.Equal("No Media", Ui.Text(form, "lblValueMediaType"))
            Ui.Call(form, "mnuDeviceCloseTray_Click")
            Ui.Call(form, "cmdRefresh_Click")
            Assert.Equal("CD-R/W", Ui.Text(form, "lblValueMediaType"))
            Ui.Call(form, "mnuFileExit_Click")
            Assert.False(form.Visible)
        End Using
    End Sub

    Private Shared Sub EraseInDialog(quick As Boolean)
        ' Runs when the watch timer sees the modal erase dialog: it sets the quick-erase box,
        ' presses Erase and returns True, so the step is dropped after one use. It must be queued
        ' before mnuDeviceErase_Click, since the erase message is already recorded when that call
        ' returns.
        Ui.DialogSteps.Add(Function(dlg)
                               CType(Ui.Get(dlg, "chkQuikErase"), CheckBox).Checked = quick
                               Ui.Call(dlg, "cmdErase_Click")
                               Return True
                           End Function)
    End Sub

    <Fact>
    Public Sub EraseEmptiesTheDisc()
        Dim root As String = Ui.NewDrives()
        Using form As Form = Ui.Show(FormType, Program)
            Ui.AddDataSession(root, "1", 1, "a.txt")
            EraseInDialog(False)
            Ui.Call(form, "mnuDeviceErase_Click")
            Assert.Equal(New String() {"Erase Completed!!!"}, Ui.Messages)
            Ui.Call(form, "cmdRefresh_Click")
            Assert.Equal("Empty Disc.", Ui.Text(form, "lblValueDiscStatus"))
            ' After the erase the tree has no session nodes left, so Tree returns an empty string.
            Assert.Equal("", Tree(form))
        End Using
    End Sub

    <Theory>
    <InlineData("media", "none", "No Media Loaded.")>
    <InlineData("media", "CD-R", "The current media is not re-writable.")>
    <InlineData("features", "FT_BUFFER_PROTECTION", "Selected drive does not support re-writable discs of this format.")>
    Public Sub EraseIsRefused(key As String, value As String, message As String)
        Dim root As String = Ui.NewDrives()
        Using form As Form = Ui.Show(FormType, Program)
            ' Each row changes one line of recorder 1's recorder.txt after the form has loaded and
            ' expects exactly that one refusal message.
            Ui.SetRecorder(root, "1", key, value)
            EraseInDialog(True)
            Ui.Call(form, "mnuDeviceErase_Click")
            Assert.Equal(New String() {message}, Ui.Messages)
        End Using
    End Sub
End Class
