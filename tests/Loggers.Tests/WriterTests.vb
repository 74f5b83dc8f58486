Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
Imports Xunit

' Each writer traces its prefix and the message, and hands the bare message to its event's listeners
' only when asked to. The writers are private and their callers are not in this source: the tests call
' them by reflection. The trace listeners are shared, so every case runs in this one class.
Public Class WriterTests
    Implements IDisposable

    Private ReadOnly m_Trace As New StringWriter()
    Private ReadOnly m_Listener As New TextWriterTraceListener(m_Trace)
    Private ReadOnly m_Heard As New List(Of String)

    Public Sub New()
        Trace.Listeners.Add(m_Listener)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Trace.Listeners.Remove(m_Listener)
    End Sub

    Private Sub Heard(ByVal message As String)
        m_Heard.Add(message)
    End Sub

    <Theory>
    <InlineData(GetType(Logger), "FireMessage", "MessageOut", "StudyConfig: ")>
    <InlineData(GetType(TraceLogger), "WriteTrace", "TracedMsg", "[SYNEVEL Trace] ")>
    <InlineData(GetType(TraceLogger), "WriteStatus", "status", "- ")>
    <InlineData(GetType(TraceNotifier), "AddLine", "AddedLine", "601594382")>
    <InlineData(GetType(TraceNotifier), "WriteTrace", "MessageReceived", "128608542")>
    <InlineData(GetType(MessageLogger), "WriteMessage", "MessageLogged", "1339625689")>
    Public Sub TracesTheMessageAndRaisesItsEventOnlyWhenAsked(ByVal type As Type, ByVal method As String, ByVal eventName As String, ByVal prefix As String)
        Dim writer As Object = Activator.CreateInstance(type, True)
        Dim handler As EventInfo = type.GetEvent(eventName)
        handler.AddEventHandler(writer, [Delegate].CreateDelegate(handler.EventHandlerType, Me, "Heard"))
        Dim write As MethodInfo = type.GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance)

        write.Invoke(writer, New Object() {"quiet", False})
        write.Invoke(writer, New Object() {"told", True})
        m_Listener.Flush()

        Assert.Equal(prefix & "quiet" & Environment.NewLine & prefix & "told" & Environment.NewLine, m_Trace.ToString())
        Assert.Equal(New String() {"told"}, m_Heard.ToArray())
    End Sub

End Class
