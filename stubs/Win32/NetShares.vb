' Stand-in for the Windows server service's list of shared folders (netapi32 NetShareAdd and
' NetShareGetInfo, WMI's Win32_Share). Shares are kept in this process only: no folder is served
' to the network.
Public NotInheritable Class NetShares

    Public Const NERR_UnknownDevDir As Integer = 2116
    Public Const NERR_DuplicateShare As Integer = 2118
    Public Const NERR_NetNameNotFound As Integer = 2310

    ''' <summary>Share name -> shared folder.</summary>
    Public Shared ReadOnly Shares As New SortedList(Of String, String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>0, or NERR_DuplicateShare for a name in use, NERR_UnknownDevDir for no such folder.</summary>
    Public Shared Function Add(ByVal sName As String, ByVal sPath As String) As Integer
        SyncLock Shares
            If Shares.ContainsKey(sName) Then Return NERR_DuplicateShare
            If Not IO.Directory.Exists(sPath) Then Return NERR_UnknownDevDir
            Shares.Add(sName, sPath)
        End SyncLock
        Return 0
    End Function

    ''' <summary>The name the folder sPath is shared under, or Nothing.</summary>
    Public Shared Function ShareName(ByVal sPath As String) As String
        SyncLock Shares
            For Each oShare As KeyValuePair(Of String, String) In Shares
                If oShare.Value.Equals(sPath) Then Return oShare.Key
            Next
        End SyncLock
        Return Nothing
    End Function

End Class
