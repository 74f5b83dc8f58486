' Stand-in for the Windows file security wrapper (Win32SecWrapper), which gives Everyone full
' access to a file or folder through its access control list. Here the same is done with the
' file's Unix permission bits: read and write for all, and enter for a folder.
Imports System.Runtime.InteropServices

Namespace Win32SecWrapper

    Public Class FileAccessSettings

        <DllImport("libc", SetLastError:=True)>
        Private Shared Function chmod(ByVal sPath As String, ByVal iMode As UInteger) As Integer
        End Function

        ''' <summary>Mode 666 for a file, 777 for a folder; an IOException when that fails.</summary>
        Public Sub SetOpenFileAccess(ByVal sFileOrDirPath As String)
            Dim iMode As UInteger = If(IO.Directory.Exists(sFileOrDirPath), &O777UI, &O666UI)
            If chmod(sFileOrDirPath, iMode) <> 0 Then
                Throw New IO.IOException("Setting access to everyone failed (errno " & Marshal.GetLastWin32Error() & "): " & sFileOrDirPath)
            End If
        End Sub

    End Class

End Namespace
