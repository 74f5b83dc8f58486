' Stand-in for the network drive lookup (mpr WNetGetConnection) behind Interaction.GetUNCpath:
' the network share that a mapped drive letter such as "Z:" stands for. There are no drive
' letters here, so no drive is mapped to a share.
Public NotInheritable Class Interaction

    ''' <summary>"\\server\share" for a mapped drive; Nothing for every drive here.</summary>
    Public Shared Function GetUNCpath(ByVal sDrive As String) As String
        Return Nothing
    End Function

End Class
