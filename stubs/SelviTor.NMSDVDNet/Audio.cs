// Stand-in for the burning SDK: audio CD images. A track is decoded when it is inserted (WAV read
// directly, MP3 through NuGet NLayer; WMA and OGG have no decoder here and are refused) into
// 44.1 kHz 16-bit stereo PCM kept in a temp file, so its size is known: PCM bytes / 2352, rounded
// up (75 blocks a second). A write runs on a worker thread, reports through the delegate members
// and puts the tracks on the virtual recorder (Recorder.cs) as the audio tracks of one new session.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using NLayer;

namespace SelviTor.NMSDVDNet
{
    /// <summary>A CD length or address in minutes:seconds:frames, 75 frames (blocks) a second.</summary>
    public class MSF
    {
        uint _blocks;

        public void Set(uint blocks) { _blocks = blocks; }

        public uint GetLBA() { return _blocks; }

        /// <summary>"mm:ss:ff", e.g. 18000 blocks gives "04:00:00".</summary>
        public string GetMSFString()
        {
            return string.Format(CultureInfo.InvariantCulture, "{0:00}:{1:00}:{2:00}", _blocks / 4500, _blocks / 75 % 60, _blocks % 75);
        }
    }

    public interface IAudioCDImage
    {
        enum eAudioFileType { eFileTypeWAV = 0, eAudioFileTypeMP3 = 1, eAudioFileTypeWMA = 2, eAudioFileTypeOGG = 3 }

        enum eAudioWriteMode { eWriteModeDAO = 0, eWriteModeTAO = 1 }

        OnWriteStatusEventHandler OnWriteStatusEvent { get; set; }
        OnWriteErrorEventHandler OnWriteErrorEvent { get; set; }
        OnTrackFileWarningEventHandler OnTrackFileWarningEvent { get; set; }

        uint ImageID { get; set; }
        uint WriteSpeed { get; set; }
        bool CacheMode { get; set; }
        bool TestMode { get; set; }
        bool BufferProtect { get; set; }
        eAudioWriteMode AudioWriteMode { get; set; }

        uint GetImageSizeBlocks();
        short GetTrackCount();
        eAudioFileType GetTrackAudioFileType(short track);
        uint GetTrackSizeBlocks(short track);
        string GetTrackFileName(short track);
        /// <summary>Decodes the file and inserts it at the 1-based position (past the end appends). False when it cannot be decoded.</summary>
        bool InsertTrack(string path, short position);
        /// <summary>Removes a track by its 1-based number, like the other track calls.</summary>
        bool RemoveTrack(int track);
        void ClearTracks();
        /// <summary>Starts the write; false when it cannot start. Progress and the result follow as status events.</summary>
        bool WriteDisc(IDevice device);
        void CancelWrite();
    }

    internal sealed class AudioTrack
    {
        public string Source;
        public IAudioCDImage.eAudioFileType Type;
        public string PcmFile;
        public uint Blocks;
    }

    /// <summary>Turns WAV and MP3 files into 44.1 kHz 16-bit stereo PCM temp files.</summary>
    internal static class AudioDecoder
    {
        const int CDRate = 44100;
        static readonly HashSet<string> TempFiles = new HashSet<string>();

        static AudioDecoder()
        {
            AppDomain.CurrentDomain.ProcessExit += (s, e) => { lock (TempFiles) foreach (string f in TempFiles.ToList()) Delete(f); };
        }

        public static void Delete(string file)
        {
            lock (TempFiles) TempFiles.Remove(file);
            try { File.Delete(file); } catch (IOException) { } catch (UnauthorizedAccessException) { }
        }

        /// <summary>The decoded track, or null when the file is not audio this engine can decode.</summary>
        public static AudioTrack Decode(string path)
        {
            var head = new byte[12];
            int n;
            using (var s = File.OpenRead(path))
                n = s.Read(head, 0, head.Length);
            string ext = Path.GetExtension(path).ToLowerInvariant();
            bool asf = n >= 4 && head[0] == 0x30 && head[1] == 0x26 && head[2] == 0xB2 && head[3] == 0x75;
            if (asf || Encoding.ASCII.GetString(head, 0, Math.Min(n, 4)) == "OggS" || ext == ".wma" || ext == ".ogg")
                return null;
            bool wav = n == 12 && Encoding.ASCII.GetString(head, 0, 4) == "RIFF" && Encoding.ASCII.GetString(head, 8, 4) == "WAVE";
            if (!wav && ext == ".wav")
                return null;

            string pcm = Path.Combine(Path.GetTempPath(), "nmsdvd-audio-" + Guid.NewGuid().ToString("N") + ".pcm");
            lock (TempFiles) TempFiles.Add(pcm);
            try
            {
                long frames;
                using (var output = new PcmWriter(pcm))
                {
                    if (wav)
                        ReadWav(path, output);
                    else
                        ReadMp3(path, output);
                    frames = output.Frames;
                }
                if (frames == 0)
                    throw new InvalidDataException("No audio in " + path);
                long bytes = frames * 4;
                return new AudioTrack
                {
                    Source = path, PcmFile = pcm, Blocks = (uint)((bytes + Recorder.AudioBlockSize - 1) / Recorder.AudioBlockSize),
                    Type = wav ? IAudioCDImage.eAudioFileType.eFileTypeWAV : IAudioCDImage.eAudioFileType.eAudioFileTypeMP3
                };
            }
            catch (Exception)
            {
                Delete(pcm);
                return null;
            }
        }

        /// <summary>RIFF WAVE: PCM 8/16/24/32-bit or 32-bit float, any channel count and rate.</summary>
        static void ReadWav(string path, PcmWriter output)
        {
            using (var r = new BinaryReader(File.OpenRead(path)))
            {
                Stream s = r.BaseStream;
                s.Position = 12;
                int format = 0, channels = 0, rate = 0, bits = 0;
                while (s.Position + 8 <= s.Length)
                {
                    string id = Encoding.ASCII.GetString(r.ReadBytes(4));
                    long size = r.ReadUInt32();
                    long next = s.Position + size + (size & 1);
                    if (id == "fmt ")
                    {
                        format = r.ReadUInt16(); channels = r.ReadUInt16(); rate = r.ReadInt32();
                        r.ReadInt32(); r.ReadUInt16(); bits = r.ReadUInt16();
                        if (format == 0xFFFE && size >= 40)
                        {
                            r.ReadBytes(8);
                            format = r.ReadUInt16(); // the sub-format GUID starts with the format tag
                        }
                    }
                    else if (id == "data")
                    {
                        bool pcm = format == 1 && (bits == 8 || bits == 16 || bits == 24 || bits == 32);
                        bool flt = format == 3 && bits == 32;
                        if (!(pcm || flt) || channels < 1 || rate < 1000 || rate > 384000)
                            throw new InvalidDataException("Unsupported WAV format");
                        output.SourceRate = rate;
                        int width = bits / 8, frame = width * channels;
                        long left = Math.Min(size, s.Length - s.Position) / frame;
                        var buf = new byte[frame * 4096];
                        while (left > 0)
                        {
                            int want = (int)Math.Min(left, 4096), got = 0;
                            while (got < want * frame)
                            {
                                int k = s.Read(buf, got, want * frame - got);
                                if (k <= 0) break;
                                got += k;
                            }
                            int count = got / frame;
                            for (int i = 0; i < count; i++)
                            {
                                int at = i * frame;
                                float left0 = Sample(buf, at, width, flt);
                                output.Push(left0, channels > 1 ? Sample(buf, at + width, width, flt) : left0);
                            }
                            if (count < want) break;
                            left -= count;
                        }
                        return;
                    }
                    s.Position = next;
                }
                throw new InvalidDataException("No audio data");
            }
        }

        static float Sample(byte[] b, int at, int width, bool flt)
        {
            switch (width)
            {
                case 1: return (b[at] - 128) / 128f;
                case 2: return BitConverter.ToInt16(b, at) / 32768f;
                case 3: return ((b[at] << 8 | b[at + 1] << 16 | b[at + 2] << 24) >> 8) / 8388608f;
                default: return flt ? BitConverter.ToSingle(b, at) : BitConverter.ToInt32(b, at) / 2147483648f;
            }
        }

        static readonly int[][] Kbps =
        {
            new[] { 32, 64, 96, 128, 160, 192, 224, 256, 288, 320, 352, 384, 416, 448 }, // MPEG-1 layer I
            new[] { 32, 48, 56, 64, 80, 96, 112, 128, 160, 192, 224, 256, 320, 384 },    // MPEG-1 layer II
            new[] { 32, 40, 48, 56, 64, 80, 96, 112, 128, 160, 192, 224, 256, 320 },     // MPEG-1 layer III
            new[] { 32, 48, 56, 64, 80, 96, 112, 128, 144, 160, 176, 192, 224, 256 },   // MPEG-2/2.5 layer I
            new[] { 8, 16, 24, 32, 40, 48, 56, 64, 80, 96, 112, 128, 144, 160 }         // MPEG-2/2.5 layers II, III
        };

        /// <summary>The length of the MPEG audio frame whose header starts at b[at], or 0 when it is no header.</summary>
        static int FrameLength(byte[] b, int at)
        {
            if (at + 4 > b.Length || b[at] != 0xFF || (b[at + 1] & 0xE0) != 0xE0)
                return 0;
            int version = b[at + 1] >> 3 & 3, layer = 4 - (b[at + 1] >> 1 & 3), rate = b[at + 2] >> 4, sr = b[at + 2] >> 2 & 3, pad = b[at + 2] >> 1 & 1;
            if (version == 1 || layer == 4 || rate == 0 || rate == 15 || sr == 3)
                return 0;
            int hz = new[] { 44100, 48000, 32000 }[sr] >> (version == 3 ? 0 : version == 2 ? 1 : 2);
            int bps = Kbps[version == 3 ? layer - 1 : layer == 1 ? 3 : 4][rate - 1] * 1000;
            if (layer == 1)
                return (12 * bps / hz + pad) * 4;
            return (layer == 3 && version != 3 ? 72 : 144) * bps / hz + pad;
        }

        /// <summary>True when the file holds MPEG audio: past any ID3v2 tag, three frame headers that chain.</summary>
        static bool LooksLikeMpeg(string path)
        {
            byte[] b;
            using (var s = File.OpenRead(path))
            {
                long start = 0;
                var id3 = new byte[10];
                if (s.Read(id3, 0, 10) == 10 && id3[0] == 'I' && id3[1] == 'D' && id3[2] == '3')
                    start = 10 + (id3[6] << 21 | id3[7] << 14 | id3[8] << 7 | id3[9]) + ((id3[5] & 0x10) != 0 ? 10 : 0);
                s.Position = Math.Min(start, s.Length);
                b = new byte[(int)Math.Min(s.Length - s.Position, 256 * 1024)];
                s.Read(b, 0, b.Length);
            }
            for (int at = 0; at + 4 <= b.Length && at < 128 * 1024; at++)
            {
                int frames = 0, pos = at, len;
                while (frames < 3 && (len = FrameLength(b, pos)) > 0)
                {
                    frames++;
                    pos += len;
                }
                if (frames == 3 || frames > 0 && pos >= b.Length - 128 && pos <= b.Length)
                    return true;
            }
            return false;
        }

        static void ReadMp3(string path, PcmWriter output)
        {
            if (!LooksLikeMpeg(path))
                throw new InvalidDataException("Not an MPEG audio file");
            using (var mp3 = new MpegFile(path))
            {
                int ch = mp3.Channels;
                if (mp3.SampleRate <= 0 || ch < 1 || ch > 2)
                    throw new InvalidDataException("Not an MPEG audio file");
                output.SourceRate = mp3.SampleRate;
                var buf = new float[1152 * 2 * 4];
                int got;
                while ((got = mp3.ReadSamples(buf, 0, buf.Length)) > 0)
                    for (int i = 0; i + ch - 1 < got; i += ch)
                        output.Push(buf[i], buf[i + ch - 1]);
            }
        }

        /// <summary>Writes stereo frames as 16-bit little-endian at 44.1 kHz, resampling linearly.</summary>
        sealed class PcmWriter : IDisposable
        {
            readonly FileStream _out;
            readonly byte[] _buf = new byte[4 * 8192];
            int _used, _rate = CDRate;
            long _in, _frames;
            float _prevL, _prevR;

            public PcmWriter(string file) { _out = new FileStream(file, FileMode.Create, FileAccess.Write); }

            public int SourceRate { set { _rate = value; } }
            public long Frames { get { return _frames; } }

            /// <summary>Output frame k sits at source position k * rate / 44100; each input frame emits those up to it.</summary>
            public void Push(float l, float r)
            {
                while (_frames * _rate <= _in * CDRate)
                {
                    double f = _in == 0 ? 1 : (_frames * _rate - (_in - 1) * CDRate) / (double)CDRate;
                    Put(_prevL + (l - _prevL) * f);
                    Put(_prevR + (r - _prevR) * f);
                    _frames++;
                }
                _prevL = l;
                _prevR = r;
                _in++;
            }

            void Put(double v)
            {
                int s = (int)Math.Round(v * 32768);
                s = Math.Max(short.MinValue, Math.Min(short.MaxValue, s));
                _buf[_used++] = (byte)s;
                _buf[_used++] = (byte)(s >> 8);
                if (_used == _buf.Length)
                    Flush();
            }

            void Flush() { _out.Write(_buf, 0, _used); _used = 0; }

            public void Dispose() { Flush(); _out.Dispose(); }
        }
    }

    internal sealed class AudioCDImage : IAudioCDImage
    {
        readonly List<AudioTrack> _tracks = new List<AudioTrack>();
        volatile bool _writing, _cancel;

        public OnWriteStatusEventHandler OnWriteStatusEvent { get; set; }
        public OnWriteErrorEventHandler OnWriteErrorEvent { get; set; }
        public OnTrackFileWarningEventHandler OnTrackFileWarningEvent { get; set; }

        public uint ImageID { get; set; }
        /// <summary>
        /// This stub only stores WriteSpeed, BufferProtect and AudioWriteMode, and Run never reads
        /// them. A write therefore goes the same at any speed, with or without buffer protection,
        /// and in DAO or TAO mode, unlike a recorder that applies these settings to the drive.
        /// </summary>
        public uint WriteSpeed { get; set; }
        public bool CacheMode { get; set; }
        public bool TestMode { get; set; }
        public bool BufferProtect { get; set; }
        public IAudioCDImage.eAudioWriteMode AudioWriteMode { get; set; }

        AudioTrack Track(short number)
        {
            lock (_tracks) return number >= 1 && number <= _tracks.Count ? _tracks[number - 1] : null;
        }

        public uint GetImageSizeBlocks() { lock (_tracks) return (uint)_tracks.Sum(t => (long)t.Blocks); }
        public short GetTrackCount() { lock (_tracks) return (short)_tracks.Count; }
        public IAudioCDImage.eAudioFileType GetTrackAudioFileType(short track) { AudioTrack t = Track(track); return t == null ? default : t.Type; }
        public uint GetTrackSizeBlocks(short track) { AudioTrack t = Track(track); return t == null ? 0 : t.Blocks; }
        public string GetTrackFileName(short track) { AudioTrack t = Track(track); return t == null ? "" : t.Source; }

        public bool InsertTrack(string path, short position)
        {
            if (_writing || string.IsNullOrEmpty(path) || !File.Exists(path) || GetTrackCount() >= 99)
                return false;
            AudioTrack track = AudioDecoder.Decode(path);
            if (track == null)
                return false;
            lock (_tracks) _tracks.Insert(Math.Max(0, Math.Min(_tracks.Count, position - 1)), track);
            return true;
        }

        public bool RemoveTrack(int track)
        {
            AudioTrack t;
            lock (_tracks)
            {
                if (_writing || track < 1 || track > _tracks.Count)
                    return false;
                t = _tracks[track - 1];
                _tracks.RemoveAt(track - 1);
            }
            AudioDecoder.Delete(t.PcmFile);
            return true;
        }

        public void ClearTracks()
        {
            AudioTrack[] all;
            lock (_tracks)
            {
                if (_writing)
                    return;
                all = _tracks.ToArray();
                _tracks.Clear();
            }
            foreach (AudioTrack t in all)
                AudioDecoder.Delete(t.PcmFile);
        }

        /// <summary>
        /// Starts the write on a worker thread. False (and no events) when the recorder is busy or
        /// not a writer, the disc is not a blank open CD, the image is empty or larger than the disc.
        /// </summary>
        public bool WriteDisc(IDevice device)
        {
            var dev = device as Device;
            if (dev == null || dev.Busy || _writing)
                return false;
            Recorder rec = dev.Recorder;
            rec.Reload();
            bool cd = rec.Media <= IDiscInfo.eMediaType.CDRW || rec.Media >= IDiscInfo.eMediaType.MEDIA_DDCD_RW_CAV;
            AudioTrack[] tracks;
            lock (_tracks) tracks = _tracks.ToArray();
            if (!rec.Writer || !cd || !rec.IsOpen || rec.Tracks.Count > 0 || tracks.Length == 0 || GetImageSizeBlocks() > rec.FreeBlocks)
                return false;
            dev.Busy = true;
            _writing = true;
            _cancel = false;
            var started = new ManualResetEventSlim();
            new Thread(() => { started.Wait(); Run(dev, tracks); }) { IsBackground = true, Name = "Audio CD write" }.Start();
            started.Set();
            return true;
        }

        public void CancelWrite() { _cancel = true; }

        sealed class WriteCancelled : Exception { }

        sealed class WriteFailed : Exception
        {
            public readonly IWriteError Error;
            public WriteFailed(IWriteError error) { Error = error; }
        }

        void Run(Device dev, AudioTrack[] tracks)
        {
            Thread.Sleep(20); // the starting call has returned by now
            Recorder rec = dev.Recorder;
            int n = tracks.Length;
            long total = Math.Max(1, tracks.Sum(t => (long)t.Blocks)), done = 0;
            try
            {
                Step(IWriteStatus.eWriteStatusCode.eWriteStatusCodeWaiting, 0, 0, 0);
                for (int i = 0; CacheMode && i < n; i++)
                {
                    CheckSource(tracks[i]);
                    Step(IWriteStatus.eWriteStatusCode.eWriteStatusCodePreCache, i + 1, 0, Pct(done, total));
                    Step(IWriteStatus.eWriteStatusCode.eWriteStatusCodeCaching, i + 1, 50, Pct(done + tracks[i].Blocks / 2, total));
                    done += tracks[i].Blocks;
                    Step(IWriteStatus.eWriteStatusCode.eWriteStatusCodeCaching, i + 1, 100, Pct(done, total));
                }
                CheckMedium(rec);
                Step(IWriteStatus.eWriteStatusCode.eWriteStatusCodeLeadIn, 1, 0, 0);
                done = 0;
                for (int i = 0; i < n; i++)
                {
                    if (!CacheMode)
                        CheckSource(tracks[i]);
                    if (!File.Exists(tracks[i].PcmFile))
                        throw new WriteFailed(WriteError.SourceFile(tracks[i].Source, "The decoded audio of this track is gone."));
                    // No audio data is read or sent here. The PCM file is only checked to exist,
                    // then the track gets Writing statuses at 25, 50, 75 and 100 percent. The
                    // files reach the virtual recorder only through AddSession after the lead-out,
                    // and only when TestMode is off.
                    for (int p = 25; p <= 100; p += 25)
                        Step(IWriteStatus.eWriteStatusCode.eWriteStatusCodeWriting, i + 1, p, Pct(done + tracks[i].Blocks * p / 100, total));
                    done += tracks[i].Blocks;
                }
                Step(IWriteStatus.eWriteStatusCode.eWriteStatusCodeLeadOut, n, 100, 100);
                if (!TestMode)
                {
                    // Both modes close the disc: an audio CD is finalized so players can read it.
                    CheckMedium(rec);
                    rec.AddSession(tracks.Select(t => new KeyValuePair<bool, string>(true, t.PcmFile)).ToList(), true);
                }
                Raise(IWriteStatus.eWriteStatusCode.eWriteStatusCodeUpdating, n, 100, 100);
                Raise(IWriteStatus.eWriteStatusCode.eWriteStatusCodeSessionClose, n, 100, 100);
            }
            catch (WriteCancelled)
            {
                Finish(dev, IWriteStatus.eWriteStatusCode.eWriteStatusCodeCancelled, 0, 0, 0);
                return;
            }
            catch (WriteFailed f)
            {
                Fail(dev, f.Error);
                return;
            }
            catch (Exception ex)
            {
                Fail(dev, WriteError.System(ex));
                return;
            }
            Finish(dev, IWriteStatus.eWriteStatusCode.eWriteStatusCodeCompleted, n, 100, 100);
        }

        static int Pct(long part, long whole) { return (int)Math.Min(100, part * 100 / whole); }

        /// <summary>The disc must still be the blank open CD the write started on.</summary>
        static void CheckMedium(Recorder rec)
        {
            rec.Reload();
            if (!rec.HasDisc)
                throw new WriteFailed(WriteError.Device("Write Disc", "Medium not present", 0x3A, "02/3A/00"));
            if (!rec.IsOpen || rec.Tracks.Count > 0)
                throw new WriteFailed(WriteError.Device("Write Disc", "Incompatible medium installed"));
        }

        /// <summary>A vanished source file is a warning; the write goes on (from the decoded audio) only if the handler ignores it.</summary>
        void CheckSource(AudioTrack t)
        {
            if (File.Exists(t.Source))
                return;
            const string msg = "The source file could not be found.";
            var e = new OnTrackFileWarningEventArgs { error = new FileError(2, msg, t.Source) };
            OnTrackFileWarningEvent?.Invoke(this, e);
            if (!e.ignoreWarning)
                throw new WriteFailed(WriteError.SourceFile(t.Source, msg));
        }

        void Step(IWriteStatus.eWriteStatusCode code, int track, int trackProgress, int imageProgress)
        {
            if (_cancel)
                throw new WriteCancelled();
            Raise(code, track, trackProgress, imageProgress);
            // In this stub, progress is paced by this fixed 15 ms pause after each status rather
            // than by data reaching a drive. How long a write takes depends on the number of
            // tracks and on CacheMode, not on how much audio the tracks hold.
            Thread.Sleep(15);
        }

        void Raise(IWriteStatus.eWriteStatusCode code, int track, int trackProgress, int imageProgress)
        {
            OnWriteStatusEvent?.Invoke(this, new OnWriteStatusEventArgs { status = new WriteStatus(code, track, trackProgress, imageProgress) });
        }

        void Fail(Device dev, IWriteError error)
        {
            try
            {
                OnWriteErrorEvent?.Invoke(this, new OnWriteErrorEventArgs { error = error, imageID = ImageID });
            }
            finally
            {
                Finish(dev, IWriteStatus.eWriteStatusCode.eWriteStatusCodeError, 0, 0, 0);
            }
        }

        /// <summary>Frees the recorder, then raises the one terminal status.</summary>
        void Finish(Device dev, IWriteStatus.eWriteStatusCode code, int track, int trackProgress, int imageProgress)
        {
            dev.Busy = false;
            _writing = false;
            Raise(code, track, trackProgress, imageProgress);
        }
    }
}
