using System.IO;
using Microsoft.Win32.SafeHandles;
using Xceed.FileSystem.IO;
using Xceed.Utils.Win32;

namespace Xceed.FileSystem.Windows
{
  /// <summary>
  /// Provides a default implementation of the IIOHandler interface using native win32-api calls.
  /// </summary>
  /// <remarks>
  /// Currently exposed functions do not allow NTFS stream support since this might be affected by the behavior of downstream file system components.
  /// </remarks>
  public class Win32IOHandler : IIOHandler
  {
    /// <summary>
    /// Initializes a new instance of the Win32IOHandler class.
    /// </summary>
    public Win32IOHandler()
    {
      // The license is checked on every construction, before any file operation can run.
      Licenser.VerifyLicense();
    }

    /// <summary>
    /// Gets the IPathDelegate instances which can be queried to detect valid characters for a win32 path.
    /// </summary>
    public IPathDelegate Path
    {
      get
      {
        return m_pathDelegate;
      }
    }

    /// <summary>
    /// Gets the created IFileInfo instance.
    /// </summary>
    /// <param name="filePath">The absolute path of a file.</param>
    /// <returns>An <see cref="IFileInfo"/> instance.</returns>
    /// <remarks>
    /// The Win32IOHandler.NewFileInfo will return an IFileInfo instance whether the file exist or not.
    /// </remarks>
    public IFileInfo NewFileInfo(string filePath)
    {
      // The file need not exist; Exists on the returned object reports that.
      return new Win32FileInfo(filePath);
    }

    /// <summary>
    /// Gets the created IDirectoryInfo instance.
    /// </summary>
    /// <param name="dirPath">The absolute path of a file.</param>
    /// <returns>An <see cref="IDirectoryInfo"/> instance.</returns>
    /// <remarks>
    /// The Win32IOHandler.NewDirectoryInfo will return an IDirectoryInfo instance whether the directory exist or not.
    /// </remarks>
    public IDirectoryInfo NewDirectoryInfo(string dirPath)
    {
      return new Win32DirectoryInfo(dirPath);
    }

    #region Private Members

    // Private Members
    private IPathDelegate m_pathDelegate = new Win32PathDelegate();

    #endregion
  }
}
