// Stand-in for the burning SDK: the disc information types (IDiscInfo, TrackInfo, Toc,
// SessionInfo). Every value is computed from the virtual recorder's state.
using System;
using System.Linq;

namespace SelviTor.NMSDVDNet
{
    public interface IDiscInfo
    {
        // The sample programs name the same value differently; those names are aliases here.
        enum eDiscStatus
        {
            edsEmpty = 0, NMS_DISC_STATUS_BLANK_DISC = 0, eDiscStatusBlank = 0, DISC_EMPTY = 0,
            edsIncomplete = 1, NMS_DISC_STATUS_INCOMPLETE = 1, DISC_INCOMPLETE = 1,
            edsComplete = 2, NMS_DISC_STATUS_COMPLETE = 2, DISC_COMPLETE = 2,
            edsOthers = 3, NMS_DISC_STATUS_APPEND_ONLY = 3, DISC_OTHER = 3
        }

        enum eCDDiscType
        {
            ecdCDROM_CDDA = 0, NMS_CD_DISC_TYPE_CDROM_DA = 0, CDDISC_CDROM = 0,
            ecdCDI = 1, NMS_CD_DISC_TYPE_CDI = 1, CDDISC_CDI = 1,
            ecdCDROM_XA = 2, NMS_CD_DISC_TYPE_CDROM_XA = 2, CDDISC_CDXA = 2,
            ecdOthers = 3, NMS_CD_DISC_TYPE_UNKNOWN = 3, CDDISC_UNKNOWN = 3,
            /// <summary>Not a CD, or no disc.</summary>
            ecdNotCD = 4
        }

        enum eMediaType
        {
            None = 0, emtNoMedia = 0, NMS_MEDIA_TYPE_NONE = 0, eMediaTypeNone = 0, MEDIA_NONE = 0, eNoDisc = 0, DVD_NO_CD = 0, MEDIA_NO_MEDIA = 0,
            emtUNKNOWN = 1, NMS_MEDIA_TYPE_UNKNOWN = 1,
            CDROM = 2, emtCD_CDROM = 2,
            CDR = 3, emtCD_R = 3, NMS_MEDIA_TYPE_CD_R = 3, eCDR = 3,
            CDRW = 4, emtCD_RW = 4, NMS_MEDIA_TYPE_CD_RW = 4, MEDIA_CD_RW = 4, MEDIA_CDRW = 4, eCDRW = 4,
            DVDROM = 5, emtDVD_ROM = 5, NMS_MEDIA_TYPE_DVD_ROM = 5,
            DVDRAM = 6, emtDVD_RAM = 6, NMS_MEDIA_TYPE_DVD_RAM = 6, MEDIA_DVD_RAM = 6,
            DVDR = 7, emtDVD_R = 7, NMS_MEDIA_TYPE_DVD_R = 7,
            DVDRW = 8, emtDVD_RW = 8, NMS_MEDIA_TYPE_DVD_RW = 8, DVDMinusRW = 8, MEDIA_DVD_RW = 8, eDVD_RW = 8, MEDIA_DVDMINUS_RW = 8,
            DVDR_DL = 9, emtDVD_DUAL_RLAYER = 9, NMS_MEDIA_TYPE_DVD_R_DL = 9,
            DVDPlusRW = 10, emtDVDPLUS_RW = 10, NMS_MEDIA_TYPE_DVD_PLUS_RW = 10, DVD_PLUS_RW = 10, MEDIA_DVD_PLUS_RW = 10, eDVD_PlusRW = 10, MEDIA_DVDPLUS_RW = 10,
            DVD_PLUS_R = 11, emtDVDPLUS_R = 11, NMS_MEDIA_TYPE_DVD_PLUS_R = 11,
            DVD_PLUS_R_DL = 12, emtDVDPLUS_DUAL_RLAYER = 12, NMS_MEDIA_TYPE_DVD_PLUS_R_DL = 12,
            DVDPlusRWDL = 13, eDVD_PlusRW_DL = 13, MEDIA_DVDPLUS_RW_DL = 13,
            MEDIA_DVD_RW_DL = 14, MEDIA_DVD_MINUS_RW_DL = 14,
            MEDIA_DVD_RW_LM = 15,
            BDROM = 16, emtBDROM = 16, NMS_MEDIA_TYPE_BLURAY_ROM = 16,
            BDR = 17, emtBDR = 17, NMS_MEDIA_TYPE_BLURAY_R = 17,
            BDRE = 18, emtBDRE = 18, NMS_MEDIA_TYPE_BLURAY_RE = 18, MEDIA_BD_RE = 18,
            MEDIA_DDCD_RW_CAV = 19,
            MEDIA_DDCD_RW_CLV = 20
        }

        enum eSessionStatus
        {
            essEmpty = 0, NMS_SESSION_STATUS_EMPTY = 0, SESSION_EMPTY = 0,
            essIncomplete = 1, NMS_SESSION_STATUS_INCOMPLETE = 1, SESSION_INCOMPLETE = 1,
            essReserved = 2, NMS_SESSION_STATUS_RESERVED = 2, SESSION_RESERVED = 2,
            essComplete = 3, NMS_SESSION_STATUS_COMPLETE = 3, SESSION_COMPLETE = 3,
            essUnknown = 4
        }

        eDiscStatus GetDiscStatus();
        eCDDiscType GetCDDiscType();
        eMediaType GetMediaType();
        eSessionStatus GetLastSessionStatus();
        int GetSessionCount();
        bool IsOpen();
        bool IsErasable();
        int GetLastTrackNumber();
    }

    /// <summary>A snapshot of the disc in a recorder, taken when GetDiscInfo is called.</summary>
    internal sealed class DiscInfo : IDiscInfo
    {
        readonly Recorder _r;

        internal DiscInfo(Recorder recorder) { _r = recorder; }

        public IDiscInfo.eDiscStatus GetDiscStatus()
        {
            if (!_r.HasDisc || _r.Tracks.Count == 0)
                return IDiscInfo.eDiscStatus.edsEmpty;
            return _r.IsOpen ? IDiscInfo.eDiscStatus.edsIncomplete : IDiscInfo.eDiscStatus.edsComplete;
        }

        public IDiscInfo.eCDDiscType GetCDDiscType()
        {
            if (!_r.HasDisc || _r.Media > IDiscInfo.eMediaType.CDRW && _r.Media < IDiscInfo.eMediaType.MEDIA_DDCD_RW_CAV)
                return IDiscInfo.eCDDiscType.ecdNotCD;
            return IDiscInfo.eCDDiscType.ecdCDROM_CDDA;
        }

        public IDiscInfo.eMediaType GetMediaType() { return _r.HasDisc ? _r.Media : IDiscInfo.eMediaType.None; }

        public IDiscInfo.eSessionStatus GetLastSessionStatus()
        {
            if (!_r.HasDisc || _r.Tracks.Count == 0)
                return IDiscInfo.eSessionStatus.essEmpty;
            // Every written session is closed; only the disc itself stays open for more.
            return IDiscInfo.eSessionStatus.essComplete;
        }

        public int GetSessionCount() { return _r.SessionCount; }

        public bool IsOpen() { return _r.IsOpen; }

        public bool IsErasable() { return _r.HasDisc && _r.IsRewritable; }

        public int GetLastTrackNumber() { return _r.HasDisc ? _r.Tracks.Count : 0; }
    }

    public class TrackInfo
    {
        internal TrackRecord Track;
        internal bool Blank;

        public short GetSessionNumber() { return (short)(Track == null ? 0 : Track.Session); }
        public uint GetStartLBA() { return Track == null ? 0 : Track.StartLba; }
        public uint GetSizeBlocks() { return Track == null ? 0 : Track.Blocks; }
        public bool IsAudio() { return Track != null && Track.Audio; }
        public bool IsData() { return Track != null && !Track.Audio; }
        public bool IsBlank() { return Blank; }
    }

    public class Toc
    {
        internal int TrackCount;
        internal string CddbId = "";

        public string GetCDDBID() { return CddbId; }
        public int GetTrackCount() { return TrackCount; }

        /// <summary>
        /// The usual CD database disc id: digit sum of each track's start second, the disc's
        /// length in seconds and the track count (start times include the 2 second pregap).
        /// </summary>
        internal static string ComputeCddbId(System.Collections.Generic.IList<TrackRecord> tracks)
        {
            if (tracks.Count == 0)
                return "";
            long sum = 0;
            foreach (TrackRecord t in tracks)
            {
                long seconds = (t.StartLba + 150) / 75;
                for (; seconds > 0; seconds /= 10)
                    sum += seconds % 10;
            }
            TrackRecord last = tracks[tracks.Count - 1];
            long length = (last.StartLba + last.Blocks + 150) / 75 - (tracks[0].StartLba + 150) / 75;
            uint id = (uint)(((sum % 0xFF) << 24) | (length << 8) | (uint)tracks.Count);
            return id.ToString("x8");
        }
    }

    public class SessionInfo
    {
        internal int SessionCount;
    }
}
