using Xceed.FileSystem.IO;

namespace Xceed.FileSystem.Windows
{
  /// <summary>
  /// Answers path questions by the same rules (Win32Path) that the handler's file objects apply.
  /// </summary>
  internal class Win32PathDelegate : IPathDelegate
  {
    public char DirectorySeparatorChar => Win32Path.DirectorySeparatorChar;

    public char AltDirectorySeparatorChar => Win32Path.AltDirectorySeparatorChar;

    public char[] GetInvalidFileNameChars() => Win32Path.InvalidFileChars.ToArray();

    public string Combine(string path1, string path2) => Win32Path.Combine(path1, path2);

    public string GetFullPath(string path) => Win32Path.GetFullPath(path);

    public string GetPathRoot(string path) => Win32Path.GetPathRoot(path);

    public bool IsPathRooted(string path) => Win32Path.IsPathRooted(path);
  }
}
