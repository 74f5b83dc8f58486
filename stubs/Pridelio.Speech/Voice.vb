' Stand-in for the text-to-speech engine's voices (Pridelio.Speech.Voice, DefaultVoiceProvider).
' The stand-in engine has one voice of its own; no speech engine of the system is asked.
Namespace Pridelio.Speech

    Public Class Voice
        Public ReadOnly Property Id As String
        Public ReadOnly Property Name As String

        Public Sub New(ByVal id As String, ByVal name As String)
            Me.Id = id
            Me.Name = name
        End Sub
    End Class

    Public Class DefaultVoiceProvider
        Public Const DefaultVoiceId As String = "default"

        Public Function GetAvailableVoices() As Voice()
            Return New Voice() {New Voice(DefaultVoiceId, "Default voice")}
        End Function
    End Class

End Namespace
