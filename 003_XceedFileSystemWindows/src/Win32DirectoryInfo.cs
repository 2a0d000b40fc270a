using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using Microsoft.Win32.SafeHandles;
using Xceed.FileSystem.IO;
using Xceed.Utils.Win32;

namespace Xceed.FileSystem.Windows
{
  internal class Win32DirectoryInfo : Win32FileSystemInfo, IDirectoryInfo
  {
    public Win32DirectoryInfo(string path)
      : base(path)
    {
    }

    internal Win32DirectoryInfo(string path, Win32FileAttributeData data)
      : base(path, data)
    {
    }

    public override bool Exists
    {
      get
      {
        // A file at this path does not count as an existing folder.
        return base.Exists && HasDirectoryAttribute;
      }
    }

    public override string Name
    {
      get
      {
        // A root has no last part, so its full path is its name.
        string name = Win32Path.GetFileName(FullPath.TrimEnd('\\', '/'));
        return name.Length == 0 ? FullPath : name;
      }
    }

    public void Create()
    {
      Win32FileApi.CreateDirectory(LongPath);
    }

    public void Delete()
    {
      Win32FileApi.RemoveDirectory(LongPath);
    }

    public void MoveTo(string destDirName)
    {
      // A folder cannot be moved to another volume, so no copy is allowed.
      MoveTo(destDirName, MoveFileFlags.None);
    }

    public IFileSystemInfo[] GetFileSystemInfos()
    {
      List<IFileSystemInfo> items = new List<IFileSystemInfo>();
      SafeFindHandle handle;
      Win32FindData? found;
      try
      {
        handle = Win32FileApi.FindFirstFile(Win32Path.Combine(LongPath, "*"), out found);
      }
      catch (Win32Exception e) when (e.NativeErrorCode == (int)NativeFileErrors.ERROR_FILE_NOT_FOUND)
      {
        // Nothing matched at all (a root has no "." or ".." entry).
        return items.ToArray();
      }

      using (handle)
      {
        for (; found != null; found = Win32FileApi.FindNextFile(handle))
        {
          Win32FindData entry = found.Value;
          if (entry.FileName == "." || entry.FileName == "..")
            continue;

          string path = Win32Path.Combine(FullPath, entry.FileName);
          if ((entry.Data.FileAttributes & FileAttributes.Directory) != 0)
            items.Add(new Win32DirectoryInfo(path, entry.Data));
          else
            items.Add(new Win32FileInfo(path, entry.Data));
        }
      }

      return items.ToArray();
    }

    protected override SafeFileHandle GetFileAttributeHandle()
    {
      // Only BackupSemantics lets a folder be opened.
      return Win32FileApi.CreateFile(LongPath, ExtendedFileAccess.ReadAttributes | ExtendedFileAccess.WriteAttributes,
                                     FileShare.ReadWrite | FileShare.Delete, FileMode.Open, ExtendedFileAttributes.BackupSemantics);
    }
  }
}
