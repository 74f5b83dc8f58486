' Stand-in for the text-to-speech settings library (TTSSettings.TTSSetting): the settings that
' the TTS settings dialog edits and hands back to the tutor.
Namespace TTSSettings

    Public Class TTSSetting
        Public Property Text As String = ""
        Public Property Voice As String = ""
        ''' <summary>-10 (slowest) to 10 (fastest).</summary>
        Public Property PlaybackRate As Integer
        Public Property Bookmarks As Boolean
        Public Property Subtitles As Boolean
        Public Property Beep As Boolean
        Public Property Silence As Boolean
        ''' <summary>The pause after each sentence, in percent of the sentence (100 to 500).</summary>
        Public Property SilenceFactor As Integer = 150
    End Class

End Namespace
