using System.IO;
using Microsoft.Win32.SafeHandles;

namespace Xceed.FileSystem.Windows
{
  /// <summary>
  /// A FileStream that closes the handle it was given when disposed. .NET Framework's FileStream does
  /// that itself; Mono's leaves the handle, and the file's sharing lock with it, open until the handle
  /// is finalized. Closing a SafeFileHandle twice does nothing.
  /// </summary>
  internal class Win32FileStream : FileStream
  {
    public Win32FileStream(SafeFileHandle handle, FileAccess access, int bufferSize = 4096, bool isAsync = false)
      : base(handle, access, bufferSize, isAsync)
    {
      m_handle = handle;
    }

    protected override void Dispose(bool disposing)
    {
      try
      {
        base.Dispose(disposing);
      }
      finally
      {
        if (disposing)
          m_handle.Dispose();
      }
    }

    private SafeFileHandle m_handle;
  }
}
