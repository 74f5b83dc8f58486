' Stand-in for the tutor's native helper DLL, whose TOF* functions Tutor400 calls without a
' declaration: folder sharing (on the in-process share list of stubs/Win32), wake-on-LAN, and
' today's date in the checked form that is stored next to the licence rules. That date form cannot
' be made here: TOFToday and TOFEncryptString fail, so no installation date is written.
Imports System.Net
Imports System.Net.Sockets

Public Module TOFHelper

    ''' <summary>Win32 ERROR_NOT_SUPPORTED: the request is not supported.</summary>
    Public Const ERROR_NOT_SUPPORTED As Integer = 50
    ''' <summary>Win32 ERROR_INVALID_PARAMETER.</summary>
    Public Const ERROR_INVALID_PARAMETER As Integer = 87

    ''' <summary>Shares sSharePath as sShareName; sUNCPath gets "\\MACHINE\name". 0 or a NERR code.</summary>
    Public Function TOFShareResource(ByVal sShareName As String, ByVal sSharePath As String, ByVal sShareAccess As String, ByVal sShareComment As String, ByRef sUNCPath As String) As Integer
        Dim iRet As Integer = NetShares.Add(sShareName, sSharePath)
        If iRet = 0 Then sUNCPath = "\\" & Environment.MachineName & "\" & sShareName
        Return iRet
    End Function

    ''' <summary>0 and the share's name when sPath is shared, else NERR_NetNameNotFound.</summary>
    Public Function TOFGetShareName(ByVal sPath As String, ByRef sShareName As String) As Integer
        Dim sName As String = NetShares.ShareName(sPath)
        If sName Is Nothing Then Return NetShares.NERR_NetNameNotFound
        sShareName = sName
        Return 0
    End Function

    ''' <summary>Fails: sDate is left as it is.</summary>
    Public Function TOFToday(ByRef sDate As String) As Integer
        Return ERROR_NOT_SUPPORTED
    End Function

    ''' <summary>Fails: sResult is left as it is.</summary>
    Public Function TOFEncryptString(ByVal sText As String, ByRef sResult As String) As Integer
        Return ERROR_NOT_SUPPORTED
    End Function

    ''' <summary>
    ''' Broadcasts a wake-on-LAN magic packet (6 bytes FF, then the MAC address 16 times) to UDP
    ''' port 9. sMAC holds 12 hex digits, with or without "-" or ":". 0, or an error code.
    ''' </summary>
    Public Function TOFWakeUpLan(ByVal sMAC As String) As Integer
        Dim sHex As String = sMAC.Replace("-", "").Replace(":", "")
        Dim abMAC(5) As Byte
        If sHex.Length <> 12 Then Return ERROR_INVALID_PARAMETER
        For i As Integer = 0 To 5
            If Not Byte.TryParse(sHex.Substring(i * 2, 2), Globalization.NumberStyles.HexNumber, Nothing, abMAC(i)) Then Return ERROR_INVALID_PARAMETER
        Next
        Dim abPacket(101) As Byte
        For i As Integer = 0 To 5
            abPacket(i) = &HFF
        Next
        For i As Integer = 0 To 15
            Array.Copy(abMAC, 0, abPacket, 6 + i * 6, 6)
        Next
        Try
            Using oUdp As New UdpClient()
                oUdp.EnableBroadcast = True
                oUdp.Send(abPacket, abPacket.Length, New IPEndPoint(IPAddress.Broadcast, 9))
            End Using
        Catch oEx As SocketException
            Return oEx.ErrorCode
        End Try
        Return 0
    End Function

End Module
