/*
 * Exercises the C# DataWriter sample end to end through its main window. Each test builds a source
 * folder beside fresh recorder folders and fires the form's own handlers, such as drag-drop, menu
 * clicks and btnWriteDisc_Click. It then checks the folder tree, the file list, the status panels,
 * the messages the form reports, and the ISO track files a write leaves behind. Start must run
 * before Src or Track, because both build their paths from the fields it sets. Written tracks and
 * saved images are read back with DiscUtils to confirm volume labels, file contents, dates and
 * boot records.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DiscUtils.Iso9660;
using NMSDVDNet.VBSamples.DataWriter;
using SelviTor.NMSDVDNet;
using SelviTor.NMSDVDNet.CSSamples.DataWriter;
using Xunit;

namespace CSTests
{
    /// <summary>P7, the C# DataWriter, driven through its own frmMain.</summary>
    public class DataWriterTests
    {
        /// <summary>
        /// Start sets both for each test: _root is the recorder folder tree and _src its sibling
        /// "-src" folder of source files.
        /// </summary>
        string _root, _src;

        /// <summary>Shows frmMain on fresh recorders; the named source files hold "data of name".</summary>
        frmMain Start(params string[] files)
        {
            _root = Ui.NewDrives();
            _src = Directory.CreateDirectory(_root + "-src").FullName;
            foreach (string f in files)
            {
                // Nested names such as Docs/Sub/c.txt need their folders first. Each file holds
                // "data of " plus its name, so a.txt is 13 bytes and Docs/b.txt 18 bytes, which
                // the list shows as 0.01 KB and 0.02 KB.
                Directory.CreateDirectory(Path.GetDirectoryName(Src(f)));
                File.WriteAllText(Src(f), "data of " + f);
            }
            return Ui.Show(new frmMain());
        }

        string Src(string name) { return Path.Combine(_src, name); }

        /// <summary>
        /// Paths into recorder folder "1" pad the track number to two digits, so Track(1) gives
        /// track01.iso.
        /// </summary>
        string Track(int n) { return Path.Combine(_root, "1", "track" + n.ToString("00") + ".iso"); }

        static void Drop(frmMain form, string control, params string[] paths)
        {
            // Wraps the paths in a FileDrop data object with Copy as the allowed and chosen
            // effect, the form a shell drop of files takes.
            var e = new DragEventArgs(new DataObject(DataFormats.FileDrop, paths), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy);
            // The handler is named by the convention control name plus "_DragDrop" and gets the
            // control itself as sender, so "tvwFolders" reaches tvwFolders_DragDrop.
            Ui.Call(form, control + "_DragDrop", Ui.Get(form, control), e);
        }

        /// <summary>Renames as the user does: starts the label edit, types the name in the edit box, presses Enter.</summary>
        static void Rename(object editor, Action beginEdit, string name)
        {
            beginEdit();
            // The label edit happens in an inner text box named edit_text_box. Setting its text
            // and sending Enter commits the edit through the control's own key handling.
            var box = Ui.Get<TextBox>(editor, "edit_text_box");
            box.Text = name;
            Ui.Call(box, "OnKeyDown", new KeyEventArgs(Keys.Enter));
        }

        static ListView List(frmMain form) { return Ui.Get<ListView>(form, "lvwImageFiles"); }
        static TreeView Tree(frmMain form) { return Ui.Get<TreeView>(form, "tvwFolders"); }
        /// <summary>
        /// Each list row becomes its name and second column joined by a space, and rows are joined
        /// by commas, so an empty list gives "".
        /// </summary>
        static string Rows(frmMain form) { return string.Join(",", List(form).Items.Cast<ListViewItem>().Select(i => i.Text + " " + i.SubItems[1].Text)); }
        /// <summary>
        /// As the assertions read them, panel 0 holds the operation status, panel 1 the file count
        /// and panel 2 the directory count.
        /// </summary>
        static string Panel(frmMain form, int n) { return Ui.Get<StatusBar>(form, "sbrStatus").Panels[n].Text; }

        /// <summary>
        /// The whole image is read into memory, so the track file is closed before the reader is
        /// used. The true argument makes DiscUtils read Joliet names.
        /// </summary>
        static CDReader Iso(string file) { return new CDReader(new MemoryStream(File.ReadAllBytes(file)), true); }

        [Fact]
        public void StartListsTheWritersAndTheirSpeeds()
        {
            using (var form = Start())
            {
                Assert.Contains("Version", form.Text);
                // The speed box shows the CD-RW recorder's 8.0x at start. Picking the DVD+RW
                // recorder at index 1 switches it to 4.0x.
                Assert.Equal(new[] { "Virtual CD-RW Recorder", "Virtual DVD+RW Recorder" }, form.cboDevices.Items.Cast<object>().Select(i => i.ToString()));
                Assert.Equal("8.0x", form.cboWriteSpeed.Text);
                form.cboDevices.SelectedIndex = 1;
                Assert.Equal("4.0x", form.cboWriteSpeed.Text);
                // The tree root shows the volume name, which is New Disc on a fresh layout.
                Assert.Equal("New Disc", Tree(form).Nodes[0].Text);
            }
        }

        [Fact]
        public void NoWriterStartsWithTheDeviceCommandsOff()
        {
            Ui.ReaderOnly();
            using (var form = Ui.Show(new frmMain()))
            {
                Assert.Equal("New Disc", Tree(form).Nodes[0].Text);
                // With only a reader present, the Device menu, Import Last Session and Write Disc
                // stay disabled, while the layout tree still starts normally.
                Assert.False(form.mnuDevice.Enabled);
                Assert.False(Ui.Get<MenuItem>(form, "mnuImportLastSession").Enabled);
                Assert.False(Ui.Get<Button>(form, "btnWriteDisc").Enabled);
            }
        }

        [Fact]
        public void FailedStartClosesTheWindow()
        {
            Assert.True(Ui.ClosesWhenTheEngineCannotStart(() => new frmMain()));
        }

        [Fact]
        public void DropsBuildTheLayoutAndRenamesFollowIt()
        {
            using (var form = Start("a.txt", @"Docs/b.txt", @"Docs/Sub/c.txt"))
            {
                // Dropping Docs on the tree adds it under the root together with its Sub folder.
                // Files appear only in the list, not as tree nodes.
                Drop(form, "tvwFolders", Src("Docs"));
                TreeNode docs = Tree(form).Nodes[0].Nodes[0];
                Assert.Equal("Docs|Sub", docs.Text + "|" + docs.Nodes[0].Text);
                Tree(form).SelectedNode = docs;
                // With Docs selected, a.txt dropped on the list goes into Docs after b.txt. The
                // rows are b.txt (18 bytes, 0.02 KB) then a.txt (13 bytes, 0.01 KB).
                Drop(form, "lvwImageFiles", Src("a.txt"));
                Assert.Equal("b.txt 0.02 KB,a.txt 0.01 KB", Rows(form));
                // The counts cover the whole layout, not just the selected folder: three files (a,
                // b, c) and two directories (Docs, Sub).
                Assert.Equal("Files: 3|Directories: 2", Panel(form, 1) + "|" + Panel(form, 2));
                Ui.Get<TextBox>(form, "txtVolumeID").Text = "MyDisc";
                // Editing the volume ID relabels the root node at once.
                Assert.Equal("MyDisc", Tree(form).Nodes[0].Text);

                // Items[1] is a.txt. List renames go through the list's inner item_control editor,
                // and only the name changes while the size column stays.
                Rename(Ui.Get(List(form), "item_control"), List(form).Items[1].BeginEdit, "z.txt");
                Rename(Tree(form), docs.BeginEdit, "Papers");
                // Renaming a folder rewrites the image paths kept in the Tag of the folder and of
                // its subfolder, so Sub moves from \Docs\Sub to \Papers\Sub.
                Assert.Equal(@"Papers|\Papers|\Papers\Sub", docs.Text + "|" + docs.Tag + "|" + docs.Nodes[0].Tag);
                Assert.Equal("b.txt 0.02 KB,z.txt 0.01 KB", Rows(form));
                Tree(form).SelectedNode = docs.Nodes[0];
                // Sub's own list shows only c.txt, which is 22 bytes and shown as 0.02 KB.
                Assert.Equal("c.txt 0.02 KB", Rows(form));
                // Renaming the root is refused: the root keeps showing the volume ID, and exactly
                // one message is reported.
                Rename(Tree(form), Tree(form).Nodes[0].BeginEdit, "Root");
                Assert.Equal("MyDisc", Tree(form).Nodes[0].Text);
                Assert.Equal(new[] { "Folder could not be renamed." }, Ui.Messages);
            }
        }

        [Fact]
        public void RemoveAndClearEmptyTheLayout()
        {
            using (var form = Start("a.txt", @"Docs/b.txt"))
            {
                // Of a file and a folder dropped on the list at the root, only a.txt becomes a
                // row, while Docs becomes a child node in the tree.
                Drop(form, "lvwImageFiles", Src("a.txt"), Src("Docs"));
                List(form).Items[0].Selected = true;
                // Removing the only row, which is selected, leaves the root list empty.
                Ui.Call(form, "mnuFileRemoveFile_Click");
                Assert.Equal("", Rows(form));
                Tree(form).SelectedNode = Tree(form).Nodes[0].Nodes[0];
                // The selected Docs node is removed, leaving the root with no child folders.
                Ui.Call(form, "mnuFileRemoveDir_Click");
                Assert.Empty(Tree(form).Nodes[0].Nodes);
                Drop(form, "tvwFolders", Src("Docs"));
                Ui.Get<TextBox>(form, "txtVolumeID").Text = "X";
                Ui.Call(form, "mnuFileClear_Click");
                // Clear resets the volume name to New Disc, drops every folder and zeroes the file
                // count, all without a message.
                Assert.Equal("New Disc|0|Files: 0", Tree(form).Nodes[0].Text + "|" + Tree(form).Nodes[0].Nodes.Count + "|" + Panel(form, 1));
                Assert.Empty(Ui.Messages);
            }
        }

        [Fact]
        public void WriteVerifiesAndFinalizes()
        {
            using (var form = Start("a.txt", @"Docs/b.txt"))
            {
                Drop(form, "tvwFolders", Src("a.txt"), Src("Docs"));
                Ui.Get<TextBox>(form, "txtVolumeID").Text = "BACKUP";
                form.chkAutoVerify.Checked = form.chkFinalizeDisc.Checked = true;
                // The status line once verify completes; the final write status replaces it after.
                string verified = null;
                // The form's _dataImage is subscribed to here as well, so the test sees the verify
                // event itself.
                var image = Ui.Get<IDataImage>(form, "_dataImage");
                // The event handler samples panel 0 at the moment verification ends.
                image.OnFileVerifyCompleteEvent += (s, e) => verified = Panel(form, 0);
                Ui.Call(form, "btnWriteDisc_Click");
                Ui.WaitMessage("Write Complete!");
                // "2 of 2" means both a.txt and Docs/b.txt were compared and matched.
                Assert.Equal("Auto-Verify...Complete -  (2 of 2) Matched!", verified);
                // The first track carries the volume ID and holds a.txt at the root with its
                // source content.
                using (CDReader disc = Iso(Track(1)))
                    Assert.Equal("BACKUP|data of a.txt", disc.VolumeLabel + "|" + new StreamReader(disc.OpenFile(@"a.txt", FileMode.Open)).ReadToEnd());
                Ui.Call(form, "btnWriteDisc_Click");
                // The finalized disc takes no further session, so a second write is refused with
                // the media prompt.
                Assert.Equal("Please Insert Writable Media before continuing!", Ui.Messages.Last());
            }
        }

        [Fact]
        public void CancelStopsTheWriteAndExitWaitsForIt()
        {
            using (var form = Start("a.txt"))
            {
                Drop(form, "lvwImageFiles", Src("a.txt"));
                Ui.Call(form, "btnWriteDisc_Click");
                // Exit during a running write is held back, and the window stays visible.
                Ui.Call(form, "mnuFileExit_Click");
                Assert.True(form.Visible);
                Ui.Call(form, "btnCancel_Click");
                // Cancel ends the write before any track file appears.
                Ui.WaitMessage("Write Cancelled!");
                Assert.False(File.Exists(Track(1)));
                Ui.CutKeepsTheWindowOpen(form, "txtVolumeID");
                // With the write over, Exit now closes the window.
                Ui.Call(form, "mnuFileExit_Click");
                Assert.False(form.Visible);
            }
        }

        [Theory]
        [InlineData(true)]
        [InlineData(false)]
        public void SaveImageAsIsoWithOrWithoutFileDates(bool dates)
        {
            using (var form = Start("a.txt"))
            {
                // The source gets a fixed past modification year, so the saved ISO shows whether
                // file dates were kept.
                File.SetLastWriteTime(Src("a.txt"), new DateTime(2001, 2, 3));
                Drop(form, "lvwImageFiles", Src("a.txt"));
                Ui.Get<TextBox>(form, "txtVolumeID").Text = "SAVED";
                form.chkUseFileDates.Checked = dates;
                Ui.Choose(Src("out.iso"));
                Ui.Call(form, "mnuFileSaveImageAsISO_Click");
                Ui.WaitMessage("Write Complete!");
                using (CDReader iso = Iso(Src("out.iso")))
                {
                    Assert.Equal("SAVED", iso.VolumeLabel);
                    // With chkUseFileDates on, the ISO entry keeps the source's year; with it off,
                    // the year differs.
                    Assert.Equal(dates, iso.GetLastWriteTime("a.txt").Year == 2001);
                }
            }
        }

        [Fact]
        public void WriteDiscFromIsoPutsTheFileOnTheDisc()
        {
            using (var form = Start())
            {
                // The input is an ISO built with DiscUtils that holds one 100-byte zeroed file.
                // Writing it must copy the image byte for byte into track01.
                var builder = new CDBuilder { VolumeIdentifier = "FROMISO" };
                builder.AddFile("x.txt", new byte[100]);
                builder.Build(Src("in.iso"));
                Ui.Choose(Src("in.iso"));
                Ui.Call(form, "mnuFileWriteDiscFromISO_Click");
                Ui.WaitMessage("Write Complete!");
                Assert.Equal(File.ReadAllBytes(Src("in.iso")), File.ReadAllBytes(Track(1)));
            }
        }

        [Theory]
        [InlineData("VIDEO_TS/VIDEO_TS.IFO", "")]
        [InlineData("VIDEO_TS/other.txt", "Error Adding DVD-Video Image(2).")]
        public void AddDvdVideoLayout(string file, string message)
        {
            using (var form = Start(file))
            {
                Ui.Choose(Src("VIDEO_TS"));
                Ui.Call(form, "mnuFileAddVideoLayout_Click");
                Assert.Equal(message, string.Join("", Ui.Messages));
                // A VIDEO_TS folder holding VIDEO_TS.IFO is accepted as one folder with one file.
                // Without that file the add fails with a message and the layout stays empty.
                Assert.Equal(message == "" ? "1|Files: 1|Directories: 1" : "0|Files: 0|Directories: 0", Tree(form).Nodes[0].Nodes.Count + "|" + Panel(form, 1) + "|" + Panel(form, 2));
            }
        }

        [Theory]
        [InlineData("boot.img", "Boot options set!")]
        [InlineData("missing.img", "Boot options could not be set...Please check options!")]
        public void BootOptionsMakeTheNextImageBoot(string bootFile, string message)
        {
            using (var form = Start("boot.img"))
            {
                // Boot Options opens a frmBoot dialog, which is then found among the open forms.
                Ui.Call(form, "mnuFileBootOptions_Click");
                frmBoot boot = Application.OpenForms.OfType<frmBoot>().Single();
                Ui.Get<CheckBox>(boot, "chkEnableBootable").Checked = true;
                Ui.Get<TextBox>(boot, "txtBootImageFile").Text = Src(bootFile);
                // OK hides the dialog in both cases. An existing boot file reports success; a
                // missing one reports the check-options message.
                Ui.Call(boot, "cmdOK_Click");
                Assert.Equal(new[] { message }, Ui.Messages);
                Assert.False(boot.Visible);
                Ui.Choose(Src("boot.iso"));
                // The next saved ISO is bootable only if the boot settings were accepted.
                Ui.Call(form, "mnuFileSaveImageAsISO_Click");
                Ui.WaitMessage("Write Complete!");
                using (CDReader iso = Iso(Src("boot.iso")))
                    Assert.Equal(bootFile == "boot.img", iso.HasBootImage);
            }
        }

        [Theory]
        [InlineData(DialogResult.Yes, "a.txt 4.00 KB")]
        [InlineData(DialogResult.No, "a.txt 0.01 KB")]
        public void ImportLastSessionAndReplaceAnImportedFile(DialogResult answer, string row)
        {
            using (var form = Start())
            {
                // Session 1 on recorder 1 holds a.txt and b.txt. Importing lists both at the root
                // and takes SESSION1 as the volume ID.
                Ui.AddDataSession(_root, "1", 1, "a.txt", "b.txt");
                Ui.Call(form, "mnuFileImportLastSession_Click");
                Assert.Equal("a.txt 0.01 KB,b.txt 0.01 KB|SESSION1", Rows(form) + "|" + Ui.Get<TextBox>(form, "txtVolumeID").Text);
                // A new 4096-byte a.txt clashes with the imported one, and the queued answer
                // decides whether it replaces it.
                File.WriteAllBytes(Src("a.txt"), new byte[4096]);
                Ui.Answers.Enqueue(answer);
                Drop(form, "lvwImageFiles", Src("a.txt"));
                // The clash is raised as a single prompt naming \a.txt.
                Assert.StartsWith(@"Imported file from the last session on this disc: " + "\n" + @"\a.txt", Ui.Messages.Single());
                // Yes shows the new file at 4096 bytes, or 4.00 KB; No keeps the imported 0.01 KB
                // entry.
                Assert.Equal(row + ",b.txt 0.01 KB", Rows(form));
            }
        }

        [Fact]
        public void DiscInfoShowsTheDisc()
        {
            using (var form = Start())
            {
                Ui.AddDataSession(_root, "1", 1, "a.txt");
                // Disc Info opens frmDiscInfo for the selected recorder; a disc with one data
                // session reads as Incomplete Disc.
                Ui.Call(form, "mnuDeviceDiscInfo_Click");
                using (frmDiscInfo info = Application.OpenForms.OfType<frmDiscInfo>().Single())
                    Assert.Equal("Incomplete Disc.|1|CD-R/W", info.lblValueDiscStatus.Text + "|" + info.lblValueSessions.Text + "|" + info.lblValueMediaType.Text);
            }
        }

        [Fact]
        public void EraseDiscEmptiesTheDisc()
        {
            using (var form = Start())
            {
                Ui.AddDataSession(_root, "1", 1, "a.txt");
                // The first step starts the erase. The second returns false while btnErase is
                // disabled and closes the dialog once it is enabled again.
                Ui.DialogSteps.Add(dlg => { Ui.Call(dlg, "btnErase_Click"); return true; });
                Ui.DialogSteps.Add(dlg => { if (!Ui.Get<Button>(dlg, "btnErase").Enabled) return false; dlg.Close(); return true; });
                Ui.Call(form, "mnuDeviceEraseDisc_Click");
                Assert.Contains("Erase Completed!!!", Ui.Messages);
                // After the erase, the session's track file is gone.
                Assert.False(File.Exists(Track(1)));
            }
        }

        [Fact]
        public void EjectHidesTheDiscUntilTheTrayCloses()
        {
            using (var form = Start())
            {
                // After Eject, a write asks for writable media and Import asks for a disc, each
                // exactly once and in that order.
                Ui.Call(form, "mnuDeviceEject_Click");
                Ui.Call(form, "btnWriteDisc_Click");
                Ui.Call(form, "mnuFileImportLastSession_Click");
                Assert.Equal(new[] { "Please Insert Writable Media before continuing!", "Please Insert a disc before continuing!" }, Ui.Messages);
                Ui.Call(form, "mnuDeviceCloseTray_Click");
                // Closing the tray brings the disc back, and even an empty layout now writes and
                // creates track01.
                Ui.Call(form, "btnWriteDisc_Click");
                Ui.WaitMessage("Write Complete!");
                Assert.True(File.Exists(Track(1)));
            }
        }

        [Theory]
        [InlineData("none", 0, "Please Insert Writable Media before continuing!")]
        [InlineData("CD-RW", 700L << 20, "Free Space on the loaded disc is  650.39 MB!This data image requires  700.05 MB of Free Space!")]
        public void WriteIsRefused(string media, long size, string message)
        {
            using (var form = Start())
            {
                // SetLength sets the file's length without writing content: 0 bytes in the first
                // case, and 700L << 20 = 734,003,200 bytes (700 MB) in the second.
                using (var big = File.Create(Src("big.bin")))
                    big.SetLength(size);
                Drop(form, "lvwImageFiles", Src("big.bin"));
                // The first case removes the media. The second loads a CD-RW with 650.39 MB free,
                // less than the 700.05 MB the image needs.
                Ui.SetRecorder(_root, "1", "media", media);
                Ui.Call(form, "btnWriteDisc_Click");
                Assert.Equal(new[] { message }, Ui.Messages);
                // A refused write leaves no track file.
                Assert.False(File.Exists(Track(1)));
            }
        }
    }
}
