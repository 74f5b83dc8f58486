' The types that the media player interface (NPlayerApi, the state manager's player operations)
' and its callers share: the player's events, properties, calls and annotations.
Namespace NCommon

    ''' <summary>
    ''' The events a player reports, also published as a student's player state. The callers match
    ''' most codes by number: 2 and 38 stopped or opened, 3 playing, 4 and 5 paused, 7 recording,
    ''' 10 and 26 CD track info, 15 file closed, 16 track state, 17 to 28 CD and DVD player events,
    ''' 31 and 34 recording stopped, 37 error, 41 annotations read.
    ''' </summary>
    Public Enum TEventCallback
        None = 0
        EVENT_STOPPED = 2
        EVENT_PLAYING = 3
        EVENT_PAUSED = 4
        ''' <summary>The file is closed; as a post command, the player closes the file after playing it.</summary>
        File_Closed = 15
        FileClose = File_Closed
    End Enum

    ''' <summary>The properties read from and written to a player.</summary>
    Public Enum TProperty
        EDocumentName
        EErrorCode
        ESymbolicError
        ETrackStateInfo
        ETotalTracks
        ETrackNumber
        ETrackPosition
        ETrackDuration
        Audio_Pos
    End Enum

    ''' <summary>The result of a player or zip call.</summary>
    Public Enum TError
        ENoError = 0
        SUCCESS = ENoError
        enNone = ENoError
        ''' <summary>The call failed (a zip that could not be written).</summary>
        EFailed = 1
    End Enum

    ''' <summary>Commands sent to a player.</summary>
    Public Enum TEventCall
        Start
        Pause
        [Stop]
        STOP_PLAY_ANNOTATION_AUDIO
    End Enum

    ''' <summary>The bits of a player's track state (ETrackStateInfo).</summary>
    <Flags()> Public Enum TTrackState
        EPlaying = 1
        EPaused = 2
    End Enum

    ''' <summary>What an annotation callback reports.</summary>
    Public Enum TAnnotationCallType
        EVideoFrameShow
        EVideoFrameHide
    End Enum

    ''' <summary>The kinds of annotation a media file carries.</summary>
    Public Enum TAnnotationType
        EVideo
        EImage
        ESubtitle
        EText
        EHtml
    End Enum

    ''' <summary>An annotation of the open media file.</summary>
    Public Interface IPlayerAnnotation
        ReadOnly Property iId() As Integer
        ReadOnly Property iType() As TAnnotationType
        ReadOnly Property iFilename() As String
    End Interface

    ''' <summary>An annotation shown in a window of its own.</summary>
    Public Interface IAnnotationWithForms
        Inherits IPlayerAnnotation
        ReadOnly Property iForm() As System.Windows.Forms.Form
    End Interface

    ''' <summary>The audio object of the classroom that a player plays through.</summary>
    Public Interface IExternalAudioSource
    End Interface

    ''' <summary>The waveform of a player's track.</summary>
    Public Class TGraphData
    End Class

    Public Delegate Sub eventcallbackdelegate(ByVal a_PlayerEvent As TEventCallback)
    Public Delegate Sub annotationcallbackdelegate(ByVal a_Type As TAnnotationCallType, ByVal a_Annotation As IPlayerAnnotation)

End Namespace
