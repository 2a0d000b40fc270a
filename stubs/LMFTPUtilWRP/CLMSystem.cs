// Stand-in for CLMSystem, CLMSystemClass and ILMSystem of LMFTPUtilWRP, the maker's COM helper
// (see README): item pictures as GDI+ bitmap handles, display names, link resolving, shell open,
// help and folder browse, done with Mono's System.Drawing, System.IO, xdg-open and WinForms.
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;

namespace LMFTPUtilWRP
{
    public interface ILMSystem
    {
        void LnkResolve(IntPtr hwnd, string lnkPath, ref string target);
        void ShellExecuteA(string verb, string path);
        void WinHelpA(IntPtr hwnd, string helpFile, int topic);
    }

    public class CLMSystem : ILMSystem
    {
        enum Kind { Folder, File, Drive, Special }

        // One blank placeholder colour per kind of item; never pure white, which the callers'
        // image lists treat as transparent.
        static readonly Color[] Fill = { Color.Goldenrod, Color.Gainsboro, Color.SlateGray, Color.SteelBlue };

        // csidl 0 Desktop, 5 My Documents, 17 My Computer, 18 Network; size 0 = 16 px, -1 = 32 px.
        public void GetIconFromCLSID(int csidl, int size, ref long hBitmap, ref string displayName)
        {
            switch (csidl)
            {
                case 0: displayName = "Desktop"; break;
                case 5: displayName = "My Documents"; break;
                case 17: displayName = "My Computer"; break;
                case 18: displayName = "Network"; break;
                default: throw new ArgumentOutOfRangeException(nameof(csidl));
            }
            hBitmap = Picture(Kind.Special, size);
        }

        // A root is a drive, an existing file a file; anything else (a folder, or the empty
        // Program Files path this host gives) is drawn as a folder.
        public void GetIconFromFilename(string path, int size, ref long hBitmap, ref string displayName)
        {
            string hostPath = HostPath(path);
            Kind kind = hostPath == "/" || (hostPath.Length <= 3 && hostPath.Length >= 2 && hostPath[1] == ':') ? Kind.Drive
                : File.Exists(hostPath) ? Kind.File : Kind.Folder;
            displayName = Name(path);
            hBitmap = Picture(kind, size);
        }

        // Remote names: folders never come here, so every name is a file.
        public void GetIconFromName(string name, int size, ref long hBitmap)
        {
            hBitmap = Picture(Kind.File, size);
        }

        public void GetDisplayNameFromFilename(string path, ref string name)
        {
            name = Name(path);
        }

        public void DeleteBitmap(long hBitmap)
        {
            GdipDisposeImage(new IntPtr(hBitmap));
        }

        // A link is a symbolic link here; target gets its absolute target and stays as it is when
        // lnkPath is no link.
        public void LnkResolve(IntPtr hwnd, string lnkPath, ref string target)
        {
            string hostPath = HostPath(lnkPath);
            var buf = new byte[4096];
            long length = (long)readlink(hostPath, buf, new IntPtr(buf.Length));
            if (length <= 0) return;
            string linkText = Encoding.UTF8.GetString(buf, 0, (int)length);
            target = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(hostPath), linkText));
        }

        // Opens the item with the desktop's opener; the only verb callers pass is "" (open).
        public void ShellExecuteA(string verb, string path)
        {
            Open(path);
        }

        // The help file opens at its start: the desktop's opener takes no topic.
        public void WinHelpA(IntPtr hwnd, string helpFile, int topic)
        {
            Open(helpFile);
        }

        // folder gets the chosen folder and stays as it is when the dialog is cancelled.
        public void Browse(IntPtr hwnd, ref string folder)
        {
            using (var dlg = new FolderBrowserDialog { SelectedPath = folder ?? "" })
            {
                Control owner = Control.FromHandle(hwnd);
                DialogResult result = owner != null ? dlg.ShowDialog(owner) : dlg.ShowDialog();
                if (result == DialogResult.OK) folder = dlg.SelectedPath;
            }
        }

        static void Open(string path)
        {
            var psi = new ProcessStartInfo("xdg-open", "\"" + HostPath(path) + "\"") { UseShellExecute = false };
            Process.Start(psi)?.Dispose();
        }

        static string HostPath(string path) => (path ?? "").Replace('\\', '/');

        // The last part of the path, without trailing separators; a root keeps its whole name.
        static string Name(string path)
        {
            string trimmed = (path ?? "").TrimEnd('/', '\\');
            string name = trimmed.Substring(trimmed.LastIndexOfAny(new[] { '/', '\\' }) + 1);
            return name != "" ? name : path ?? "";
        }

        // A filled square with a dark outline, handed over as a GDI+ bitmap handle that
        // Image.FromHbitmap copies and DeleteBitmap frees.
        static long Picture(Kind kind, int size)
        {
            int px = size == -1 ? 32 : 16;
            using (var bmp = new Bitmap(px, px))
            {
                using (var g = Graphics.FromImage(bmp))
                using (var brush = new SolidBrush(Fill[(int)kind]))
                {
                    g.FillRectangle(brush, 1, 1, px - 2, px - 2);
                    g.DrawRectangle(Pens.DimGray, 1, 1, px - 3, px - 3);
                }
                return bmp.GetHbitmap().ToInt64();
            }
        }

        [DllImport("gdiplus.dll")]
        static extern int GdipDisposeImage(IntPtr image);

        [DllImport("libc", SetLastError = true)]
        static extern IntPtr readlink(string path, byte[] buf, IntPtr size);
    }

    // The coclass name that FormProgress and LMSystemCombo create.
    public class CLMSystemClass : CLMSystem
    {
    }
}
