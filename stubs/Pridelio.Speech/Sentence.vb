' Stand-in for the text-to-speech engine (Pridelio.Speech.Sentence): one spoken sentence and its
' place in the generated audio, in milliseconds.
Namespace Pridelio.Speech

    Public Class Sentence
        Public Property Text As String
        Public Property StartTime As Integer
        Public Property EndTime As Integer
    End Class

End Namespace
