' Shared defaults, limits and names for the tutor: autoscan, licence, snapshot and thumbnail
' settings, window message ids, registry value names and log file names. Const members are
' compiled into callers, but the Size and Double members are public fields that any code can
' reassign. COMPANY_BRANCH is looked up again on every read.
Namespace BrandPridelio.TutorCommon
Public Module Constant

    Public ReadOnly Property COMPANY_BRANCH() As String
        Get
            ' Not cached, so a change in what GetBrandRegistryRoot returns is visible on the next
            ' read.
            Return CMCCommon.CMCCommonDefs.GetBrandRegistryRoot
        End Get
    End Property
    ''' <summary>
    ''' The default interval of 10 lies inside the allowed range of 5 to 180.
    ''' </summary>
    Public Const AutoscanOrderDefault As Integer = 1
    Public Const AutoscanIntervalDefault As Integer = 10
    Public Const AutoscanIntervalMin As Integer = 5
    Public Const AutoscanIntervalMax As Integer = 180

    Public Const ConferenceNamePrefix As String = "Conf_"
    Public Const LicenseTypeEvaluation As String = "00"
    Public Const LicenseTypeStandard As String = "01"
    Public Const LicenseTypeSite As String = "04"
    Public Const LicenseTypeLease As String = "05"
    Public Const LicenseClientCountUnlimited As Integer = 0
    Public Const LicenseDefaultEvaluationPeriod As Integer = 30

    ''' <summary>
    ''' NotSet (-1) falls outside Min..Max (0..1), so a range check separates an unset mode from a
    ''' real one; 0 and 1 are the same numbers as LicenseMode.Traditional and Floating.
    ''' </summary>
    Public Const LicenseModeNotSet As Integer = -1
    Public Const LicenseModeMin As Integer = 0
    Public Const LicenseModeMax As Integer = 1
    Public Const LicenseModeDefault As Integer = 1

    ''' <summary>
    ''' Held in milliseconds: 1000 to 300000, with a default of 20000.
    ''' </summary>
    Public Const LicenseTimeoutMin As Integer = 1 * 1000    '1 sec
    Public Const LicenseTimeoutMax As Integer = 300 * 1000  '300 sec
    Public Const LicenseTimeoutDefault As Integer = 20 * 1000 '20 sec

    Public Const ProcessorAffinityDefault As Integer = 1

    Public SnapShotImageSizeLAN As New Size(120, 90)
    Public SnapShotImageSizeN810 As New Size(128, 77)
    Public ThumbNailSizeMin As New Size(80, 60)
    Public ThumbNailSizeMaxInClassroomView As New Size(240, 180)
    Public ThumbNailSizeMaxInThumbnailWin As New Size(300, 240)
    ''' <summary>
    ''' VB's / operator divides as Double, giving 80 / 60 = 1.333 rather than a truncated 1; it is
    ''' computed once when the module initializes, so it does not follow later assignments to
    ''' ThumbNailSizeMin.
    ''' </summary>
    Public ThumbNailDefaultAspectRatio As Double = ThumbNailSizeMin.Width / ThumbNailSizeMin.Height

    ''' <summary>
    ''' 3 is the numeric value of ThumbNailMode.Normal.
    ''' </summary>
    Public ThumbNailModeDefault As Integer = 3

    ''' <summary>
    ''' Worked values: default 6000, min 5000, max 3600000; the start delay is 200.
    ''' </summary>
    Public Const SnapShotIntervalDefault As Integer = 60 * 100
    Public Const SnapShotIntervalMin As Integer = 50 * 100
    Public Const SnapShotIntervalMax As Integer = 3600 * 1000
    Public Const ThumbNailIntervalDefault As Integer = 60 * 100
    Public Const ThumbNailIntervalMin As Integer = 50 * 100
    Public Const ThumbNailIntervalMax As Integer = 3600 * 1000
    Public Const ThumbNailStartDelayDefault As Integer = 2 * 100

    'Special Messages
    Public Const WM_USER As Integer = &H400

    ''' <summary>
    ''' Both ids, 2644 and 2645, lie above WM_USER (1024), in the range Windows leaves for
    ''' application-defined messages.
    ''' </summary>
    Public Const WM_OTHER_INSTANCE_CALLING As Integer = &HA54 'BringToFront
    Public Const WM_TUTOR_REQ As Integer = &HA55

    '--------Registry-----------------
    Public Const SETTINGS As String = "Settings"
    'Registry Keys and Value Delimeters
    Public Const REG_KEY_SEPARATOR As Char = "\"c
    Public Const REG_VALUE_SEPARATOR As Char = ","c

    ''' <summary>
    ''' Stored settings are looked up by these exact strings, so renaming one leaves values already
    ''' saved under the old name unread.
    ''' </summary>
    Public Const REGVAL_CULTURE As String = "Culture"
    Public Const REGVAL_INSTALLED_PRODUCT As String = "InstalledProduct"
    Public Const REGVAL_MONITOR_INPUTLINE As String = "MonitorInputLine"
    Public Const REGVAL_PROCESSOR_AFFINITY As String = "ProcessorAffinity"
    Public Const REGVAL_CLIENT_UPDATEREQ As String = "ClientUpdateRequest"
    Public Const REGVAL_STUDINSTALLPATH As String = "StudentInstallPath"
    Public Const REGVAL_THUMBNAIL_DELAY As String = "ThumbNailStartDelay"
    Public Const REGVAL_THUMBNAIL_INTERVAL As String = "ThumbnailInterval"
    Public Const REGVAL_THUMBNAIL_MODE As String = "ThumbnailMode"
    Public Const REGVAL_UTILS As String = "Utils"
    Public Const REGVAL_TUTORLOGINMODE As String = "TutorLoginMode"
    Public Const REGVAL_TUTORCONFPATH As String = "TutorConfPath"
    Public Const REGVAL_SNAPSHOT_INTERVAL As String = "SnapShotInterval"
    Public Const REGVAL_LAN As String = "LAN"
    Public Const REGVAL_WLAN_FAST As String = "FastWLAN"
    Public Const REGVAL_WLAN_SLOW As String = "SlowWLAN"
    Public Const REGVAL_MULTIPOINT As String = "Multipoint"

    '----------------------------------------------------
    'Log file names
    Public Const EXCEPTIONLOGFILE_NAMEBODY As String = "Tutor_Exceptions"
    Public Const TUTORLOGFILE_NAMEBODY As String = "Tutor"

    Public Const LOGS_COLLECT_FOLDER As String = "PridelioLogCollect"
End Module
End Namespace
