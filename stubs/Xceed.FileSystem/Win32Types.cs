// Stand-in for Xceed.Utils.Win32: the enums, structures, delegates and helpers 003 uses with Kernel32.
using System;
using System.Collections.Generic;
using System.IO;
using Microsoft.Win32.SafeHandles;

namespace Xceed.Utils.Win32
{
  [Flags]
  public enum ExtendedFileAccess { ReadData = 1, WriteData = 2, ReadAttributes = 0x80, WriteAttributes = 0x100 }

  // The values are the native flag bits, which the FileOptions values share.
  [Flags]
  public enum ExtendedFileAttributes : uint { Normal = 0x80, OpenNoRecall = 0x100000, BackupSemantics = 0x2000000, Overlapped = 0x40000000 }

  [Flags]
  public enum MoveFileFlags { None = 0, CopyAllowed = 2, WriteThrough = 8 }

  [Flags]
  public enum CopyFileFlags { None = 0, FailIfExists = 1 }

  public enum CopyProgressResult { Continue = 0, Cancel = 1 }

  public enum CopyProgressCallbackReason { ChunkFinished = 0, StreamSwitch = 1 }

  public enum NativeFileErrors { ERROR_FILE_NOT_FOUND = 2, ERROR_PATH_NOT_FOUND = 3, ERROR_NO_MORE_FILES = 18 }

  public enum GET_FILEEX_INFO_LEVELS { GetFileExInfoStandard = 0 }

  public delegate CopyProgressResult CopyProgressRoutine(long totalFileSize, long totalBytesTransferred, long streamSize, long streamBytesTransferred,
                                                         uint dwStreamNumber, CopyProgressCallbackReason dwCallbackReason,
                                                         IntPtr hSourceFile, IntPtr hDestinationFile, IntPtr lpData);

  public delegate bool CopyFileCallback(long totalBytes, long transferredBytes, object userObject);

  // Never marshalled here: the times are FILETIME values and the size is one 64-bit number.
  public struct WIN32_FILE_ATTRIBUTE_DATA
  {
    public FileAttributes dwFileAttributes;
    public long ftCreationTime, ftLastAccessTime, ftLastWriteTime, nFileSize;
  }

  /// <summary>
  /// Unlike the native WIN32_FIND_DATA, the attributes, times and size sit in a nested Data and
  /// there is no short 8.3 name.
  /// </summary>
  public struct WIN32_FIND_DATA
  {
    public WIN32_FILE_ATTRIBUTE_DATA Data;
    public string cFileName;
  }

  // Times are UTC.
  public struct Win32FileAttributeData
  {
    public FileAttributes FileAttributes;
    public DateTime CreationTime, LastAccessTime, LastWriteTime;
    public long FileSize;
  }

  public struct Win32FindData
  {
    public string FileName;
    public Win32FileAttributeData Data;
  }

  public static class ConvertionUtils
  {
    public static Win32FileAttributeData Convert(WIN32_FILE_ATTRIBUTE_DATA data)
    {
      return new Win32FileAttributeData
      {
        FileAttributes = data.dwFileAttributes,
        CreationTime = DateTime.FromFileTimeUtc(data.ftCreationTime),
        LastAccessTime = DateTime.FromFileTimeUtc(data.ftLastAccessTime),
        LastWriteTime = DateTime.FromFileTimeUtc(data.ftLastWriteTime),
        FileSize = data.nFileSize
      };
    }

    public static Win32FindData Convert(WIN32_FIND_DATA data)
    {
      return new Win32FindData { FileName = data.cFileName, Data = Convert(data.Data) };
    }
  }

  /// <summary>A search started by Kernel32.FindFirstFile: the paths still to report.</summary>
  public sealed class SafeFindHandle : SafeHandleZeroOrMinusOneIsInvalid
  {
    internal SafeFindHandle(IEnumerator<string> entries)
      : base(true)
    {
      Entries = entries;
      // This is no OS handle: 1 marks a search that has entries, and -1 makes IsInvalid true when
      // entries is null. ReleaseHandle below closes nothing, unlike FindClose on a real find
      // handle.
      SetHandle(new IntPtr(entries == null ? -1 : 1));
    }

    internal IEnumerator<string> Entries;

    protected override bool ReleaseHandle()
    {
      Entries = null;
      return true;
    }
  }
}
