// Stand-in for the burning SDK: dynamic data images. Files are written one by one into an open
// session (staged in a temporary folder); closing the session builds one ISO 9660 (+ Joliet)
// track of the imported and written files and adds it to the virtual recorder as a new session.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace SelviTor.NMSDVDNet
{
    public interface IDynamicDataImage
    {
        enum eDynamicWriteMode { DYNAMIC_WRITE_INCREMENTAL = 0, eIncremental = 0 }

        FileLayout_OnItemAddedEventHandler FileLayout_OnItemAddedEvent { get; set; }
        FileLayout_OnLayoutResetEventHandler FileLayout_OnLayoutResetEvent { get; set; }

        uint ImageID { get; set; }
        uint WriteSpeed { get; set; }
        bool BufferProtect { get; set; }
        IDataImage.eVolumeType VolumeType { get; set; }
        IDataImage.eISOLevel ISOLevel { get; set; }
        bool UseFileDates { get; set; }
        eDynamicWriteMode DynamicWriteMode { get; set; }

        IFileLayout GetFileLayout();
        IVolumeInfo GetVolumeInfo();
        ulong GetBlockSize();
        bool ImportDiscSession(IDevice device, IDataImage.eVolumeType volumeType, uint flags);
        bool OpenDiscSession(IDevice device);
        bool CloseDiscSession(bool closeDisc);
        IWriteError GetWriteError();
        IDataItem CreateDataFile(string imagePath, DateTime fileTime);
        bool WriteDataFile(IDataItem item, byte[] data, uint count);
        bool CloseDataFile(IDataItem item);
    }

    internal sealed class DynamicDataImage : ImageBase, IDynamicDataImage
    {
        Device _device;
        string _staging;
        readonly Dictionary<DataItem, FileStream> _open = new Dictionary<DataItem, FileStream>();
        readonly List<DataItem> _written = new List<DataItem>();
        IWriteError _error;

        public IDynamicDataImage.eDynamicWriteMode DynamicWriteMode { get; set; }

        public IWriteError GetWriteError() { return _error; }

        bool Fail(IWriteError error)
        {
            _error = error;
            return false;
        }

        public bool OpenDiscSession(IDevice device)
        {
            var dev = device as Device;
            if (_device != null)
                return Fail(WriteError.Device("Open Session", "A session is already open", 0x2C, "05/2C/00"));
            if (dev == null || dev.Busy)
                return Fail(WriteError.Device("Open Session", "The device is busy", 0x04, "02/04/00"));
            dev.Recorder.Reload();
            if (!dev.Recorder.HasDisc)
                return Fail(WriteError.Device("Open Session", "Medium not present", 0x3A, "02/3A/00"));
            if (!dev.Recorder.Writer || !dev.Recorder.IsOpen)
                return Fail(WriteError.Device("Open Session", "The disc cannot take another session", 0x30, "05/30/00"));
            _staging = Path.Combine(Path.GetTempPath(), "nmsdvd-session-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(_staging);
            _written.Clear();
            dev.Busy = true;
            _device = dev;
            return true;
        }

        /// <summary>Creates a file in the open session (parent folders as needed); null when that fails.</summary>
        public IDataItem CreateDataFile(string imagePath, DateTime fileTime)
        {
            if (_device == null)
            {
                Fail(WriteError.Device("Create File", "No session is open", 0x2C, "05/2C/00"));
                return null;
            }
            string[] names = (imagePath ?? "").Split(new[] { '\\' }, StringSplitOptions.RemoveEmptyEntries);
            DataItem folder = names.Length == 0 ? null : Layout.EnsureFolder(names.Take(names.Length - 1).ToList());
            DataItem item = folder?.Child(names[names.Length - 1]);
            if (folder == null || (item != null && (item.Folder || _open.ContainsKey(item))))
            {
                Fail(WriteError.OutputFile(imagePath ?? "", "The file cannot be created at this image path"));
                return null;
            }
            string staged = Path.Combine(_staging, _written.Count.ToString("D6"));
            if (item == null)
                item = Layout.NewChild(folder, names[names.Length - 1], false, staged, fileTime, 0);
            item.Imported = false;
            item.DiscPath = null;
            item.Source = staged;
            item.Time = fileTime;
            item.Size = 0;
            _open[item] = new FileStream(staged, FileMode.Create, FileAccess.Write);
            _written.Add(item);
            return item;
        }

        /// <summary>Appends min(count, data.Length) bytes to an open data file.</summary>
        public bool WriteDataFile(IDataItem item, byte[] data, uint count)
        {
            FileStream stream;
            var dataItem = item as DataItem;
            if (dataItem == null || !_open.TryGetValue(dataItem, out stream))
                return Fail(WriteError.OutputFile(item?.GetImagePath() ?? "", "The data file is not open"));
            int n = (int)Math.Min(count, (uint)(data?.Length ?? 0));
            try
            {
                stream.Write(data ?? new byte[0], 0, n);
            }
            catch (IOException ex)
            {
                return Fail(WriteError.OutputFile(dataItem.GetImagePath(), ex.Message));
            }
            dataItem.Size += n;
            return true;
        }

        public bool CloseDataFile(IDataItem item)
        {
            FileStream stream;
            var dataItem = item as DataItem;
            if (dataItem == null || !_open.TryGetValue(dataItem, out stream))
                return Fail(WriteError.OutputFile(item?.GetImagePath() ?? "", "The data file is not open"));
            stream.Dispose();
            _open.Remove(dataItem);
            return true;
        }

        /// <summary>
        /// Ends the session: the imported and written files become one new data track. Afterwards
        /// the layout holds what the disc's last session holds (imported from the new track).
        /// </summary>
        public bool CloseDiscSession(bool closeDisc)
        {
            if (_device == null)
                return Fail(WriteError.Device("Close Session", "No session is open", 0x2C, "05/2C/00"));
            foreach (FileStream s in _open.Values)
                s.Dispose();
            _open.Clear();
            Device dev = _device;
            string iso = null;
            try
            {
                if (_written.Count == 0)
                {
                    Directory.Delete(_staging, true);
                    return true;
                }
                List<Entry> entries = Snapshot();
                BuildIso(entries, iso = Path.GetTempFileName(), Joliet, GetVolumeInfo().VolumeID, UseFileDates, null);
                if ((new FileInfo(iso).Length + Recorder.DataBlockSize - 1) / Recorder.DataBlockSize > dev.Recorder.FreeBlocks)
                    return Fail(WriteError.Device("Close Session", "Not enough free space on the disc", 0x21, "05/21/00"));
                dev.Recorder.AddSession(new[] { new KeyValuePair<bool, string>(false, iso) }, closeDisc);
                string track = dev.Recorder.TrackPath(dev.Recorder.Tracks[dev.Recorder.Tracks.Count - 1]);
                foreach (Entry e in entries)
                {
                    e.Item.Imported = true;
                    e.Item.Source = track;
                    e.Item.DiscPath = e.IsoPath;
                }
                Directory.Delete(_staging, true);
                return true;
            }
            catch (Exception ex)
            {
                return Fail(WriteError.System(ex));
            }
            finally
            {
                if (iso != null)
                    File.Delete(iso);
                dev.Busy = false;
                _device = null;
                _written.Clear();
            }
        }
    }
}
