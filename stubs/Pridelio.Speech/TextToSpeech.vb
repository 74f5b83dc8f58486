' Stand-in for the text-to-speech engine (Pridelio.Speech.TextToSpeech). It "speaks" without a
' speech engine: it splits the text into sentences, gives each a length from its words and the
' speech rate, writes that much silence (with the beep and pause the settings ask for) to a WAV
' file, and raises Progress for each sentence and Completed with the sentences at the end.
Imports System.Text.RegularExpressions

Namespace Pridelio.Speech

    Public Class TextToSpeech
        Public Delegate Sub SpeechProgressHandler(ByVal args As SpeechProgressEventArgs)
        Public Delegate Sub SpeechCompletedHandler(ByVal args As SpeechCompletedEventArgs)

        Public Event Progress As SpeechProgressHandler
        Public Event Completed As SpeechCompletedHandler

        Private Const WORD_MS As Integer = 400
        Private Const BEEP_MS As Integer = 200

        Public Property Voice As String = DefaultVoiceProvider.DefaultVoiceId
        ''' <summary>-10 (slowest) to 10 (fastest).</summary>
        Public Property Rate As Integer
        Public Property Beep As Boolean
        Public Property Silence As Boolean
        ''' <summary>The pause after a sentence, in percent of the sentence's length.</summary>
        Public Property SilenceFactor As Integer = 150

        Public Sub Speak(ByVal text As String, ByVal wavFile As String)
            Dim parts As New List(Of String)
            For Each part As String In Regex.Split(If(text, ""), "(?<=[.!?])\s+|\r?\n")
                If part.Trim.Length > 0 Then parts.Add(part.Trim)
            Next

            Dim sentences As New List(Of Sentence)
            Dim tones As New List(Of Integer)
            Dim position As Integer = 0
            For i As Integer = 0 To parts.Count - 1
                Dim words As Integer = parts(i).Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries).Length
                Dim length As Integer = CInt(words * WORD_MS * (1 - Rate * 0.05))
                sentences.Add(New Sentence With {.Text = parts(i), .StartTime = position, .EndTime = position + length})
                position += length
                If Beep Then
                    tones.Add(position)
                    position += BEEP_MS
                End If
                If Silence Then position += length * SilenceFactor \ 100
                RaiseEvent Progress(New SpeechProgressEventArgs(i + 1, parts.Count))
            Next

            Dim samples(position * WaveFile.SAMPLES_PER_MS - 1) As Short
            For Each start As Integer In tones
                For s As Integer = 0 To BEEP_MS * WaveFile.SAMPLES_PER_MS - 1
                    samples(start * WaveFile.SAMPLES_PER_MS + s) = CShort(8000 * Math.Sin(2 * Math.PI * 1000 * s / (1000 * WaveFile.SAMPLES_PER_MS)))
                Next
            Next
            WaveFile.Write(wavFile, samples)

            RaiseEvent Completed(New SpeechCompletedEventArgs(sentences.ToArray))
        End Sub

        Public Class SpeechProgressEventArgs
            Inherits EventArgs

            Public ReadOnly Property CurrentSentence As Integer
            Public ReadOnly Property TotalSentences As Integer

            Public Sub New(ByVal current As Integer, ByVal total As Integer)
                CurrentSentence = current
                TotalSentences = total
            End Sub
        End Class

        Public Class SpeechCompletedEventArgs
            Inherits EventArgs

            Public ReadOnly Property Sentences As Sentence()

            Public Sub New(ByVal sentences As Sentence())
                Me.Sentences = sentences
            End Sub
        End Class
    End Class

    ''' <summary>Mono 16-bit PCM WAV files at 8 kHz.</summary>
    Friend Module WaveFile
        Public Const SAMPLES_PER_MS As Integer = 8

        Public Sub Write(ByVal path As String, ByVal samples As Short())
            Using w As New BinaryWriter(File.Create(path))
                w.Write("RIFF".ToCharArray)
                w.Write(36 + samples.Length * 2)
                w.Write("WAVEfmt ".ToCharArray)
                w.Write(16)
                w.Write(CShort(1))
                w.Write(CShort(1))
                w.Write(SAMPLES_PER_MS * 1000)
                w.Write(SAMPLES_PER_MS * 2000)
                w.Write(CShort(2))
                w.Write(CShort(16))
                w.Write("data".ToCharArray)
                w.Write(samples.Length * 2)
                For Each sample As Short In samples
                    w.Write(sample)
                Next
            End Using
        End Sub
    End Module

End Namespace
