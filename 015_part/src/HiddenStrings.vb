' Keep the calls to the hidden-string tables compiling. The texts stay hidden: no decoder, each call
' gives back its number as text.

Public NotInheritable Class StringDecoder
    Public Shared Function Decode(ByVal id As Integer) As String
        Return id.ToString()
    End Function
End Class

Public NotInheritable Class Resources
    Public Shared Function GetString(ByVal id As Integer) As String
        Return id.ToString()
    End Function
End Class
