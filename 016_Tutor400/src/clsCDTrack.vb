''' -----------------------------------------------------------------------------
''' Project	 : Tutor400
''' Class	 : clsCDtrack
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' 	Contains the specification of a track on an audio CD
''' </summary>
''' <remarks>
''' </remarks>
''' <history>
''' 	[Administrator]	07.12.2007	Created
''' </history>
''' -----------------------------------------------------------------------------
Public Class clsCDTrack

    '' 
    '' Variables
    ''
    Private m_iNumber As Integer
    ''' <summary>
    ''' Position in seconds, as the summary states. Nothing here ties PosSec, Duration and Number
    ''' together, so callers must keep them consistent.
    ''' </summary>
    Private m_iPosSec As Integer
    Private m_iDuration As Integer
    ''' <summary>
    ''' Each track holds its own copy of the disc's track count, and nothing here keeps those copies
    ''' in step.
    ''' </summary>
    Private m_iTotalTracks As Integer

    '' 
    '' Properties
    ''

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns or sets the total number of tracks
    ''' </summary>
    ''' <value></value>
    ''' <returns>
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	[Administrator]	28.11.2005	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Friend Property TotalTracks() As Integer
        Get
            Return m_iTotalTracks
        End Get
        Set(ByVal Value As Integer)
            m_iTotalTracks = Value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns or sets the track number
    ''' </summary>
    ''' <value></value>
    ''' <returns>
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	[Administrator]	28.11.2005	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Friend Property Number() As Integer
        Get
            Return m_iNumber
        End Get
        Set(ByVal Value As Integer)
            ' No range check: zero, negative numbers, or numbers above TotalTracks are stored as
            ' given.
            m_iNumber = Value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns or sets the position of the track in seconds
    ''' </summary>
    ''' <value></value>
    ''' <returns>
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	[Administrator]	28.11.2005	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Friend Property PosSec() As Integer
        Get
            Return m_iPosSec
        End Get
        Set(ByVal Value As Integer)
            m_iPosSec = Value
        End Set
    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns or sets the duration of the track
    ''' </summary>
    ''' <value></value>
    ''' <returns>
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 	[Administrator]	28.11.2005	Created
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Friend Property Duration() As Integer
        Get
            Return m_iDuration
        End Get
        Set(ByVal Value As Integer)
            ' The unit is not fixed by this class. The value is stored and returned unchanged,
            ' with no range check.
            m_iDuration = Value
        End Set
    End Property

End Class
