// Stand-in for the burning SDK: the file layout of a data image. A tree of items with image
// paths "\" (root), "\Docs" (folder) and "\Docs\a.txt" (file); its events are raised
// synchronously on the caller's thread through the owning image's delegate members.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using DiscUtils;

namespace SelviTor.NMSDVDNet
{
    public delegate void FileLayout_OnItemAddedEventHandler(object sender, FileLayout_DataItemEventArgs e);
    public delegate void FileLayout_OnItemEnumEventHandler(object sender, FileLayout_DataItemEventArgs e);
    public delegate void FileLayout_OnItemImagePathChangedEventHandler(object sender, FileLayout_DataItemEventArgs e);
    public delegate void FileLayout_OnItemRemovedEventHandler(object sender, FileLayout_DataItemEventArgs e);
    public delegate void FileLayout_OnItemRenamedEventHandler(object sender, FileLayout_DataItemEventArgs e);
    public delegate void FileLayout_OnItemReplaceFileEventHandler(object sender, FileLayout_ItemReplaceFileEventArgs e);
    public delegate void FileLayout_OnLayoutResetEventHandler(object sender, ImageIDEventArgs e);

    public class FileLayout_DataItemEventArgs : EventArgs
    {
        public IDataItem dataItem;
    }

    public class FileLayout_ItemReplaceFileEventArgs : EventArgs
    {
        /// <summary>The imported item that the new file would replace.</summary>
        public IDataItem dataItem;
        public string newSourcePath;
        /// <summary>Set by the handler: true replaces the imported file, false keeps it.</summary>
        public bool replace;
    }

    public class ImageIDEventArgs : EventArgs
    {
        public uint imageID;
    }

    public interface IDataItem
    {
        bool IsImported();
        bool IsFolder();
        string GetImagePath();
        string GetImageName();
        string GetSourceFilePath();
        DateTime GetFileTime();
        long GetFileSize();
        IDataItem GetParentFolder();
        string GetPreviousImagePath();
    }

    public interface IFileLayout
    {
        void ResetLayout();
        IDataItem AddItem(string sourcePath, string imagePath);
        IDataItem AddFolder(string sourceWildcard, string imagePath);
        bool RemoveItem(string imagePath);
        bool RenameFile(string imagePath, string newName);
        bool RenameFolder(string imagePath, string newName);
        void EnumerateItems(string imageFolderPath);
        int GetFileCount();
        int GetFolderCount();
    }

    /// <summary>The volume information of an image (GetVolumeInfo).</summary>
    public interface IVolumeInfo
    {
        string VolumeID { get; set; }
    }

    internal sealed class VolumeInfo : IVolumeInfo
    {
        public const string Default = "New Disc";
        string _id = Default;
        public string VolumeID { get { return _id; } set { _id = value ?? ""; } }
    }

    internal sealed class DataItem : IDataItem
    {
        internal string Name = "";
        internal DataItem Parent;
        internal bool Folder;
        internal readonly List<DataItem> Children = new List<DataItem>();
        /// <summary>File system path; for an imported item the disc track it came from.</summary>
        internal string Source = "";
        /// <summary>Path inside the imported track.</summary>
        internal string DiscPath;
        internal bool Imported;
        internal DateTime Time = DateTime.Now;
        internal long Size;
        internal string PreviousPath;

        public bool IsImported() { return Imported; }
        public bool IsFolder() { return Folder; }
        public string GetImagePath() { return Parent == null ? "\\" : (Parent.Parent == null ? "" : Parent.GetImagePath()) + "\\" + Name; }
        public string GetImageName() { return Name; }
        public string GetSourceFilePath() { return Source; }
        public DateTime GetFileTime() { return Time; }
        public long GetFileSize() { return Size; }
        public IDataItem GetParentFolder() { return Parent; }
        public string GetPreviousImagePath() { return PreviousPath ?? GetImagePath(); }

        internal DataItem Child(string name)
        {
            return Children.FirstOrDefault(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase));
        }

        internal IEnumerable<DataItem> Descendants()
        {
            foreach (DataItem c in Children.ToList())
            {
                yield return c;
                foreach (DataItem d in c.Descendants())
                    yield return d;
            }
        }
    }

    internal sealed class FileLayout : IFileLayout
    {
        readonly ImageBase _owner;
        internal readonly DataItem Root = new DataItem { Folder = true };

        internal FileLayout(ImageBase owner) { _owner = owner; }

        /// <summary>A source path in the local form: "\" and "/" are both accepted.</summary>
        internal static string Native(string path)
        {
            return (path ?? "").Replace('\\', Path.DirectorySeparatorChar).Replace('/', Path.DirectorySeparatorChar);
        }

        static string[] Split(string imagePath)
        {
            return (imagePath ?? "").Split(new[] { '\\' }, StringSplitOptions.RemoveEmptyEntries);
        }

        internal DataItem Find(string imagePath)
        {
            DataItem item = Root;
            foreach (string name in Split(imagePath))
                if ((item = item.Child(name)) == null)
                    return null;
            return item;
        }

        internal void Added(DataItem item) { _owner.FileLayout_OnItemAddedEvent?.Invoke(_owner, new FileLayout_DataItemEventArgs { dataItem = item }); }

        internal DataItem NewChild(DataItem parent, string name, bool folder, string source, DateTime time, long size)
        {
            var item = new DataItem { Name = name, Parent = parent, Folder = folder, Source = source ?? "", Time = time, Size = size };
            parent.Children.Add(item);
            Added(item);
            return item;
        }

        /// <summary>Walks to the folder, creating the missing ones (each raising OnItemAdded). Null if a file is in the way.</summary>
        internal DataItem EnsureFolder(IList<string> names, string source = null)
        {
            DataItem folder = Root;
            for (int i = 0; i < names.Count; i++)
            {
                DataItem next = folder.Child(names[i]);
                string from = i == names.Count - 1 ? source : null;
                if (next == null)
                    next = NewChild(folder, names[i], true, from, from != null ? Directory.GetLastWriteTime(from) : DateTime.Now, 0);
                else if (!next.Folder)
                    return null;
                folder = next;
            }
            return folder;
        }

        /// <summary>Adds or replaces one file; an imported file is replaced only if the replace handler agrees.</summary>
        internal DataItem AddFile(DataItem folder, string name, string source)
        {
            var info = new FileInfo(source);
            DataItem existing = folder.Child(name);
            if (existing != null)
            {
                if (existing.Folder)
                    return null;
                if (existing.Imported)
                {
                    var args = new FileLayout_ItemReplaceFileEventArgs { dataItem = existing, newSourcePath = source };
                    _owner.FileLayout_OnItemReplaceFileEnumEvent?.Invoke(_owner, args);
                    if (!args.replace)
                        return null;
                }
                existing.Imported = false;
                existing.DiscPath = null;
                existing.Source = source;
                existing.Size = info.Length;
                existing.Time = info.LastWriteTime;
                return existing;
            }
            return NewChild(folder, name, false, source, info.LastWriteTime, info.Length);
        }

        public IDataItem AddItem(string sourcePath, string imagePath)
        {
            string source = Native(sourcePath);
            string[] names = Split(imagePath);
            if (Directory.Exists(source))
                return AddFolder(sourcePath, imagePath);
            if (names.Length == 0 || !File.Exists(source))
                return null;
            DataItem folder = EnsureFolder(names.Take(names.Length - 1).ToList());
            return folder == null ? null : AddFile(folder, names[names.Length - 1], source);
        }

        public IDataItem AddFolder(string sourceWildcard, string imagePath)
        {
            string source = Native(sourceWildcard), pattern = "*";
            string last = Path.GetFileName(source);
            if (last.IndexOfAny(new[] { '*', '?' }) >= 0)
            {
                pattern = last == "*.*" ? "*" : last;
                source = source.Substring(0, source.Length - last.Length).TrimEnd(Path.DirectorySeparatorChar);
                if (source.Length == 0 || source.EndsWith(":"))
                    source += Path.DirectorySeparatorChar;
            }
            if (!Directory.Exists(source))
                return null;
            DataItem folder = EnsureFolder(Split(imagePath), source);
            if (folder != null)
                AddContents(folder, source, pattern);
            return folder;
        }

        void AddContents(DataItem folder, string dir, string pattern)
        {
            try
            {
                foreach (string file in Directory.GetFiles(dir, pattern).OrderBy(f => f, StringComparer.Ordinal))
                    AddFile(folder, Path.GetFileName(file), file);
                foreach (string sub in Directory.GetDirectories(dir).OrderBy(d => d, StringComparer.Ordinal))
                {
                    DataItem child = folder.Child(Path.GetFileName(sub)) ?? NewChild(folder, Path.GetFileName(sub), true, sub, Directory.GetLastWriteTime(sub), 0);
                    if (child.Folder)
                        AddContents(child, sub, pattern);
                }
            }
            catch (UnauthorizedAccessException) { }
            catch (IOException) { }
        }

        public bool RemoveItem(string imagePath)
        {
            DataItem item = Find(imagePath);
            if (item == null || item == Root)
                return false;
            item.Parent.Children.Remove(item);
            _owner.FileLayout_OnItemRemovedEvent?.Invoke(_owner, new FileLayout_DataItemEventArgs { dataItem = item });
            return true;
        }

        public bool RenameFile(string imagePath, string newName)
        {
            DataItem item = Find(imagePath);
            return item != null && !item.Folder && Rename(item, newName);
        }

        public bool RenameFolder(string imagePath, string newName)
        {
            DataItem item = Find(imagePath);
            return item != null && item.Folder && item != Root && Rename(item, newName);
        }

        bool Rename(DataItem item, string newName)
        {
            if (string.IsNullOrWhiteSpace(newName) || newName.IndexOfAny(new[] { '\\', '/' }) >= 0)
                return false;
            DataItem other = item.Parent.Child(newName);
            if (other != null && other != item)
                return false;
            var moved = new[] { item }.Concat(item.Descendants()).ToList();
            foreach (DataItem m in moved)
                m.PreviousPath = m.GetImagePath();
            item.Name = newName;
            _owner.FileLayout_OnItemRenamedEvent?.Invoke(_owner, new FileLayout_DataItemEventArgs { dataItem = item });
            foreach (DataItem m in moved)
                _owner.FileLayout_OnItemImagePathChangedEvent?.Invoke(_owner, new FileLayout_DataItemEventArgs { dataItem = m });
            return true;
        }

        public void EnumerateItems(string imageFolderPath)
        {
            DataItem folder = Find(imageFolderPath);
            if (folder == null || !folder.Folder)
                return;
            foreach (DataItem child in folder.Children.ToList())
                _owner.FileLayout_OnItemEnumEvent?.Invoke(_owner, new FileLayout_DataItemEventArgs { dataItem = child });
        }

        public int GetFileCount() { return Root.Descendants().Count(i => !i.Folder); }
        public int GetFolderCount() { return Root.Descendants().Count(i => i.Folder); }

        public void ResetLayout()
        {
            Root.Children.Clear();
            _owner.GetVolumeInfo().VolumeID = VolumeInfo.Default;
            _owner.FileLayout_OnLayoutResetEvent?.Invoke(_owner, new ImageIDEventArgs { imageID = _owner.ImageID });
        }

        /// <summary>Adds the folders and files of a disc track as imported items (OnItemAdded for each new one).</summary>
        internal void Import(DiscDirectoryInfo dir, DataItem folder, string track)
        {
            foreach (DiscFileInfo file in dir.GetFiles())
            {
                DataItem item = folder.Child(file.Name);
                if (item != null && (item.Folder || !item.Imported))
                    continue;
                if (item == null)
                    item = NewImported(folder, file.Name, false, track, file.FullName, file.LastWriteTimeUtc.ToLocalTime(), file.Length);
                else
                {
                    item.Source = track;
                    item.DiscPath = file.FullName;
                    item.Size = file.Length;
                    item.Time = file.LastWriteTimeUtc.ToLocalTime();
                }
            }
            foreach (DiscDirectoryInfo sub in dir.GetDirectories())
            {
                DataItem item = folder.Child(sub.Name);
                if (item == null)
                    item = NewImported(folder, sub.Name, true, track, sub.FullName, sub.LastWriteTimeUtc.ToLocalTime(), 0);
                if (item.Folder)
                    Import(sub, item, track);
            }
        }

        DataItem NewImported(DataItem folder, string name, bool isFolder, string track, string discPath, DateTime time, long size)
        {
            var item = new DataItem { Name = name, Parent = folder, Folder = isFolder, Source = track, DiscPath = discPath, Imported = true, Time = time, Size = size };
            folder.Children.Add(item);
            Added(item);
            return item;
        }
    }
}
