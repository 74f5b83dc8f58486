Partial Public NotInheritable Class TraceNotifier

    ''' <summary>
    ''' Adds a line to the log and raises an event if specified
    ''' </summary>
    Private Sub AddLine(line As String, notify As Boolean)
        Trace.WriteLine(StringDecoder.Decode(601594382) & line)
        If notify Then
            ' Listeners receive the line without the trace log prefix.
            RaiseEvent AddedLine(line)
        End If
    End Sub

End Class
