using System;
using System.Runtime.InteropServices;

using IComPersist = System.Runtime.InteropServices.ComTypes.IPersist;
using IPersistFile = System.Runtime.InteropServices.ComTypes.IPersistFile;


/// <summary>
/// SHGetFileInfo is declared with a Unicode CharSet, so the path string is marshalled as UTF-16. Callers
/// here ignore its return value.
/// </summary>
internal sealed class ShellInterop
{
    [DllImport("shell32.dll", EntryPoint = "SHGetFileInfo", CharSet = CharSet.Unicode)]
    public static extern IntPtr SHGetFileInfo(
            string pszPath,
            uint dwFileAttributes,
            ref CallaVio.SHFILEINFO psfi,
            uint cbSizeFileInfo,
            uint uFlags
            );

    [DllImport("user32.dll")]
    public static extern bool DestroyIcon(IntPtr hIcon);
}
