' Stand-in for the Windows shell's FILEDESCRIPTOR structure (ANSI form), one entry of the
' "FileGroupDescriptor" clipboard format that a browser drops for a link. Only the file name is
' read; the fields before it (flags, class id, size, point, attributes, times, file size) are one
' block of 72 bytes.
Imports System.Runtime.InteropServices

Public NotInheritable Class NativeMethods

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
    Public Structure FILEDESCRIPTORA
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=72)>
        Private Fields As Byte()
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)>
        Public cFileName As String
    End Structure

End Class
