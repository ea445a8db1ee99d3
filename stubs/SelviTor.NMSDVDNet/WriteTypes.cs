// Stand-in for the burning SDK: write status, write errors and the error detail objects that
// the image types report through their delegate members.
using System;

namespace SelviTor.NMSDVDNet
{
    public delegate void OnWriteStatusEventHandler(object sender, OnWriteStatusEventArgs e);
    public delegate void OnWriteErrorEventHandler(object sender, OnWriteErrorEventArgs e);
    public delegate void OnTrackFileWarningEventHandler(object sender, OnTrackFileWarningEventArgs e);

    public interface IWriteStatus
    {
        // The steps of a write in the order they are raised. The sample programs name them in
        // four schemes; the names at one step are aliases.
        enum eWriteStatusCode
        {
            eWriteStatusCodeWaiting = 1, WS_PREPARING_IMAGE = 1, WS_PREPARE_IMAGE = 1, writeStatus_PreparingImage = 1,
            eWriteStatusCodeCaching = 2, WS_TRACK_PREPARED = 2, WS_WRITING_IMAGE = 2, writeStatus_VerifyLeadinData = 2,
            eWriteStatusCodePreCache = 3, WS_TRACK_WRITE_COMPLETED = 3, WS_WRITING_TRACK = 3, writeStatus_VerifyFileData = 3,
            eWriteStatusCodeLeadIn = 4, WS_WRITE_LEADIN = 4, WS_WRITING_LEAD_IN = 4, writeStatus_WriteLeadinData = 4,
            eWriteStatusCodeWriting = 5, WS_LEADIN_WRITE_COMPLETED = 5, WS_WRITING_PREGAP = 5, writeStatus_WriteFileData = 5,
            eWriteStatusCodeLeadOut = 6, WS_WRITE_LEADOUT = 6, WS_WRITING_LEAD_OUT = 6, writeStatus_WriteLeadoutData = 6,
            eWriteStatusCodeUpdating = 7, WS_UPDATE_VOLUME = 7, WS_FIXUP_TOC = 7, writeStatus_CloseDisc = 7,
            eWriteStatusCodeSessionClose = 8, WS_CLOSE_TRACK = 8, writeStatus_CloseTrack = 8,
            eWriteStatusCodeCompleted = 9, WS_WRITE_COMPLETE = 9, writeStatus_WriteComplete = 9,
            eWriteStatusCodeCancelled = 10, WS_CANCELLED_BY_USER = 10, WS_WRITE_ABORTED = 10, writeStatus_WriteCanceled = 10,
            eWriteStatusCodeError = 11, WS_ERROR_COMPLETE = 11, WS_WRITE_ERROR = 11, writeStatus_WriteError = 11
        }

        eWriteStatusCode GetWriteStatusCode();
        int GetTrackProgress();
        int GetImageProgress();
        int GetCurrentTrack();
    }

    internal sealed class WriteStatus : IWriteStatus
    {
        readonly IWriteStatus.eWriteStatusCode _code;
        readonly int _track, _trackProgress, _imageProgress;

        internal WriteStatus(IWriteStatus.eWriteStatusCode code, int currentTrack, int trackProgress, int imageProgress)
        {
            _code = code;
            _track = currentTrack;
            _trackProgress = Math.Max(0, Math.Min(100, trackProgress));
            _imageProgress = Math.Max(0, Math.Min(100, imageProgress));
        }

        public IWriteStatus.eWriteStatusCode GetWriteStatusCode() { return _code; }
        public int GetTrackProgress() { return _trackProgress; }
        public int GetImageProgress() { return _imageProgress; }
        public int GetCurrentTrack() { return _track; }
    }

    public class OnWriteStatusEventArgs : EventArgs
    {
        public IWriteStatus status;
    }

    public class OnWriteErrorEventArgs : EventArgs
    {
        public IWriteError error;
        public uint imageID;
    }

    public class OnTrackFileWarningEventArgs : EventArgs
    {
        public IFileError error;
        /// <summary>Set by the handler to carry on past the warning.</summary>
        public bool ignoreWarning;
    }

    public interface IWriteError
    {
        enum eWriteErrorCode
        {
            kDeviceError = 1, eWriteDeviceError = 1, WE_DEVICE_ERROR = 1,
            kOutputFileError = 2, eWriteImageFileError = 2, WE_OUTPUT_FILE_ERROR = 2,
            kSourceFileError = 3, eWriteSourceFileError = 3, WE_SOURCE_FILE_ERROR = 3,
            kSystemError = 4, eWriteSystemError = 4, WE_SYSTEM_ERROR = 4
        }

        eWriteErrorCode GetWriteErrorCode();
        IDeviceError GetDeviceError();
        IFileError GetFileError();
        int GetSystemErrorCode();
        string GetErrorMsg();
    }

    public interface IDeviceError
    {
        int GetDeviceErrorCode();
        string GetErrorContextMsg();
        string GetSenseErrorMsg();
        string GetSenseString();
    }

    public interface IFileError
    {
        int GetFileErrorCode();
        string GetErrorMsg();
        string GetFileName();
    }

    internal sealed class DeviceError : IDeviceError
    {
        readonly int _code;
        readonly string _context, _sense, _senseString;

        internal DeviceError(int code, string context, string senseMsg, string senseString)
        {
            _code = code; _context = context; _sense = senseMsg; _senseString = senseString;
        }

        public int GetDeviceErrorCode() { return _code; }
        public string GetErrorContextMsg() { return _context; }
        public string GetSenseErrorMsg() { return _sense; }
        public string GetSenseString() { return _senseString; }
    }

    internal sealed class FileError : IFileError
    {
        readonly int _code;
        readonly string _msg, _file;

        internal FileError(int code, string msg, string file) { _code = code; _msg = msg; _file = file; }

        public int GetFileErrorCode() { return _code; }
        public string GetErrorMsg() { return _msg; }
        public string GetFileName() { return _file; }
    }

    internal sealed class WriteError : IWriteError
    {
        readonly IWriteError.eWriteErrorCode _code;
        readonly IDeviceError _device;
        readonly IFileError _file;
        readonly int _system;
        readonly string _msg;

        WriteError(IWriteError.eWriteErrorCode code, string msg, IDeviceError device, IFileError file, int system)
        {
            _code = code; _msg = msg; _device = device; _file = file; _system = system;
        }

        internal static WriteError Device(string context, string sense, int code = 0x30, string senseString = "05/30/00")
        {
            return new WriteError(IWriteError.eWriteErrorCode.kDeviceError, sense, new DeviceError(code, context, sense, senseString), null, 0);
        }

        internal static WriteError SourceFile(string file, string msg, int code = 2)
        {
            return new WriteError(IWriteError.eWriteErrorCode.kSourceFileError, msg, null, new FileError(code, msg, file), 0);
        }

        internal static WriteError OutputFile(string file, string msg, int code = 5)
        {
            return new WriteError(IWriteError.eWriteErrorCode.kOutputFileError, msg, null, new FileError(code, msg, file), 0);
        }

        internal static WriteError System(Exception ex)
        {
            return new WriteError(IWriteError.eWriteErrorCode.kSystemError, ex.Message, null, null, ex.HResult);
        }

        public IWriteError.eWriteErrorCode GetWriteErrorCode() { return _code; }
        public IDeviceError GetDeviceError() { return _device; }
        public IFileError GetFileError() { return _file; }
        public int GetSystemErrorCode() { return _system; }
        public string GetErrorMsg() { return _msg; }
    }
}
