' Holds the branding settings for one variant of the application and hands them out through the
' BrandCommon interface: file names and extensions, web links, registry key paths, colors, session
' labels, image lists and picture boxes. Constants back the read-only properties, and plain fields
' back the read-write properties that callers may overwrite at run time. Several fields are
' derived from others while the instance is built, and none of them is recomputed afterwards: the
' registry keys come from the branch, and the classroom back color and the text color come from
' the CurrentBrand object. The four Get*Picture functions take one image from an image list
' property by index. They return Nothing when the index or the connection type does not match, so
' callers must handle Nothing.
Option Explicit On 

Namespace BrandPridelio

''' <summary>
''' Every setting lives in a constant or an instance field of this class. Callers holding a
''' BrandCommon reference reach them only through the members implemented here, so each instance
''' carries its own copy of every settable value.
''' </summary>
Public Class frmBrand
    Implements BrandCommon

    ''' <summary>
    ''' Declared before _CLASSROOM_BACK_COLOR and _APPTEXT_COLOR because their initializers read it.
    ''' Initializers run top to bottom, so moving this line below them would make those reads act on
    ''' Nothing and throw a NullReferenceException during construction.
    ''' </summary>
    Private _CurrentBrand As New CurrentBrand

    Public Sub New()
        ' MyBase.New() must stay the first statement. Visual Basic runs this class's field
        ' initializers right after it, so every derived field already holds its value before
        ' InitializeComponent is called: the registry keys, the colors copied from _CurrentBrand
        ' and the license manager path.
        MyBase.New()
        InitializeComponent()
    End Sub

#Region " Component definitions "

    ''' <summary>
    ''' Looks up the image at iIndex in whatever list the ilstStudSource property currently returns,
    ''' so replacing that list through its setter changes the result. Valid indexes run from 0 to
    ''' Count - 1. With 5 images, index 4 returns the fifth image, while 5 or -1 return Nothing.
    ''' </summary>
    Public Function GetStudScreenPicture(ByVal iIndex As Integer) As Image Implements BrandCommon.GetStudScreenPicture

        ' And, not AndAlso, so both comparisons are evaluated every time. This is harmless here
        ' because neither comparison has side effects.
        If iIndex >= 0 And iIndex < Me.ilstStudSource.Images.Count Then
            GetStudScreenPicture = Me.ilstStudSource.Images(iIndex)
        Else
            GetStudScreenPicture = Nothing
        End If

    End Function

    ''' <summary>
    ''' Uses the same bounds rule as GetStudScreenPicture, applied to the ilstStudPC list. An index
    ''' equal to Images.Count is already out of range and yields Nothing.
    ''' </summary>
    Public Function GetStudPicture(ByVal iIndex As Integer) As Image Implements BrandCommon.GetStudPicture

        If iIndex >= 0 And iIndex < Me.ilstStudPC.Images.Count Then
            GetStudPicture = Me.ilstStudPC.Images(iIndex)
        Else
            GetStudPicture = Nothing
        End If

    End Function

    ''' <summary>
    ''' Picks from ilstStudRecIcons with the same range of 0 to Count - 1. Any other index yields
    ''' Nothing rather than an exception.
    ''' </summary>
    Public Function GetStudRecorderPicture(ByVal iIndex As Integer) As Image Implements BrandCommon.GetStudRecorderPicture

        If iIndex >= 0 And iIndex < Me.ilstStudRecIcons.Images.Count Then
            GetStudRecorderPicture = Me.ilstStudRecIcons.Images(iIndex)
        Else
            GetStudRecorderPicture = Nothing
        End If

    End Function

    'add stereo spk mode button
    Public Function GetStudSessionPicture(ByVal connType As TutorCommon.StudentConnectionType, ByVal iIndex As Integer) As Image Implements BrandCommon.GetStudSessionPicture
        ' An index outside 0 to Count - 1 of ilstStudSessionIcons skips both branches and ends at
        ' Return Nothing. The same index is then used on whichever list the connection type
        ' selects.
        If iIndex >= 0 And iIndex < Me.ilstStudSessionIcons.Images.Count Then
            ' connType is compared with the literal 0, the zero value of the enum, which selects
            ' ilstStudSessionIcons.
            If connType = 0 Then
                Return Me.ilstStudSessionIcons.Images(iIndex)
            ElseIf connType = TutorCommon.StudentConnectionType.N810 Then
                Return Me.ilstStudSessionIconsN810.Images(iIndex)
            End If
        End If
        ' Reached for an out-of-range index and also for a valid index paired with a connection
        ' type other than 0 or N810. In both cases the caller gets Nothing.
        Return Nothing
    End Function

#End Region

#Region " BrandCommon Interface "

    ''' <summary>
    ''' Initialized from the constant _APPNAME_TUTOR, which is declared further down. This works
    ''' regardless of position because constants are compile-time values, unlike the field
    ''' initializers below that read other fields.
    ''' </summary>
    Private _THISAPPLICATION_NAME As String = _APPNAME_TUTOR
    ''' <summary>
    ''' A plain field rather than a constant, so the THISAPPLICATION_NUMBER setter can replace it
    ''' for the life of this instance. It holds the same text as the help file prefix, but the two
    ''' are separate fields.
    ''' </summary>
    Private _THISAPPLICATION_NUMBER As String = "Study"
    ''' <summary>
    ''' A constant, so THISCOMPANY_NAME is read-only and cannot be overridden at run time the way
    ''' the application name can.
    ''' </summary>
    Private Const _THISCOMPANY_NAME As String = "PRIDELIO"
    ''' <summary>
    ''' RGB packs red + green*256 + blue*65536, here 3 + 43520 + 7143424 = 7186947. FromWin32 reads
    ''' that integer with red in the low byte, giving a Color with R=3, G=170, B=109. The session A
    ''' color uses the same triple but is a separate field, so changing one leaves the other as it
    ''' was.
    ''' </summary>
    Private _THISBRAND_LINECOLOR As Color = System.Drawing.ColorTranslator.FromWin32(RGB(3, 170, 109))
    Private _THISAPP_COPYRIGHT_TEXT As String = "Copyright © Pridelio Oy 2024. All rights reserved."
    Private _THISAPP_TRADEMARK_TEXT As String = "PRIDELIO is a registered trademark of Pridelio Oy."
    Private _THISAPP_TYPE As String = ""
    ''' <summary>
    ''' A field rather than a constant, but no setter exists, so DEFAULT_CULTURE returns "en" unless
    ''' code in this class assigns the field.
    ''' </summary>
    Private _DEFAULT_CULTURE As String = "en"
    'NOTE: _THISAPP_RELEASE_CANDIDATE has to be 0 in all final releases!
    Private Const _THISAPP_RELEASE_CANDIDATE As Integer = 0

    'Licensing
    'CAUTION!: Do not change the following otherwise the registry needs to be modified.
    Private Const _ANONYMOUS_TUTOR_PATH As String = "Anonymous"
    ''' <summary>
    ''' The extensions below are kept without a leading dot. This file name spells out "TCF" itself
    ''' instead of using _EXTENSION_TUTORFILE, so changing that extension alone leaves the anonymous
    ''' tutor file with the old one.
    ''' </summary>
    Private Const _ANONYMOUS_TUTOR_TUTORFILE As String = "Anonymous.TCF"
    Private Const _EXTENSION_CLASSFILE_TEMPLATE As String = "CCT"
    Private Const _EXTENSION_CLASSFILE As String = "CCF"
    Private Const _EXTENSION_TUTORFILE As String = "TCF"
    Private Const _EXTENSION_WEB_RULE As String = "RUL"
    Private Const _EXTENSION_APPLIST As String = "APL"

    'Tutoring
    Private Const _DEFAULT_ACTIVITY_TYPE As Integer = 1
    ''' <summary>
    ''' Likewise carries the "CCT" extension literally rather than building it from
    ''' _EXTENSION_CLASSFILE_TEMPLATE.
    ''' </summary>
    Private Const _DEFAULT_CLASSFILE_TEMPLATE As String = "TemplateClass.CCT"
    Private Const _DEFAULT_TUTOR_CONFFILE_PATH As String = "Tutors"
    ''' <summary>
    ''' These three link constants back read-only properties. The module-check link below is a field
    ''' instead, so DEFAULT_WEBMODULECHECK is the only DEFAULT_WEB* link that callers can replace.
    ''' </summary>
    Private Const _DEFAULT_WEBCOMPANY As String = "https://www.company.example"
    Private Const _DEFAULT_WEBUSERCLUB As String = "http://www.userclub.example"
    Private Const _DEFAULT_WEBSUPPORT As String = "https://www.company.example/contact/"

    'Web applets and updates
    Private _DEFAULT_WEBMODULECHECK As String = "http://www.company.example/products/teachingict/study500/registration/"
    ''' <summary>
    ''' Only the prefix can be replaced, through DEFAULT_HELPFILE_PREFIX. The postfix below is a
    ''' constant exposed read-only, and any joining of the two happens in the callers.
    ''' </summary>
    Private _DEFAULT_HELPFILE_PREFIX As String = "Study"
    Private Const _DEFAULT_HELPFILE_POSTFIX As String = "chm"
    ''' <summary>
    ''' A field so that DEFAULT_CORRIDOR_NAME can be reassigned. The value is returned exactly as
    ''' stored.
    ''' </summary>
    Private _DEFAULT_CORRIDOR_NAME As String = "StudyCorridor"

    Private _DEFAULT_INTERNET_PORTS As String = ""
    ''' <summary>
    ''' Seven executable names separated by semicolons with no spaces. The DEFAULT_INTERNET_BROWSERS
    ''' setter replaces the whole string, so adding one name means writing the full list back.
    ''' </summary>
    Private _DEFAULT_INTERNET_BROWSERS As String = "iexplore.exe;edge.exe;msedge.exe;firefox.exe;opera.exe;chrome.exe;safari.exe"
    '<release remarks="Should never be use for other purpose than check pre-release is an EXPERT release!" date="2004-05-02">
    Private Const _DEFAULT_UPDATE_EXE As String = "WiseUpdt.exe"
    '</release>
    Private Const _DEFAULT_LANGUAGE_FILE As String = "StudyLocalization"
    ''' <summary>
    ''' The executable and its test argument are stored apart, each with its own read-only property.
    ''' Callers combine them when starting the process.
    ''' </summary>
    Private Const _DEFAULT_AUDIOWIZ_EXE As String = "dpvsetup.exe"
    Private Const _DEFAULT_AUDIOWIZ_ARG_TEST As String = "/t"
    ''' <summary>
    ''' Three separate executable names, each exposed through its own read-only property. None is
    ''' combined with a folder here.
    ''' </summary>
    Private Const _DEFAULT_EXAM_EXE As String = "SEplayer.exe"
    Private Const _DEFAULT_EXAM_WIZARD As String = "SEWizard.exe"
    Private Const _DEFAULT_EXAM_VIEWER As String = "RSLViewer.exe"
    Private Const _SUPPORTED_MEDIAFILES_FILE As String = "SupportedFile.dat"
    ''' <summary>
    ''' The update executable and the command word passed with it are separate constants, exposed
    ''' through two read-only properties.
    ''' </summary>
    Private Const _BASICLICENSE_UPDATE_EXE As String = "TutorBasicLicenseUpdate.exe"
    Private Const _BASICLICENSE_UPDATE_EXE_COMMAND_RESTART As String = "RestartApp"
    ''' <summary>
    ''' Unlike its neighbours, this value comes from a call to
    ''' CMCCommon.CMCCommonDefs.GetLicenseManagerAppPath, made once while the instance is built.
    ''' ReadOnly means only construction can set it, so later changes in what that call would return
    ''' are not seen. An exception thrown by the call propagates out of New.
    ''' </summary>
    Private ReadOnly _LICENSEACTIVATION_EXE As String = CMCCommon.CMCCommonDefs.GetLicenseManagerAppPath()
    Private Const _SETUPDLL_NAME As String = "TSetup.dll"
    ''' <summary>
    ''' A field, not a constant, so LICFILE_NAME can swap the license file name at run time.
    ''' </summary>
    Private _LICFILE_NAME As String = "study.lic"
    Private Const _WAITSCREEN_EXENAME As String = "WScreen.exe"
    ''' <summary>
    ''' The four wait-screen timings are strings such as "15000", not integers, and their properties
    ''' hand them back unchanged. Any arithmetic on them needs a conversion by the caller.
    ''' </summary>
    Private Const _WAITSCREEN_SHOWTIME As String = "15000"
    Private Const _WAITSCREEN_WAIT_BEFOREKILLING As String = "5000"
    Private Const _WAITSCREEN_RESTART_DELAY_BEFORE As String = "1000"
    Private Const _WAITSCREEN_RESTART_DELAY_AFTER As String = "10000"
    ''' <summary>
    ''' Mode numbers run from 0 to 3 and are exposed one per read-only property. _APPMODE_DEF reuses
    ''' the tutor value 0, so comparing a mode with APPMODE_DEF or with APPMODE_TUTOR gives the same
    ''' answer.
    ''' </summary>
    Private Const _APPMODE_TUTOR As Integer = 0
    Private Const _APPMODE_SPEAKER As Integer = 1
    Private Const _APPMODE_SKINNY As Integer = 2
    Private Const _APPMODE_DLI_TECH As Integer = 3
    Private Const _APPMODE_DEF As Integer = _APPMODE_TUTOR
    ''' <summary>
    ''' Read by the initializer of _THISAPPLICATION_NAME above. Both names are also returned
    ''' unchanged by APPNAME_TUTOR and APPNAME_SPEAKER.
    ''' </summary>
    Private Const _APPNAME_TUTOR As String = "Tutor"
    Private Const _APPNAME_SPEAKER As String = "Speaker"
    Private Const _QUICKTIME_VERSION_MIN As Integer = 7

    ''' <summary>
    ''' Two player executable names are kept, the older one and the current default, each with its
    ''' own read-only property.
    ''' </summary>
    Private Const _OLD_TUTORPLAYER As String = "Student.exe"
    Private Const _DEFAULT_TUTORPLAYER As String = "TutorPlayer.exe"
    Private Const _CMDLINE_ARG_SELECT_TUTOR As String = "SELECT_TUTOR"

#Region " Classroom and Session types "
    ''' <summary>
    ''' Public Const members are implicitly Shared in Visual Basic. These two can therefore be read
    ''' as frmBrand._DEFAULT_FLASHING_INTERVAL without an instance, as well as through the
    ''' DEFAULT_FLASHING_* properties.
    ''' </summary>
    Public Const _DEFAULT_FLASHING_INTERVAL As Integer = 350
    Public Const _DEFAULT_FLASHING_COUNT As Integer = 8

    ''' <summary>
    ''' Reads _CurrentBrand.BackGroundColor once during construction. Color is a structure, so this
    ''' is a copy: assigning a new CurrentBrand later, or changing the old one, does not refresh
    ''' this value.
    ''' </summary>
    Private _CLASSROOM_BACK_COLOR As Color = _CurrentBrand.BackGroundColor
    ''' <summary>
    ''' Starts at 3 and can be replaced through CLASSROOM_BORDERLINE_WIDTH.
    ''' </summary>
    Private _CLASSROOM_BORDERLINE_WIDTH As Integer = 3
    ''' <summary>
    ''' RGB gives 243 + 245*256 + 246*65536 = 243 + 62720 + 16121856 = 16184819, which FromWin32
    ''' turns into R=243, G=245, B=246.
    ''' </summary>
    Private _LICENSE_BG_COLOR As Color = System.Drawing.ColorTranslator.FromWin32(RGB(243, 245, 246))

    ''' <summary>
    ''' The same one-time copy as the classroom back color, taken from ForeGroundColor. Later
    ''' changes to the CurrentBrand object, or a replacement of it, do not reach this field.
    ''' </summary>
    Private _APPTEXT_COLOR As Color = _CurrentBrand.ForeGroundColor
    ''' <summary>
    ''' Starts as Color.White and, unlike the two brand-derived colors around it, has no link to
    ''' CurrentBrand.
    ''' </summary>
    Private _APPBG_COLOR As Color = Color.White

#Region " Session Monitor Colors "
    ''' <summary>
    ''' The six session colors, A to F, are kept in separate fields and matched by position to the
    ''' entries of _SES_LABEL. Each has its own get/set property.
    ''' </summary>
    Private _SES_A_BACKGROUND_COLOR As Color = System.Drawing.ColorTranslator.FromWin32(RGB(3, 170, 109))

    Private _SES_B_BACKGROUND_COLOR As Color = System.Drawing.ColorTranslator.FromWin32(RGB(246, 212, 120))

    Private _SES_C_BACKGROUND_COLOR As Color = System.Drawing.ColorTranslator.FromWin32(RGB(13, 181, 243))

    Private _SES_D_BACKGROUND_COLOR As Color = System.Drawing.ColorTranslator.FromWin32(RGB(231, 112, 106))

    Private _SES_E_BACKGROUND_COLOR As Color = System.Drawing.ColorTranslator.FromWin32(RGB(170, 115, 182))

    Private _SES_F_BACKGROUND_COLOR As Color = System.Drawing.ColorTranslator.FromWin32(RGB(171, 141, 76))

    ''' <summary>
    ''' Index 0 holds "A" for SES_A_BACKGROUND_COLOR, up to index 5 holding "F" for
    ''' SES_F_BACKGROUND_COLOR. A replacement array should keep that order and length if labels are
    ''' to stay paired with colors by position.
    ''' </summary>
    Private _SES_LABEL() As String = {"A", "B", "C", "D", "E", "F"}
#End Region

#End Region
    'Other settings
    Private _APPLICATION_BRANCH As String = "Pridelio\Study\Tutor"
    ''' <summary>
    ''' Built once at construction from _APPLICATION_BRANCH, which must stay declared above this
    ''' line. With the default branch this gives "Software\Pridelio\Study\Tutor\Settings". Setting
    ''' APPLICATION_BRANCH later does not rebuild this key or the two below.
    ''' </summary>
    Private _REGKEY_SETTINGS As String = "Software\" & _APPLICATION_BRANCH & "\Settings"
    ''' <summary>
    ''' Derived from the initial settings key, giving "Software\Pridelio\Study\Tutor\Settings\Content
    ''' extensions" by default. Setting REGKEY_SETTINGS afterwards leaves this key and
    ''' REGKEY_STREAMERS as they were.
    ''' </summary>
    Private _REGKEY_CONTENTEXTENSIONS As String = _REGKEY_SETTINGS & "\Content extensions"
    ''' <summary>
    ''' Must stay below _REGKEY_SETTINGS because initializers run top to bottom. If placed above,
    ''' &amp; would treat the not-yet-set Nothing as an empty string, and the key would silently
    ''' become "\Streamers".
    ''' </summary>
    Private _REGKEY_STREAMERS As String = _REGKEY_SETTINGS & "\Streamers"


    ''' <summary>
    ''' The setter swaps the whole CurrentBrand object. _CLASSROOM_BACK_COLOR and _APPTEXT_COLOR
    ''' were copied from the first object at construction and keep those values.
    ''' </summary>
    Property CurrentBrand() As CurrentBrand Implements BrandCommon.CurrentBrand
        Get
            Return _CurrentBrand
        End Get
        Set(ByVal value As CurrentBrand)
            _CurrentBrand = value
        End Set
    End Property

    ''' <summary>
    ''' Each read-only property from here on returns one constant or field unchanged. The settable
    ''' ones store the incoming value with no validation, so Nothing or any string is accepted.
    ''' </summary>
    ReadOnly Property THISAPP_RELEASE_CANDIDATE() As Integer Implements BrandCommon.THISAPP_RELEASE_CANDIDATE
        Get
            Return _THISAPP_RELEASE_CANDIDATE
        End Get
    End Property
    ReadOnly Property APPMODE_TUTOR() As Integer Implements BrandCommon.APPMODE_TUTOR
        Get
            Return _APPMODE_TUTOR
        End Get
    End Property
    ReadOnly Property APPMODE_SPEAKER() As Integer Implements BrandCommon.APPMODE_SPEAKER
        Get
            Return _APPMODE_SPEAKER
        End Get
    End Property
    ReadOnly Property APPMODE_SKINNY() As Integer Implements BrandCommon.APPMODE_SKINNY
        Get
            Return _APPMODE_SKINNY
        End Get
    End Property
    ReadOnly Property APPMODE_DLI_TECH() As Integer Implements BrandCommon.APPMODE_DLI_TECH
        Get
            Return _APPMODE_DLI_TECH
        End Get
    End Property
    ReadOnly Property APPMODE_DEF() As Integer Implements BrandCommon.APPMODE_DEF
        Get
            Return _APPMODE_DEF
        End Get
    End Property
    ReadOnly Property APPNAME_TUTOR() As String Implements BrandCommon.APPNAME_TUTOR
        Get
            Return _APPNAME_TUTOR
        End Get
    End Property
    ReadOnly Property APPNAME_SPEAKER() As String Implements BrandCommon.APPNAME_SPEAKER
        Get
            Return _APPNAME_SPEAKER
        End Get
    End Property
    ReadOnly Property QUICKTIME_VERSION_MIN() As Integer Implements BrandCommon.QUICKTIME_VERSION_MIN
        Get
            Return _QUICKTIME_VERSION_MIN
        End Get
    End Property
    ReadOnly Property OLD_TUTORPLAYER() As String Implements BrandCommon.OLD_TUTORPLAYER
        Get
            Return _OLD_TUTORPLAYER
        End Get
    End Property
    ReadOnly Property DEFAULT_TUTORPLAYER() As String Implements BrandCommon.DEFAULT_TUTORPLAYER
        Get
            Return _DEFAULT_TUTORPLAYER
        End Get
    End Property
    ReadOnly Property CMDLINE_ARG_SELECT_TUTOR() As String Implements BrandCommon.CMDLINE_ARG_SELECT_TUTOR
        Get
            Return _CMDLINE_ARG_SELECT_TUTOR
        End Get
    End Property
    ReadOnly Property ANONYMOUS_TUTOR_PATH() As String Implements BrandCommon.ANONYMOUS_TUTOR_PATH
        Get
            Return _ANONYMOUS_TUTOR_PATH
        End Get
    End Property
    ReadOnly Property ANONYMOUS_TUTOR_TUTORFILE() As String Implements BrandCommon.ANONYMOUS_TUTOR_TUTORFILE
        Get
            Return _ANONYMOUS_TUTOR_TUTORFILE
        End Get
    End Property
    ReadOnly Property EXTENSION_CLASSFILE_TEMPLATE() As String Implements BrandCommon.EXTENSION_CLASSFILE_TEMPLATE
        Get
            Return _EXTENSION_CLASSFILE_TEMPLATE
        End Get
    End Property
    ReadOnly Property EXTENSION_CLASSFILE() As String Implements BrandCommon.EXTENSION_CLASSFILE
        Get
            Return _EXTENSION_CLASSFILE
        End Get
    End Property
    ReadOnly Property EXTENSION_TUTORFILE() As String Implements BrandCommon.EXTENSION_TUTORFILE
        Get
            Return _EXTENSION_TUTORFILE
        End Get
    End Property
    ReadOnly Property EXTENSION_WEB_RULE() As String Implements BrandCommon.EXTENSION_WEB_RULE
        Get
            Return _EXTENSION_WEB_RULE
        End Get
    End Property
    ReadOnly Property EXTENSION_APPLIST() As String Implements BrandCommon.EXTENSION_APPLIST
        Get
            Return _EXTENSION_APPLIST
        End Get
    End Property
    ReadOnly Property DEFAULT_ACTIVITY_TYPE() As Integer Implements BrandCommon.DEFAULT_ACTIVITY_TYPE
        Get
            Return _DEFAULT_ACTIVITY_TYPE
        End Get
    End Property
    ReadOnly Property DEFAULT_CLASSFILE_TEMPLATE() As String Implements BrandCommon.DEFAULT_CLASSFILE_TEMPLATE
        Get
            Return _DEFAULT_CLASSFILE_TEMPLATE
        End Get
    End Property
    ReadOnly Property DEFAULT_TUTOR_CONFFILE_PATH() As String Implements BrandCommon.DEFAULT_TUTOR_CONFFILE_PATH
        Get
            Return _DEFAULT_TUTOR_CONFFILE_PATH
        End Get
    End Property
    ReadOnly Property DEFAULT_WEBCOMPANY() As String Implements BrandCommon.DEFAULT_WEBCOMPANY
        Get
            Return _DEFAULT_WEBCOMPANY
        End Get
    End Property
    ReadOnly Property DEFAULT_WEBUSERCLUB() As String Implements BrandCommon.DEFAULT_WEBUSERCLUB
        Get
            Return _DEFAULT_WEBUSERCLUB
        End Get
    End Property
    ReadOnly Property DEFAULT_WEBSUPPORT() As String Implements BrandCommon.DEFAULT_WEBSUPPORT
        Get
            Return _DEFAULT_WEBSUPPORT
        End Get
    End Property
    ReadOnly Property DEFAULT_CULTURE() As String Implements BrandCommon.DEFAULT_CULTURE
        Get
            Return _DEFAULT_CULTURE
        End Get
    End Property
    ''' <summary>
    ''' Replacing this link affects only this instance. The three constant web links stay fixed.
    ''' </summary>
    Property DEFAULT_WEBMODULECHECK() As String Implements BrandCommon.DEFAULT_WEBMODULECHECK
        Get
            Return _DEFAULT_WEBMODULECHECK
        End Get
        Set(ByVal value As String)
            _DEFAULT_WEBMODULECHECK = value
        End Set
    End Property


    Property DEFAULT_HELPFILE_PREFIX() As String Implements BrandCommon.DEFAULT_HELPFILE_PREFIX
        Get
            Return _DEFAULT_HELPFILE_PREFIX
        End Get
        Set(ByVal value As String)
            _DEFAULT_HELPFILE_PREFIX = value
        End Set
    End Property

    ReadOnly Property DEFAULT_HELPFILE_POSTFIX() As String Implements BrandCommon.DEFAULT_HELPFILE_POSTFIX
        Get
            Return _DEFAULT_HELPFILE_POSTFIX
        End Get
    End Property

    Property DEFAULT_CORRIDOR_NAME() As String Implements BrandCommon.DEFAULT_CORRIDOR_NAME
        Get
            Return _DEFAULT_CORRIDOR_NAME
        End Get
        Set(ByVal value As String)
            _DEFAULT_CORRIDOR_NAME = value
        End Set
    End Property


    Property DEFAULT_INTERNET_PORTS() As String Implements BrandCommon.DEFAULT_INTERNET_PORTS
        Get
            Return _DEFAULT_INTERNET_PORTS
        End Get
        Set(ByVal value As String)
            _DEFAULT_INTERNET_PORTS = value
        End Set
    End Property

    Property DEFAULT_INTERNET_BROWSERS() As String Implements BrandCommon.DEFAULT_INTERNET_BROWSERS
        Get
            Return _DEFAULT_INTERNET_BROWSERS
        End Get
        Set(ByVal value As String)
            _DEFAULT_INTERNET_BROWSERS = value
        End Set
    End Property


    ''' <summary>
    ''' Image list getters return the list object itself, not a copy. A caller that adds or removes
    ''' images therefore changes what every other caller of that property sees.
    ''' </summary>
    Property ilstExpandCollapse() As ImageList Implements BrandCommon.ilstExpandCollapse
        Get
            Return _ilstExpandCollapse
        End Get
        Set(ByVal value As ImageList)
            _ilstExpandCollapse = value
        End Set
    End Property

    '<release remarks="Should never be use for other purpose than check pre-release is an EXPERT release!" date="2004-05-02">
    ReadOnly Property DEFAULT_UPDATE_EXE() As String Implements BrandCommon.DEFAULT_UPDATE_EXE
        Get
            Return _DEFAULT_UPDATE_EXE
        End Get
    End Property
    '</release>

    Property ilstListViewIcons() As ImageList Implements BrandCommon.ilstListViewIcons
        Get
            Return _ilstListViewIcons
        End Get
        Set(ByVal value As ImageList)
            _ilstListViewIcons = value
        End Set
    End Property

    ReadOnly Property DEFAULT_LANGUAGE_FILE() As String Implements BrandCommon.DEFAULT_LANGUAGE_FILE
        Get
            Return _DEFAULT_LANGUAGE_FILE
        End Get
    End Property

    ReadOnly Property DEFAULT_AUDIOWIZ_EXE() As String Implements BrandCommon.DEFAULT_AUDIOWIZ_EXE
        Get
            Return _DEFAULT_AUDIOWIZ_EXE
        End Get
    End Property

    ReadOnly Property DEFAULT_AUDIOWIZ_ARG_TEST() As String Implements BrandCommon.DEFAULT_AUDIOWIZ_ARG_TEST
        Get
            Return _DEFAULT_AUDIOWIZ_ARG_TEST
        End Get
    End Property

    ReadOnly Property DEFAULT_EXAM_EXE() As String Implements BrandCommon.DEFAULT_EXAM_EXE
        Get
            Return _DEFAULT_EXAM_EXE
        End Get
    End Property

    ReadOnly Property DEFAULT_EXAM_WIZARD() As String Implements BrandCommon.DEFAULT_EXAM_WIZARD
        Get
            Return _DEFAULT_EXAM_WIZARD
        End Get
    End Property

    ReadOnly Property DEFAULT_EXAM_VIEWER() As String Implements BrandCommon.DEFAULT_EXAM_VIEWER
        Get
            Return _DEFAULT_EXAM_VIEWER
        End Get
    End Property

    ReadOnly Property SUPPORTED_MEDIAFILES_FILE() As String Implements BrandCommon.SUPPORTED_MEDIAFILES_FILE
        Get
            Return _SUPPORTED_MEDIAFILES_FILE
        End Get
    End Property

    ReadOnly Property BASICLICENSE_UPDATE_EXE() As String Implements BrandCommon.BASICLICENSE_UPDATE_EXE
        Get
            Return _BASICLICENSE_UPDATE_EXE
        End Get
    End Property

    ReadOnly Property BASICLICENSE_UPDATE_EXE_COMMAND_RESTART() As String Implements BrandCommon.BASICLICENSE_UPDATE_EXE_COMMAND_RESTART
        Get
            Return _BASICLICENSE_UPDATE_EXE_COMMAND_RESTART
        End Get
    End Property

    ReadOnly Property LICENSEACTIVATION_EXE() As String Implements BrandCommon.LICENSEACTIVATION_EXE
        Get
            Return _LICENSEACTIVATION_EXE
        End Get
    End Property
    ReadOnly Property SETUPDLL_NAME() As String Implements BrandCommon.SETUPDLL_NAME
        Get
            Return _SETUPDLL_NAME
        End Get
    End Property
    Property LICFILE_NAME() As String Implements BrandCommon.LICFILE_NAME
        Get
            Return _LICFILE_NAME
        End Get
        Set(ByVal value As String)
            _LICFILE_NAME = value
        End Set
    End Property

    Property ilstButtonIcons() As ImageList Implements BrandCommon.ilstButtonIcons
        Get
            Return _ilstButtonIcons
        End Get
        Set(ByVal value As ImageList)
            _ilstButtonIcons = value
        End Set
    End Property

    ReadOnly Property WAITSCREEN_EXENAME() As String Implements BrandCommon.WAITSCREEN_EXENAME
        Get
            Return _WAITSCREEN_EXENAME
        End Get
    End Property

    ReadOnly Property WAITSCREEN_SHOWTIME() As String Implements BrandCommon.WAITSCREEN_SHOWTIME
        Get
            Return _WAITSCREEN_SHOWTIME
        End Get
    End Property

    ReadOnly Property WAITSCREEN_WAIT_BEFOREKILLING() As String Implements BrandCommon.WAITSCREEN_WAIT_BEFOREKILLING
        Get
            Return _WAITSCREEN_WAIT_BEFOREKILLING
        End Get
    End Property

    ReadOnly Property WAITSCREEN_RESTART_DELAY_BEFORE() As String Implements BrandCommon.WAITSCREEN_RESTART_DELAY_BEFORE
        Get
            Return _WAITSCREEN_RESTART_DELAY_BEFORE
        End Get
    End Property

    ReadOnly Property WAITSCREEN_RESTART_DELAY_AFTER() As String Implements BrandCommon.WAITSCREEN_RESTART_DELAY_AFTER
        Get
            Return _WAITSCREEN_RESTART_DELAY_AFTER
        End Get
    End Property

    ReadOnly Property DEFAULT_FLASHING_INTERVAL() As Integer Implements BrandCommon.DEFAULT_FLASHING_INTERVAL
        Get
            Return _DEFAULT_FLASHING_INTERVAL
        End Get
    End Property

    ReadOnly Property DEFAULT_FLASHING_COUNT() As Integer Implements BrandCommon.DEFAULT_FLASHING_COUNT
        Get
            Return _DEFAULT_FLASHING_COUNT
        End Get
    End Property

    Property ilstTabButtonGray() As ImageList Implements BrandCommon.ilstTabButtonGray
        Get
            Return _ilstTabButtonGray
        End Get
        Set(ByVal value As ImageList)
            _ilstTabButtonGray = value
        End Set
    End Property

    Property ilstButton150_20() As ImageList Implements BrandCommon.ilstButton150_20
        Get
            Return _ilstButton150_20
        End Get
        Set(ByVal value As ImageList)
            _ilstButton150_20 = value
        End Set
    End Property

    'add stereo spk mode button (Powerlight is using stand by image)
    Property ilstButton150_20_STS() As ImageList Implements BrandCommon.ilstButton150_20_STS
        Get
            ' The backing field here is _ilistButton_STS_150_20, whose name does not follow the
            ' property's. Renaming it requires updating both accessors.
            Return Me._ilistButton_STS_150_20
        End Get
        Set(ByVal value As ImageList)
            Me._ilistButton_STS_150_20 = value
        End Set
    End Property

    Property ilstButton30_20() As ImageList Implements BrandCommon.ilstButton30_20
        Get
            Return _ilstButton30_20
        End Get
        Set(ByVal value As ImageList)
            _ilstButton30_20 = value
        End Set
    End Property

    Property ilstButton30_20_new() As ImageList Implements BrandCommon.ilstButton30_20_new
        Get
            Return _ilstButton30_20_new
        End Get
        Set(ByVal value As ImageList)
            _ilstButton30_20_new = value
        End Set
    End Property

    Property ilstButton50_20() As ImageList Implements BrandCommon.ilstButton50_20
        Get
            Return _ilstButton50_20
        End Get
        Set(ByVal value As ImageList)
            _ilstButton50_20 = value
        End Set
    End Property

    Property ilstButton75_20() As ImageList Implements BrandCommon.ilstButton75_20
        Get
            Return _ilstButton75_20
        End Get
        Set(ByVal value As ImageList)
            _ilstButton75_20 = value
        End Set
    End Property

    Property ilstFollowStatus() As ImageList Implements BrandCommon.ilstFollowStatus
        Get
            Return _ilstFollowStatus
        End Get
        Set(ByVal value As ImageList)
            _ilstFollowStatus = value
        End Set
    End Property

    Property ilstMute() As ImageList Implements BrandCommon.ilstMute
        Get
            Return _ilstMute
        End Get
        Set(ByVal value As ImageList)
            _ilstMute = value
        End Set
    End Property

    Property ilstSelectionIcons() As ImageList Implements BrandCommon.ilstSelectionIcons
        Get
            Return _ilstSelectionIcons
        End Get
        Set(ByVal value As ImageList)
            _ilstSelectionIcons = value
        End Set
    End Property

    Property ilstSesActiveTabs() As ImageList Implements BrandCommon.ilstSesActiveTabs
        Get
            Return _ilstSesActiveTabs
        End Get
        Set(ByVal value As ImageList)
            _ilstSesActiveTabs = value
        End Set
    End Property

    Property ilstSesPassiveTabs() As ImageList Implements BrandCommon.ilstSesPassiveTabs
        Get
            Return _ilstSesPassiveTabs
        End Get
        Set(ByVal value As ImageList)
            _ilstSesPassiveTabs = value
        End Set
    End Property

    Property ilstStudFailure() As ImageList Implements BrandCommon.ilstStudFailure
        Get
            Return _ilstStudFailure
        End Get
        Set(ByVal value As ImageList)
            _ilstStudFailure = value
        End Set
    End Property

    Property ilstStudHelp() As ImageList Implements BrandCommon.ilstStudHelp
        Get
            Return _ilstStudHelp
        End Get
        Set(ByVal value As ImageList)
            _ilstStudHelp = value
        End Set
    End Property

    ''' <summary>
    ''' GetStudPicture reads this property rather than the field, so a list assigned here is what
    ''' that function indexes from then on. Assigning Nothing would make its Images.Count check
    ''' throw.
    ''' </summary>
    Property ilstStudPC() As ImageList Implements BrandCommon.ilstStudPC
        Get
            Return _ilstStudPC
        End Get
        Set(ByVal value As ImageList)
            _ilstStudPC = value
        End Set
    End Property

    ''' <summary>
    ''' The source list of GetStudRecorderPicture, so reassigning it changes that function's results
    ''' in the same way.
    ''' </summary>
    Property ilstStudRecIcons() As ImageList Implements BrandCommon.ilstStudRecIcons
        Get
            Return _ilstStudRecIcons
        End Get
        Set(ByVal value As ImageList)
            _ilstStudRecIcons = value
        End Set
    End Property

    ''' <summary>
    ''' GetStudSessionPicture range-checks every index against this list's count, and returns images
    ''' from it when the connection type is 0.
    ''' </summary>
    Property ilstStudSessionIcons() As ImageList Implements BrandCommon.ilstStudSessionIcons
        Get
            Return _ilstStudSessionIcons
        End Get
        Set(ByVal value As ImageList)
            _ilstStudSessionIcons = value
        End Set
    End Property

    'add stereo spk mode button
    Property ilstStudSessionIconsN810() As ImageList Implements BrandCommon.ilstStudSessionIconsN810
        Get
            ' Returned from GetStudSessionPicture for the N810 connection type, using an index
            ' that was checked against ilstStudSessionIcons rather than this list.
            Return Me._ilstStudSessionIconsN810
        End Get
        Set(ByVal value As ImageList)
            Me._ilstStudSessionIconsN810 = value
        End Set
    End Property

    ''' <summary>
    ''' GetStudScreenPicture draws from this list, even though the function and the property are
    ''' named differently.
    ''' </summary>
    Property ilstStudSource() As ImageList Implements BrandCommon.ilstStudSource
        Get
            Return _ilstStudSource
        End Get
        Set(ByVal value As ImageList)
            _ilstStudSource = value
        End Set
    End Property

    Property ilstTabStuds() As ImageList Implements BrandCommon.ilstTabStuds
        Get
            Return _ilstTabStuds
        End Get
        Set(ByVal value As ImageList)
            _ilstTabStuds = value
        End Set
    End Property

    ''' <summary>
    ''' The left twin-button lists use the same letters, A to F, as the session labels. There is a
    ''' single right-side list, ilstTwinBtnRight.
    ''' </summary>
    Property ilstTwinBtnLeft_A() As ImageList Implements BrandCommon.ilstTwinBtnLeft_A
        Get
            Return _ilstTwinBtnLeft_A
        End Get
        Set(ByVal value As ImageList)
            _ilstTwinBtnLeft_A = value
        End Set
    End Property

    Property ilstTwinBtnLeft_B() As ImageList Implements BrandCommon.ilstTwinBtnLeft_B
        Get
            Return _ilstTwinBtnLeft_B
        End Get
        Set(ByVal value As ImageList)
            _ilstTwinBtnLeft_B = value
        End Set
    End Property

    Property ilstTwinBtnLeft_C() As ImageList Implements BrandCommon.ilstTwinBtnLeft_C
        Get
            Return _ilstTwinBtnLeft_C
        End Get
        Set(ByVal value As ImageList)
            _ilstTwinBtnLeft_C = value
        End Set
    End Property

    Property ilstTwinBtnLeft_D() As ImageList Implements BrandCommon.ilstTwinBtnLeft_D
        Get
            Return _ilstTwinBtnLeft_D
        End Get
        Set(ByVal value As ImageList)
            _ilstTwinBtnLeft_D = value
        End Set
    End Property

    Property ilstTwinBtnLeft_E() As ImageList Implements BrandCommon.ilstTwinBtnLeft_E
        Get
            Return _ilstTwinBtnLeft_E
        End Get
        Set(ByVal value As ImageList)
            _ilstTwinBtnLeft_E = value
        End Set
    End Property

    Property ilstTwinBtnLeft_F() As ImageList Implements BrandCommon.ilstTwinBtnLeft_F
        Get
            Return _ilstTwinBtnLeft_F
        End Get
        Set(ByVal value As ImageList)
            _ilstTwinBtnLeft_F = value
        End Set
    End Property

    Property ilstTwinBtnRight() As ImageList Implements BrandCommon.ilstTwinBtnRight
        Get
            Return _ilstTwinBtnRight
        End Get
        Set(ByVal value As ImageList)
            _ilstTwinBtnRight = value
        End Set
    End Property

    Property ilstTabButton() As ImageList Implements BrandCommon.ilstTabButton
        Get
            Return _ilstTabButton
        End Get
        Set(ByVal value As ImageList)
            _ilstTabButton = value
        End Set
    End Property

    ''' <summary>
    ''' PictureBox properties follow the same pattern as the image lists: the control object itself
    ''' is returned and can be replaced by the setter.
    ''' </summary>
    Property picFollowStatusBG() As PictureBox Implements BrandCommon.picFollowStatusBG
        Get
            Return _picFollowStatusBG
        End Get
        Set(ByVal value As PictureBox)
            _picFollowStatusBG = value
        End Set
    End Property

    Property picSpeaker() As PictureBox Implements BrandCommon.picSpeaker
        Get
            Return _picSpeaker
        End Get
        Set(ByVal value As PictureBox)
            _picSpeaker = value
        End Set
    End Property

    Property picThumbNail() As PictureBox Implements BrandCommon.picThumbNail
        Get
            Return _picThumbNail
        End Get
        Set(ByVal value As PictureBox)
            _picThumbNail = value
        End Set
    End Property

    Property picStudVolumeBG() As PictureBox Implements BrandCommon.picStudVolumeBG
        Get
            Return _picStudVolumeBG
        End Get
        Set(ByVal value As PictureBox)
            _picStudVolumeBG = value
        End Set
    End Property

    Property ilstSesFiles() As ImageList Implements BrandCommon.ilstSesFiles
        Get
            Return _ilstSesFiles
        End Get
        Set(ByVal value As ImageList)
            _ilstSesFiles = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as "Tutor", taken from _APPNAME_TUTOR. Setting it to any other text does not touch
    ''' APPNAME_TUTOR or APPNAME_SPEAKER, which stay constant.
    ''' </summary>
    Property THISAPPLICATION_NAME() As String Implements BrandCommon.THISAPPLICATION_NAME
        Get
            Return _THISAPPLICATION_NAME
        End Get
        Set(ByVal value As String)
            _THISAPPLICATION_NAME = value
        End Set
    End Property

    ReadOnly Property THISCOMPANY_NAME() As String Implements BrandCommon.THISCOMPANY_NAME
        Get
            Return _THISCOMPANY_NAME
        End Get
    End Property

    Property THISAPPLICATION_NUMBER() As String Implements BrandCommon.THISAPPLICATION_NUMBER
        Get
            Return _THISAPPLICATION_NUMBER
        End Get
        Set(ByVal value As String)
            _THISAPPLICATION_NUMBER = value
        End Set
    End Property

    ''' <summary>
    ''' Color is a structure, so callers get a copy. Changing the brand line color needs this
    ''' setter, not edits to the returned value.
    ''' </summary>
    Property THISBRAND_LINECOLOR() As System.Drawing.Color Implements BrandCommon.THISBRAND_LINECOLOR
        Get
            Return _THISBRAND_LINECOLOR
        End Get
        Set(ByVal value As System.Drawing.Color)
            _THISBRAND_LINECOLOR = value
        End Set
    End Property

    Property THISAPP_COPYRIGHT_TEXT() As String Implements BrandCommon.THISAPP_COPYRIGHT_TEXT
        Get
            Return _THISAPP_COPYRIGHT_TEXT
        End Get
        Set(ByVal value As String)
            _THISAPP_COPYRIGHT_TEXT = value
        End Set
    End Property

    Property THISAPP_TRADEMARK_TEXT() As String Implements BrandCommon.THISAPP_TRADEMARK_TEXT
        Get
            Return _THISAPP_TRADEMARK_TEXT
        End Get
        Set(ByVal value As String)
            _THISAPP_TRADEMARK_TEXT = value
        End Set
    End Property

    Property THISAPP_TYPE() As String Implements BrandCommon.THISAPP_TYPE
        Get
            Return _THISAPP_TYPE
        End Get
        Set(ByVal value As String)
            _THISAPP_TYPE = value
        End Set
    End Property

    ''' <summary>
    ''' To move all three registry keys together, a caller must set REGKEY_SETTINGS,
    ''' REGKEY_CONTENTEXTENSIONS and REGKEY_STREAMERS one by one, each with its own suffix appended
    ''' to the new base.
    ''' </summary>
    Property REGKEY_SETTINGS() As String Implements BrandCommon.REGKEY_SETTINGS
        Get
            Return _REGKEY_SETTINGS
        End Get
        Set(ByVal value As String)
            _REGKEY_SETTINGS = value
        End Set
    End Property

    Property REGKEY_CONTENTEXTENSIONS() As String Implements BrandCommon.REGKEY_CONTENTEXTENSIONS
        Get
            Return _REGKEY_CONTENTEXTENSIONS
        End Get
        Set(ByVal value As String)
            _REGKEY_CONTENTEXTENSIONS = value
        End Set
    End Property

    Property REGKEY_STREAMERS() As String Implements BrandCommon.REGKEY_STREAMERS
        Get
            Return _REGKEY_STREAMERS
        End Get
        Set(ByVal value As String)
            _REGKEY_STREAMERS = value
        End Set
    End Property

    ''' <summary>
    ''' After construction, changing the branch alters only what this getter returns. Callers that
    ''' need registry paths under the new branch must set the REGKEY_* properties as well.
    ''' </summary>
    Property APPLICATION_BRANCH() As String Implements BrandCommon.APPLICATION_BRANCH
        Get
            Return _APPLICATION_BRANCH
        End Get
        Set(ByVal value As String)
            _APPLICATION_BRANCH = value
        End Set
    End Property

#Region " Classroom and Session types "
    ''' <summary>
    ''' The setter accepts any Integer, including zero or negative widths.
    ''' </summary>
    Property CLASSROOM_BORDERLINE_WIDTH() As Integer Implements BrandCommon.CLASSROOM_BORDERLINE_WIDTH
        Get
            Return _CLASSROOM_BORDERLINE_WIDTH
        End Get
        Set(ByVal value As Integer)
            _CLASSROOM_BORDERLINE_WIDTH = value
        End Set
    End Property

    ''' <summary>
    ''' Each SES_* color property stores the new Color as given. None of them updates the label
    ''' array or the brand line color.
    ''' </summary>
    Property SES_A_BACKGROUND_COLOR() As Color Implements BrandCommon.SES_A_BACKGROUND_COLOR
        Get
            Return _SES_A_BACKGROUND_COLOR
        End Get
        Set(ByVal value As Color)
            _SES_A_BACKGROUND_COLOR = value
        End Set
    End Property

    Property SES_B_BACKGROUND_COLOR() As Color Implements BrandCommon.SES_B_BACKGROUND_COLOR
        Get
            Return _SES_B_BACKGROUND_COLOR
        End Get
        Set(ByVal value As Color)
            _SES_B_BACKGROUND_COLOR = value
        End Set
    End Property

    Property SES_C_BACKGROUND_COLOR() As Color Implements BrandCommon.SES_C_BACKGROUND_COLOR
        Get
            Return _SES_C_BACKGROUND_COLOR
        End Get
        Set(ByVal value As Color)
            _SES_C_BACKGROUND_COLOR = value
        End Set
    End Property

    Property SES_D_BACKGROUND_COLOR() As Color Implements BrandCommon.SES_D_BACKGROUND_COLOR
        Get
            Return _SES_D_BACKGROUND_COLOR
        End Get
        Set(ByVal value As Color)
            _SES_D_BACKGROUND_COLOR = value
        End Set
    End Property

    Property SES_E_BACKGROUND_COLOR() As Color Implements BrandCommon.SES_E_BACKGROUND_COLOR
        Get
            Return _SES_E_BACKGROUND_COLOR
        End Get
        Set(ByVal value As Color)
            _SES_E_BACKGROUND_COLOR = value
        End Set
    End Property

    Property SES_F_BACKGROUND_COLOR() As Color Implements BrandCommon.SES_F_BACKGROUND_COLOR
        Get
            Return _SES_F_BACKGROUND_COLOR
        End Get
        Set(ByVal value As Color)
            _SES_F_BACKGROUND_COLOR = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' The getter returns the array reference itself, so a caller writing an element, such as
    ''' SES_LABEL(0) = "X", changes the label for every later reader without calling the setter.
    ''' </summary>
    Property SES_LABEL() As String() Implements BrandCommon.SES_LABEL
        Get
            Return _SES_LABEL
        End Get
        Set(ByVal value As String())
            ' Stores the caller's array reference. Later writes through the caller's variable
            ' change these labels too, and an array of any length is accepted.
            _SES_LABEL = value
        End Set
    End Property

#Region " Brand class colors "
    ''' <summary>
    ''' Holds the value copied from CurrentBrand.BackGroundColor at construction until it is
    ''' replaced here.
    ''' </summary>
    Property CLASSROOM_BACK_COLOR() As Color Implements BrandCommon.CLASSROOM_BACK_COLOR
        Get
            Return _CLASSROOM_BACK_COLOR
        End Get
        Set(ByVal value As Color)
            _CLASSROOM_BACK_COLOR = value
        End Set
    End Property

    Property LICENSE_BG_COLOR() As Color Implements BrandCommon.LICENSE_BG_COLOR
        Get
            Return _LICENSE_BG_COLOR
        End Get
        Set(ByVal value As Color)
            _LICENSE_BG_COLOR = value
        End Set
    End Property

    ''' <summary>
    ''' Like CLASSROOM_BACK_COLOR, starts as a copy of CurrentBrand.ForeGroundColor and changes only
    ''' through this setter.
    ''' </summary>
    Property APPTEXT_COLOR() As Color Implements BrandCommon.APPTEXT_COLOR
        Get
            Return _APPTEXT_COLOR
        End Get
        Set(ByVal value As Color)
            _APPTEXT_COLOR = value
        End Set
    End Property

    Property APPBG_COLOR() As Color Implements BrandCommon.APPBG_COLOR
        Get
            Return _APPBG_COLOR
        End Get
        Set(ByVal value As Color)
            _APPBG_COLOR = value
        End Set
    End Property
#End Region

#End Region
End Class

End Namespace
