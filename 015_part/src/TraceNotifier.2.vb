Partial Public NotInheritable Class TraceNotifier

    Private Sub WriteTrace(ByVal message As String, ByVal notify As Boolean)
        Trace.WriteLine(Resources.GetString(128608542) + message)
        If notify Then
            ' Raised after tracing; does nothing when no listener has subscribed.
            RaiseEvent MessageReceived(message)
        End If
    End Sub

End Class
