''' -----------------------------------------------------------------------------
''' Project	 : Tutor400
''' Class	 : clsAudioSource
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' 	Contains the attribute for a media source on the workstation
''' </summary>
''' <remarks>
''' </remarks>
''' <history>
''' 	[Administrator]	17.11.2005	Created
''' </history>
''' -----------------------------------------------------------------------------
<Serializable()> Public Class clsAudioSource
    Implements ICloneable

    ''' <summary>
    ''' Shallow copy is enough here: every field is a Boolean, Integer or String, so the copy shares
    ''' no changeable state with the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone
    End Function

    '' 
    '' Properties
    ''

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns or sets a value indicating whether the mediasource can reserve the mixer
    ''' </summary>
    ''' <value></value>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	[Administrator]	08.10.2007	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Property ReserveMixer() As Boolean
        Get
            Return m_bReserveMixer
        End Get
        Set(ByVal Value As Boolean)
            m_bReserveMixer = Value
        End Set
    End Property
    Private m_bReserveMixer As Boolean

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns or sets a value indicating whether the mediasource can reserve the player
    ''' </summary>
    ''' <value></value>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	[Administrator]	08.10.2007	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Property ReservePlayer() As Boolean
        Get
            Return m_bReservePlayer
        End Get
        Set(ByVal Value As Boolean)
            m_bReservePlayer = Value
        End Set
    End Property
    Private m_bReservePlayer As Boolean

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns or sets a value indicating whether the mediasource is a loopback source
    ''' </summary>
    ''' <value></value>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	[Administrator]	07.12.2007	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Property LoopbackSource() As Boolean
        Get
            Return m_bLoopbackSource
        End Get
        Set(ByVal Value As Boolean)
            m_bLoopbackSource = Value
        End Set
    End Property
    Private m_bLoopbackSource As Boolean

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns or sets a value indicating whether the mediasource is a VOIP source
    ''' </summary>
    ''' <value></value>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	[Administrator]	07.12.2007	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Property VoipSource() As Boolean
        Get
            Return m_bVoipSource
        End Get
        Set(ByVal Value As Boolean)
            m_bVoipSource = Value
        End Set
    End Property
    Private m_bVoipSource As Boolean

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns or sets the name of the audiosource
    ''' </summary>
    ''' <value></value>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	[Administrator]	07.12.2007	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Property Name() As String
        Get
            Return m_sName
        End Get
        Set(ByVal Value As String)
            m_sName = Value
        End Set
    End Property
    Private m_sName As String

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns or sets the language key of the audiosource
    ''' </summary>
    ''' <value></value>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	[Administrator]	07.12.2007	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Property NameKey() As String
        Get
            Return m_sNameKey
        End Get
        Set(ByVal Value As String)
            m_sNameKey = Value
        End Set
    End Property
    Private m_sNameKey As String

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns or sets the ID of the audiosource
    ''' </summary>
    ''' <value></value>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	[Administrator]	07.12.2007	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Property ID() As Integer
        Get
            Return m_iID
        End Get
        Set(ByVal Value As Integer)
            m_iID = Value
        End Set
    End Property
    Private m_iID As Integer

    '' 
    '' Methods
    ''

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' returns the name of the audiosource
    ''' </summary>
    ''' <returns>name of the audiosource</returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	[Administrator]	07.12.2007	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overrides Function ToString() As String
        ' Returns Nothing until Name is set. Initialize fills Name from localized text, while
        ' NameKey keeps the fixed key, so the displayed text follows the language and the key does
        ' not.
        Return Me.Name
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' returns the result of the comparison
    ''' </summary>
    ''' <param name="oObject"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	[Administrator]	07.12.2007	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Public Overloads Function Equals(ByVal oObject As Object) As Boolean
        Return MyBase.Equals(oObject)
    End Function

    Public Sub New()
        MyBase.New()
    End Sub

End Class

''' -----------------------------------------------------------------------------
''' Project	 : Tutor400
''' Class	 : clsAudioSources
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' 	A collection of audiosources available on the workstation
''' </summary>
''' <remarks>
''' </remarks>
''' <history>
''' 	[Administrator]	17.11.2005	Created
''' </history>
''' -----------------------------------------------------------------------------
Public Class clsAudioSources

    '' 
    '' Constants
    ''
    Public Shared AUDIOSOURCEPARAM_RESERVE_MIXER As Boolean = True  ' Audiosource can reserve a mixer line

    '' 
    '' Variables
    ''
    Friend Items As New SortedList   ' Hold the available audiosources

    '' 
    '' Properties
    ''
    Public AUDIOSOURCETYPE_NONE As Integer = 1
    ''' <summary>
    ''' These type IDs are instance fields, not constants. Initialize uses each one as the source ID
    ''' and, as text, as its key in Items.
    ''' </summary>
    Public AUDIOSOURCETYPE_TUTOR As Integer = 2
    Public AUDIOSOURCETYPE_STUDENT As Integer = 3
    Public AUDIOSOURCETYPE_FILE As Integer = 4
    Public AUDIOSOURCETYPE_CD As Integer = 5
    Public AUDIOSOURCETYPE_DVD As Integer = 6
    Public AUDIOSOURCETYPE_EXTERNAL As Integer = 7
    Public AUDIOSOURCETYPE_VIDEOSTREAM As Integer = 8
    Public AUDIOSOURCETYPE_TUTOR_PLAYER As Integer = 9
    Public AUDIOSOURCETYPE_TUTOR_PC As Integer = 10
    Public AUDIOSOURCETYPE_TTS As Integer = 11

    '' 
    '' Methods
    ''
    Public Sub Initialize()
        ' The flag is Shared, so every instance sees the value from the last Initialize call. On
        ' Vista and later it is False, and then no source reports ReserveMixer True.
        If APPMODEL.OSVersion >= BrandPridelio.TutorCommon.WinOSVersion.Vista Then
            AUDIOSOURCEPARAM_RESERVE_MIXER = False
        Else
            AUDIOSOURCEPARAM_RESERVE_MIXER = True
        End If

        ' Items is a SortedList keyed by the ID as text. Calling Initialize twice on one instance
        ' throws ArgumentException at the first duplicate key. Enumeration is in text order, "1",
        ' "10", "11", "2" ... "9", not numeric order.
        Dim oSource As clsAudioSource

        oSource = New clsAudioSource
        oSource.ID = AUDIOSOURCETYPE_NONE
        oSource.Name = LOCAL.Text("MEDIASOURCE_NONE", "None")
        oSource.NameKey = "MEDIASOURCE_NONE"
        oSource.LoopbackSource = False
        oSource.VoipSource = False
        oSource.ReserveMixer = False
        oSource.ReservePlayer = False
        Items.Add(oSource.ID.ToString, oSource)

        ' Only Tutor, External, CD, DVD, Tutor player and Tutor PC take the OS-dependent mixer
        ' flag. Every other source is fixed to False.
        oSource = New clsAudioSource
        oSource.ID = AUDIOSOURCETYPE_TUTOR
        oSource.Name = LOCAL.Text("MEDIASOURCE_TUTOR", "Tutor")
        oSource.NameKey = "MEDIASOURCE_TUTOR"
        oSource.LoopbackSource = False
        oSource.VoipSource = True
        oSource.ReserveMixer = AUDIOSOURCEPARAM_RESERVE_MIXER
        oSource.ReservePlayer = False
        Items.Add(oSource.ID.ToString, oSource)

        oSource = New clsAudioSource
        oSource.ID = AUDIOSOURCETYPE_STUDENT
        oSource.Name = LOCAL.Text("MEDIASOURCE_STUDENT", "Student")
        oSource.NameKey = "MEDIASOURCE_STUDENT"
        oSource.LoopbackSource = False
        oSource.VoipSource = True
        oSource.ReserveMixer = False
        oSource.ReservePlayer = False
        Items.Add(oSource.ID.ToString, oSource)

        ' ReservePlayer is True for File, CD, DVD, Video stream and Text-to-speech, and False for
        ' all others.
        oSource = New clsAudioSource
        oSource.ID = AUDIOSOURCETYPE_FILE
        oSource.Name = LOCAL.Text("MEDIASOURCE_FILE", "File")
        oSource.NameKey = "MEDIASOURCE_FILE"
        oSource.LoopbackSource = False
        oSource.VoipSource = False
        oSource.ReserveMixer = False
        oSource.ReservePlayer = True
        Items.Add(oSource.ID.ToString, oSource)

        ' External (7) is added before CD (5). The order of the Add calls has no effect, because
        ' the SortedList orders by key.
        oSource = New clsAudioSource
        oSource.ID = AUDIOSOURCETYPE_EXTERNAL
        oSource.Name = LOCAL.Text("MEDIASOURCE_EXTERNAL", "External source")
        oSource.NameKey = "MEDIASOURCE_EXTERNAL"
        ' LoopbackSource is True only for External, CD, DVD, Tutor player and Tutor PC.
        oSource.LoopbackSource = True
        oSource.VoipSource = True
        oSource.ReserveMixer = AUDIOSOURCEPARAM_RESERVE_MIXER
        oSource.ReservePlayer = False
        Items.Add(oSource.ID.ToString, oSource)

        oSource = New clsAudioSource
        oSource.ID = AUDIOSOURCETYPE_CD
        oSource.Name = LOCAL.Text("MEDIASOURCE_CD", "CD")
        oSource.NameKey = "MEDIASOURCE_CD"
        oSource.LoopbackSource = True
        oSource.VoipSource = True
        oSource.ReserveMixer = AUDIOSOURCEPARAM_RESERVE_MIXER
        oSource.ReservePlayer = True
        Items.Add(oSource.ID.ToString, oSource)

        oSource = New clsAudioSource
        oSource.ID = AUDIOSOURCETYPE_DVD
        oSource.Name = LOCAL.Text("MEDIASOURCE_DVD", "DVD")
        oSource.NameKey = "MEDIASOURCE_DVD"
        oSource.LoopbackSource = True
        oSource.VoipSource = True
        oSource.ReserveMixer = AUDIOSOURCEPARAM_RESERVE_MIXER
        oSource.ReservePlayer = True
        Items.Add(oSource.ID.ToString, oSource)

        oSource = New clsAudioSource
        oSource.ID = AUDIOSOURCETYPE_VIDEOSTREAM
        oSource.Name = LOCAL.Text("MEDIASOURCE_VIDEOSTREAM", "Video stream")
        oSource.NameKey = "MEDIASOURCE_VIDEOSTREAM"
        oSource.LoopbackSource = False
        oSource.VoipSource = False
        oSource.ReserveMixer = False
        oSource.ReservePlayer = True
        Items.Add(oSource.ID.ToString, oSource)

        oSource = New clsAudioSource
        oSource.ID = AUDIOSOURCETYPE_TUTOR_PLAYER
        oSource.Name = LOCAL.Text("MEDIASOURCE_TUTOR_PLAYER", "Tutor player")
        oSource.NameKey = "MEDIASOURCE_TUTOR_PLAYER"
        oSource.LoopbackSource = True
        oSource.VoipSource = True
        oSource.ReserveMixer = AUDIOSOURCEPARAM_RESERVE_MIXER
        oSource.ReservePlayer = False
        Items.Add(oSource.ID.ToString, oSource)

        oSource = New clsAudioSource
        oSource.ID = AUDIOSOURCETYPE_TUTOR_PC
        oSource.Name = LOCAL.Text("MEDIASOURCE_TUTOR_PC", "Tutor PC")
        oSource.NameKey = "MEDIASOURCE_TUTOR_PC"
        oSource.LoopbackSource = True
        oSource.VoipSource = True
        oSource.ReserveMixer = AUDIOSOURCEPARAM_RESERVE_MIXER
        oSource.ReservePlayer = False
        Items.Add(oSource.ID.ToString, oSource)

        ' LoopbackSource is never assigned here, so this source keeps the Boolean default False.
        oSource = New clsAudioSource
        oSource.ID = AUDIOSOURCETYPE_TTS
        oSource.Name = LOCAL.Text("MEDIASOURCE_TTS", "Text-to-speech")
        oSource.NameKey = "MEDIASOURCE_TTS"
        oSource.VoipSource = False
        oSource.ReserveMixer = False
        oSource.ReservePlayer = True
        Items.Add(oSource.ID.ToString, oSource)

    End Sub

End Class
