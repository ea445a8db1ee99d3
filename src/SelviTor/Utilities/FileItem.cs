/*
 * Holds the description of one file as a mutable record: two paths, a timestamp, a byte count and
 * an optional IDataItem link, each exposed through a plain get/set property with no validation.
 */
using System;
using SelviTor.NMSDVDNet;

namespace SelviTor.Utilities
{
    public class FileItem
    {
        private string _sImageFilePath;
        private string _sSourceFilePath;
        private DateTime _ftFileTime;
        private long _fileSize;

        private IDataItem _dataItem;

        /// <summary>
        /// Leaves both paths and DataItem null, FileTime at default(DateTime) and FileSize at zero.
        /// </summary>
        public FileItem()
        {
        }

        public FileItem(string sImageFilePath, string sSourceFilePath, DateTime ftFileTime, long fileSize)
        {
            _sImageFilePath = sImageFilePath;
            _sSourceFilePath = sSourceFilePath;
            _ftFileTime = ftFileTime;
            _fileSize = fileSize;
            // The IDataItem link always starts empty here and can only be attached later through
            // the DataItem setter.
            _dataItem = null;
        }

        public string ImageFilePath 
        {
            get { return _sImageFilePath; }
            set { _sImageFilePath = value; }
        }

        public string SourceFilePath
        {
            get { return _sSourceFilePath; }
            set { _sSourceFilePath = value; }
        }

        public DateTime FileTime
        {
            get { return _ftFileTime; }
            set { _ftFileTime = value; }
        }

        /// <summary>
        /// Stored exactly as given; negative values are not rejected.
        /// </summary>
        public long FileSize
        {
            get { return _fileSize; }
            set { _fileSize = value; }
        }

        public IDataItem DataItem
        {
            get { return _dataItem; }
            set { _dataItem = value; }
        }
    }
}
