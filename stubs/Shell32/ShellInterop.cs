// Stand-in for shell32.dll's SHGetFileInfo, which Mono lacks. CallaVio compiles this file in place of
// its ShellInterop.cs (the DllImport): same class and signature, managed. It answers as the shell does
// for a file type that no program has registered: the type name is the extension in capitals and
// " File", the icon a blank one of the asked size, which DestroyIcon frees.
using System;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;

internal sealed class ShellInterop
{
    private const uint SHGFI_ICON = 0x100;
    private const uint SHGFI_TYPENAME = 0x400;
    private const uint SHGFI_SMALLICON = 0x1;

    public static IntPtr SHGetFileInfo(string pszPath, uint dwFileAttributes, ref CallaVio.SHFILEINFO psfi, uint cbSizeFileInfo, uint uFlags)
    {
        if ((uFlags & SHGFI_TYPENAME) != 0)
        {
            string extension = Path.GetExtension(pszPath).TrimStart('.');
            psfi.szTypeName = extension.Length == 0 ? "File" : extension.ToUpperInvariant() + " File";
        }
        if ((uFlags & SHGFI_ICON) != 0)
        {
            int size = (uFlags & SHGFI_SMALLICON) != 0 ? 16 : 32;
            using (Bitmap blank = new Bitmap(size, size))
            {
                psfi.hIcon = blank.GetHicon();
            }
        }
        return new IntPtr(1);
    }

    // For user32's DestroyIcon: under Mono the blank icon's handle is a GDI+ image.
    [DllImport("gdiplus.dll")]
    private static extern int GdipDisposeImage(IntPtr image);

    public static bool DestroyIcon(IntPtr hIcon)
    {
        return GdipDisposeImage(hIcon) == 0;
    }
}
