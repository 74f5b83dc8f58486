Option Strict On

Imports System.Diagnostics

Partial Public NotInheritable Class TraceLogger

    Private Sub WriteStatus(message As String, notify As Boolean)
        Trace.WriteLine("- " & message)
        ' Listeners get the bare message, without the trace's dash prefix.
        If notify Then RaiseEvent status(message)
    End Sub

End Class
