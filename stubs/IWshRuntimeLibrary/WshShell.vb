' Stand-in for the Windows Script Host COM library (IWshRuntimeLibrary): WshShell.CreateShortcut
' opens a shortcut (.lnk) file and gives its target. The target is read from the file's link info
' (local base path, or network share name, then the common path suffix), as the shell link file
' format lays it out. A missing or unreadable file gives an empty target.
Imports System.IO
Imports System.Text

Namespace IWshRuntimeLibrary

    Public Interface IWshShortcut
        ReadOnly Property TargetPath As String
    End Interface

    Public Class WshShell

        Public Function CreateShortcut(ByVal sPathLink As String) As IWshShortcut
            Dim sTarget As String = ""
            Try
                sTarget = ReadTarget(File.ReadAllBytes(sPathLink))
            Catch oEx As Exception When TypeOf oEx Is IOException OrElse TypeOf oEx Is UnauthorizedAccessException _
                OrElse TypeOf oEx Is ArgumentException OrElse TypeOf oEx Is NotSupportedException
            End Try
            Return New WshShortcut(sTarget)
        End Function

        ''' <summary>The target from a shell link's bytes, or "" when it holds no link info.</summary>
        Private Shared Function ReadTarget(ByVal abLink As Byte()) As String
            Const HAS_ID_LIST As Integer = &H1, HAS_LINK_INFO As Integer = &H2
            Const LOCAL_PATH As Integer = &H1, NETWORK_PATH As Integer = &H2
            If abLink.Length < 76 OrElse BitConverter.ToInt32(abLink, 0) <> 76 Then Return ""
            Dim iFlags As Integer = BitConverter.ToInt32(abLink, 20)
            Dim iPos As Integer = 76
            If (iFlags And HAS_ID_LIST) <> 0 Then iPos += 2 + BitConverter.ToUInt16(abLink, iPos)
            If (iFlags And HAS_LINK_INFO) = 0 Then Return ""
            Dim iInfoFlags As Integer = BitConverter.ToInt32(abLink, iPos + 8)
            Dim sSuffix As String = AnsiString(abLink, iPos + BitConverter.ToInt32(abLink, iPos + 24))
            If (iInfoFlags And LOCAL_PATH) <> 0 Then
                Return AnsiString(abLink, iPos + BitConverter.ToInt32(abLink, iPos + 16)) & sSuffix
            ElseIf (iInfoFlags And NETWORK_PATH) <> 0 Then
                Dim iNet As Integer = iPos + BitConverter.ToInt32(abLink, iPos + 20)
                Return AnsiString(abLink, iNet + BitConverter.ToInt32(abLink, iNet + 8)) & If(sSuffix.Length > 0, "\" & sSuffix, "")
            End If
            Return ""
        End Function

        Private Shared Function AnsiString(ByVal abData As Byte(), ByVal iStart As Integer) As String
            Dim iEnd As Integer = Array.IndexOf(abData, CByte(0), iStart)
            Return Encoding.Default.GetString(abData, iStart, iEnd - iStart)
        End Function

    End Class

    Friend Class WshShortcut
        Implements IWshShortcut

        Private ReadOnly m_sTargetPath As String

        Friend Sub New(ByVal sTargetPath As String)
            m_sTargetPath = sTargetPath
        End Sub

        Public ReadOnly Property TargetPath As String Implements IWshShortcut.TargetPath
            Get
                Return m_sTargetPath
            End Get
        End Property
    End Class

End Namespace
