// Stand-in for the burning SDK: data images. The layout is built into an ISO 9660 (+ Joliet)
// image with DiscUtils.Iso9660 and written as one data track (one session) to a virtual recorder,
// or saved as an ISO file, on a worker thread that reports through the delegate members.
// UDF is not written: an image asked for UDF holds ISO 9660 + Joliet.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using DiscUtils.Iso9660;

namespace SelviTor.NMSDVDNet
{
    /// <summary>
    /// Wraps the file layout into a burn job. Start refuses to begin when a job is already running,
    /// when a needed device is missing, busy or short of free blocks, or when no save path is
    /// given. Otherwise it copies the layout items into Entry snapshots and the settings into a
    /// Job, so that edits made after the call do not reach the running write. Run checks each
    /// source file, where a warning handler may drop a missing file, then builds the ISO into a
    /// temporary file unless an image file was given, reporting progress through
    /// OnWriteStatusEvent. WriteTrack only paces the file and percent events, sleeping 5 ms per
    /// step when there are 100 steps or fewer. The image then goes to the save path or, outside
    /// test mode, into a new session on the virtual recorder, and Verify reads each file back and
    /// compares it byte by byte with its source. The finally block clears the device's Busy flag
    /// and _running before the last error and status events are raised, so a handler of those
    /// events can already start a new job.
    /// </summary>
    public delegate void OnTrackFileStatusEventHandler(object sender, OnTrackFileStatusEventArgs e);
    public delegate void OnFileVerifyStartEventHandler(object sender, DataImage_OnFileVerifyStartEventArgs e);
    public delegate void OnFileVerifyEventHandler(object sender, DataImage_OnFileVerifyEventArgs e);
    public delegate void OnFileVerifyCompleteEventHandler(object sender, DataImage_OnFileVerifyCompleteEventArgs e);

    /// <summary>The file being written: status of OnTrackFileStatusEventArgs.</summary>
    public interface ITrackFileStatus
    {
        int GetTrackNumber();
        int GetFileIndex();
        string GetFileName();
    }

    internal sealed class TrackFileStatus : ITrackFileStatus
    {
        internal int Track, Index;
        internal string Name;
        public int GetTrackNumber() { return Track; }
        public int GetFileIndex() { return Index; }
        public string GetFileName() { return Name; }
    }

    public class OnTrackFileStatusEventArgs : EventArgs
    {
        public ITrackFileStatus status;
    }

    public class DataImage_OnFileVerifyStartEventArgs : EventArgs
    {
        public int fileCount;
    }

    public class DataImage_OnFileVerifyEventArgs : EventArgs
    {
        public enum eFileVerifyStatusCode
        {
            FV_VERIFY_OK = 0,
            FVS_INTERNAL_ERROR = 1,
            FVS_VERIFY_STEP_1_COMPLETE = 2,
            FVS_VERIFY_STEP_1_FILE_SIZE_ERROR = 3, FV_VERIFY_ERROR_SIZE = 3,
            FVS_VERIFY_STEP_2_FILE_CONTENT_ERROR = 4, FV_VERIFY_ERROR_COMPARE = 4,
            FVS_VERIFY_STEP_2_READ_IMAGE_ERROR = 5, FV_VERIFY_ERROR_READ_DEST = 5,
            FVS_VERIFY_STEP_2_READ_SOURCE_ERROR = 6, FV_VERIFY_ERROR_READ_SRC = 6
        }

        public IDataItem dataItem;
        public eFileVerifyStatusCode fvStatus;
        public int fileIndex;
        public int fileCount;
    }

    public class DataImage_OnFileVerifyCompleteEventArgs : EventArgs
    {
        public int matchedFiles;
        public int fileCount;
    }

    /// <summary>Audio/video status; no delegate raises it.</summary>
    public class OnAVStatusEventArgs : EventArgs
    {
    }

    public interface IBootOptions
    {
        enum eBootPlatform { PC80x86 = 0, POWER_PC = 1, MAC = 2 }
        enum eMediaTypeEmulation { NoEmulation = 0, Floppy1_20MB = 1, Floppy1_44MB = 2, Floppy2_88MB = 3, HardDisc = 4 }

        string BootFilePath { get; set; }
        ushort LoadSegmentWord { get; set; }
        ushort SectorCount { get; set; }
        eBootPlatform BootPlatform { get; set; }
        eMediaTypeEmulation MediaTypeEmulation { get; set; }
    }

    internal sealed class BootOptions : IBootOptions
    {
        public string BootFilePath { get; set; } = "";
        public ushort LoadSegmentWord { get; set; } = 0x7C0;
        public ushort SectorCount { get; set; } = 4;
        public IBootOptions.eBootPlatform BootPlatform { get; set; }
        public IBootOptions.eMediaTypeEmulation MediaTypeEmulation { get; set; }
    }

    public interface IDataImage
    {
        // Bits: 1 ISO 9660, 2 Joliet, 4 UDF; the sample programs' names for one value are aliases.
        enum eVolumeType
        {
            VTYPE_NONE = 0, VOLUME_TYPE_UNDEFINED = 0, DATA_VOLUME_DEFAULT = 0,
            VOLUME_ISO9660 = 1, eiso9660 = 1,
            VOLUME_ISO9660_JOLIET = 3, DATA_VOLUME_BOTH = 3,
            VOLUME_UDF = 4,
            VOLUME_ISO9660_UDF_DVD = 5, VTYPE_ISO9660_DVDVIDEO_BRIDGE = 5,
            VOLUME_ISO9660_JOLI_UDF_DVD = 7,
            VOLUME_TYPE_ISO_ROCKBRIDGE = 10, eRockRidgeAndJoliet = 10
        }

        enum eISOLevel
        {
            ISO_LEVEL_1 = 1, ISOLevel1 = 1, ISO_LEVEL1 = 1,
            ISO_LEVEL_2 = 2, ISOLevel2 = 2, eIso9660Level2 = 2,
            ISO9660_1999 = 3
        }

        // (WRITE_FLAG_USE_TRACK_AT_ONCE | WRITE_MODE_MASK) is disc at once, WRITE_MODE track at once.
        enum eDataWriteMode
        {
            DWRITE_TRACK_AT_ONCE = 0, WRITE_MODE = 0,
            WRITE_FLAG_USE_TRACK_AT_ONCE = 1,
            WRITE_MODE_MASK = 2,
            DWRITE_DISC_AT_ONCE = 3, WRITE_MODE_DAO = 3
        }

        OnWriteStatusEventHandler OnWriteStatusEvent { get; set; }
        OnWriteErrorEventHandler OnWriteErrorEvent { get; set; }
        OnTrackFileStatusEventHandler OnTrackFileStatusEvent { get; set; }
        OnTrackFileWarningEventHandler OnTrackFileWarningEvent { get; set; }
        OnFileVerifyStartEventHandler OnFileVerifyStartEvent { get; set; }
        OnFileVerifyEventHandler OnFileVerifyEvent { get; set; }
        OnFileVerifyCompleteEventHandler OnFileVerifyCompleteEvent { get; set; }
        FileLayout_OnItemAddedEventHandler FileLayout_OnItemAddedEvent { get; set; }
        FileLayout_OnItemEnumEventHandler FileLayout_OnItemEnumEvent { get; set; }
        FileLayout_OnItemImagePathChangedEventHandler FileLayout_OnItemImagePathChangedEvent { get; set; }
        FileLayout_OnItemRemovedEventHandler FileLayout_OnItemRemovedEvent { get; set; }
        FileLayout_OnItemRenamedEventHandler FileLayout_OnItemRenamedEvent { get; set; }
        FileLayout_OnItemReplaceFileEventHandler FileLayout_OnItemReplaceFileEnumEvent { get; set; }
        FileLayout_OnLayoutResetEventHandler FileLayout_OnLayoutResetEvent { get; set; }

        uint ImageID { get; set; }
        uint WriteSpeed { get; set; }
        eVolumeType VolumeType { get; set; }
        eISOLevel ISOLevel { get; set; }
        bool UseFileDates { get; set; }
        bool VerifyData { get; set; }
        bool Mode2XA { get; set; }
        bool CacheMode { get; set; }
        bool TestMode { get; set; }
        bool CloseDisc { get; set; }
        bool BufferProtect { get; set; }
        eDataWriteMode DataWriteMode { get; set; }
        bool UseVersionDelimiter { get; set; }
        bool UseLongJolietNames { get; set; }

        bool IsBootable();
        IBootOptions GetBootOptions();
        bool SetBootable(bool bootable);
        IFileLayout GetFileLayout();
        IVolumeInfo GetVolumeInfo();
        ulong GetBlockSize();
        ulong GetImageSizeBytes();
        bool ImportDiscSession(IDevice device, eVolumeType volumeType, uint flags);
        bool WriteDisc(IDevice device);
        void CancelWrite();
        bool SaveImageFile(string isoPath);
        bool WriteDiscFromImageFile(string isoPath, IDevice device);
        bool AddDVDVideoLayout(string videoTsFolder);
        int GetDVDLayoutError();
    }

    /// <summary>A layout item as it stood when a build started.</summary>
    internal sealed class Entry
    {
        internal DataItem Item;
        internal string Path, Source, DiscPath, IsoPath;
        internal bool Folder, Imported;
        internal DateTime Time;
    }

    internal sealed class WriteFailure : Exception
    {
        internal readonly IWriteError Error;
        internal WriteFailure(IWriteError error) : base(error.GetErrorMsg()) { Error = error; }
    }

    /// <summary>What the data and dynamic images share: the layout, volume info, import and the ISO build.</summary>
    internal abstract class ImageBase
    {
        internal readonly FileLayout Layout;
        readonly VolumeInfo _volume = new VolumeInfo();

        protected ImageBase() { Layout = new FileLayout(this); }

        public FileLayout_OnItemAddedEventHandler FileLayout_OnItemAddedEvent { get; set; }
        public FileLayout_OnItemEnumEventHandler FileLayout_OnItemEnumEvent { get; set; }
        public FileLayout_OnItemImagePathChangedEventHandler FileLayout_OnItemImagePathChangedEvent { get; set; }
        public FileLayout_OnItemRemovedEventHandler FileLayout_OnItemRemovedEvent { get; set; }
        public FileLayout_OnItemRenamedEventHandler FileLayout_OnItemRenamedEvent { get; set; }
        public FileLayout_OnItemReplaceFileEventHandler FileLayout_OnItemReplaceFileEnumEvent { get; set; }
        public FileLayout_OnLayoutResetEventHandler FileLayout_OnLayoutResetEvent { get; set; }

        public uint ImageID { get; set; }
        public uint WriteSpeed { get; set; }
        public bool BufferProtect { get; set; }
        public IDataImage.eVolumeType VolumeType { get; set; } = IDataImage.eVolumeType.VOLUME_ISO9660_JOLIET;
        public IDataImage.eISOLevel ISOLevel { get; set; } = IDataImage.eISOLevel.ISO_LEVEL_2;
        public bool UseFileDates { get; set; }

        public IFileLayout GetFileLayout() { return Layout; }
        public IVolumeInfo GetVolumeInfo() { return _volume; }
        public ulong GetBlockSize() { return Recorder.DataBlockSize; }

        /// <summary>Joliet names are written unless plain ISO 9660 was asked for.</summary>
        protected bool Joliet { get { return VolumeType != IDataImage.eVolumeType.VOLUME_ISO9660; } }

        /// <summary>Adds the files and folders of the disc's last data track as imported items.</summary>
        public bool ImportDiscSession(IDevice device, IDataImage.eVolumeType volumeType, uint flags)
        {
            var dev = device as Device;
            TrackRecord track = dev == null || dev.Busy ? null : dev.Recorder.LastDataTrack;
            if (track == null)
                return false;
            string file = dev.Recorder.TrackPath(track);
            try
            {
                using (var stream = File.OpenRead(file))
                using (var reader = new CDReader(stream, true, true))
                {
                    Layout.Import(reader.Root, Layout.Root, file);
                    _volume.VolumeID = (reader.VolumeLabel ?? "").Trim();
                }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        internal List<Entry> Snapshot()
        {
            return Layout.Root.Descendants().Select(i => new Entry
            {
                Item = i, Path = i.GetImagePath().Substring(1), Folder = i.Folder, Source = i.Source,
                DiscPath = i.DiscPath, Imported = i.Imported, Time = i.Time
            }).ToList();
        }

        static long Blocks(long bytes) { return (bytes + Recorder.DataBlockSize - 1) / Recorder.DataBlockSize; }

        /// <summary>
        /// The size the layout's image will have: system area, volume descriptors, path tables,
        /// directories (primary and Joliet), boot record, catalog and image, and the files.
        /// </summary>
        internal ulong EstimateBytes(long bootBytes)
        {
            long blocks = 16 + 3 + (bootBytes > 0 ? 2 + Blocks(bootBytes) : 0), pathTable = 10;
            foreach (DataItem i in new[] { Layout.Root }.Concat(Layout.Root.Descendants()))
            {
                if (!i.Folder)
                {
                    blocks += Blocks(i.Size);
                    continue;
                }
                long records = 68 + i.Children.Sum(c => 38 + 2L * c.Name.Length);
                blocks += 2 * Blocks(records + records / 16);
                pathTable += 10 + 2 * i.Name.Length;
            }
            return (ulong)(blocks + 4 * Blocks(pathTable)) * Recorder.DataBlockSize;
        }

        /// <summary>Opens a file's bytes: its source file, or for an imported file its copy in the old track.</summary>
        internal sealed class Sources : IDisposable
        {
            readonly Dictionary<string, CDReader> _readers = new Dictionary<string, CDReader>(StringComparer.Ordinal);
            readonly List<IDisposable> _open = new List<IDisposable>();

            internal Stream Open(Entry e)
            {
                if (!e.Imported)
                    return File.OpenRead(e.Source);
                CDReader reader;
                if (!_readers.TryGetValue(e.Source, out reader))
                {
                    var stream = File.OpenRead(e.Source);
                    _open.Add(stream);
                    _open.Add(reader = _readers[e.Source] = new CDReader(stream, true, true));
                }
                return reader.OpenFile(e.DiscPath, FileMode.Open, FileAccess.Read);
            }

            internal T Keep<T>(T d) where T : IDisposable { _open.Add(d); return d; }

            public void Dispose() { foreach (IDisposable d in _open.AsEnumerable().Reverse()) d.Dispose(); }
        }

        /// <summary>Builds the ISO image of the entries (and the boot image, if any) into output.</summary>
        internal static void BuildIso(IList<Entry> entries, string output, bool joliet, string volumeId, bool fileDates, BootOptions boot)
        {
            using (var sources = new Sources())
            {
                string id = volumeId ?? "";
                DateTime now = DateTime.UtcNow;
                var builder = new CDBuilder { UseJoliet = joliet, VolumeIdentifier = id.Length > 32 ? id.Substring(0, 32) : id };
                foreach (Entry e in entries)
                {
                    BuildDirectoryMember member = e.Folder ? (BuildDirectoryMember)builder.AddDirectory(e.Path)
                        : e.Imported ? builder.AddFile(e.Path, sources.Keep(sources.Open(e))) : builder.AddFile(e.Path, e.Source);
                    // Without file dates every item carries the build time (a file added by path would keep its own).
                    member.CreationTime = fileDates ? e.Time.ToUniversalTime() : now;
                    e.IsoPath = "";
                    for (BuildDirectoryMember m = member; m.Parent != null && m.Parent != m; m = m.Parent)
                        e.IsoPath = "\\" + (joliet ? m.Name : m.ShortName).Split(';')[0] + e.IsoPath;
                }
                if (boot != null)
                {
                    var emulation = new[] { BootDeviceEmulation.NoEmulation, BootDeviceEmulation.Diskette1200KiB, BootDeviceEmulation.Diskette1440KiB,
                        BootDeviceEmulation.Diskette2880KiB, BootDeviceEmulation.HardDisk }[(int)boot.MediaTypeEmulation];
                    builder.SetBootImage(sources.Keep(File.OpenRead(FileLayout.Native(boot.BootFilePath))), emulation, boot.LoadSegmentWord);
                }
                builder.Build(output);
            }
            if (boot != null)
                using (var iso = new FileStream(output, FileMode.Open, FileAccess.ReadWrite))
                {
                    // SetBootImage takes no sector count: El Torito's boot record (sector 17) holds the
                    // catalog's sector at 0x47; the initial entry (the catalog's second) holds the count at 6.
                    var sector = new byte[4];
                    iso.Position = 17 * 2048 + 0x47;
                    iso.Read(sector, 0, 4);
                    iso.Position = BitConverter.ToUInt32(sector, 0) * 2048L + 32 + 6;
                    iso.Write(BitConverter.GetBytes(boot.SectorCount), 0, 2);
                }
        }
    }

    internal sealed class DataImage : ImageBase, IDataImage
    {
        sealed class Cancelled : Exception { }

        sealed class Job
        {
            internal Device Device;
            internal List<Entry> Entries;
            internal string IsoIn, SaveTo, VolumeId;
            internal bool Test, Close, Verify, Joliet, FileDates;
            internal BootOptions Boot;
        }

        readonly BootOptions _boot = new BootOptions();
        bool _bootable;
        int _dvdError;
        volatile bool _cancel, _running;

        public OnWriteStatusEventHandler OnWriteStatusEvent { get; set; }
        public OnWriteErrorEventHandler OnWriteErrorEvent { get; set; }
        public OnTrackFileStatusEventHandler OnTrackFileStatusEvent { get; set; }
        public OnTrackFileWarningEventHandler OnTrackFileWarningEvent { get; set; }
        public OnFileVerifyStartEventHandler OnFileVerifyStartEvent { get; set; }
        public OnFileVerifyEventHandler OnFileVerifyEvent { get; set; }
        public OnFileVerifyCompleteEventHandler OnFileVerifyCompleteEvent { get; set; }

        public bool VerifyData { get; set; }
        public bool Mode2XA { get; set; }
        public bool CacheMode { get; set; }
        public bool TestMode { get; set; }
        public bool CloseDisc { get; set; }
        public IDataImage.eDataWriteMode DataWriteMode { get; set; }
        // Kept and readable; DiscUtils always writes ";1" versions and does not shorten Joliet names.
        public bool UseVersionDelimiter { get; set; } = true;
        public bool UseLongJolietNames { get; set; } = true;

        public bool IsBootable() { return _bootable; }
        public IBootOptions GetBootOptions() { return _boot; }

        /// <summary>True makes the next image bootable; refused when the boot image file is missing.</summary>
        public bool SetBootable(bool bootable)
        {
            _bootable = bootable && !string.IsNullOrWhiteSpace(_boot.BootFilePath) && File.Exists(FileLayout.Native(_boot.BootFilePath));
            return _bootable == bootable;
        }

        public ulong GetImageSizeBytes()
        {
            string boot = FileLayout.Native(_boot.BootFilePath);
            return EstimateBytes(_bootable && File.Exists(boot) ? new FileInfo(boot).Length : 0);
        }

        public bool WriteDisc(IDevice device) { return Start(device as Device, null, null, device != null); }
        public bool SaveImageFile(string isoPath) { return Start(null, null, isoPath, false); }
        public bool WriteDiscFromImageFile(string isoPath, IDevice device) { return Start(device as Device, isoPath, null, device != null); }
        public void CancelWrite() { _cancel = true; }

        /// <summary>Adds a DVD-Video VIDEO_TS folder (the folder itself or its parent) as \VIDEO_TS.</summary>
        public bool AddDVDVideoLayout(string videoTsFolder)
        {
            string folder = FileLayout.Native(videoTsFolder);
            string sub = Path.Combine(folder, "VIDEO_TS");
            Func<string, bool> hasIfo = d => Directory.Exists(d)
                && Directory.GetFiles(d).Any(f => Path.GetFileName(f).Equals("VIDEO_TS.IFO", StringComparison.OrdinalIgnoreCase));
            if (!hasIfo(folder) && hasIfo(sub))
                folder = sub;
            _dvdError = !Directory.Exists(folder) ? 1 : !hasIfo(folder) ? 2 : 0;
            if (_dvdError == 0 && Layout.AddFolder(folder + Path.DirectorySeparatorChar + "*.*", "\\VIDEO_TS") == null)
                _dvdError = 3;
            return _dvdError == 0;
        }

        public int GetDVDLayoutError() { return _dvdError; }

        bool Start(Device dev, string isoIn, string saveTo, bool needDevice)
        {
            if (_running || (needDevice && (dev == null || dev.Busy)) || (!needDevice && string.IsNullOrWhiteSpace(saveTo)))
                return false;
            if (isoIn != null && !File.Exists(isoIn = FileLayout.Native(isoIn)))
                return false;
            if (dev != null)
            {
                dev.Recorder.Reload();
                ulong size = isoIn != null ? (ulong)new FileInfo(isoIn).Length : GetImageSizeBytes();
                if (!dev.Recorder.Writer || !dev.Recorder.IsOpen || size > (ulong)dev.Recorder.FreeBlocks * GetBlockSize())
                    return false;
                dev.Busy = true;
            }
            var job = new Job
            {
                Device = dev, IsoIn = isoIn, SaveTo = saveTo == null ? null : FileLayout.Native(saveTo), Entries = isoIn == null ? Snapshot() : new List<Entry>(),
                Test = TestMode && dev != null, Close = CloseDisc, Verify = VerifyData && isoIn == null, Joliet = Joliet,
                VolumeId = GetVolumeInfo().VolumeID, FileDates = UseFileDates,
                Boot = _bootable ? new BootOptions { BootFilePath = _boot.BootFilePath, LoadSegmentWord = _boot.LoadSegmentWord, SectorCount = _boot.SectorCount, MediaTypeEmulation = _boot.MediaTypeEmulation } : null
            };
            _running = true;
            _cancel = false;
            var started = new ManualResetEventSlim();
            new Thread(() => { started.Wait(); Run(job); }) { IsBackground = true, Name = "NMSDVD data write" }.Start();
            started.Set();
            return true;
        }

        void Status(IWriteStatus.eWriteStatusCode code, int track, int trackProgress, int imageProgress)
        {
            OnWriteStatusEvent?.Invoke(this, new OnWriteStatusEventArgs { status = new WriteStatus(code, track, trackProgress, imageProgress) });
        }

        void Step()
        {
            if (_cancel)
                throw new Cancelled();
        }

        void Run(Job job)
        {
            var final = IWriteStatus.eWriteStatusCode.WS_WRITE_COMPLETE;
            IWriteError error = null;
            string temp = null;
            Recorder rec = job.Device?.Recorder;
            int track = rec == null ? 1 : rec.Tracks.Count + 1;
            try
            {
                Status(IWriteStatus.eWriteStatusCode.WS_PREPARE_IMAGE, track, 0, 0);
                string iso = job.IsoIn;
                if (iso == null)
                {
                    List<Entry> files = job.Entries.Where(e => !e.Folder).ToList();
                    for (int i = 0; i < files.Count; i++)
                    {
                        Step();
                        CheckSource(job, files[i]);
                        Status(IWriteStatus.eWriteStatusCode.WS_WRITING_IMAGE, track, 0, (i + 1) * 90 / files.Count);
                    }
                    if (job.Boot != null && !File.Exists(FileLayout.Native(job.Boot.BootFilePath)))
                        throw new WriteFailure(WriteError.SourceFile(job.Boot.BootFilePath, "The boot image file could not be found."));
                    Step();
                    BuildIso(job.Entries, iso = temp = Path.GetTempFileName(), job.Joliet, job.VolumeId, job.FileDates, job.Boot);
                    Status(IWriteStatus.eWriteStatusCode.WS_WRITING_IMAGE, track, 0, 100);
                }
                if (rec != null && (new FileInfo(iso).Length + Recorder.DataBlockSize - 1) / Recorder.DataBlockSize > rec.FreeBlocks)
                    throw new WriteFailure(WriteError.Device("Write Track", "Not enough free space on the disc for this image", 0x21, "05/21/00"));
                Step();
                Status(IWriteStatus.eWriteStatusCode.WS_WRITING_LEAD_IN, track, 0, 0);
                WriteTrack(job, track);
                Status(IWriteStatus.eWriteStatusCode.WS_WRITING_LEAD_OUT, track, 100, 100);
                Step();
                Status(IWriteStatus.eWriteStatusCode.WS_UPDATE_VOLUME, track, 100, 100);
                string written = iso;
                if (job.SaveTo != null)
                {
                    try { File.Copy(iso, written = job.SaveTo, true); }
                    catch (Exception ex) { throw new WriteFailure(WriteError.OutputFile(job.SaveTo, ex.Message)); }
                }
                else if (!job.Test)
                {
                    rec.AddSession(new[] { new KeyValuePair<bool, string>(false, iso) }, job.Close);
                    written = rec.TrackPath(rec.Tracks[rec.Tracks.Count - 1]);
                }
                Status(IWriteStatus.eWriteStatusCode.WS_CLOSE_TRACK, track, 100, 100);
                if (job.Verify)
                    Verify(job.Entries.Where(e => !e.Folder).ToList(), written);
            }
            catch (Cancelled) { final = IWriteStatus.eWriteStatusCode.WS_WRITE_ABORTED; }
            catch (WriteFailure f) { final = IWriteStatus.eWriteStatusCode.WS_WRITE_ERROR; error = f.Error; }
            catch (Exception ex) { final = IWriteStatus.eWriteStatusCode.WS_WRITE_ERROR; error = WriteError.System(ex); }
            finally
            {
                if (temp != null)
                    try { File.Delete(temp); } catch (IOException) { }
                if (job.Device != null)
                    job.Device.Busy = false;
                _running = false;
            }
            if (error != null)
                OnWriteErrorEvent?.Invoke(this, new OnWriteErrorEventArgs { error = error, imageID = ImageID });
            Status(final, track, final == IWriteStatus.eWriteStatusCode.WS_WRITE_COMPLETE ? 100 : 0, final == IWriteStatus.eWriteStatusCode.WS_WRITE_COMPLETE ? 100 : 0);
        }

        /// <summary>A missing source raises a file warning: ignored, the file is left out; otherwise the write fails.</summary>
        void CheckSource(Job job, Entry e)
        {
            if (File.Exists(e.Source))
                return;
            var args = new OnTrackFileWarningEventArgs { error = new FileError(2, "The source file could not be found.", e.Source) };
            OnTrackFileWarningEvent?.Invoke(this, args);
            if (!args.ignoreWarning)
                throw new WriteFailure(WriteError.SourceFile(e.Source, "The source file could not be found."));
            job.Entries.Remove(e);
        }

        /// <summary>The track write: one file status per file, track and image progress 0..100.</summary>
        void WriteTrack(Job job, int track)
        {
            List<Entry> files = job.Entries.Where(e => !e.Folder).ToList();
            int steps = Math.Max(files.Count, 10), last = -1;
            for (int i = 0; i < steps; i++)
            {
                Step();
                if (i < files.Count)
                    OnTrackFileStatusEvent?.Invoke(this, new OnTrackFileStatusEventArgs { status = new TrackFileStatus { Track = track, Index = i + 1, Name = "\\" + files[i].Path } });
                int percent = (i + 1) * 100 / steps;
                if (percent != last)
                {
                    Status(IWriteStatus.eWriteStatusCode.WS_WRITING_TRACK, track, percent, percent);
                    Status(IWriteStatus.eWriteStatusCode.WS_WRITING_PREGAP, track, percent, percent);
                    last = percent;
                }
                if (steps <= 100)
                    Thread.Sleep(5);
            }
        }

        /// <summary>Reads each file back from the written image and compares it with its source.</summary>
        void Verify(List<Entry> files, string iso)
        {
            OnFileVerifyStartEvent?.Invoke(this, new DataImage_OnFileVerifyStartEventArgs { fileCount = files.Count });
            int matched = 0;
            using (var stream = File.OpenRead(iso))
            using (var reader = new CDReader(stream, true, true))
            using (var sources = new Sources())
            {
                for (int i = 0; i < files.Count; i++)
                {
                    var code = Compare(reader, sources, files[i]);
                    if (code == DataImage_OnFileVerifyEventArgs.eFileVerifyStatusCode.FV_VERIFY_OK)
                        matched++;
                    OnFileVerifyEvent?.Invoke(this, new DataImage_OnFileVerifyEventArgs { dataItem = files[i].Item, fvStatus = code, fileIndex = i + 1, fileCount = files.Count });
                }
            }
            OnFileVerifyCompleteEvent?.Invoke(this, new DataImage_OnFileVerifyCompleteEventArgs { matchedFiles = matched, fileCount = files.Count });
        }

        static DataImage_OnFileVerifyEventArgs.eFileVerifyStatusCode Compare(CDReader reader, Sources sources, Entry e)
        {
            Stream dest = null, source = null;
            try
            {
                try { dest = reader.OpenFile(e.IsoPath, FileMode.Open, FileAccess.Read); }
                catch (Exception) { return DataImage_OnFileVerifyEventArgs.eFileVerifyStatusCode.FV_VERIFY_ERROR_READ_DEST; }
                try { source = sources.Open(e); }
                catch (Exception) { return DataImage_OnFileVerifyEventArgs.eFileVerifyStatusCode.FV_VERIFY_ERROR_READ_SRC; }
                if (dest.Length != source.Length)
                    return DataImage_OnFileVerifyEventArgs.eFileVerifyStatusCode.FV_VERIFY_ERROR_SIZE;
                byte[] a = new byte[65536], b = new byte[65536];
                for (int n; (n = dest.Read(a, 0, a.Length)) > 0;)
                {
                    for (int got = 0, m; got < n; got += m)
                        if ((m = source.Read(b, got, n - got)) == 0)
                            return DataImage_OnFileVerifyEventArgs.eFileVerifyStatusCode.FV_VERIFY_ERROR_SIZE;
                    for (int k = 0; k < n; k++)
                        if (a[k] != b[k])
                            return DataImage_OnFileVerifyEventArgs.eFileVerifyStatusCode.FV_VERIFY_ERROR_COMPARE;
                }
                return DataImage_OnFileVerifyEventArgs.eFileVerifyStatusCode.FV_VERIFY_OK;
            }
            catch (Exception)
            {
                return DataImage_OnFileVerifyEventArgs.eFileVerifyStatusCode.FVS_INTERNAL_ERROR;
            }
            finally
            {
                dest?.Dispose();
                source?.Dispose();
            }
        }
    }
}
