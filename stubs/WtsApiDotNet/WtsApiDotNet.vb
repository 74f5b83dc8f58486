' Stand-in for the .NET wrapper of wtsapi32 (Interop.WtsApiDotNet) and its window message numbers
' (Interop.WIN). There are no Windows terminal-services sessions here: registering a window for
' session change messages registers nothing, and no such message comes.
Namespace Interop

    Public Module WtsApiDotNet

        ''' <summary>Registers nothing; False, as for a registration that was not made.</summary>
        Public Function WTSRegisterSessionNotification(ByVal hWnd As IntPtr, ByVal dwFlags As Integer) As Boolean
            Return False
        End Function

    End Module

    Public NotInheritable Class WIN
        Public Const WM_QUERYENDSESSION As Integer = &H11
        Public Const WM_WTSSESSION_CHANGE As Integer = &H2B1
    End Class

End Namespace
