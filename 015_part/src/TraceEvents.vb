' The events that the trace writers raise: each hands its listeners the bare message.

Partial Public NotInheritable Class TraceLogger
    Public Event TracedMsg(ByVal message As String)
    Public Event status(ByVal message As String)
End Class

Partial Public NotInheritable Class TraceNotifier
    Public Event AddedLine(ByVal line As String)
    Public Event MessageReceived(ByVal message As String)
End Class
