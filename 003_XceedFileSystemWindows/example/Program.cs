/*
 * Makes a uniquely named temp folder and takes one file in it through creation, writing, reading
 * back, attribute and time changes, a move and deletion. It prints what the file object reports at
 * each step, then removes the folder and shows what constructing Win32IOHandler throws.
 */
using System;
using System.IO;
using System.Text;
using Xceed.FileSystem.Windows;

// Works on a file of its own through Win32FileInfo (reached through InternalsVisibleTo, since the
// licence check keeps Win32IOHandler closed) and prints each result.
class Program
{
  static void Main()
  {
    string folder = Path.Combine(Path.GetTempPath(), "win32fs-example-" + Guid.NewGuid().ToString("N"));
    Directory.CreateDirectory(folder);
    Win32FileInfo file = new Win32FileInfo(Path.Combine(folder, "note.txt"));
    Console.WriteLine("Exists before Create: " + file.Exists);

    using (FileStream stream = file.Create())
    {
      byte[] text = Encoding.UTF8.GetBytes("hello from Win32FileInfo");
      stream.Write(text, 0, text.Length);
    }
    // The file object keeps what it last read; the tests show Length unchanged until Refresh.
    // Without this call, the next line would still report the state from before Create.
    file.Refresh();
    Console.WriteLine("Exists: " + file.Exists + ", Name: " + file.Name + ", Length: " + file.Length);
    Console.WriteLine("DirectoryName: " + file.DirectoryName);
    Console.WriteLine("Created: " + file.CreationTime + ", last write: " + file.LastWriteTime + ", last access: " + file.LastAccessTime);

    using (StreamReader reader = new StreamReader(file.Open(FileMode.Open, FileAccess.Read, FileShare.Read)))
      Console.WriteLine("Read back: " + reader.ReadToEnd());

    file.Attributes = FileAttributes.ReadOnly;
    file.Refresh();
    Console.WriteLine("Attributes: " + file.Attributes);
    // ReadOnly is cleared again before the move and the delete, because the tests show Delete
    // throwing Win32Exception on a read-only file.
    file.Attributes = FileAttributes.Normal;
    file.LastWriteTime = new DateTime(2020, 5, 17, 12, 30, 0);
    Console.WriteLine("Last write set to: " + file.LastWriteTime);

    file.MoveTo(Path.Combine(folder, "moved.txt"));
    Console.WriteLine("Moved to: " + file.FullName + ", exists: " + file.Exists);

    file.Delete();
    file.Refresh();
    Console.WriteLine("Exists after Delete: " + file.Exists);
    // This delete is non-recursive and succeeds only because the moved file was deleted, leaving
    // the folder empty.
    Directory.Delete(folder);

    try
    {
      new Win32IOHandler();
      Console.WriteLine("Win32IOHandler was constructed");
    }
    catch (Exception e)
    {
      Console.WriteLine("Win32IOHandler refused: " + e.GetType().Name + ": " + e.Message);
    }
  }
}
