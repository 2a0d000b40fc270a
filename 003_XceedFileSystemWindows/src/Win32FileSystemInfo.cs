/*
 * Represents a file system entry by its normalised full path plus a cached attribute snapshot and
 * an existence flag. Getters read only the cache, and an absent entry yields -1 attributes or the
 * 1601 UTC epoch for times. Setters first refresh the cache and demand existence, then act through
 * a handle from the derived class's GetFileAttributeHandle, and refresh again. MoveTo moves the
 * entry and rebinds the object to the new path.
 */
using System;
using System.IO;
using Microsoft.Win32.SafeHandles;
using Xceed.FileSystem.IO;
using Xceed.Utils.Win32;

namespace Xceed.FileSystem.Windows
{
  internal abstract class Win32FileSystemInfo : IFileSystemInfo
  {
    // Constructors
    protected Win32FileSystemInfo(string path)
    {
      m_path = Win32Path.GetFullPath(path);
      Refresh();
    }

    protected Win32FileSystemInfo(string path, Win32FileAttributeData data)
    {
      // Trusts the caller's data without a native query, so the entry is taken as existing.
      m_exists = true;

      m_path = Win32Path.GetFullPath(path);
      m_data = data;
    }

    // Public Properties
    public abstract string Name { get; }

    public virtual bool Exists
    {
      get
      {
        return m_exists;
      }
    }

    public FileAttributes Attributes
    {
      get
      {
        if (Exists == false)
          return (FileAttributes)(-1);  // INVALID_FILE_ATTRIBUTES

        return m_data.FileAttributes;
      }

      set
      {
        // EnsureExistance refreshes first, so the check uses the current disk state, not the
        // cached flag.
        EnsureExistance();
        Win32FileApi.SetFileAttributes(LongPath, value);
      }
    }

    public string FullName
    {
      get
      {
        return FullPath;
      }
    }

    public string FullPath
    {
      get
      {
        return m_path;
      }
    }

    public string LongPath
    {
      get
      {
        return Win32Path.GetLongPath(FullPath);
      }
    }

    public DateTime CreationTime
    {
      get
      {
        return CreationTimeUtc.ToLocalTime();
      }

      set
      {
        CreationTimeUtc = value.ToUniversalTime();
      }
    }

    public DateTime CreationTimeUtc
    {
      get
      {
        if (Exists == false)
          return DefaultUtcTime;

        return m_data.CreationTime;
      }

      set
      {
        EnsureExistance();
        // The handle is disposed before Refresh, so the cache is rebuilt after the handle is
        // closed.
        using (SafeFileHandle handle = GetFileAttributeHandle())
        {
          Win32FileApi.SetFileTime(handle, value, null, null);
        }

        Refresh();
      }
    }

    public DateTime LastWriteTime
    {
      get
      {
        return LastWriteTimeUtc.ToLocalTime();
      }

      set
      {
        LastWriteTimeUtc = value.ToUniversalTime();
      }
    }

    public DateTime LastWriteTimeUtc
    {
      get
      {
        if (Exists == false)
          return DefaultUtcTime;

        return m_data.LastWriteTime;
      }

      set
      {
        EnsureExistance();
        using (SafeFileHandle handle = GetFileAttributeHandle())
        {
          Win32FileApi.SetFileTime(handle, null, null, value);
        }

        Refresh();
      }
    }

    public DateTime LastAccessTime
    {
      get
      {
        return LastAccessTimeUtc.ToLocalTime();
      }

      set
      {
        LastAccessTimeUtc = value.ToUniversalTime();
      }
    }

    public DateTime LastAccessTimeUtc
    {
      get
      {
        if (Exists == false)
          return DefaultUtcTime;

        return m_data.LastAccessTime;
      }

      set
      {
        EnsureExistance();
        using (SafeFileHandle handle = GetFileAttributeHandle())
        {
          Win32FileApi.SetFileTime(handle, null, value, null);
        }

        Refresh();
      }
    }

    protected bool HasDirectoryAttribute
    {
      get
      {
        // Reads m_exists instead of the virtual Exists. Win32FileInfo.Exists calls this property,
        // so going through Exists would recurse without end.
        return m_exists && (HasFileAttributes(FileAttributes.Directory));
      }
    }

    internal Win32FileAttributeData Data
    {
      get
      {
        if (Exists == false)
        {
          throw new FileNotFoundException("File does not exist");
        }
        return m_data;
      }
    }

    // Public Members
    public void Refresh()
    {
      // Replaces both the data and the flag. A missing path leaves default data and false.
      m_exists = Win32FileApi.TryGetFileAttributesEx(LongPath, out m_data);
    }

    // Protected Members
    protected bool HasFileAttributes(FileAttributes fileAttributes)
    {
      // Every requested flag must be set. For example, ReadOnly | Hidden is true only when both
      // are present.
      return m_exists && ((m_data.FileAttributes & fileAttributes) == fileAttributes); 
    }

    protected void MoveTo(string destName, MoveFileFlags moveFlags)
    {
      if (destName == null)
        throw new ArgumentNullException("destName");

      // Both paths passed to the native move are long-prefixed, and no progress callback is used.
      destName = Win32Path.GetLongPath(destName);

      Win32FileApi.MoveFileWithProgress(LongPath, destName, moveFlags, null, null);

      // GetFullPath trims the long prefix, so FullPath stays in plain form after the move.
      m_path = Win32Path.GetFullPath(destName);
      Refresh();
    }

    // Abstract Members
    protected abstract SafeFileHandle GetFileAttributeHandle();

    // Private Members
    private void EnsureExistance()
    {
      Refresh();
      if (Exists == false)
      {
        throw new FileNotFoundException("Current file system object does not exist");
      }
    }

    // Data Members
    private string m_path;
    /// <summary>
    /// 1601-01-01 UTC is the FILETIME zero point.
    /// </summary>
    private static readonly DateTime DefaultUtcTime = new DateTime(1601, 1, 1, 0, 0, 0, DateTimeKind.Utc);
    private Win32FileAttributeData m_data;
    private bool m_exists;
  }
}
