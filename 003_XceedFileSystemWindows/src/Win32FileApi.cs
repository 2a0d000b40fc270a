/*
 * Wraps Kernel32 file, directory, search, move and copy calls in static methods that turn native
 * failures into .NET exceptions. Each wrapper makes the native call and, on failure, reads the
 * last Win32 error code. HandleLastError maps a missing file or path to FileNotFoundException and
 * any other code to IOException. Some methods throw Win32Exception directly, or treat an expected
 * code as a normal result. Native structures become managed ones through ConvertionUtils, and
 * MoveFileWithProgress relays native progress to a managed callback through CopyCallbackInfo.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using Microsoft.Win32.SafeHandles;
using Xceed.Utils.Win32;

namespace Xceed.FileSystem.Windows
{
  internal class Win32FileApi
  {
    public static void CreateDirectory(string directoryPath)
    {
      HandleLastError(Kernel32.CreateDirectory(directoryPath, IntPtr.Zero));
    }

    public static SafeFileHandle CreateFile(string fileName, FileAccess access, FileShare fileShare, FileMode fileMode)
    {
      return CreateFile(fileName, (ExtendedFileAccess)access, fileShare, fileMode, ExtendedFileAttributes.Normal);
    }

    public static SafeFileHandle CreateFile(string fileName, ExtendedFileAccess access, FileShare fileShare, FileMode fileMode, ExtendedFileAttributes fileAttributes)
    {
      SafeFileHandle file = Kernel32.CreateFile(fileName, access, fileShare, IntPtr.Zero, fileMode, fileAttributes, IntPtr.Zero);
      // An invalid handle means the open failed. The error code is thrown as a Win32Exception
      // rather than going through HandleLastError.
      if (file.IsInvalid)
      {
        throw new Win32Exception(Marshal.GetLastWin32Error());
      }

      return file;
    }

    public static void RemoveDirectory(string directoryName)
    {
      HandleLastError(Kernel32.RemoveDirectory(directoryName));
    }

    public static bool DeleteFileIfExist(string fileName)
    {
      if (!Kernel32.DeleteFile(fileName))
      {
        int errorNumber = Marshal.GetLastWin32Error();
        // A missing file and a missing parent directory both mean there is nothing to delete, so
        // the method returns false. Any other failure still throws.
        if (IsFileNotFoundError(errorNumber))
          return false;

        throw new Win32Exception(errorNumber);
      }

      return true;
    }

    public static void DeleteFile(string fileName)
    {
      HandleLastError(Kernel32.DeleteFile(fileName));
    }

    public static bool TryGetFileAttributesEx(string lpFileName, out Win32FileAttributeData data)
    {
      WIN32_FILE_ATTRIBUTE_DATA rawData;

      if (!Kernel32.GetFileAttributesEx(lpFileName, GET_FILEEX_INFO_LEVELS.GetFileExInfoStandard, out rawData))
      {
        int errorNumber = Marshal.GetLastWin32Error();
        if (IsFileNotFoundError(errorNumber))
        {
          // On a missing path the out value is a default Win32FileAttributeData, which Refresh
          // stores as it is.
          data = new Win32FileAttributeData();
          return false;
        }

        throw new Win32Exception(errorNumber);
      }
      data = ConvertionUtils.Convert(rawData);
      return true;
    }

    public static Win32FileAttributeData GetFileAttributesEx(string lpFileName)
    {
      Win32FileAttributeData data;

      // A false result from the try variant becomes an exception here, so a missing path throws
      // instead of returning empty data.
      HandleLastError(TryGetFileAttributesEx(lpFileName, out data));
      return data;
    }

    public static string GetFullPathName(string lpFileName)
    {
      // 32768 characters covers the longest extended-length path Windows accepts, 32767 plus the
      // terminating null, so one call normally suffices.
      int capacity = 32768;
      StringBuilder buffer = new StringBuilder(capacity);

      uint length = Kernel32.GetFullPathName(lpFileName, (uint)capacity, buffer, null);
      if (length == 0)
      {
        ThrowLastErrorException();
      }

      // A result larger than the buffer is the size needed. For example, a result of 40000
      // reallocates a 40000-character buffer and calls once more.
      if (length > capacity)
      {
        capacity = (int)length;
        buffer = new StringBuilder(capacity);
        length = Kernel32.GetFullPathName(lpFileName, (uint)capacity, buffer, null);
      }

      if (length > capacity)
        throw new IOException("Unexpected native GetFullPathName() behavior");

      return buffer.ToString();
    }

    public static void SetFileAttributes(string fileName, FileAttributes fileAttributes)
    {
      HandleLastError(Kernel32.SetFileAttributes(fileName, fileAttributes));
    }

    public static void SetFileTime(SafeFileHandle file, DateTime? creationTime, DateTime? lastAccessTime, DateTime? lastWriteTime)
    {
      long creation;
      long write;
      long access;

      creation = creationTime.HasValue ? creationTime.Value.ToFileTimeUtc() : 0;
      write = lastWriteTime.HasValue ? lastWriteTime.Value.ToFileTimeUtc() : 0;
      access = lastAccessTime.HasValue ? lastAccessTime.Value.ToFileTimeUtc() : 0;
      
      HandleLastError(Kernel32.SetFileTime(file, ref creation, ref access, ref write));
    }

    public static SafeFindHandle FindFirstFile(string lpFileName, out Win32FindData? lpFindFileData)
    {
      WIN32_FIND_DATA data;
      SafeFindHandle handle = Kernel32.FindFirstFile(lpFileName, out data);

      if (handle.IsInvalid)
      {
        int errorNumber = Marshal.GetLastWin32Error();

        // ERROR_NO_MORE_FILES means nothing matched. The invalid handle comes back with null data,
        // so callers detect an empty result by the data, not the handle.
        if (errorNumber == (int)NativeFileErrors.ERROR_NO_MORE_FILES)
        {
          lpFindFileData = null;
          return handle;
        }

        throw new Win32Exception(errorNumber);
      }

      lpFindFileData = ConvertionUtils.Convert(data);
      return handle;
    }

    public static Win32FindData? FindNextFile(SafeFindHandle hFindFile)
    {
      WIN32_FIND_DATA data;

      if (!Kernel32.FindNextFile(hFindFile, out data))
      {
        int errorNumber = Marshal.GetLastWin32Error();
        if (errorNumber == (int)NativeFileErrors.ERROR_NO_MORE_FILES)
        {
          return null;
        }

        throw new Win32Exception(errorNumber);
      }

      return ConvertionUtils.Convert(data);
    }

    public static void FindClose(SafeFindHandle hFindHandle)
    {
      HandleLastError(Kernel32.FindClose(hFindHandle));
    }

    public static void MoveFileWithProgress(string lpExistingFileName, string lpNewFileName, MoveFileFlags dwFlags, CopyFileCallback callback,
                                            object userObject)
    {
      CopyCallbackInfo info = null;
      GCHandle? gcHandle = null;

      if (callback != null)
      {
        info = new CopyCallbackInfo(callback, userObject);
        // The GCHandle keeps the callback info from being collected during the native move. The
        // finally block frees it even when the move throws.
        gcHandle = GCHandle.Alloc(info);
      }

      try
      {
        CopyProgressRoutine progressRoutine = (info != null) ? new CopyProgressRoutine(info.CopyProgressHandler) : null;
        // WriteThrough is always added, so a move that must copy returns only after the data is
        // flushed to disk.
        HandleLastError(Kernel32.MoveFileWithProgress(lpExistingFileName, lpNewFileName, progressRoutine, IntPtr.Zero,
                                                      dwFlags | MoveFileFlags.WriteThrough));
      }
      finally
      {
        if (gcHandle != null)
          gcHandle.Value.Free();
      }
    }

    public static void CopyFileEx(string oldFile, string newFile)
    {
      int nullCancel = 0;
      // No progress routine is given and the cancel flag stays 0, so nothing can cancel the copy.
      // CopyFileFlags.None lets it overwrite an existing destination.
      HandleLastError(Kernel32.CopyFileEx(oldFile, newFile, null, IntPtr.Zero, ref nullCancel, CopyFileFlags.None));
    }

    private static bool IsFileNotFoundError(int errorCode)
    {
      return errorCode == (int)NativeFileErrors.ERROR_FILE_NOT_FOUND ||
             errorCode == (int)NativeFileErrors.ERROR_PATH_NOT_FOUND;
    }

    /// <summary>
    /// A code listed in ignoredErrors returns true without throwing. Any other failure throws, with
    /// a Win32Exception holding the code as the inner exception. A successful call returns false.
    /// </summary>
    private static bool HandleLastError(bool success, params int[] ignoredErrors)
    {
      if (!success)
      {
        int errorNumber = Marshal.GetLastWin32Error();

        if (ignoredErrors != null)
        {
          foreach (int currentError in ignoredErrors)
          {
            if (currentError == errorNumber)
              return true;
          }
        }

        Win32Exception errorException = new Win32Exception(errorNumber);
        if (IsFileNotFoundError(errorNumber))
          throw new FileNotFoundException("ERROR_FILE_NOT_FOUND or ERROR_PATH_NOT_FOUND returned while executing Win32Call", errorException);

        throw new IOException("Exception raised while executing Win32Call", errorException);
      }

      return false;
    }

    private static void ThrowLastErrorException()
    {
      ThrowErrorCode(Marshal.GetLastWin32Error());
    }

    private static void ThrowErrorCode(int errorCode)
    {

      throw new IOException("Exception raised while executing Win32Call", new Win32Exception(errorCode));
    }

    #region Internal Classes

    private class CopyCallbackInfo
    {
      public CopyCallbackInfo(CopyFileCallback callback, object userObject)
      {
        m_callback = callback;
        m_userObject = userObject;
      }

      /// <summary>
      /// The native copy calls this at each progress step. Only the total and transferred byte
      /// counts reach the managed callback, and a false answer cancels the move.
      /// </summary>
      public CopyProgressResult CopyProgressHandler(long total, long transferred, long streamSize, long streamTransferred, uint dwStreamNumber,
                                           CopyProgressCallbackReason reason, IntPtr hSourceFile, IntPtr hDestinationFile, IntPtr lpData)
      {
        // The user object is only handed on to the callback, which is called with or without one.
        if (!m_callback(total, transferred, m_userObject))
          return CopyProgressResult.Cancel;

        return CopyProgressResult.Continue;
      }

      private CopyFileCallback m_callback;
      private object m_userObject;
    }

    #endregion
  }
}
