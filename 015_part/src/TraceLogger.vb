Option Strict On

Imports System.Diagnostics

Partial Public NotInheritable Class TraceLogger

    Private Sub WriteStatus(e As String, notify As Boolean)
        Trace.WriteLine("- " & e)
        ' Listeners get the bare message, without the trace's dash prefix.
        If notify Then RaiseEvent status(e)
    End Sub

End Class
