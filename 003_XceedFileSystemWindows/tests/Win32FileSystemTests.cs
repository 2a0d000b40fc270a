/*
 * Tests the Win32 file and folder objects and the path helpers on real files. Each test instance
 * gets a fresh folder under the temp path; files are made with System.IO, worked on through
 * Win32FileInfo or Win32DirectoryInfo, then checked again with System.IO. Besides the normal
 * paths, the tests pin down these edge cases: state cached until Refresh, a missing or read-only
 * file, a non-empty folder, an existing move target, and UNC and long-path roots.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Reflection;
using Xceed.FileSystem.IO;
using Xceed.FileSystem.Windows;
using Xceed.Utils.Win32;
using Xunit;

// Win32IOHandler's licence check always refuses, so the tests build its file objects directly
// (InternalsVisibleTo) on files under a folder of their own.
public class Win32FileSystemTests : IDisposable
{
  /// <summary>
  /// xUnit builds a new instance per test, so every test gets its own folder. The Guid in "N" form
  /// is 32 hex digits with no hyphens.
  /// </summary>
  private readonly string m_folder = Path.Combine(Path.GetTempPath(), "win32fs-test-" + Guid.NewGuid().ToString("N"));

  public Win32FileSystemTests()
  {
    Directory.CreateDirectory(m_folder);
  }

  public void Dispose()
  {
    // Some tests leave ReadOnly files behind, which would block the recursive delete below, so
    // their attributes are reset first.
    foreach (string file in Directory.GetFiles(m_folder, "*", SearchOption.AllDirectories))
      File.SetAttributes(file, FileAttributes.Normal);
    Directory.Delete(m_folder, true);
  }

  private string PathOf(string name)
  {
    return Path.Combine(m_folder, name);
  }

  [Fact]
  public void HandlerIsRefusedByTheLicenceCheck()
  {
    Assert.Throws<LicenseException>(() => new Win32IOHandler());
  }

  [Fact]
  public void CreateWritesAndOpenReadsBack()
  {
    Win32FileInfo file = new Win32FileInfo(PathOf("a.txt"));
    using (FileStream stream = file.Create())
      stream.Write(new byte[] { 1, 2, 3 }, 0, 3);

    // ReadBytes asks for 10 bytes but the file holds 3, so the comparison also shows that nothing
    // beyond the three bytes was written.
    using (FileStream stream = file.Open(FileMode.Open, FileAccess.Read, FileShare.None, 4096, FileOptions.SequentialScan))
      Assert.Equal(new byte[] { 1, 2, 3 }, new BinaryReader(stream).ReadBytes(10));

    file.Refresh();
    Assert.True(file.Exists);
    Assert.Equal("a.txt", file.Name);
    Assert.Equal(3, file.Length);
    Assert.Equal(m_folder, file.DirectoryName);
    Assert.Equal(m_folder, file.Directory.FullName);
  }

  [Fact]
  public void AttributesAndLastWriteTimeReachTheDisk_CreationTimeLeavesTheAccessTime()
  {
    string path = PathOf("b.txt");
    File.WriteAllText(path, "b");
    Win32FileInfo file = new Win32FileInfo(path);
    DateTime time = new DateTime(2020, 5, 17, 12, 30, 0, DateTimeKind.Utc);
    // Read before CreationTime is set, so the next assertion shows that setting the creation time
    // leaves the last access time as it was.
    DateTime accessed = File.GetLastAccessTimeUtc(path);

    file.CreationTime = time.AddDays(-1);
    Assert.Equal(accessed, File.GetLastAccessTimeUtc(path));
    file.LastWriteTimeUtc = time;
    file.Attributes = FileAttributes.ReadOnly;

    Assert.Equal(time, File.GetLastWriteTimeUtc(path));
    Assert.Equal(time, file.LastWriteTimeUtc);
    Assert.Equal(FileAttributes.ReadOnly, File.GetAttributes(path) & FileAttributes.ReadOnly);
  }

  [Fact]
  public void TimeIsSetWhileAnotherHandleReadsTheFile()
  {
    string path = PathOf("r.txt");
    File.WriteAllText(path, "r");
    DateTime time = new DateTime(2020, 5, 17, 12, 30, 0, DateTimeKind.Utc);

    using (File.OpenRead(path))
      new Win32FileInfo(path).LastWriteTimeUtc = time;

    Assert.Equal(time, File.GetLastWriteTimeUtc(path));
  }

  [Fact]
  public void MoveProgressReachesACallbackGivenNoUserObject()
  {
    // The move's progress handler, as the native call invokes it (a rename here reports none).
    Type info = typeof(Win32FileApi).GetNestedType("CopyCallbackInfo", BindingFlags.NonPublic);
    // CopyCallbackInfo is a private nested type and is reached by reflection. It is built with a
    // callback that always answers false and with a null user object.
    object handler = Activator.CreateInstance(info, new CopyFileCallback((total, done, user) => false), null);

    // The arguments follow the native progress routine's order: total size 2, transferred 1,
    // stream size 2, stream transferred 1, stream number 1, then the reason, and finally two file
    // handles and the user data pointer, all zero.
    object result = info.GetMethod("CopyProgressHandler").Invoke(handler, new object[] { 2L, 1L, 2L, 1L, 1u, CopyProgressCallbackReason.ChunkFinished,
                                                                                     IntPtr.Zero, IntPtr.Zero, IntPtr.Zero });

    // The callback's false comes back as Cancel, and the null user object causes no exception.
    Assert.Equal(CopyProgressResult.Cancel, result);
  }

  [Fact]
  public void MoveToFollowsTheFileAndRefusesAnExistingTarget()
  {
    File.WriteAllText(PathOf("c.txt"), "c");
    File.WriteAllText(PathOf("taken.txt"), "t");
    Win32FileInfo file = new Win32FileInfo(PathOf("c.txt"));

    file.MoveTo(PathOf("d.txt"));

    // After the move, the object reports the new path and still exists there.
    Assert.Equal(PathOf("d.txt"), file.FullName);
    Assert.True(file.Exists);
    Assert.False(File.Exists(PathOf("c.txt")));
    // An existing target makes the move fail with IOException, and the target keeps its content.
    Assert.Throws<IOException>(() => file.MoveTo(PathOf("taken.txt")));
    Assert.Equal("t", File.ReadAllText(PathOf("taken.txt")));
  }

  [Fact]
  public void DeleteRemovesTheFileButNotAReadOnlyOne()
  {
    File.WriteAllText(PathOf("e.txt"), "e");
    File.WriteAllText(PathOf("f.txt"), "f");
    File.SetAttributes(PathOf("f.txt"), FileAttributes.ReadOnly);

    new Win32FileInfo(PathOf("e.txt")).Delete();

    Assert.False(File.Exists(PathOf("e.txt")));
    // A read-only file makes Delete throw Win32Exception rather than IOException, and the file
    // stays on disk.
    Assert.Throws<Win32Exception>(() => new Win32FileInfo(PathOf("f.txt")).Delete());
    Assert.True(File.Exists(PathOf("f.txt")));
  }

  [Fact]
  public void DirectoryIsCreatedListedAndRemovedOnlyWhenEmpty()
  {
    Win32DirectoryInfo folder = new Win32DirectoryInfo(PathOf("sub"));
    folder.Create();
    File.WriteAllText(PathOf("sub/x.txt"), "x");
    Directory.CreateDirectory(PathOf("sub/inner"));
    // Refresh so that the object sees the folder created above.
    folder.Refresh();

    IFileSystemInfo[] items = folder.GetFileSystemInfos();

    Assert.True(folder.Exists);
    Assert.Equal("sub", folder.Name);
    Assert.Equal(new[] { "inner", "x.txt" }, items.Select(item => item.Name).OrderBy(name => name));
    Assert.IsAssignableFrom<IDirectoryInfo>(items.Single(item => item.Name == "inner"));
    Assert.Equal(1, ((IFileInfo)items.Single(item => item.Name == "x.txt")).Length);
    // A file object on a folder path reports false, the same rule Win32DirectoryInfo applies the
    // other way round.
    Assert.False(new Win32FileInfo(PathOf("sub/inner")).Exists);
    // A folder with contents cannot be removed, and the failure is an IOException rather than the
    // Win32Exception seen for the read-only file.
    Assert.Throws<IOException>(() => folder.Delete());

    File.Delete(PathOf("sub/x.txt"));
    Directory.Delete(PathOf("sub/inner"));
    // An empty folder lists nothing, because the "." and ".." entries are skipped.
    Assert.Empty(folder.GetFileSystemInfos());
    folder.Delete();
    Assert.False(Directory.Exists(PathOf("sub")));
  }

  [Fact]
  public void PathDelegateFindsRootsByWin32Rules()
  {
    IPathDelegate path = new Win32PathDelegate();

    // A UNC root is the server plus the share, with no trailing separator, while a drive root
    // keeps its backslash.
    Assert.Equal(@"\\server\share", path.GetPathRoot(@"\\server\share\dir\f.txt"));
    Assert.Equal("C:\\", path.GetPathRoot(@"C:\dir\f.txt"));
    // A leading forward slash counts as rooted.
    Assert.True(path.IsPathRooted("/tmp/f.txt"));
    Assert.False(path.IsPathRooted("dir/f.txt"));
    // A server name with no share is not a valid UNC root, so this throws.
    Assert.Throws<ArgumentException>(() => path.GetPathRoot(@"\\server"));
  }

  [Fact]
  public void NetworkPathsTakeAndLoseTheLongPathPrefixWhole()
  {
    // The two leading backslashes of a UNC path are replaced by \\?\UNC\, not merely prefixed.
    Assert.Equal(@"\\?\UNC\server\share\f.txt", Win32Path.GetLongPath(@"\\server\share\f.txt"));
    // The root of a long UNC path keeps the whole \\?\UNC\ prefix together with the server and
    // share.
    Assert.Equal(@"\\?\UNC\server\share", Win32Path.GetPathRoot(@"\\?\UNC\server\share\f.txt"));
  }

  [Fact]
  public void MissingFileDoesNotExistAndDeleteIgnoresIt()
  {
    Win32FileInfo file = new Win32FileInfo(PathOf("none/missing.txt"));

    Assert.False(file.Exists);
    // A missing file gives all attribute bits set rather than an exception.
    Assert.Equal((FileAttributes)(-1), file.Attributes);
    // Deleting a missing file, even one in a missing folder, does nothing, whereas reading Length
    // or setting a time throws FileNotFoundException.
    file.Delete();
    Assert.Throws<FileNotFoundException>(() => file.Length);
    Assert.Throws<FileNotFoundException>(() => file.LastWriteTimeUtc = DateTime.UtcNow);
  }

  [Fact]
  public void OpenOfAMissingFileThrows()
  {
    Win32FileInfo file = new Win32FileInfo(PathOf("missing.txt"));

    Win32Exception error = Assert.Throws<Win32Exception>(() => file.Open(FileMode.Open, FileAccess.Read, FileShare.Read));
    // Opening a missing file surfaces the native error as a Win32Exception with
    // ERROR_FILE_NOT_FOUND, and FileMode.Open creates nothing.
    Assert.Equal((int)NativeFileErrors.ERROR_FILE_NOT_FOUND, error.NativeErrorCode);
    Assert.False(File.Exists(PathOf("missing.txt")));
  }

  [Fact]
  public void RefreshPicksUpAChangeMadeOutside()
  {
    string path = PathOf("g.txt");
    File.WriteAllText(path, "g");
    Win32FileInfo file = new Win32FileInfo(path);
    Win32FileInfo absent = new Win32FileInfo(PathOf("h.txt"));

    File.WriteAllText(path, "longer");
    File.WriteAllText(PathOf("h.txt"), "h");
    // Changes made after construction are not seen yet: the object still holds length 1, and the
    // absent file still reads as missing.
    Assert.Equal(1, file.Length);
    Assert.False(absent.Exists);

    file.Refresh();
    absent.Refresh();
    // After Refresh the length is 6, the length of "longer", and h.txt now exists.
    Assert.Equal(6, file.Length);
    Assert.True(absent.Exists);
  }
}
