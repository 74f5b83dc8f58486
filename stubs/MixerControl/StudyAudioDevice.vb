' Stand-in for the audio mixer control library (MixerControl): the recording lines of the sound
' card's mixer that the tutor selects as the source of an activity. No mixer device is driven here.
Namespace MixerControl

    Public Enum StudyAudioDevice
        Unknown = -1
        Mic
        Ext
        Cd
    End Enum

End Namespace
