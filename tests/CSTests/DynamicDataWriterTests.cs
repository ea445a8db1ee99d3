/*
 * Drives the C# DynamicDataWriter sample's main window. Files are queued with Add File and Add
 * Folder, optionally merged with the disc's last session, and written as a new session. The tests
 * check the list, the status bar and the reported messages. They then read the written disc back
 * with a separate engine and DiscUtils to compare session count, volume label and file bytes. Some
 * tests queue work with BeginInvoke, so it runs only when the window next processes messages
 * during an operation, to cancel a write or change the disc mid-way.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using SelviTor.NMSDVDNet.CSSamples.DynamicDataWriter;
using Xunit;

namespace CSTests
{
    public class DynamicDataWriterTests
    {
        /// <summary>
        /// The refusal text shared by the finalized-disc and ejected-tray cases.
        /// </summary>
        const string NoMedia = "Please Insert Writable Media before continuing!";

        /// <summary>A source file of this size (bytes 0, 1, 2, ...) in a folder beside the recorders.</summary>
        static string NewFile(string root, string name, int size)
        {
            string file = Path.Combine(root + "-src", name);
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            // Byte i holds i % 251, so byte 251 is 0 again. The pattern lets written files be
            // compared byte for byte.
            File.WriteAllBytes(file, Enumerable.Range(0, size).Select(i => (byte)(i % 251)).ToArray());
            return file;
        }

        static void AddFile(Form form, string file)
        {
            Ui.Choose(file);
            Ui.Call(form, "btnAddFile_Click");
        }

        static string[] Rows(Form form)
        {
            // Each row is the image path, starting with a backslash, followed by the size column.
            return Ui.Get<ListView>(form, "lvwImageFiles").Items.Cast<ListViewItem>().Select(i => i.Text + " " + i.SubItems[1].Text).ToArray();
        }

        static string Status(Form form)
        {
            // All panels in order, joined by "|". Idle panels show image size, file count and free
            // space, while after a write they show the status and the byte progress.
            return string.Join("|", Ui.Get<StatusBar>(form, "sbrStatus").Panels.Cast<StatusBarPanel>().Select(p => p.Text));
        }

        /// <summary>Reads recorder 1's disc back: its sessions, an ISO 9660 + Joliet last track with this volume ID, and that track's files.</summary>
        static Dictionary<string, byte[]> DiscFiles(string root, int sessions, string volume)
        {
            // A separate engine reads recorder 1 directly, and Refresh rereads its disc before the
            // info is queried.
            var engine = new SelviTor.NMSDVDNet.DVDEngine();
            engine.Initialize(false);
            var device = engine.GetDevice(1);
            device.Refresh(false);
            // The last track number names the image file to open; for example, 2 after a second
            // session gives track02.iso.
            int track = device.GetDiscInfo().GetLastTrackNumber();
            Assert.Equal(sessions, device.GetDiscInfo().GetSessionCount());
            Assert.Equal(3u, device.GetLogicalVolumeTypes(track));
            var files = new Dictionary<string, byte[]>();
            // The two true flags make DiscUtils read Joliet names and hide version suffixes, so
            // names come back without ";1".
            using (var stream = File.OpenRead(Path.Combine(root, "1", "track" + track.ToString("00") + ".iso")))
            using (var reader = new DiscUtils.Iso9660.CDReader(stream, true, true))
            {
                Assert.Equal(volume, reader.VolumeLabel);
                foreach (string name in reader.GetFiles("", "*.*", SearchOption.AllDirectories))
                    using (var data = reader.OpenFile(name, FileMode.Open))
                    using (var copy = new MemoryStream())
                    {
                        data.CopyTo(copy);
                        // Keys drop the leading backslash, so a root file is stored as "a.txt".
                        files[name.TrimStart('\\')] = copy.ToArray();
                    }
            }
            return files;
        }

        [Fact]
        public void StartListsWritersWithSpeedsAndFreeSpace()
        {
            Ui.NewDrives();
            using (var form = Ui.Show(new frmMain()))
            {
                var devices = Ui.Get<ComboBox>(form, "cboDevices");
                var speeds = Ui.Get<ComboBox>(form, "cboWriteSpeed");
                Assert.Contains("Version", form.Text);
                Assert.Equal(new[] { "Virtual CD-RW Recorder", "Virtual DVD+RW Recorder" }, devices.Items.Cast<object>().Select(i => i.ToString()));
                // The CD-RW writer is shown first with four speeds, an empty image and the blank
                // disc's 650.39 MB free.
                Assert.Equal(new[] { "8.0x", "16.0x", "24.0x", "48.0x" }, speeds.Items.Cast<object>().Select(i => i.ToString()));
                Assert.Equal("Data Image Size: 0.00 MB|Files: 0|Free Space: 650.39 MB", Status(form));
                devices.SelectedIndex = 1;
                // Selecting DVD+RW switches the speed to 4.0x and the free space to that disc's
                // capacity.
                Assert.Equal("4.0x", speeds.Text);
                Assert.EndsWith("|Free Space: 4,482.63 MB", Status(form));
            }
        }

        [Fact]
        public void NoWriterListsNothingAndTheDeviceCommandsAreOff()
        {
            Ui.ReaderOnly();
            using (var form = Ui.Show(new frmMain()))
            {
                Assert.Empty(Ui.Get<ComboBox>(form, "cboDevices").Items);
                Assert.False(Ui.Get<MenuItem>(form, "mnuDevice").Enabled);
                Assert.False(Ui.Get<Button>(form, "btnWriteDisc").Enabled);
                // Without a writer, importing the last session is disabled along with the Device
                // menu and Write Disc.
                Assert.False(Ui.Get<CheckBox>(form, "chkImportLast").Enabled);
            }
        }

        [Fact]
        public void FailedStartClosesTheWindow()
        {
            Assert.True(Ui.ClosesWhenTheEngineCannotStart(() => new frmMain()));
        }

        [Fact]
        public void AddFileAndAddFolderQueueFilesInTheListAndStatusBar()
        {
            string root = Ui.NewDrives();
            NewFile(root, "Docs/a.txt", 1536);
            NewFile(root, "Docs/b.txt", 1536);
            // c.txt sits one level deeper, in Docs/Sub.
            NewFile(root, "Docs/Sub/c.txt", 10);
            using (var form = Ui.Show(new frmMain()))
            {
                AddFile(form, NewFile(root, "x.bin", 10000));
                // 10000 bytes is shown as 9.77 KB (10000 / 1024 = 9.765625).
                Assert.Equal(new[] { "\\x.bin 9.77 KB" }, Rows(form));
                // Docs is added twice, and the second add must not queue its files again.
                for (int i = 0; i < 2; i++)
                {
                    Ui.Choose(Path.Combine(root + "-src", "Docs"));
                    Ui.Call(form, "btnAddFolder_Click");
                }
                // Only Docs' own two files are queued, not Sub/c.txt, and each appears once at
                // 1536 bytes, or 1.50 KB. An ordinal sort puts \Docs\ before \x.bin.
                Assert.Equal(new[] { "\\Docs\\a.txt 1.50 KB", "\\Docs\\b.txt 1.50 KB", "\\x.bin 9.77 KB" }, Rows(form).OrderBy(r => r, System.StringComparer.Ordinal));
                // 10000 + 1536 + 1536 = 13072 bytes, or 0.0125 MB, shown as 0.01 MB.
                Assert.Equal("Data Image Size: 0.01 MB|Files: 3|Free Space: 650.39 MB", Status(form));
            }
        }

        [Fact]
        public void ImportListsTheLastSessionOnlyWithADisc()
        {
            string root = Ui.NewDrives();
            using (var form = Ui.Show(new frmMain()))
            {
                Ui.AddDataSession(root, "1", 1, "a.txt", "b.txt");
                var import = Ui.Get<CheckBox>(form, "chkImportLast");
                // With the tray open, ticking Import lists nothing and reports no message.
                Ui.Call(form, "mnuDeviceEject_Click");
                import.Checked = true;
                Assert.Empty(Rows(form));
                // Import stays ticked from the failed attempt, and setting Checked to its current
                // value raises no CheckedChanged. It is therefore cleared and ticked again to
                // import now that the disc is back.
                Ui.Call(form, "mnuDeviceCloseTray_Click");
                import.Checked = false;
                import.Checked = true;
                Assert.Equal(new[] { "\\a.txt 0.01 KB", "\\b.txt 0.01 KB" }, Rows(form));
                // Importing also takes over the session's volume ID.
                Assert.Equal("SESSION1", Ui.Get<TextBox>(form, "txtVolumeID").Text);
                Assert.Empty(Ui.Messages);
            }
        }

        [Fact]
        public void WriteDiscAddsASessionWithTheImportedAndQueuedFiles()
        {
            string root = Ui.NewDrives();
            using (var form = Ui.Show(new frmMain()))
            {
                Ui.AddDataSession(root, "1", 1, "a.txt");
                Ui.Get<CheckBox>(form, "chkImportLast").Checked = true;
                string file = NewFile(root, "x.bin", 10000);
                AddFile(form, file);
                // Another program has the file open for reading.
                using (new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.Read))
                    Ui.Call(form, "btnWriteDisc_Click");
                // The write reads the source despite the other read-sharing stream and ends with a
                // single completion message.
                Assert.Equal(new[] { "Write is completed!" }, Ui.Messages);
                // The status shows x.bin's 10000 bytes written out of 10000, each count
                // zero-padded to ten digits.
                Assert.StartsWith("Completed!|0000010000 of 0000010000 Written|", Status(form));
                var files = DiscFiles(root, 2, "SESSION1");
                // The new session carries the imported a.txt forward alongside the queued x.bin,
                // with identical content for x.bin.
                Assert.Equal(new[] { "a.txt", "x.bin" }, files.Keys.OrderBy(k => k));
                Assert.Equal(File.ReadAllBytes(file), files["x.bin"]);
            }
        }

        [Fact]
        public void CancelStopsTheWriteAfterTheCurrentChunk()
        {
            string root = Ui.NewDrives();
            using (var form = Ui.Show(new frmMain()))
            {
                AddFile(form, NewFile(root, "x.bin", 10000));
                // Clicked as soon as the write lets the window react (Cancel is enabled by then).
                form.BeginInvoke((MethodInvoker)(() => Ui.Get<Button>(form, "btnCancel").PerformClick()));
                Ui.Call(form, "btnWriteDisc_Click");
                Assert.Equal(new[] { "Write was cancelled!" }, Ui.Messages);
                // Only the first 4096-byte chunk reached the disc before the cancel took effect,
                // and the result still reads as one session labelled New Disc.
                Assert.Equal(4096, DiscFiles(root, 1, "New Disc")["x.bin"].Length);
            }
        }

        [Theory]
        [InlineData("finalized", "true", 0, NoMedia)]
        [InlineData("media", "CD-RW", 332999, "This data image requires")]
        public void WriteDiscIsRefused(string key, string value, int usedBlocks, string message)
        {
            string root = Ui.NewDrives();
            using (var form = Ui.Show(new frmMain()))
            {
                AddFile(form, NewFile(root, "x.bin", 10000));
                // The first case finalizes the disc, which is refused like missing media. The
                // second keeps a CD-RW but fills it through the track entry below.
                Ui.SetRecorder(root, "1", key, value);
                // With a blank CD-RW at 333,000 blocks, marking 332,999 as used leaves one
                // 2048-byte block, too little for the 10000-byte file.
                if (usedBlocks > 0)
                    File.AppendAllText(Path.Combine(root, "1", "tracks.txt"), "1 1 data 0 " + usedBlocks + " track01.iso\n");
                Ui.Call(form, "btnWriteDisc_Click");
                Assert.Contains(message, Ui.Messages.Single());
                // A refused write leaves no track file.
                Assert.False(File.Exists(Path.Combine(root, "1", "track01.iso")));
            }
        }

        [Fact]
        public void FailedOpenShowsTheWriteError()
        {
            string root = Ui.NewDrives();
            using (var form = Ui.Show(new frmMain()))
            {
                AddFile(form, NewFile(root, "x.bin", 10000));
                // Another program finalizes the disc just as the write starts: after the check, before the open.
                form.BeginInvoke((MethodInvoker)(() => Ui.SetRecorder(root, "1", "finalized", "true")));
                Ui.Call(form, "btnWriteDisc_Click");
                // The open failure surfaces as one message that starts with the open error and
                // ends with the device's error text.
                Assert.StartsWith("Error opening dynamic session:\n", Ui.Messages.Single());
                Assert.EndsWith("Device Error: (48) Open Session\nThe disc cannot take another session - 05/30/00", Ui.Messages.Single());
                // After the failure, Write Disc is enabled again.
                Assert.True(Ui.Get<Button>(form, "btnWriteDisc").Enabled);
            }
        }

        [Fact]
        public void FailedCreateShowsTheWriteError()
        {
            string root = Ui.NewDrives();
            using (var form = Ui.Show(new frmMain()))
            {
                // The imported last session holds a folder where the queued file is to go.
                Ui.AddDataSession(root, "1", 1, @"x.bin\a.txt");
                Ui.Get<CheckBox>(form, "chkImportLast").Checked = true;
                AddFile(form, NewFile(root, "x.bin", 100));
                Ui.Call(form, "btnWriteDisc_Click");
                // The create failure reports the image path of the queued file.
                Assert.EndsWith("The file cannot be created at this image path\nPath: %\\x.bin", Ui.Messages.Single());
            }
        }

        [Fact]
        public void ClearResetsTheLayout()
        {
            string root = Ui.NewDrives();
            using (var form = Ui.Show(new frmMain()))
            {
                Ui.AddDataSession(root, "1", 1, "a.txt");
                Ui.Get<CheckBox>(form, "chkImportLast").Checked = true;
                AddFile(form, NewFile(root, "x.bin", 10000));
                // Clear drops both the queued file and the imported entries and restores the
                // default volume ID.
                Ui.Call(form, "mnuFileClear_Click");
                Assert.Empty(Rows(form));
                Assert.Equal("New Disc", Ui.Get<TextBox>(form, "txtVolumeID").Text);
                Assert.StartsWith("Data Image Size: 0.00 MB|Files: 0|", Status(form));
                AddFile(form, NewFile(root, "y.bin", 100));
                Ui.Call(form, "btnWriteDisc_Click");
                // The next write still adds session 2, but it holds only y.bin, so the cleared
                // import is not carried over.
                Assert.Equal(new[] { "y.bin" }, DiscFiles(root, 2, "New Disc").Keys);
            }
        }

        [Fact]
        public void EraseAfterAWriteShowsProgressInTheWindowAndEmptiesTheDisc()
        {
            string root = Ui.NewDrives();
            using (var form = Ui.Show(new frmMain()))
            {
                AddFile(form, NewFile(root, "x.bin", 100));
                Ui.Call(form, "btnWriteDisc_Click");
                // Here the erase starts from the main window, which shows the progress in its own
                // bar and status panel.
                Ui.Call(form, "mnuDeviceErase");
                // The File menu turning disabled marks the erase as running.
                Ui.Pump(() => !Ui.Get<MenuItem>(form, "mnuFile").Enabled);
                // Exit is held back while the erase runs.
                Ui.Call(form, "mnuFileExit_Click");
                Assert.True(form.Visible);
                Ui.WaitMessage("Erase Completed!!!");
                // The total progress bar ends at 100, and panel 0 announces completion.
                Assert.Equal(100, Ui.Get<ProgressBar>(form, "prgTotal").Value);
                Assert.StartsWith("Erase operation complete!!!|", Status(form));
                Assert.False(File.Exists(Path.Combine(root, "1", "track01.iso")));
                Ui.CutKeepsTheWindowOpen(form, "txtVolumeID");
                Ui.Call(form, "mnuFileExit_Click");
                Assert.False(form.Visible);
            }
        }

        [Fact]
        public void EraseOnTheSecondWriterShowsItsProgressOnceAfterReselection()
        {
            string root = Ui.NewDrives();
            using (var form = Ui.Show(new frmMain()))
            {
                Ui.AddDataSession(root, "2", 1, "a.txt");
                var devices = Ui.Get<ComboBox>(form, "cboDevices");
                // Switching to the second writer, back, and to it again before erasing checks that
                // reselection does not make the erase report twice.
                devices.SelectedIndex = 1;
                devices.SelectedIndex = 0;
                devices.SelectedIndex = 1;
                Ui.Call(form, "mnuDeviceErase");
                Ui.WaitMessage("Erase Completed!!!");
                Assert.Equal(100, Ui.Get<ProgressBar>(form, "prgTotal").Value);
                // The predicate watches for a second message, and the next assertion requires
                // exactly one.
                Ui.Pump(() => Ui.Messages.Count > 1, 1000);
                Assert.Equal(new[] { "Erase Completed!!!" }, Ui.Messages);
                Assert.False(File.Exists(Path.Combine(root, "2", "track01.iso")));
            }
        }

        [Theory]
        [InlineData("media", "none", "No Media Loaded.")]
        [InlineData("media", "CD-R", "The current media is not re-writable.")]
        [InlineData("features", "FT_BUFFER_PROTECTION", "Selected drive does not support re-writable discs of this format.")]
        public void EraseIsRefused(string key, string value, string message)
        {
            string root = Ui.NewDrives();
            using (var form = Ui.Show(new frmMain()))
            {
                Ui.SetRecorder(root, "1", key, value);
                // Each refusal reports its reason as the only message, and no erase starts.
                Ui.Call(form, "mnuDeviceErase");
                Assert.Equal(new[] { message }, Ui.Messages);
            }
        }

        [Fact]
        public void EjectRefusesWritesUntilTheTrayIsClosed()
        {
            string root = Ui.NewDrives();
            using (var form = Ui.Show(new frmMain()))
            {
                AddFile(form, NewFile(root, "x.bin", 100));
                // After Eject the write is refused with NoMedia; closing the tray lets the same
                // queued file be written.
                Ui.Call(form, "mnuDeviceEject_Click");
                Ui.Call(form, "btnWriteDisc_Click");
                Ui.Call(form, "mnuDeviceCloseTray_Click");
                Ui.Call(form, "btnWriteDisc_Click");
                Assert.Equal(new[] { NoMedia, "Write is completed!" }, Ui.Messages);
            }
        }
    }
}
