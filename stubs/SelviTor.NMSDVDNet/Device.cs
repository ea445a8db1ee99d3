// Stand-in for the burning SDK: the engine and its devices. The devices are the virtual
// recorders of Recorder.cs; erasing runs on a worker thread and reports through the delegate
// members, as the SDK's own does.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;

namespace SelviTor.NMSDVDNet
{
    public delegate void OnEraseStatusEventHandler(object sender, OnEraseStatusEventArgs e);
    public delegate void OnEraseErrorEventHandler(object sender, OnEraseErrorEventArgs e);

    public class OnEraseStatusEventArgs : EventArgs
    {
        public enum eEraseStatusCode
        {
            Begin = 0, ERASE_STATUS_BEGINING = 0, ePerforming = 0, ERASE_STATUS_ERASING = 0, DEVICE_ERASING = 0,
            End = 1, ERASE_STATUS_COMPLETED = 1, eCompleted = 1, DEVICE_ERASE_COMPLETE = 1,
            Error = 2, ERASE_STATUS_ERROR = 2, eFailed = 2, DEVICE_ERASE_ERROR = 2,
            Update = 3, ERASE_STATUS_PROGRESS = 3, eProgress = 3, DEVICE_PROGRESS = 3
        }

        public eEraseStatusCode status;
        public int progress;
    }

    public class OnEraseErrorEventArgs : EventArgs
    {
        public IDeviceError error;
    }

    public class DVDEngine
    {
        List<Device> _devices = new List<Device>();

        public string GetVersion() { return "1.0.0 (virtual recorders)"; }

        /// <summary>Finds the virtual recorders. False when their folder cannot be used.</summary>
        public bool Initialize(bool dynamicLoad)
        {
            try
            {
                _devices = Recorder.LoadAll().Select((r, i) => new Device(r, (short)i)).ToList();
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        public int GetDeviceCount() { return _devices.Count; }

        public IDevice GetDevice(short index) { return _devices[index]; }

        public IAudioCDImage CreateAudioCDImage() { return new AudioCDImage(); }

        public IDataImage CreateDataImage() { return new DataImage(); }

        public IDynamicDataImage CreateDynamicDataImage() { return new DynamicDataImage(); }
    }

    public interface IDevice
    {
        // Buffer protection has one value; each erase feature is named after the media it gates.
        enum eFeatures
        {
            eBufferUnderrunFree = 1, eFeatureBufferProtect = 1, DEVICE_FEATURE_BUFFER_UNDERRUN = 1, FT_BUFFER_PROTECTION = 1,
            FEATURE_BUFFER_UNDER_RUN_FREE = 1, FEATURE_BUFFER_UNDERRUN_PROTECTION = 1,
            eCDRW_Erase = 2, CDRW_CAV_WritePortable = 2, DEVICE_FEATURE_CD_RW_WRITE = 2, FEATURE_CD_READ_CDRW = 2,
            eCDR_Erase = 3, CDRW_ZCAV_WritePortable = 3,
            eDVD_RW_RestrictedOverwrite = 4, DVDMinusRW_WritePortable = 4, DEVICE_FEATURE_RANDOM_WRITES = 4, FEATURE_DVDMINUS_RW_RO = 4,
            eDVD_ROM_RAM_ForceQuickErase = 5, DVDPlusRW_WritePortable = 5, DEVICE_FEATURE_MODE_2_FORM2_WRITE = 5,
            FEATURE_DVDPLUS_RW_RO = 5, FEATURE_DVD_PLUS_RW = 5,
            eDVD_RW_DL_Erase_Overwrite = 6, DVDPlusRWDL_WritePortable = 6, FEATURE_DVDPLUS_R_DL = 6,
            DEVICE_FEATURE_DVD_MINUS_RW_DL_WRITE = 7, FEATURE_DVD_RW_DL = 7,
            FEATURE_RW_MODE1 = 8,
            FEATURE_DVD_RW_LM = 9,
            FEATURE_DDCDRW_CAV = 10,
            FEATURE_DDCDRW_CLV = 11,
            DEVICE_FEATURE_BD_RE = 12
        }

        [Flags]
        enum eLogicalVolumeTypes
        {
            NMS_LOGICAL_VOLUME_ISO9660 = 1, ISO9660_VOLUME = 1,
            NMS_LOGICAL_VOLUME_JOLIET = 2, JOLIET_VOLUME = 2,
            NMS_LOGICAL_VOLUME_UDF = 4, UDF_VOLUME = 4
        }

        OnEraseStatusEventHandler OnEraseStatusEvent { get; set; }
        OnEraseErrorEventHandler OnEraseErrorEvent { get; set; }

        bool IsWriter();
        bool IsCDWriter();
        string GetDeviceString();
        short GetDeviceIndex();
        void Refresh(bool busReset);
        IDiscInfo GetDiscInfo();
        uint GetFreeSpaceBlocks(bool logical);
        uint GetUsedSpaceBlocks(bool logical);
        uint GetCapacityBlocks(bool logical);
        bool ReadTrackInfo(TrackInfo info, int trackNumber);
        uint GetLogicalVolumeTypes(int trackNumber);
        bool ReadToc(Toc toc);
        bool ReadSessionInfo(SessionInfo info);
        void Load(bool wait);
        void Eject(bool wait);
        bool IsFeatureSupported(eFeatures feature);
        bool EraseDisc(bool quick, uint speed);
        uint GetMaxWriteSpeed();
        int GetWriteSpeedCount();
        uint GetWriteSpeedValue(short index);
        double CalculateDisplaySpeed(uint speed);
    }

    internal sealed class Device : IDevice
    {
        internal readonly Recorder Recorder;
        readonly short _index;
        bool _refreshed;
        volatile bool _busy;

        internal Device(Recorder recorder, short index)
        {
            Recorder = recorder;
            _index = index;
        }

        public OnEraseStatusEventHandler OnEraseStatusEvent { get; set; }
        public OnEraseErrorEventHandler OnEraseErrorEvent { get; set; }

        /// <summary>Set while a write or erase runs, so a second one is refused.</summary>
        internal bool Busy { get { return _busy; } set { _busy = value; } }

        public bool IsWriter() { return Recorder.Writer; }
        public bool IsCDWriter() { return Recorder.CDWriter; }
        public string GetDeviceString() { return Recorder.Name; }
        public short GetDeviceIndex() { return _index; }

        public void Refresh(bool busReset)
        {
            if (!_busy)
                Recorder.Reload();
            _refreshed = true;
        }

        public IDiscInfo GetDiscInfo() { return new DiscInfo(Recorder); }

        public uint GetFreeSpaceBlocks(bool logical) { return Recorder.FreeBlocks; }
        public uint GetUsedSpaceBlocks(bool logical) { return Recorder.UsedBlocks; }
        public uint GetCapacityBlocks(bool logical) { return Recorder.CapacityBlocks; }

        TrackRecord Track(int number)
        {
            return Recorder.HasDisc && number >= 1 && number <= Recorder.Tracks.Count ? Recorder.Tracks[number - 1] : null;
        }

        public bool ReadTrackInfo(TrackInfo info, int trackNumber)
        {
            TrackRecord t = Track(trackNumber);
            if (t == null)
                return false;
            info.Track = t;
            info.Blank = t.Blocks == 0;
            return true;
        }

        /// <summary>Reads the volume descriptors of a data track: ISO 9660 = 1, Joliet = 2, UDF = 4.</summary>
        public uint GetLogicalVolumeTypes(int trackNumber)
        {
            TrackRecord t = Track(trackNumber);
            if (t == null || t.Audio || !File.Exists(Recorder.TrackPath(t)))
                return 0;
            uint types = 0;
            using (var stream = File.OpenRead(Recorder.TrackPath(t)))
            {
                var sector = new byte[Recorder.DataBlockSize];
                for (long lba = 16; lba < 64 && (lba + 1) * sector.Length <= stream.Length; lba++)
                {
                    stream.Position = lba * sector.Length;
                    stream.Read(sector, 0, sector.Length);
                    string id = Encoding.ASCII.GetString(sector, 1, 5);
                    if (id == "CD001" && sector[0] == 1)
                        types |= 1;
                    else if (id == "CD001" && sector[0] == 2 && sector[88] == 0x25 && sector[89] == 0x2F)
                        types |= 2;
                    else if (id == "NSR02" || id == "NSR03")
                        types |= 4;
                }
            }
            return types;
        }

        public bool ReadToc(Toc toc)
        {
            if (!Recorder.HasDisc || Recorder.Tracks.Count == 0)
                return false;
            toc.TrackCount = Recorder.Tracks.Count;
            toc.CddbId = Toc.ComputeCddbId(Recorder.Tracks);
            return true;
        }

        public bool ReadSessionInfo(SessionInfo info)
        {
            if (!Recorder.HasDisc)
                return false;
            info.SessionCount = Recorder.SessionCount;
            return true;
        }

        /// <summary>Closes the tray.</summary>
        public void Load(bool wait)
        {
            Recorder.Reload();
            Recorder.TrayOpen = false;
            Recorder.Save();
        }

        /// <summary>Opens the tray: no disc can be read until it is closed again.</summary>
        public void Eject(bool wait)
        {
            Recorder.Reload();
            Recorder.TrayOpen = true;
            Recorder.Save();
        }

        public bool IsFeatureSupported(IDevice.eFeatures feature) { return Recorder.Features.Contains(feature); }

        /// <summary>
        /// Starts erasing on a worker thread and returns at once; Begin, Update (progress 0..100)
        /// and End or Error follow through the delegate members.
        /// </summary>
        public bool EraseDisc(bool quick, uint speed)
        {
            if (_busy || !Recorder.Writer)
                return false;
            _busy = true;
            var worker = new Thread(() => RunErase(quick)) { IsBackground = true };
            worker.Start();
            return true;
        }

        void RunErase(bool quick)
        {
            try
            {
                RaiseErase(OnEraseStatusEventArgs.eEraseStatusCode.Begin, 0);
                Recorder.Reload();
                if (!Recorder.HasDisc || !Recorder.IsRewritable)
                {
                    _busy = false;
                    OnEraseErrorEvent?.Invoke(this, new OnEraseErrorEventArgs
                    {
                        error = new DeviceError(Recorder.HasDisc ? 0x30 : 0x3A, "Erase Disc",
                            Recorder.HasDisc ? "Incompatible medium installed" : "Medium not present", Recorder.HasDisc ? "05/30/00" : "02/3A/00")
                    });
                    RaiseErase(OnEraseStatusEventArgs.eEraseStatusCode.Error, 0);
                    return;
                }
                for (int p = 10; p <= 90; p += quick ? 40 : 10)
                {
                    Thread.Sleep(quick ? 20 : 60);
                    RaiseErase(OnEraseStatusEventArgs.eEraseStatusCode.Update, p);
                }
                Recorder.Erase();
                RaiseErase(OnEraseStatusEventArgs.eEraseStatusCode.Update, 100);
                _busy = false;
                RaiseErase(OnEraseStatusEventArgs.eEraseStatusCode.End, 100);
            }
            finally
            {
                _busy = false;
            }
        }

        void RaiseErase(OnEraseStatusEventArgs.eEraseStatusCode status, int progress)
        {
            OnEraseStatusEvent?.Invoke(this, new OnEraseStatusEventArgs { status = status, progress = progress });
        }

        /// <summary>The medium's write speeds in KB/s, from 1x up; none before the first Refresh.</summary>
        uint[] Speeds
        {
            get
            {
                if (!_refreshed || !Recorder.HasDisc || !Recorder.Writer)
                    return new uint[0];
                return Recorder.IsDVD ? new uint[] { 1385 * 4, 1385 * 8, 1385 * 16 } : new uint[] { 176 * 8, 176 * 16, 176 * 24, 176 * 48 };
            }
        }

        public uint GetMaxWriteSpeed() { uint[] s = Speeds; return s.Length == 0 ? 0 : s[s.Length - 1]; }
        public int GetWriteSpeedCount() { return Speeds.Length; }
        public uint GetWriteSpeedValue(short index) { uint[] s = Speeds; return index >= 0 && index < s.Length ? s[index] : 0; }

        /// <summary>The speed as a multiple of 1x: CD 176 KB/s, DVD 1385 KB/s.</summary>
        public double CalculateDisplaySpeed(uint speed) { return speed / (Recorder.IsDVD ? 1385.0 : 176.0); }
    }
}
