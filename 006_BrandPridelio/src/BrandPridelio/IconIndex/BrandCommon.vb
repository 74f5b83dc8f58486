' Declares the brand layer's shared vocabulary: an enum of student recorder icon states, the
' BrandCommon interface through which a brand supplies its image lists, picture boxes, picture
' lookups and application settings, and an enum of tutor identities. Callers hold a BrandCommon
' reference rather than a concrete brand, so the same code draws and configures itself from
' whichever brand object it is given. Non-ReadOnly properties let callers overwrite a brand value
' at run time, while ReadOnly ones can only be read back from the implementation. No values or
' state are held here; every value lives in the implementing class.
Namespace BrandPridelio.IconIndex
    ''' <summary>
    ''' Members take implicit values in declaration order, from Stopped = 0 through File_Error = 5
    ''' to File_Open_Status = 6, so inserting or reordering a member renumbers every later one and
    ''' changes what any stored or indexed number means.
    ''' </summary>
    Public Enum StudentRecorderIcon
        Stopped
        Play
        Pause
        Rec
        Rec_Pause
        File_Error
        'treat next status as special for Player status
        File_Open_Status
    End Enum
End Namespace

Namespace BrandPridelio
    ''' <summary>
    ''' Image members are WinForms ImageList and PictureBox objects returned by reference, so every
    ''' caller shares the implementer's instance: images added to or removed from a list are seen by
    ''' all readers, and setting a property replaces the instance for every later reader.
    ''' </summary>
    Public Interface BrandCommon
        Property ilstTabButtonGray() As System.Windows.Forms.ImageList
        Property ilstListViewIcons() As System.Windows.Forms.ImageList
        Property ilstExpandCollapse() As System.Windows.Forms.ImageList
        Property ilstSesFiles() As System.Windows.Forms.ImageList
        Property picStudVolumeBG() As System.Windows.Forms.PictureBox
        Property ilstStudRecIcons() As System.Windows.Forms.ImageList
        Property ilstStudHelp() As System.Windows.Forms.ImageList
        Property ilstSelectionIcons() As System.Windows.Forms.ImageList
        Property ilstButtonIcons() As System.Windows.Forms.ImageList
        Property ilstStudFailure() As System.Windows.Forms.ImageList
        Property picThumbNail() As System.Windows.Forms.PictureBox
        Property ilstStudPC() As System.Windows.Forms.ImageList
        Property ilstStudSource() As System.Windows.Forms.ImageList
        Property ilstButton50_20() As System.Windows.Forms.ImageList
        Property ilstSesPassiveTabs() As System.Windows.Forms.ImageList
        Property ilstSesActiveTabs() As System.Windows.Forms.ImageList
        Property ilstTabStuds() As System.Windows.Forms.ImageList
        Property picSpeaker() As System.Windows.Forms.PictureBox
        Property ilstMute() As System.Windows.Forms.ImageList
        Property ilstButton30_20() As System.Windows.Forms.ImageList
        Property ilstStudSessionIcons() As System.Windows.Forms.ImageList
        Property ilstTwinBtnRight() As System.Windows.Forms.ImageList
        Property ilstTwinBtnLeft_F() As System.Windows.Forms.ImageList
        Property ilstTwinBtnLeft_D() As System.Windows.Forms.ImageList
        Property ilstTwinBtnLeft_A() As System.Windows.Forms.ImageList
        Property ilstTwinBtnLeft_C() As System.Windows.Forms.ImageList
        Property ilstTwinBtnLeft_E() As System.Windows.Forms.ImageList
        Property ilstTwinBtnLeft_B() As System.Windows.Forms.ImageList
        Property ilstButton75_20() As System.Windows.Forms.ImageList
        Property ilstFollowStatus() As System.Windows.Forms.ImageList
        Property picFollowStatusBG() As System.Windows.Forms.PictureBox
        Property ilstTabButton() As System.Windows.Forms.ImageList
        Property ilstStudSessionIconsN810() As System.Windows.Forms.ImageList
        Property ilstButton30_20_new() As System.Windows.Forms.ImageList
        Property ilstButton150_20() As System.Windows.Forms.ImageList
        Property ilstButton150_20_STS() As System.Windows.Forms.ImageList

        Property CurrentBrand() As BrandPridelio.CurrentBrand

        ''' <summary>
        ''' The picture functions take a plain Integer index rather than an enum, so nothing in the
        ''' interface limits its range; which indexes hold an image, and what happens for one
        ''' outside that set, is left to the implementing class.
        ''' </summary>
        Function GetStudScreenPicture(ByVal iIndex As Integer) As System.Drawing.Image
        Function GetStudPicture(ByVal iIndex As Integer) As System.Drawing.Image
        Function GetStudRecorderPicture(ByVal iIndex As Integer) As System.Drawing.Image
        ''' <summary>
        ''' StudentConnectionType names only two distinct values, LAN = 0 and N810 = 1; names such
        ''' as Normal, Tutor, SERVER or STS2Server are aliases of these, so an implementation sees
        ''' just two connection cases unless a caller casts some other integer.
        ''' </summary>
        Function GetStudSessionPicture(ByVal connType As TutorCommon.StudentConnectionType, ByVal iIndex As Integer) As System.Drawing.Image

        '----------Brand Application Settings---------------
        Property THISAPPLICATION_NAME() As String
        Property THISAPPLICATION_NUMBER() As String
        ReadOnly Property THISCOMPANY_NAME() As String
        Property THISBRAND_LINECOLOR() As Color
        Property THISAPP_COPYRIGHT_TEXT() As String
        Property THISAPP_TRADEMARK_TEXT() As String
        Property THISAPP_TYPE() As String
        ReadOnly Property DEFAULT_CULTURE() As String
        ReadOnly Property THISAPP_RELEASE_CANDIDATE() As Integer
        ReadOnly Property ANONYMOUS_TUTOR_PATH() As String
        ReadOnly Property ANONYMOUS_TUTOR_TUTORFILE() As String
        ReadOnly Property EXTENSION_CLASSFILE_TEMPLATE() As String
        ReadOnly Property EXTENSION_CLASSFILE() As String
        ReadOnly Property EXTENSION_TUTORFILE() As String
        ReadOnly Property EXTENSION_WEB_RULE() As String
        ReadOnly Property EXTENSION_APPLIST() As String
        ReadOnly Property DEFAULT_ACTIVITY_TYPE() As Integer
        ReadOnly Property DEFAULT_CLASSFILE_TEMPLATE() As String
        ReadOnly Property DEFAULT_TUTOR_CONFFILE_PATH() As String
        ReadOnly Property DEFAULT_WEBCOMPANY() As String
        ReadOnly Property DEFAULT_WEBUSERCLUB() As String
        ReadOnly Property DEFAULT_WEBSUPPORT() As String
        ''' <summary>
        ''' DEFAULT_WEBMODULECHECK, DEFAULT_HELPFILE_PREFIX, DEFAULT_CORRIDOR_NAME,
        ''' DEFAULT_INTERNET_PORTS and DEFAULT_INTERNET_BROWSERS are writable despite the DEFAULT
        ''' prefix, so a value read later may differ from the one the brand first supplied.
        ''' </summary>
        Property DEFAULT_WEBMODULECHECK() As String
        Property DEFAULT_HELPFILE_PREFIX() As String
        ReadOnly Property DEFAULT_HELPFILE_POSTFIX() As String
        Property DEFAULT_CORRIDOR_NAME() As String
        Property DEFAULT_INTERNET_PORTS() As String
        Property DEFAULT_INTERNET_BROWSERS() As String
        ReadOnly Property DEFAULT_UPDATE_EXE() As String
        ReadOnly Property DEFAULT_LANGUAGE_FILE() As String
        ReadOnly Property DEFAULT_AUDIOWIZ_EXE() As String
        ReadOnly Property DEFAULT_AUDIOWIZ_ARG_TEST() As String
        ReadOnly Property DEFAULT_EXAM_EXE() As String
        ReadOnly Property DEFAULT_EXAM_WIZARD() As String
        ReadOnly Property DEFAULT_EXAM_VIEWER() As String
        ReadOnly Property SUPPORTED_MEDIAFILES_FILE() As String
        ReadOnly Property BASICLICENSE_UPDATE_EXE() As String
        ReadOnly Property BASICLICENSE_UPDATE_EXE_COMMAND_RESTART() As String
        ReadOnly Property LICENSEACTIVATION_EXE() As String
        ReadOnly Property SETUPDLL_NAME() As String
        Property LICFILE_NAME() As String
        ''' <summary>
        ''' The wait-screen settings, including the show time and the delays, are all typed as
        ''' String, so any caller using them as numbers has to convert them and deal with text that
        ''' does not parse.
        ''' </summary>
        ReadOnly Property WAITSCREEN_EXENAME() As String
        ReadOnly Property WAITSCREEN_SHOWTIME() As String
        ReadOnly Property WAITSCREEN_WAIT_BEFOREKILLING() As String
        ReadOnly Property WAITSCREEN_RESTART_DELAY_BEFORE() As String
        ReadOnly Property WAITSCREEN_RESTART_DELAY_AFTER() As String

        'Frame Flashing constants
        ReadOnly Property DEFAULT_FLASHING_INTERVAL() As Integer
        ReadOnly Property DEFAULT_FLASHING_COUNT() As Integer

        'Application Mode for the split application
        ReadOnly Property APPMODE_TUTOR() As Integer
        ''' <summary>
        ''' The interface fixes no numbers for the application modes, so code should compare a mode
        ''' against these properties rather than against literal integers, since each brand supplies
        ''' its own values.
        ''' </summary>
        ReadOnly Property APPMODE_SPEAKER() As Integer
        ReadOnly Property APPMODE_SKINNY() As Integer
        ReadOnly Property APPMODE_DLI_TECH() As Integer
        ReadOnly Property APPMODE_DEF() As Integer

        ReadOnly Property APPNAME_TUTOR() As String
        ReadOnly Property APPNAME_SPEAKER() As String

        'MinimumQuickTimeVersionSupported
        ReadOnly Property QUICKTIME_VERSION_MIN() As Integer
        ReadOnly Property OLD_TUTORPLAYER() As String
        ReadOnly Property DEFAULT_TUTORPLAYER() As String
        ReadOnly Property CMDLINE_ARG_SELECT_TUTOR() As String
        '---------------------------------------------------------------------------------------------
        'ClassroomView Settins properties
        Property CLASSROOM_BACK_COLOR() As System.Drawing.Color
        Property CLASSROOM_BORDERLINE_WIDTH() As Integer

        Property LICENSE_BG_COLOR() As System.Drawing.Color
        Property APPTEXT_COLOR() As System.Drawing.Color
        Property APPBG_COLOR() As System.Drawing.Color
        ''' <summary>
        ''' Six session background colors lettered A to F, while SES_LABEL is a single String array
        ''' whose length and order are set by the implementer; nothing here ties the array's entries
        ''' to these six properties.
        ''' </summary>
        Property SES_A_BACKGROUND_COLOR() As System.Drawing.Color
        Property SES_B_BACKGROUND_COLOR() As System.Drawing.Color
        Property SES_C_BACKGROUND_COLOR() As System.Drawing.Color
        Property SES_D_BACKGROUND_COLOR() As System.Drawing.Color
        Property SES_E_BACKGROUND_COLOR() As System.Drawing.Color
        Property SES_F_BACKGROUND_COLOR() As System.Drawing.Color
        Property SES_LABEL() As String()

        ''' <summary>
        ''' The registry key strings are writable, so assigning one changes the key that every later
        ''' reader of this property receives.
        ''' </summary>
        Property APPLICATION_BRANCH() As String
        Property REGKEY_SETTINGS() As String
        Property REGKEY_CONTENTEXTENSIONS() As String
        Property REGKEY_STREAMERS() As String


    End Interface

#Region "TutorIdentity"
    ''' <summary>
    ''' Study is pinned to 1, so BellavexMidatixAssist = 2 and CyreTec = 3; no member has the value
    ''' 0, which an unassigned TutorIdentity variable holds by default.
    ''' </summary>
    Public Enum TutorIdentity
        Study = 1
        BellavexMidatixAssist
        CyreTec
    End Enum
#End Region
End Namespace
