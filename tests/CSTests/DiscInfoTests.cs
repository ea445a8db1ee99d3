/*
 * Drives the C# DiscInfo sample's main window against fresh or reader-only recorder setups. It
 * checks the disc labels, the session and track tree, and the device commands. Disc changes made
 * after the window opens show only after Refresh. Erase runs through a dialog that EraseInDialog
 * scripts before the menu command opens it.
 */
using System.IO;
using System.Linq;
using System.Windows.Forms;
using SelviTor.NMSDVDNet.CSSamples.DiscInfo;
using Xunit;

namespace CSTests
{
    public class DiscInfoTests
    {
        static string Label(Form form, string name) { return Ui.Get<Label>(form, name).Text; }

        /// <summary>
        /// Flattens the content tree into "|"-joined text: for each disc node, each session's text
        /// followed by its tracks' text. Two sessions of one track each give four entries.
        /// </summary>
        static string Tree(Form form)
        {
            var lines = new System.Collections.Generic.List<string>();
            foreach (TreeNode disc in Ui.Get<TreeView>(form, "tvwDiscContent").Nodes)
                foreach (TreeNode session in disc.Nodes)
                {
                    lines.Add(session.Text);
                    lines.AddRange(session.Nodes.Cast<TreeNode>().Select(t => t.Text));
                }
            return string.Join("|", lines);
        }

        [Fact]
        public void StartListsOnlyWritersAndShowsTheBlankCDRW()
        {
            Ui.NewDrives();
            using (var form = Ui.Show(new frmMain()))
            {
                var combo = Ui.Get<ComboBox>(form, "cboDevices");
                Assert.Equal(new[] { "Virtual CD-RW Recorder", "Virtual DVD+RW Recorder" }, combo.Items.Cast<object>().Select(i => i.ToString()));
                Assert.Contains("Version", form.Text);
                // A blank CD-RW is empty and open, with no sessions and 650.39 MB free, which is
                // 333,000 blocks of 2048 bytes divided by 1,048,576.
                Assert.Equal("Empty Disc.", Label(form, "lblValueDiscStatus"));
                Assert.Equal("CD-R/W", Label(form, "lblValueMediaType"));
                Assert.Equal("Yes", Label(form, "lblValueIsOpen"));
                Assert.Equal("0", Label(form, "lblValueSessions"));
                Assert.Equal("650.39 MB", Label(form, "lblValuePhysicalFreeSpace"));
                combo.SelectedIndex = 1;
                Assert.Equal("DVD+R/W", Label(form, "lblValueMediaType"));
                // Selecting the DVD+RW writer refreshes the labels for that writer's media.
                Assert.Equal("4,482.63 MB", Label(form, "lblValueLogicalCapacity"));
            }
        }

        [Fact]
        public void NoWriterListsNothingAndTheDeviceCommandsDoNothing()
        {
            Ui.ReaderOnly();
            using (var form = Ui.Show(new frmMain()))
            {
                Assert.Empty(Ui.Get<ComboBox>(form, "cboDevices").Items);
                // With no writer listed, every device command returns without reporting anything.
                foreach (string command in new[] { "btnRefresh_Click", "mnuDeviceEject_Click", "mnuDeviceCloseTray_Click", "mnuDeviceErase_Click" })
                    Ui.Call(form, command);
                Assert.Empty(Ui.Messages);
            }
        }

        [Fact]
        public void ShowsDataTracksOfTwoSessionsAndRefreshRereads()
        {
            string root = Ui.NewDrives();
            using (var form = Ui.Show(new frmMain()))
            {
                Ui.AddDataSession(root, "1", 1, "a.txt");
                Ui.AddDataSession(root, "1", 2, "a.txt", "b.txt");
                // The sessions were added after the window loaded, so the labels still show the
                // old empty disc until Refresh rereads it.
                Assert.Equal("Empty Disc.", Label(form, "lblValueDiscStatus"));
                Ui.Call(form, "btnRefresh_Click");
                Assert.Equal("Incomplete Disc.", Label(form, "lblValueDiscStatus"));
                Assert.Equal("2", Label(form, "lblValueSessions"));
                Assert.Equal("Complete Session.", Label(form, "lblValueLastSessionStatus"));
                // Each track line gives its zero-padded number, start LBA and size in blocks, then
                // the file systems. Track 1 starts at LBA 0 and track 2 further on, and the digit
                // patterns allow the exact sizes to vary.
                Assert.Matches(@"^Session 01\|Track 01 - LBA: 00000000 Size: 000000\d\d Blocks \(Data\) ISO9660  JOLIET \|Session 02\|Track 02 - LBA: 000000\d\d Size: 000000\d\d Blocks \(Data\) ISO9660  JOLIET $", Tree(form));
            }
        }

        [Fact]
        public void EjectHidesTheDiscUntilTheTrayClosesThenExit()
        {
            Ui.NewDrives();
            using (var form = Ui.Show(new frmMain()))
            {
                Ui.Call(form, "mnuDeviceEject_Click");
                Ui.Call(form, "btnRefresh_Click");
                // With the tray open, Refresh reports No Media; closing the tray brings the CD-R/W
                // back.
                Assert.Equal("No Media", Label(form, "lblValueMediaType"));
                Ui.Call(form, "mnuDeviceCloseTray_Click");
                Ui.Call(form, "btnRefresh_Click");
                Assert.Equal("CD-R/W", Label(form, "lblValueMediaType"));
                Ui.Call(form, "mnuFileExit_Click");
                Assert.False(form.Visible);
            }
        }

        /// <summary>
        /// Scripts the erase dialog in two steps. The first sets quick or full erase and starts it.
        /// The second returns false while btnErase is disabled, then closes the dialog once it is
        /// enabled again.
        /// </summary>
        static void EraseInDialog(bool quick)
        {
            Ui.DialogSteps.Add(dlg =>
            {
                Ui.Get<CheckBox>(dlg, "chkQuikErase").Checked = quick;
                Ui.Call(dlg, "btnErase_Click");
                return true;
            });
            Ui.DialogSteps.Add(dlg =>
            {
                if (!Ui.Get<Button>(dlg, "btnErase").Enabled)
                    return false;
                dlg.Close();
                return true;
            });
        }

        [Theory]
        [InlineData(null)]
        [InlineData("CDRW_ZCAV_WritePortable")]
        public void EraseEmptiesTheDisc(string onlyFeature)
        {
            string root = Ui.NewDrives();
            using (var form = Ui.Show(new frmMain()))
            {
                // The second case narrows the recorder's features to the given value, and the
                // erase still goes ahead.
                if (onlyFeature != null)
                    Ui.SetRecorder(root, "1", "features", onlyFeature);
                Ui.AddDataSession(root, "1", 1, "a.txt");
                EraseInDialog(true);
                Ui.Call(form, "mnuDeviceErase_Click");
                Assert.Contains("Erase Completed!!!", Ui.Messages);
                Ui.Call(form, "btnRefresh_Click");
                Assert.Equal("Empty Disc.", Label(form, "lblValueDiscStatus"));
                // The erase removes the session's track file, and the refreshed disc reads as
                // empty again.
                Assert.False(File.Exists(Path.Combine(root, "1", "track01.iso")));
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
                // Each case breaks one erase precondition: no media, write-once CD-R media, or a
                // feature set without rewritable support. The refusal is the only message.
                Ui.SetRecorder(root, "1", key, value);
                EraseInDialog(false);
                Ui.Call(form, "mnuDeviceErase_Click");
                Assert.Equal(new[] { message }, Ui.Messages);
            }
        }
    }
}
