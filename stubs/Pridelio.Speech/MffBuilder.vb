' Stand-in for the media file builder (Pridelio.Speech.MffBuilder) that encodes generated speech
' into the suite's MFF media file. No encoder is here: the MFF file gets the speech's WAV audio as
' it is. Progress is raised for each sentence, Completed with the file's name at the end.
Namespace Pridelio.Speech

    Public Class MffBuilder
        Public Delegate Sub MffProgressHandler(ByVal sender As MffBuilder, ByVal args As MffProgressEventArgs)
        Public Delegate Sub MffCompletedHandler(ByVal sender As MffBuilder, ByVal args As MffCompletedEventArgs)

        Public Event Progress As MffProgressHandler
        Public Event Completed As MffCompletedHandler

        Public Sub Build(ByVal wavFile As String, ByVal sentences As Sentence(), ByVal mffFile As String)
            File.Copy(wavFile, mffFile, True)
            For i As Integer = 1 To sentences.Length
                RaiseEvent Progress(Me, New MffProgressEventArgs(i, sentences.Length))
            Next
            RaiseEvent Completed(Me, New MffCompletedEventArgs(mffFile))
        End Sub

        Public Class MffProgressEventArgs
            Inherits EventArgs

            Public ReadOnly Property CurrentSentence As Integer
            Public ReadOnly Property TotalSentences As Integer

            Public Sub New(ByVal current As Integer, ByVal total As Integer)
                CurrentSentence = current
                TotalSentences = total
            End Sub
        End Class

        Public Class MffCompletedEventArgs
            Inherits EventArgs

            Public ReadOnly Property Filename As String

            Public Sub New(ByVal filename As String)
                Me.Filename = filename
            End Sub
        End Class
    End Class

End Namespace
