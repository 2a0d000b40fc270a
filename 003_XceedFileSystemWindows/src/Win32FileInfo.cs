using System.IO;
using Microsoft.Win32.SafeHandles;
using Xceed.FileSystem.IO;
using Xceed.Utils.Win32;

namespace Xceed.FileSystem.Windows
{
  internal class Win32FileInfo : Win32FileSystemInfo, IFileInfo
  {
    public Win32FileInfo(string path)
      : base(path)
    {
    }

    internal Win32FileInfo(string path, Win32FileAttributeData data)
      : base(path, data)
    {
    }

    public string DirectoryName
    {
      get
      {
        return Win32Path.GetDirectoryName(FullPath);
      }
    }

    public IDirectoryInfo Directory
    {
      get
      {
        string dirName = DirectoryName;
        if (dirName == null)
          return null;

        return new Win32DirectoryInfo(dirName);
      }
    }

    public override bool Exists
    {
      get
      {
        // A directory at this path does not count as an existing file.
        return base.Exists && HasDirectoryAttribute == false;
      }
    }

    public long Length
    {
      get
      {
        return Data.FileSize;
      }

    }

    public override string Name
    {
      get
      {
        return Win32Path.GetFileName(FullPath);
      }
    }

    public void MoveTo(string destFileName)
    {
      // CopyAllowed lets a move to another volume go ahead as a copy followed by a delete.
      MoveTo(destFileName, MoveFileFlags.CopyAllowed);
    }

    public void Delete()
    {
      // Deleting a file that does not exist is silently ignored.
      Win32FileApi.DeleteFileIfExist(LongPath);
    }

    public FileStream Create()
    {
      SafeFileHandle handle = Win32FileApi.CreateFile(LongPath, FileAccess.ReadWrite, FileShare.None, FileMode.Create);
      return new Win32FileStream(handle, FileAccess.ReadWrite);
    }

    public FileStream Open(FileMode mode, FileAccess access, FileShare share)
    {
      SafeFileHandle handle = Win32FileApi.CreateFile(LongPath, access, share, mode);
      return new Win32FileStream(handle, access);
    }

    public FileStream Open(FileMode mode, FileAccess access, FileShare share, int bufferSize, FileOptions fileOptions)
    {
      // FileOptions values map straight onto the native flag bits, so a plain cast is enough.
      ExtendedFileAttributes fileAttributesFlags = (ExtendedFileAttributes)fileOptions;

      /* Files are recalled from remote storage when they're accessed without specifying the OpenNoRecall flag.
       * To avoid causing storage pressure on the file system, this flag is used at all times, as the .NET
       * way of accessing files does.
       */
      fileAttributesFlags |= ExtendedFileAttributes.OpenNoRecall;

      SafeFileHandle handle = Win32FileApi.CreateFile(LongPath, (ExtendedFileAccess)access, share, mode, fileAttributesFlags);
      // FileStream has to know whether the handle was opened for overlapped I/O, or its reads and
      // writes will fail.
      bool isAsync = (fileAttributesFlags & ExtendedFileAttributes.Overlapped) == ExtendedFileAttributes.Overlapped;

      return new Win32FileStream(handle, access, bufferSize, isAsync);
    }

    protected override SafeFileHandle GetFileAttributeHandle()
    {
      // The handle is open only to set timestamps, so it asks for attribute access alone and shares
      // the file fully: another handle reading or writing the file meanwhile does not stop it.
      return Win32FileApi.CreateFile(LongPath,
                                     ExtendedFileAccess.ReadAttributes | ExtendedFileAccess.WriteAttributes,
                                     FileShare.ReadWrite | FileShare.Delete, FileMode.Open, ExtendedFileAttributes.Normal);

    }
  }
}
