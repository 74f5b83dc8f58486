''' <summary>
''' Holds the settings of one activity as independent properties over private fields, with no logic
''' linking them. The field initialisers set the starting state: AutoPlay, FreeCollectPossible,
''' ClearSessionPossible, NameTranslationPossible and SourceCombo start True. AudioSourceNoneKey
''' starts as an empty string, and every other value starts False, zero or Nothing. Clone gives a
''' shallow copy that shares reference-type members with the original, and ToString returns Name.
''' </summary>
Public Class clsActivity
    Implements ICloneable

    Private m_AudioSourceNoneKey As String = "" ' the language for the audio source "no selection" item
    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone copies fields shallowly. Value fields and strings behave independently
        ' after the copy, but the clone and the original hold the same AudioSources SortedList and
        ' the same CustomActivity object, so adding or removing audio sources through one is seen
        ' by the other.
        Return Me.MemberwiseClone
    End Function

    Friend Property AudioSourceNoneKey() As String
        Get
            Return Me.m_AudioSourceNoneKey
        End Get
        Set(ByVal Value As String)
            ' Any string is accepted, including Nothing; no check is made against the keys in
            ' AudioSources.
            Me.m_AudioSourceNoneKey = Value
        End Set
    End Property

    Friend Property ClearSessionPossible() As Boolean
        Get
            Return Me.m_ClearSessionPossible
        End Get
        Set(ByVal Value As Boolean)
            Me.m_ClearSessionPossible = Value
        End Set
    End Property
    Friend Property CollectStudentTrack() As Boolean
        Get
            Return m_CollectStudentTrack
        End Get
        Set(ByVal Value As Boolean)
            m_CollectStudentTrack = Value
        End Set
    End Property
    Friend Property CollectMasterTrack() As Boolean
        Get
            Return m_CollectMasterTrack
        End Get
        Set(ByVal Value As Boolean)
            m_CollectMasterTrack = Value
        End Set
    End Property
    Friend Property CollectOtherTypes() As Boolean
        Get
            ' This property is backed by m_CollectOtherType, which starts False, unlike
            ' CollectStudentTrack and CollectMasterTrack, which start with the Boolean default of
            ' False only implicitly.
            Return Me.m_CollectOtherType
        End Get
        Set(ByVal Value As Boolean)
            Me.m_CollectOtherType = Value
        End Set
    End Property
    Friend Property FreeCollectPossible() As Boolean
        Get
            Return Me.m_FreeCollectPossible
        End Get
        Set(ByVal Value As Boolean)
            Me.m_FreeCollectPossible = Value
        End Set
    End Property


    Friend Property ModuleInfo() As Integer
        Get
            Return Me.m_ModuleInfo
        End Get
        Set(ByVal Value As Integer)
            Me.m_ModuleInfo = Value
        End Set
    End Property
    Friend Property SourceCombo() As Boolean
        Get
            Return Me.m_SourceCombo
        End Get
        Set(ByVal Value As Boolean)
            Me.m_SourceCombo = Value
        End Set
    End Property
    Friend Property StudentPlayerVisibleWhenActivityStarted() As BrandPridelio.TutorCommon.StudentPlayerVisibility
        Get
            ' The enum value is stored and returned unchanged in m_StudentPlayerHidden, with no
            ' conversion between the property's wording and the field's name.
            Return Me.m_StudentPlayerHidden
        End Get
        Set(ByVal Value As BrandPridelio.TutorCommon.StudentPlayerVisibility)
            Me.m_StudentPlayerHidden = Value
        End Set
    End Property

    Friend Property Name() As String
        Get
            Return Me.m_Name
        End Get
        Set(ByVal Value As String)
            Me.m_Name = Value
        End Set
    End Property

    Friend Property NameKey() As String
        Get
            Return Me.m_NameKey
        End Get
        Set(ByVal Value As String)
            Me.m_NameKey = Value
        End Set
    End Property

    Friend Property NameTranslationPossible() As Boolean
        Get
            Return Me.m_NameTranslationPossible
        End Get
        Set(ByVal Value As Boolean)
            Me.m_NameTranslationPossible = Value
        End Set
    End Property

    Friend Property AutoPlay() As Boolean
        Get
            ' AutoPlay reads and writes m_AutoPlayOnStart, which defaults to True, so AutoPlay
            ' reports True until a caller sets it False.
            Return m_AutoPlayOnStart
        End Get
        Set(ByVal Value As Boolean)
            m_AutoPlayOnStart = Value
        End Set
    End Property
    Friend Property RecordStudentTrack() As Boolean
        Get
            Return Me.m_RecStudentTrack
        End Get
        Set(ByVal Value As Boolean)
            Me.m_RecStudentTrack = Value
        End Set
    End Property
    Friend Property RecordMasterTrack() As Boolean
        Get
            Return Me.m_RecMasterTrack
        End Get
        Set(ByVal Value As Boolean)
            Me.m_RecMasterTrack = Value
        End Set
    End Property
    Friend Property FreeRecord() As Boolean
        Get
            Return Me.m_FreeRecord
        End Get
        Set(ByVal Value As Boolean)
            Me.m_FreeRecord = Value
        End Set
    End Property
    Friend Property Type() As Integer
        Get
            ' Type and ModuleInfo are plain integers that start at 0, and nothing in this class
            ' checks or limits their range.
            Return Me.m_Type
        End Get
        Set(ByVal Value As Integer)
            Me.m_Type = Value
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' Name is returned as is, so an activity whose Name was never set gives Nothing. Any code
        ' that turns the object into text, such as a list control displaying it, shows the Name.
        Return Name
    End Function


#Region "Member variables"
    'private member variables to hold activity related info
    Private m_StudentPlayerHidden As BrandPridelio.TutorCommon.StudentPlayerVisibility
    Private m_RecStudentTrack As Boolean
    Private m_AutoPlayOnStart As Boolean = True
    Private m_RecMasterTrack As Boolean
    Private m_FreeRecord As Boolean = False
    Private m_CollectStudentTrack As Boolean
    Private m_CollectMasterTrack As Boolean
    Private m_CollectOtherType As Boolean = False
    Private m_FreeCollectPossible As Boolean = True
    Private m_ClearSessionPossible As Boolean = True
    Private m_NameTranslationPossible As Boolean = True
    Private m_Type As Integer
    Private m_ModuleInfo As Integer
    Private m_Name As String
    Private m_NameKey As String
    ''' <summary>
    ''' CustomActivity stays Nothing unless assigned, and Clone copies only the reference.
    ''' </summary>
    Friend CustomActivity As CustomActivityLogic.CustomActivity = Nothing ' the custom activity
    Private m_SourceCombo As Boolean = True
    ''' <summary>
    ''' Each instance creates its own list. A SortedList keeps entries ordered by key and throws
    ''' ArgumentException when Add is given a key that is already present.
    ''' </summary>
    Friend AudioSources As New SortedList ' a sorted list with audio sources enum as keys and clsAudioSource objects as items
#End Region


End Class
