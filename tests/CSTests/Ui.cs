using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace CSTests
{
    /// <summary>
    /// Drives a program's own form as a user would: shows it so its Load runs, calls its handlers,
    /// pumps events, and answers message boxes (recording their text).
    /// </summary>
    static class Ui
    {
        const BindingFlags Any = BindingFlags.Instance | BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic;
        public static readonly List<string> Messages = new List<string>();
        public static readonly Queue<DialogResult> Answers = new Queue<DialogResult>();
        /// <summary>Steps run on a modal dialog, each until it returns true.</summary>
        public static readonly List<Func<Form, bool>> DialogSteps = new List<Func<Form, bool>>();
        static Timer _watch;
        static System.Threading.Thread _watchThread;
        static bool _inStep;

        /// <summary>Gives the test its own recorder folder; the engine creates the default recorders there.</summary>
        public static string NewDrives()
        {
            string root = Path.Combine(Path.GetTempPath(), "nmsdvd-test-" + Guid.NewGuid().ToString("N"));
            Environment.SetEnvironmentVariable("NMSDVD_DRIVES", root);
            Messages.Clear();
            Answers.Clear();
            DialogSteps.Clear();
            // Mono's file dialogs fall back to the Desktop folder and stop when it is missing, and
            // fail once their recently-used list is left with stray text after a shorter rewrite.
            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory));
            File.Delete(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), ".recently-used"));
            // A forms timer ticks on the thread that made it, and tests may run on another thread.
            if (_watchThread != System.Threading.Thread.CurrentThread)
            {
                _watchThread = System.Threading.Thread.CurrentThread;
                if (_watch != null)
                    _watch.Tick -= Tick;
                _watch = new Timer { Interval = 20 };
                _watch.Tick += Tick;
                _watch.Start();
            }
            return root;
        }

        static void Tick(object sender, EventArgs e) { CloseMessageBoxes(); }

        static void CloseMessageBoxes()
        {
            foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
            {
                if (!f.Visible)
                    continue;
                if (f.GetType().Name != "MessageBoxForm")
                {
                    if (f.Modal && !_inStep && DialogSteps.Count > 0)
                    {
                        // Run outside the tick: a message box the step opens needs the timer.
                        _inStep = true;
                        Form dialog = f;
                        f.BeginInvoke((MethodInvoker)delegate
                        {
                            try { if (DialogSteps[0](dialog)) DialogSteps.RemoveAt(0); }
                            finally { _inStep = false; }
                        });
                    }
                    continue;
                }
                Messages.Add((string)f.GetType().GetField("msgbox_text", Any).GetValue(f));
                f.DialogResult = Answers.Count > 0 ? Answers.Dequeue() : DialogResult.OK;
            }
        }

        public static T Show<T>(T form) where T : Form
        {
            form.Show();
            Pump(() => false, 200);
            return form;
        }

        public static object Get(object o, string name)
        {
            for (Type t = o.GetType(); t != null; t = t.BaseType)
            {
                FieldInfo f = t.GetField(name, Any);
                if (f != null)
                    return f.GetValue(o);
                PropertyInfo p = t.GetProperty(name, Any);
                if (p != null)
                    return p.GetValue(o);
            }
            throw new MissingMemberException(o.GetType().Name, name);
        }

        public static T Get<T>(object o, string name) { return (T)Get(o, name); }

        /// <summary>Calls a handler of the form; with no arguments it gets (form, EventArgs.Empty).</summary>
        public static object Call(object o, string method, params object[] args)
        {
            if (args.Length == 0)
                args = new object[] { o, EventArgs.Empty };
            MethodInfo m = o.GetType().GetMethods(Any).First(x => x.Name == method && x.GetParameters().Length == args.Length);
            try { return m.Invoke(o, args); }
            catch (TargetInvocationException e) { throw e.InnerException; }
        }

        public static void Pump(Func<bool> until, int ms = 15000)
        {
            DateTime end = DateTime.Now.AddMilliseconds(ms);
            while (DateTime.Now < end)
            {
                Application.DoEvents();
                if (until())
                    return;
                System.Threading.Thread.Sleep(10);
            }
        }

        /// <summary>Like NewDrives, but the folder holds only the reader: no writer at all.</summary>
        public static string ReaderOnly()
        {
            string root = NewDrives();
            new SelviTor.NMSDVDNet.DVDEngine().Initialize(false);
            Directory.Delete(Path.Combine(root, "1"), true);
            Directory.Delete(Path.Combine(root, "2"), true);
            return root;
        }

        /// <summary>Shows a form whose engine cannot start (the recorder folder is a file); true when its Load closed it after the message.</summary>
        public static bool ClosesWhenTheEngineCannotStart(Func<Form> create)
        {
            File.WriteAllText(NewDrives(), "");
            Form form = create();
            // Mono's Show stops with an error when Load has closed the window.
            Record.Exception(() => form.Show());
            WaitMessage("Devices Cannot be initialized...Contact support!");
            return form.IsDisposed;
        }

        /// <summary>Presses Ctrl+X (cut) in a text box, as its command-key handling gets the key; the window must stay open.</summary>
        public static void CutKeepsTheWindowOpen(Form form, string box)
        {
            Call(Get(form, box), "ProcessCmdKey", new Message(), Keys.Control | Keys.X);
            Assert.True(form.Visible);
        }

        /// <summary>Sets a line of a recorder's recorder.txt, e.g. ("1", "media", "CD-R").</summary>
        public static void SetRecorder(string root, string folder, string key, string value)
        {
            string file = Path.Combine(root, folder, "recorder.txt");
            File.WriteAllLines(file, File.ReadAllLines(file).Select(l => l.StartsWith(key + "=") ? key + "=" + value : l));
        }

        /// <summary>Puts a data session holding an ISO 9660 + Joliet image of the given files on a recorder's disc.</summary>
        public static void AddDataSession(string root, string folder, int session, params string[] files)
        {
            string dir = Path.Combine(root, folder);
            string list = Path.Combine(dir, "tracks.txt");
            var lines = File.ReadAllLines(list).Where(l => !l.StartsWith("#")).ToList();
            uint lba = 0;
            foreach (string l in lines)
            {
                string[] f = l.Split(' ');
                lba = Math.Max(lba, uint.Parse(f[3]) + uint.Parse(f[4]));
            }
            var builder = new DiscUtils.Iso9660.CDBuilder { UseJoliet = true, VolumeIdentifier = "SESSION" + session };
            foreach (string file in files)
                builder.AddFile(file, System.Text.Encoding.ASCII.GetBytes("data of " + file));
            string name = "track" + (lines.Count + 1).ToString("00") + ".iso";
            builder.Build(Path.Combine(dir, name));
            long blocks = (new FileInfo(Path.Combine(dir, name)).Length + 2047) / 2048;
            File.AppendAllText(list, string.Format("{0} {1} data {2} {3} {4}\n", lines.Count + 1, session, lba, blocks, name));
        }

        /// <summary>Waits until a message box with this text has been shown.</summary>
        public static void WaitMessage(string text, int ms = 15000)
        {
            Pump(() => Messages.Any(m => m.Contains(text)), ms);
            Assert.Contains(Messages, m => m.Contains(text));
        }

        /// <summary>Answers the next file or folder dialog (Mono's) with this path, as a user types or picks it and clicks OK.</summary>
        public static void Choose(string path)
        {
            DialogSteps.Add(dlg =>
            {
                object owner = Get(dlg, "owner");
                if (owner is FolderBrowserDialog)
                {
                    ((FolderBrowserDialog)owner).SelectedPath = path;
                    Get<Button>(owner, "okButton").PerformClick();
                }
                else
                {
                    Get<ComboBox>(owner, "fileNameComboBox").Text = path;
                    Get<Button>(owner, "openSaveButton").PerformClick();
                }
                return true;
            });
        }
    }
}
