#Region " Option Statements "

Option Explicit On
Option Strict On

#End Region

#Region " TraceLogger "

Partial Public NotInheritable Class TraceLogger

#Region " Methods "

    ''' <summary>
    ''' Writes the message to the trace output and optionally
    ''' raises the TracedMsg event.
    ''' </summary>
    ''' <param name="message">The message text.</param>
    ''' <param name="asEvent">Indicates whether the message should be sent as event.</param>
    Private Sub WriteTrace(ByVal message As String, ByVal asEvent As Boolean)

        ' Written whether or not the event is raised; a Nothing message prints only the prefix.
        Trace.WriteLine("[SYNEVEL Trace] " & message)

        If asEvent Then
            ' Handlers get the bare message without the trace prefix.
            RaiseEvent TracedMsg(message)
        End If
    End Sub

#End Region

End Class

#End Region
