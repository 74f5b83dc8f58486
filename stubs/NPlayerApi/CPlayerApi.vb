' Stand-in for the media player library (NPlayerApi.CPlayerApi), the session's own player. No
' audio device and no decoder: it opens a file (EDocumentName), takes the length of a WAV file
' from its header, counts the position on a clock while "playing", and reports each change through
' its event callback with the player's event codes. Other files open with no known length and play
' until stopped. A file carries no annotations, bookmarks or waveform here.
Imports System.Diagnostics
Imports System.Threading
Imports NCommon

Namespace NPlayerApi

    Public Class CPlayerApi

        ' The event codes that TEventCallback does not name (see NCommon.TEventCallback).
        Private Const EVENT_TRACK_STATE As Integer = 16
        Private Const EVENT_ERROR As Integer = 37
        Private Const EVENT_ANNOTATIONS_READ As Integer = 41
        Private Const ERROR_FILE_NOT_FOUND As Long = 2

        Public Property EventCallback As eventcallbackdelegate
        Public Property AnnotationCallback As annotationcallbackdelegate

        Private ReadOnly m_Properties As New Dictionary(Of TProperty, Object)
        Private ReadOnly m_Clock As New Stopwatch
        Private m_sDocument As String = ""
        Private m_lDuration As Long = -1
        Private m_lPosition As Long
        Private m_lPauseAt As Long = -1
        Private m_State As TTrackState
        Private m_tmrEnd As Timer
        Private m_lStopAt As Long
        Private m_iRun As Integer

        Public Sub New(ByVal cmc As IExternalAudioSource, ByVal owner As System.Windows.Forms.Control)
        End Sub

        Public Function GetProperty(Of T)(ByVal a_Type As TProperty, ByVal a_Props As UInt32) As T
            Dim value As Object
            SyncLock Me
                Select Case a_Type
                    Case TProperty.EDocumentName : value = m_sDocument
                    Case TProperty.ETrackStateInfo : value = CLng(m_State)
                    Case TProperty.ETotalTracks, TProperty.ETrackNumber : value = If(m_sDocument.Length > 0, 1L, 0L)
                    Case TProperty.ETrackPosition : value = Position() \ 1000
                    Case TProperty.ETrackDuration : value = Math.Max(m_lDuration, 0) \ 1000
                    Case TProperty.Audio_Pos : value = Position()
                    Case Else : m_Properties.TryGetValue(a_Type, value)
                End Select
            End SyncLock
            If value Is Nothing Then Return Nothing
            If TypeOf value Is T Then Return DirectCast(value, T)
            Return CType(Convert.ChangeType(value, GetType(T)), T)
        End Function

        Public Sub SetProperty(Of T)(ByVal a_Type As TProperty, ByVal a_Value As T, ByVal a_Props As UInt32)
            Select Case a_Type
                Case TProperty.EDocumentName
                    Open(CStr(CObj(a_Value)))
                Case TProperty.Audio_Pos
                    SyncLock Me
                        m_lPosition = CLng(CObj(a_Value))
                        If m_lDuration >= 0 Then m_lPosition = Math.Min(m_lPosition, m_lDuration)
                        m_Clock.Reset()
                        If m_State = TTrackState.EPlaying Then Run()
                    End SyncLock
                Case Else
                    SyncLock Me
                        m_Properties(a_Type) = a_Value
                    End SyncLock
            End Select
        End Sub

        Public Sub PropertyInit()
            SyncLock Me
                m_Properties.Clear()
            End SyncLock
        End Sub

        Public Function GetPropertyContainer() As UInt32
            Return 0UI
        End Function

        Public Sub EventCall(ByVal a_EventCall As TEventCall, ByVal a_Props As UInt32)
            Dim events As New List(Of Integer)
            SyncLock Me
                If m_sDocument.Length = 0 Then Return
                Select Case a_EventCall
                    Case TEventCall.Start
                        If m_State <> TTrackState.EPlaying Then
                            m_State = TTrackState.EPlaying
                            Run()
                            events.AddRange({TEventCallback.EVENT_PLAYING, EVENT_TRACK_STATE})
                        End If
                    Case TEventCall.Pause
                        If m_State = TTrackState.EPlaying Then
                            Halt(TTrackState.EPaused, Position())
                            events.AddRange({TEventCallback.EVENT_PAUSED, EVENT_TRACK_STATE})
                        End If
                    Case TEventCall.Stop
                        Halt(0, 0)
                        events.AddRange({TEventCallback.EVENT_STOPPED, EVENT_TRACK_STATE})
                End Select
            End SyncLock
            Raise(events)
        End Sub

        ''' <summary>Playing pauses when it reaches a_End (milliseconds).</summary>
        Public Sub EnablePauseBookmark(ByVal a_Start As Long, ByVal a_End As Long)
            SyncLock Me
                m_lPauseAt = a_End
                If m_State = TTrackState.EPlaying Then Run()
            End SyncLock
        End Sub

        Public Sub DisablePauseBookmarks()
            SyncLock Me
                m_lPauseAt = -1
                If m_State = TTrackState.EPlaying Then Run()
            End SyncLock
        End Sub

        Public Sub GetBookmarkPosition(ByVal a_Bookmark As Integer, ByRef a_Position As Long)
            a_Position = -1
        End Sub

        Public Function GetAnnotations() As List(Of IPlayerAnnotation)
            Return New List(Of IPlayerAnnotation)
        End Function

        Public Function GetProgramWaveform() As TGraphData
            Return New TGraphData
        End Function

        Public Function GetStudentWaveform() As TGraphData
            Return New TGraphData
        End Function

        ''' <summary>Closes the open file, then opens a_File; an empty name only closes.</summary>
        Private Sub Open(ByVal a_File As String)
            Dim events As New List(Of Integer)
            SyncLock Me
                If m_sDocument.Length > 0 Then
                    Halt(0, 0)
                    m_sDocument = ""
                    events.Add(TEventCallback.File_Closed)
                End If
                If Not String.IsNullOrEmpty(a_File) Then
                    If File.Exists(a_File) Then
                        m_sDocument = a_File
                        m_lDuration = WaveLength(a_File)
                        m_lPauseAt = -1
                        events.AddRange({TEventCallback.EVENT_STOPPED, EVENT_ANNOTATIONS_READ})
                    Else
                        m_Properties(TProperty.EErrorCode) = ERROR_FILE_NOT_FOUND
                        m_Properties(TProperty.ESymbolicError) = "File not found: " & a_File
                        events.Add(EVENT_ERROR)
                    End If
                End If
            End SyncLock
            Raise(events)
        End Sub

        ''' <summary>The length of a PCM WAV file in milliseconds, or -1 when the file is no WAV file.</summary>
        Private Shared Function WaveLength(ByVal a_File As String) As Long
            Try
                Using r As New BinaryReader(File.OpenRead(a_File))
                    If New String(r.ReadChars(4)) <> "RIFF" Then Return -1
                    r.ReadInt32()
                    If New String(r.ReadChars(4)) <> "WAVE" Then Return -1
                    Dim byteRate As Integer = 0
                    Do While r.BaseStream.Position + 8 <= r.BaseStream.Length
                        Dim chunk As String = New String(r.ReadChars(4))
                        Dim size As Integer = r.ReadInt32()
                        If chunk = "data" Then Return If(byteRate > 0, CLng(size) * 1000 \ byteRate, -1)
                        Dim body As Byte() = r.ReadBytes(size + (size And 1))
                        If chunk = "fmt " AndAlso body.Length >= 12 Then byteRate = BitConverter.ToInt32(body, 8)
                    Loop
                End Using
            Catch ex As IOException
            End Try
            Return -1
        End Function

        ''' <summary>Stops the clock and drops its timer; a timer that still fires is let pass.</summary>
        Public Sub Dispose()
            SyncLock Me
                Halt(0, 0)
            End SyncLock
        End Sub

        Private Function Position() As Long
            Dim pos As Long = m_lPosition + m_Clock.ElapsedMilliseconds
            Return If(m_lDuration >= 0, Math.Min(pos, m_lDuration), pos)
        End Function

        ''' <summary>Runs the clock from the current position and times the next stop or pause point.</summary>
        Private Sub Run()
            m_lPosition = Position()
            m_Clock.Restart()
            Dim stopAt As Long = m_lDuration
            If m_lPauseAt > m_lPosition AndAlso (stopAt < 0 OrElse m_lPauseAt < stopAt) Then stopAt = m_lPauseAt
            If m_tmrEnd IsNot Nothing Then m_tmrEnd.Dispose()
            m_iRun += 1
            m_lStopAt = stopAt
            m_tmrEnd = If(stopAt < 0, Nothing, New Timer(AddressOf EndReached, m_iRun, stopAt - m_lPosition, Timeout.Infinite))
        End Sub

        Private Sub Halt(ByVal a_State As TTrackState, ByVal a_Position As Long)
            m_Clock.Reset()
            m_lPosition = a_Position
            m_State = a_State
            If m_tmrEnd IsNot Nothing Then m_tmrEnd.Dispose()
            m_tmrEnd = Nothing
            m_iRun += 1
        End Sub

        Private Sub EndReached(ByVal a_Run As Object)
            Dim events As New List(Of Integer)
            SyncLock Me
                ' A timer replaced by a later start, seek or stop may still fire once: it is let pass.
                If CInt(a_Run) <> m_iRun Then Return
                If m_lStopAt = m_lPauseAt AndAlso m_lPauseAt <> m_lDuration Then
                    Halt(TTrackState.EPaused, m_lPauseAt)
                    events.AddRange({TEventCallback.EVENT_PAUSED, EVENT_TRACK_STATE})
                Else
                    Halt(0, 0)
                    events.AddRange({TEventCallback.EVENT_STOPPED, EVENT_TRACK_STATE})
                End If
            End SyncLock
            Raise(events)
        End Sub

        Private Sub Raise(ByVal a_Events As List(Of Integer))
            Dim callback As eventcallbackdelegate = EventCallback
            If callback Is Nothing Then Return
            For Each code As Integer In a_Events
                callback(CType(code, TEventCallback))
            Next
        End Sub

    End Class

End Namespace
