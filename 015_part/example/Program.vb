' Example of the loggers: each writes a message to the trace output (here the console) and hands it
' to its listeners. Their write methods are private and what calls them is not in this source, so the
' example calls them by reflection.
Imports System.Reflection

Module Program

    Private Sub Write(ByVal logger As Object, ByVal method As String, ByVal message As String)
        logger.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(logger, New Object() {message, True})
    End Sub

    Private Sub Heard(ByVal message As String)
        Console.WriteLine("  listener got: " & message)
    End Sub

    Sub Main()
        Trace.Listeners.Add(New ConsoleTraceListener())

        Dim log As New Logger()
        AddHandler log.MessageOut, AddressOf Heard
        Write(log, "FireMessage", "Logger message")

        Dim tracer As New TraceLogger()
        AddHandler tracer.TracedMsg, AddressOf Heard
        AddHandler tracer.status, AddressOf Heard
        Write(tracer, "WriteTrace", "TraceLogger trace")
        Write(tracer, "WriteStatus", "TraceLogger status")

        Dim notifier As New TraceNotifier()
        AddHandler notifier.AddedLine, AddressOf Heard
        AddHandler notifier.MessageReceived, AddressOf Heard
        Write(notifier, "AddLine", "TraceNotifier line")
        Write(notifier, "WriteTrace", "TraceNotifier trace")

        Dim messages As New MessageLogger()
        AddHandler messages.MessageLogged, AddressOf Heard
        Write(messages, "WriteMessage", "MessageLogger message")
    End Sub

End Module
