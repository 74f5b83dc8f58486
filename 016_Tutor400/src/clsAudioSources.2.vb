''' <summary>
''' The media sources by the text of their ID, as AUDIOSOURCES("4") gives the file source.
''' </summary>
Partial Public Class clsAudioSources
    Default Public ReadOnly Property Item(ByVal sID As String) As clsAudioSource
        Get
            Return CType(Items(sID), clsAudioSource)
        End Get
    End Property
End Class
