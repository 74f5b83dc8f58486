using System;
using System.Runtime.InteropServices;

using IComPersist = System.Runtime.InteropServices.ComTypes.IPersist;
using IPersistFile = System.Runtime.InteropServices.ComTypes.IPersistFile;


/// <summary>
/// SHGetFileInfo is declared without a CharSet, so the path string is marshalled as ANSI. Callers
/// here ignore its return value.
/// </summary>
internal sealed class ShellInterop
{
    [DllImport("shell32.dll", EntryPoint = "SHGetFileInfo")]
    public static extern IntPtr SHGetFileInfo(
            string pszPath,
            uint dwFileAttributes,
            ref CallaVio.SHFILEINFO psfi,
            uint cbSizeFileInfo,
            uint uFlags
            );
}
