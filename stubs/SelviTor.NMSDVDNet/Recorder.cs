// Stand-in for the burning SDK: the virtual recorders. Each recorder is a folder under
// $NMSDVD_DRIVES (default ~/.nmsdvd) holding recorder.txt (its name, writer flags, features and
// the loaded medium) and tracks.txt with one file per written track (data = ISO image,
// audio = raw 44.1 kHz 16-bit stereo PCM).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;

namespace SelviTor.NMSDVDNet
{
    internal sealed class TrackRecord
    {
        public int Number;
        public int Session;
        public bool Audio;
        public uint StartLba;
        public uint Blocks;
        public string File;
    }

    internal sealed class Recorder
    {
        public const int DataBlockSize = 2048;
        public const int AudioBlockSize = 2352;

        public string Folder;
        public string Name = "";
        public bool Writer;
        public bool CDWriter;
        public List<IDevice.eFeatures> Features = new List<IDevice.eFeatures>();
        public IDiscInfo.eMediaType Media = IDiscInfo.eMediaType.None;
        public bool TrayOpen;
        public bool Finalized;
        /// <summary>The disc's size in blocks when recorder.txt sets one (e.g. an 8 cm disc), else 0.</summary>
        public uint Blocks;
        public List<TrackRecord> Tracks = new List<TrackRecord>();

        public static string Root
        {
            get
            {
                string root = Environment.GetEnvironmentVariable("NMSDVD_DRIVES");
                if (string.IsNullOrEmpty(root))
                    root = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".nmsdvd");
                return root;
            }
        }

        /// <summary>Loads every recorder folder, creating the default set when there is none.</summary>
        public static List<Recorder> LoadAll()
        {
            string root = Root;
            if (!Directory.Exists(root) || Directory.GetDirectories(root).Length == 0)
                CreateDefaults(root);
            return Directory.GetDirectories(root).OrderBy(d => d, StringComparer.Ordinal)
                .Where(d => System.IO.File.Exists(Path.Combine(d, "recorder.txt")))
                .Select(Load).ToList();
        }

        static void CreateDefaults(string root)
        {
            Create(root, "0", "Virtual DVD-ROM Reader", false, false, "", IDiscInfo.eMediaType.None);
            Create(root, "1", "Virtual CD-RW Recorder", true, true,
                "eBufferUnderrunFree,eCDRW_Erase,eCDR_Erase", IDiscInfo.eMediaType.CDRW);
            Create(root, "2", "Virtual DVD+RW Recorder", true, true,
                "eBufferUnderrunFree,eCDRW_Erase,eDVD_ROM_RAM_ForceQuickErase,eDVD_RW_RestrictedOverwrite", IDiscInfo.eMediaType.DVDPlusRW);
        }

        static void Create(string root, string folder, string name, bool writer, bool cdWriter, string features, IDiscInfo.eMediaType media)
        {
            var r = new Recorder { Folder = Path.Combine(root, folder), Name = name, Writer = writer, CDWriter = cdWriter, Media = media };
            r.Features = ParseFeatures(features);
            Directory.CreateDirectory(r.Folder);
            r.Save();
        }

        static List<IDevice.eFeatures> ParseFeatures(string text)
        {
            return text.Split(new[] { ',', ' ' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(f => (IDevice.eFeatures)Enum.Parse(typeof(IDevice.eFeatures), f.Trim(), true)).ToList();
        }

        public static Recorder Load(string folder)
        {
            var r = new Recorder { Folder = folder };
            r.Reload();
            return r;
        }

        /// <summary>Rereads the recorder's files, so a disc changed by another program shows.</summary>
        public void Reload()
        {
            var values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (string line in System.IO.File.ReadAllLines(Path.Combine(Folder, "recorder.txt")))
            {
                int eq = line.IndexOf('=');
                if (eq > 0)
                    values[line.Substring(0, eq).Trim()] = line.Substring(eq + 1).Trim();
            }
            string v;
            Name = values.TryGetValue("name", out v) ? v : Path.GetFileName(Folder);
            Writer = values.TryGetValue("writer", out v) && bool.Parse(v);
            CDWriter = values.TryGetValue("cdwriter", out v) ? bool.Parse(v) : Writer;
            Features = values.TryGetValue("features", out v) ? ParseFeatures(v) : new List<IDevice.eFeatures>();
            Media = values.TryGetValue("media", out v) ? ParseMedia(v) : IDiscInfo.eMediaType.None;
            TrayOpen = values.TryGetValue("tray", out v) && v.Equals("open", StringComparison.OrdinalIgnoreCase);
            Finalized = values.TryGetValue("finalized", out v) && bool.Parse(v);
            Blocks = values.TryGetValue("blocks", out v) ? uint.Parse(v, CultureInfo.InvariantCulture) : 0;

            Tracks = new List<TrackRecord>();
            string list = Path.Combine(Folder, "tracks.txt");
            if (System.IO.File.Exists(list))
            {
                foreach (string line in System.IO.File.ReadAllLines(list))
                {
                    string[] f = line.Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
                    if (f.Length < 6 || f[0].StartsWith("#"))
                        continue;
                    Tracks.Add(new TrackRecord
                    {
                        Number = int.Parse(f[0], CultureInfo.InvariantCulture),
                        Session = int.Parse(f[1], CultureInfo.InvariantCulture),
                        Audio = f[2].Equals("audio", StringComparison.OrdinalIgnoreCase),
                        StartLba = uint.Parse(f[3], CultureInfo.InvariantCulture),
                        Blocks = uint.Parse(f[4], CultureInfo.InvariantCulture),
                        File = f[5]
                    });
                }
            }
        }

        public void Save()
        {
            System.IO.File.WriteAllLines(Path.Combine(Folder, "recorder.txt"), new[]
            {
                "name=" + Name,
                "writer=" + Writer.ToString().ToLowerInvariant(),
                "cdwriter=" + CDWriter.ToString().ToLowerInvariant(),
                "features=" + string.Join(",", Features.Select(f => f.ToString())),
                "media=" + MediaName(Media),
                "tray=" + (TrayOpen ? "open" : "closed"),
                "finalized=" + Finalized.ToString().ToLowerInvariant()
            }.Concat(Blocks > 0 ? new[] { "blocks=" + Blocks } : new string[0]));
            var lines = new List<string> { "# number session audio|data startLBA blocks file" };
            lines.AddRange(Tracks.Select(t => string.Format(CultureInfo.InvariantCulture, "{0} {1} {2} {3} {4} {5}",
                t.Number, t.Session, t.Audio ? "audio" : "data", t.StartLba, t.Blocks, t.File)));
            System.IO.File.WriteAllLines(Path.Combine(Folder, "tracks.txt"), lines);
        }

        static readonly Dictionary<string, IDiscInfo.eMediaType> MediaNames = new Dictionary<string, IDiscInfo.eMediaType>(StringComparer.OrdinalIgnoreCase)
        {
            { "none", IDiscInfo.eMediaType.None }, { "CD-ROM", IDiscInfo.eMediaType.CDROM },
            { "CD-R", IDiscInfo.eMediaType.CDR }, { "CD-RW", IDiscInfo.eMediaType.CDRW },
            { "DVD-ROM", IDiscInfo.eMediaType.DVDROM }, { "DVD-RAM", IDiscInfo.eMediaType.DVDRAM },
            { "DVD-R", IDiscInfo.eMediaType.DVDR }, { "DVD-RW", IDiscInfo.eMediaType.DVDRW },
            { "DVD-R DL", IDiscInfo.eMediaType.DVDR_DL }, { "DVD+R", IDiscInfo.eMediaType.DVD_PLUS_R },
            { "DVD+RW", IDiscInfo.eMediaType.DVDPlusRW }, { "DVD+R DL", IDiscInfo.eMediaType.DVD_PLUS_R_DL },
            { "DVD+RW DL", IDiscInfo.eMediaType.DVDPlusRWDL }, { "DVD-RW DL", IDiscInfo.eMediaType.MEDIA_DVD_RW_DL },
            { "BD-ROM", IDiscInfo.eMediaType.BDROM }, { "BD-R", IDiscInfo.eMediaType.BDR }, { "BD-RE", IDiscInfo.eMediaType.BDRE }
        };

        static IDiscInfo.eMediaType ParseMedia(string text)
        {
            IDiscInfo.eMediaType m;
            return MediaNames.TryGetValue(text, out m) ? m : (IDiscInfo.eMediaType)Enum.Parse(typeof(IDiscInfo.eMediaType), text, true);
        }

        static string MediaName(IDiscInfo.eMediaType media)
        {
            foreach (var pair in MediaNames)
                if (pair.Value == media)
                    return pair.Key;
            return media.ToString();
        }

        public bool HasDisc { get { return !TrayOpen && Media != IDiscInfo.eMediaType.None; } }

        public bool IsDVD { get { return Media >= IDiscInfo.eMediaType.DVDROM && Media < IDiscInfo.eMediaType.BDROM; } }

        public bool IsRewritable
        {
            get
            {
                switch (Media)
                {
                    case IDiscInfo.eMediaType.CDRW: case IDiscInfo.eMediaType.DVDRW: case IDiscInfo.eMediaType.DVDPlusRW:
                    case IDiscInfo.eMediaType.DVDRAM: case IDiscInfo.eMediaType.DVDPlusRWDL: case IDiscInfo.eMediaType.MEDIA_DVD_RW_DL:
                    case IDiscInfo.eMediaType.MEDIA_DVD_RW_LM: case IDiscInfo.eMediaType.MEDIA_DDCD_RW_CAV:
                    case IDiscInfo.eMediaType.MEDIA_DDCD_RW_CLV: case IDiscInfo.eMediaType.BDRE:
                        return true;
                }
                return false;
            }
        }

        public bool IsRecordable
        {
            get
            {
                return IsRewritable || Media == IDiscInfo.eMediaType.CDR || Media == IDiscInfo.eMediaType.DVDR
                    || Media == IDiscInfo.eMediaType.DVD_PLUS_R || Media == IDiscInfo.eMediaType.DVDR_DL
                    || Media == IDiscInfo.eMediaType.DVD_PLUS_R_DL || Media == IDiscInfo.eMediaType.BDR;
            }
        }

        /// <summary>A disc that still takes another session: recordable, in the tray, not finalized.</summary>
        public bool IsOpen { get { return HasDisc && IsRecordable && !Finalized; } }

        public uint CapacityBlocks
        {
            get
            {
                if (!HasDisc || Blocks > 0)
                    return HasDisc ? Blocks : 0;
                switch (Media)
                {
                    case IDiscInfo.eMediaType.DVDR_DL: case IDiscInfo.eMediaType.DVD_PLUS_R_DL:
                    case IDiscInfo.eMediaType.DVDPlusRWDL: case IDiscInfo.eMediaType.MEDIA_DVD_RW_DL:
                        return 4173824;
                    case IDiscInfo.eMediaType.BDROM: case IDiscInfo.eMediaType.BDR: case IDiscInfo.eMediaType.BDRE:
                        return 12219392;
                }
                return IsDVD ? 2295104u : 333000u;
            }
        }

        public uint UsedBlocks { get { return HasDisc ? (uint)Tracks.Sum(t => (long)t.Blocks) : 0; } }

        public uint FreeBlocks
        {
            get { return IsOpen ? CapacityBlocks - Math.Min(CapacityBlocks, UsedBlocks) : 0; }
        }

        public int SessionCount { get { return HasDisc && Tracks.Count > 0 ? Tracks.Max(t => t.Session) : 0; } }

        public string TrackPath(TrackRecord t) { return Path.Combine(Folder, t.File); }

        /// <summary>
        /// Writes one new session holding the given track files (moved into the recorder folder).
        /// Each entry is (audio?, file); a data file's blocks are 2048 bytes, an audio file's 2352.
        /// </summary>
        public void AddSession(IList<KeyValuePair<bool, string>> trackFiles, bool closeDisc)
        {
            int session = SessionCount + 1;
            uint lba = Tracks.Count == 0 ? 0 : Tracks.Max(t => t.StartLba + t.Blocks);
            foreach (var pair in trackFiles)
            {
                int number = Tracks.Count + 1;
                string name = string.Format(CultureInfo.InvariantCulture, "track{0:00}.{1}", number, pair.Key ? "pcm" : "iso");
                string target = Path.Combine(Folder, name);
                if (System.IO.File.Exists(target))
                    System.IO.File.Delete(target);
                System.IO.File.Copy(pair.Value, target);
                long length = new FileInfo(target).Length;
                int block = pair.Key ? AudioBlockSize : DataBlockSize;
                uint blocks = (uint)((length + block - 1) / block);
                Tracks.Add(new TrackRecord { Number = number, Session = session, Audio = pair.Key, StartLba = lba, Blocks = blocks, File = name });
                lba += blocks;
            }
            if (closeDisc)
                Finalized = true;
            Save();
        }

        /// <summary>The newest data track, the one an import reads.</summary>
        public TrackRecord LastDataTrack
        {
            get { return HasDisc ? Tracks.LastOrDefault(t => !t.Audio) : null; }
        }

        public void Erase()
        {
            foreach (TrackRecord t in Tracks)
                if (System.IO.File.Exists(TrackPath(t)))
                    System.IO.File.Delete(TrackPath(t));
            Tracks.Clear();
            Finalized = false;
            Save();
        }
    }
}
