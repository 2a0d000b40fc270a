// Stand-in for Xceed.FileSystem core: the Xceed.FileSystem.IO interfaces that 003's classes implement.
using System;
using System.IO;

namespace Xceed.FileSystem.IO
{
  public interface IIOHandler
  {
    IPathDelegate Path { get; }
    IFileInfo NewFileInfo(string filePath);
    IDirectoryInfo NewDirectoryInfo(string dirPath);
  }

  public interface IFileSystemInfo
  {
    string Name { get; }
    bool Exists { get; }
    FileAttributes Attributes { get; set; }
    string FullName { get; }
    DateTime CreationTime { get; set; }
    DateTime CreationTimeUtc { get; set; }
    DateTime LastWriteTime { get; set; }
    DateTime LastWriteTimeUtc { get; set; }
    DateTime LastAccessTime { get; set; }
    DateTime LastAccessTimeUtc { get; set; }
    void Refresh();
  }

  public interface IFileInfo : IFileSystemInfo
  {
    string DirectoryName { get; }
    IDirectoryInfo Directory { get; }
    long Length { get; }
    void MoveTo(string destFileName);
    void Delete();
    FileStream Create();
    FileStream Open(FileMode mode, FileAccess access, FileShare share);
    FileStream Open(FileMode mode, FileAccess access, FileShare share, int bufferSize, FileOptions fileOptions);
  }

  public interface IDirectoryInfo : IFileSystemInfo
  {
    void Create();
    void Delete();
    void MoveTo(string destDirName);
    IFileSystemInfo[] GetFileSystemInfos();
  }

  public interface IPathDelegate
  {
    char DirectorySeparatorChar { get; }
    char AltDirectorySeparatorChar { get; }
    char[] GetInvalidFileNameChars();
    string Combine(string path1, string path2);
    string GetFullPath(string path);
    string GetPathRoot(string path);
    bool IsPathRooted(string path);
  }
}
