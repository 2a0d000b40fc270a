// Stand-in for Xceed.Utils.Win32.Kernel32: the kernel32 calls 003's Win32FileApi makes, done in
// managed code with System.IO. As with the native calls, a failure returns false, 0 or an invalid
// handle and sets the last Win32 error, which Win32FileApi reads with Marshal.GetLastWin32Error.
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Text;
using Microsoft.Win32.SafeHandles;

namespace Xceed.Utils.Win32
{
  public static class Kernel32
  {
    private const int ERROR_ACCESS_DENIED = 5;
    private const int ERROR_INVALID_HANDLE = 6;
    private const int ERROR_GEN_FAILURE = 31;
    private const int ERROR_INVALID_NAME = 123;
    private const int ERROR_DIR_NOT_EMPTY = 145;
    private const int ERROR_ALREADY_EXISTS = 183;

    private const FileOptions StreamOptions = FileOptions.WriteThrough | FileOptions.Asynchronous | FileOptions.RandomAccess |
                                              FileOptions.DeleteOnClose | FileOptions.SequentialScan | FileOptions.Encrypted;

    // Marshal's setter for the value GetLastWin32Error returns is internal in .NET Framework and Mono alike.
    private static readonly MethodInfo SetLastWin32Error = typeof(Marshal).GetMethod("SetLastWin32Error", BindingFlags.Static | BindingFlags.NonPublic);

    // The path each handle from CreateFile was opened on, for SetFileTime.
    private static readonly ConditionalWeakTable<SafeFileHandle, string> OpenPaths = new ConditionalWeakTable<SafeFileHandle, string>();

    public static bool CreateDirectory(string lpPathName, IntPtr lpSecurityAttributes)
    {
      string path = LocalPath(lpPathName);
      // Unlike Directory.CreateDirectory, the native call makes one level and refuses an existing name.
      if (File.Exists(path) || Directory.Exists(path))
        return Fail(ERROR_ALREADY_EXISTS);
      if (!Directory.Exists(Path.GetDirectoryName(path)))
        return Fail((int)NativeFileErrors.ERROR_PATH_NOT_FOUND);
      return Try(() => Directory.CreateDirectory(path));
    }

    public static bool RemoveDirectory(string lpPathName)
    {
      string path = LocalPath(lpPathName);
      if (Directory.Exists(path) && Directory.GetFileSystemEntries(path).Length > 0)
        return Fail(ERROR_DIR_NOT_EMPTY);
      return Try(() => Directory.Delete(path, false));
    }

    public static bool DeleteFile(string lpFileName)
    {
      string path = LocalPath(lpFileName);
      // File.Delete passes over a missing file and removes a read-only one; the native call fails on both.
      if (Directory.Exists(path))
        return Fail(ERROR_ACCESS_DENIED);
      if (!File.Exists(path))
        return Fail(MissingError(path));
      if ((File.GetAttributes(path) & FileAttributes.ReadOnly) != 0)
        return Fail(ERROR_ACCESS_DENIED);
      return Try(() => File.Delete(path));
    }

    public static bool GetFileAttributesEx(string lpFileName, GET_FILEEX_INFO_LEVELS fInfoLevelId, out WIN32_FILE_ATTRIBUTE_DATA lpFileInformation)
    {
      string path = LocalPath(lpFileName);
      FileSystemInfo info = Directory.Exists(path) ? new DirectoryInfo(path) : (FileSystemInfo)new FileInfo(path);
      lpFileInformation = new WIN32_FILE_ATTRIBUTE_DATA();
      if (!info.Exists)
        return Fail(MissingError(path));

      lpFileInformation = Describe(info);
      return true;
    }

    public static uint GetFullPathName(string lpFileName, uint nBufferLength, StringBuilder lpBuffer, StringBuilder lpFilePart)
    {
      string fullPath;
      try
      {
        fullPath = Path.GetFullPath(LocalPath(lpFileName));
        // Mono folds the leading pair of a UNC path into one "/"; the native call keeps "\\server\share".
        if (LocalPath(lpFileName).Replace('/', '\\').StartsWith(@"\\"))
          fullPath = @"\" + fullPath.Replace('/', '\\');
      }
      catch (Exception e)
      {
        Fail(ErrorOf(e));
        return 0;
      }

      // A buffer too small gets back the size needed, counting the closing null, as natively.
      if (fullPath.Length >= nBufferLength)
        return (uint)fullPath.Length + 1;

      lpBuffer.Clear().Append(fullPath);
      return (uint)fullPath.Length;
    }

    public static bool SetFileAttributes(string lpFileName, FileAttributes dwFileAttributes)
    {
      string path = LocalPath(lpFileName);
      return Try(() => File.SetAttributes(path, dwFileAttributes));
    }

    public static SafeFileHandle CreateFile(string lpFileName, ExtendedFileAccess dwDesiredAccess, FileShare dwShareMode, IntPtr lpSecurityAttributes,
                                            FileMode dwCreationDisposition, ExtendedFileAttributes dwFlagsAndAttributes, IntPtr hTemplateFile)
    {
      string path = LocalPath(lpFileName);
      SafeFileHandle handle;
      try
      {
        if ((dwFlagsAndAttributes & ExtendedFileAttributes.BackupSemantics) != 0 && Directory.Exists(path))
        {
          // A folder cannot be opened as a stream here; its handle only carries the path to SetFileTime.
          handle = new SafeFileHandle(new IntPtr(int.MaxValue), false);
        }
        else
        {
          bool read = (dwDesiredAccess & ExtendedFileAccess.ReadData) != 0;
          bool write = (dwDesiredAccess & ExtendedFileAccess.WriteData) != 0;
          FileAccess access = write ? (read ? FileAccess.ReadWrite : FileAccess.Write) : FileAccess.Read;
          FileStream stream = new FileStream(path, dwCreationDisposition, access, dwShareMode, 4096, (FileOptions)dwFlagsAndAttributes & StreamOptions);

          // The open file passes to an owning handle and the stream is dropped without closing it
          // (Mono's stream, not its SafeFileHandle, owns what it opens).
          handle = new SafeFileHandle(stream.SafeFileHandle.DangerousGetHandle(), true);
          stream.SafeFileHandle.SetHandleAsInvalid();
          GC.SuppressFinalize(stream);
        }
      }
      catch (Exception e)
      {
        Fail(ErrorOf(e));
        return new SafeFileHandle(new IntPtr(-1), false);
      }

      OpenPaths.Add(handle, path);
      return handle;
    }

    public static bool SetFileTime(SafeFileHandle hFile, ref long lpCreationTime, ref long lpLastAccessTime, ref long lpLastWriteTime)
    {
      string path;
      if (hFile.IsClosed || !OpenPaths.TryGetValue(hFile, out path))
        return Fail(ERROR_INVALID_HANDLE);

      // Zero leaves that time as it is. Linux keeps no settable creation time, so that one is left
      // as it is too (Mono's File.SetCreationTimeUtc would set the access time instead).
      long access = lpLastAccessTime, write = lpLastWriteTime;
      return Try(() =>
      {
        if (access != 0)
          File.SetLastAccessTimeUtc(path, DateTime.FromFileTimeUtc(access));
        if (write != 0)
          File.SetLastWriteTimeUtc(path, DateTime.FromFileTimeUtc(write));
      });
    }

    public static SafeFindHandle FindFirstFile(string lpFileName, out WIN32_FIND_DATA lpFindFileData)
    {
      string path = LocalPath(lpFileName);
      SafeFindHandle handle;
      try
      {
        // Unlike the native search, System.IO does not report "." and "..".
        IEnumerable<string> entries = Directory.GetFileSystemEntries(Path.GetDirectoryName(path), Path.GetFileName(path));
        handle = new SafeFindHandle(entries.GetEnumerator());
      }
      catch (Exception e)
      {
        lpFindFileData = new WIN32_FIND_DATA();
        Fail(ErrorOf(e));
        return new SafeFindHandle(null);
      }

      if (FindNextFile(handle, out lpFindFileData))
        return handle;

      handle.Dispose();
      Fail((int)NativeFileErrors.ERROR_FILE_NOT_FOUND);
      return new SafeFindHandle(null);
    }

    public static bool FindNextFile(SafeFindHandle hFindFile, out WIN32_FIND_DATA lpFindFileData)
    {
      lpFindFileData = new WIN32_FIND_DATA();
      if (hFindFile.IsInvalid || hFindFile.IsClosed)
        return Fail(ERROR_INVALID_HANDLE);
      if (!hFindFile.Entries.MoveNext())
        return Fail((int)NativeFileErrors.ERROR_NO_MORE_FILES);

      string path = hFindFile.Entries.Current;
      FileSystemInfo info = Directory.Exists(path) ? new DirectoryInfo(path) : (FileSystemInfo)new FileInfo(path);
      lpFindFileData.Data = Describe(info);
      lpFindFileData.cFileName = info.Name;
      return true;
    }

    public static bool FindClose(SafeFindHandle hFindFile)
    {
      if (hFindFile.IsInvalid || hFindFile.IsClosed)
        return Fail(ERROR_INVALID_HANDLE);

      hFindFile.Dispose();
      return true;
    }

    public static bool MoveFileWithProgress(string lpExistingFileName, string lpNewFileName, CopyProgressRoutine lpProgressRoutine, IntPtr lpData,
                                            MoveFileFlags dwFlags)
    {
      string source = LocalPath(lpExistingFileName);
      string target = LocalPath(lpNewFileName);
      // A rename reports no progress. Mono's File.Move copies across volumes by itself (CopyAllowed);
      // WriteThrough has no System.IO counterpart.
      if (File.Exists(target) || Directory.Exists(target))
        return Fail(ERROR_ALREADY_EXISTS);

      if (Directory.Exists(source))
        return Try(() => Directory.Move(source, target));
      return Try(() => File.Move(source, target));
    }

    public static bool CopyFileEx(string lpExistingFileName, string lpNewFileName, CopyProgressRoutine lpProgressRoutine, IntPtr lpData,
                                  ref int pbCancel, CopyFileFlags dwCopyFlags)
    {
      string source = LocalPath(lpExistingFileName);
      string target = LocalPath(lpNewFileName);
      // Win32FileApi passes no progress routine and never cancels.
      bool overwrite = (dwCopyFlags & CopyFileFlags.FailIfExists) == 0;
      return Try(() => File.Copy(source, target, overwrite));
    }

    /// <summary>Drops the \\?\ or \\?\UNC\ prefix that Win32Path puts before long paths.</summary>
    private static string LocalPath(string path)
    {
      if (path.StartsWith(@"\\?\UNC\"))
        return @"\\" + path.Substring(8);
      if (path.StartsWith(@"\\?\"))
        return path.Substring(4);
      return path;
    }

    private static WIN32_FILE_ATTRIBUTE_DATA Describe(FileSystemInfo info)
    {
      FileInfo file = info as FileInfo;
      return new WIN32_FILE_ATTRIBUTE_DATA
      {
        dwFileAttributes = info.Attributes,
        ftCreationTime = info.CreationTimeUtc.ToFileTimeUtc(),
        ftLastAccessTime = info.LastAccessTimeUtc.ToFileTimeUtc(),
        ftLastWriteTime = info.LastWriteTimeUtc.ToFileTimeUtc(),
        nFileSize = file != null ? file.Length : 0
      };
    }

    // A missing entry is "file not found" when its folder exists and "path not found" when not.
    private static int MissingError(string path)
    {
      return Directory.Exists(Path.GetDirectoryName(path)) ? (int)NativeFileErrors.ERROR_FILE_NOT_FOUND : (int)NativeFileErrors.ERROR_PATH_NOT_FOUND;
    }

    private static int ErrorOf(Exception e)
    {
      if (e is FileNotFoundException)
        return (int)NativeFileErrors.ERROR_FILE_NOT_FOUND;
      if (e is DirectoryNotFoundException)
        return (int)NativeFileErrors.ERROR_PATH_NOT_FOUND;
      if (e is UnauthorizedAccessException)
        return ERROR_ACCESS_DENIED;
      if (e is ArgumentException || e is NotSupportedException)
        return ERROR_INVALID_NAME;
      // An IOException made from a Win32 error (as Mono's sharing violation is) carries it as 0x8007xxxx.
      return (e.HResult & 0xFFFF0000) == 0x80070000 ? e.HResult & 0xFFFF : ERROR_GEN_FAILURE;
    }

    private static bool Try(Action action)
    {
      try
      {
        action();
        return true;
      }
      catch (Exception e)
      {
        return Fail(ErrorOf(e));
      }
    }

    private static bool Fail(int errorCode)
    {
      SetLastWin32Error.Invoke(null, new object[] { errorCode });
      return false;
    }
  }
}
