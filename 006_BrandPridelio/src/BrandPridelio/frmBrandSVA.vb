' Supplies one brand's settings to the rest of the program through the BrandCommon interface: file
' names and extensions, executable names, registry key paths, colors, session labels, product text
' and the form's image lists and picture boxes. Values backed by constants are exposed through
' read-only properties, while values held in ordinary fields get read/write properties so callers
' can override them per instance. Several fields are derived from others only once, when the field
' initializers run during construction, and later changes to their sources are not carried over.
' This applies to the registry paths built from the branch and to the text and background colors
' copied from the CurrentBrand object. The Get*Picture functions look up images by index with a
' bounds check and return Nothing for an index outside the list.
Namespace BrandPridelio
''' <summary>
''' Every public property and function implements a BrandCommon member, so code that holds this form
''' as a BrandCommon reaches all of these settings without depending on this particular brand.
''' </summary>
Public Class frmBrandSVA
    Implements BrandCommon

    ''' <summary>
    ''' Must stay declared above _APPTEXT_COLOR and _APPBG_COLOR. Instance field initializers run in
    ''' declaration order, so if this field were moved below them, their initializers would read
    ''' Nothing and construction would fail with a NullReferenceException.
    ''' </summary>
    Private _CurrentBrand As New CurrentBrand

    ''' <summary>
    ''' Initialized from the constant _APPNAME_TUTOR, which is declared further down. This works
    ''' because a constant is a compile-time value that does not depend on initializer order, so the
    ''' name starts as "Tutor".
    ''' </summary>
    Private _THISAPPLICATION_NAME As String = _APPNAME_TUTOR
    Private _THISAPPLICATION_NUMBER As String = "Study"
    Private Const _THISCOMPANY_NAME As String = "ExampleCompany"
    ''' <summary>
    ''' RGB packs the three components with red in the low byte, which is the Win32 COLORREF layout
    ''' that ColorTranslator.FromWin32 expects. The resulting Color therefore has R=155, G=176 and
    ''' B=142, and every color field below is built the same way.
    ''' </summary>
    Private _THISBRAND_LINECOLOR As Color = ColorTranslator.FromWin32(RGB(155, 176, 142))
    Private _THISAPP_COPYRIGHT_TEXT As String = "Copyright © Example Corporation 2020. All rights reserved."
    Private _THISAPP_TRADEMARK_TEXT As String = "Example is a registered trademark of Example Corporation."
    Private _THISAPP_TYPE As String = ""
    ''' <summary>
    ''' Although not declared Const, this field is exposed only through the read-only
    ''' DEFAULT_CULTURE property, so the culture name cannot be changed from outside after
    ''' construction.
    ''' </summary>
    Private _DEFAULT_CULTURE As String = "en-SVA"

    ''' <summary>
    ''' Returned unchanged by THISAPP_RELEASE_CANDIDATE; nothing in this class interprets the value.
    ''' </summary>
    Private Const _THISAPP_RELEASE_CANDIDATE As Integer = 0

    'Anonymous tutor file:
    Private Const _ANONYMOUS_TUTOR_PATH As String = "Anonymous"
    ''' <summary>
    ''' This file name already carries the same extension as _EXTENSION_TUTORFILE, but the class
    ''' never checks the two against each other, so they have to be kept in step by hand.
    ''' </summary>
    Private Const _ANONYMOUS_TUTOR_TUTORFILE As String = "Anonymous.TCF"

    'Extensions for files used by the brand
    Private Const _EXTENSION_CLASSFILE_TEMPLATE As String = "CCT"
    ''' <summary>
    ''' The extension values carry no leading dot, unlike full file names such as
    ''' _ANONYMOUS_TUTOR_TUTORFILE and _DEFAULT_CLASSFILE_TEMPLATE. A caller building "name.ext"
    ''' from these has to insert the dot itself.
    ''' </summary>
    Private Const _EXTENSION_CLASSFILE As String = "CCF"
    Private Const _EXTENSION_TUTORFILE As String = "TCF"
    Private Const _EXTENSION_WEB_RULE As String = "RUL"
    Private Const _EXTENSION_APPLIST As String = "APL"

    'Default values for some fields
    Private Const _DEFAULT_ACTIVITY_TYPE As Integer = 1
    'Default classfile temlate for manual mode
    Private Const _DEFAULT_CLASSFILE_TEMPLATE As String = "TemplateClass.CCT"
    ''' <summary>
    ''' A bare relative folder name with no drive or separator; this class never combines it with a
    ''' base path.
    ''' </summary>
    Private Const _DEFAULT_TUTOR_CONFFILE_PATH As String = "Tutors"

    '*** Define the registrations stuff here (you should change this)
    Private Const _DEFAULT_WEBCOMPANY As String = "http://www.reseller.example/"
    Private Const _DEFAULT_WEBUSERCLUB As String = "http://www.userclub.example"
    Private Const _DEFAULT_WEBSUPPORT As String = "http://www.reseller.example/support-solutions/report-a-fault/"
    'The string below has to be a true "webmoduleregistration" to avoid hack into the site:
    Private _DEFAULT_WEBMODULECHECK As String = "http://www.vendor.example/products/teachingict/study500/registration/"

    'Help File filenames
    Private _DEFAULT_HELPFILE_PREFIX As String = "Study"
    ''' <summary>
    ''' Like the extension constants, the help file postfix has no dot. The prefix and postfix only
    ''' form a file name once a caller joins them, e.g. "Study" &amp; "." &amp; "chm" gives
    ''' "Study.chm". The prefix can be replaced through its setter, while the postfix is fixed.
    ''' </summary>
    Private Const _DEFAULT_HELPFILE_POSTFIX As String = "chm"

    'Corridor modules
    Private _DEFAULT_CORRIDOR_NAME As String = "StudyCorridor"

    Private _DEFAULT_INTERNET_PORTS As String = ""
    ''' <summary>
    ''' Stored as one semicolon-separated string. Splitting it on ";" yields six executable names,
    ''' and because there is no trailing separator the split produces no empty entry at the end.
    ''' </summary>
    Private _DEFAULT_INTERNET_BROWSERS As String = "iexplore.exe;edge.exe;firefox.exe;opera.exe;chrome.exe;safari.exe"


    'Update check exe
    Private Const _DEFAULT_UPDATE_EXE As String = "WiseUpdt.exe"

    'Language file name
    Private Const _DEFAULT_LANGUAGE_FILE As String = "StudyLocalization"

    'AudioWizard executable
    Private Const _DEFAULT_AUDIOWIZ_EXE As String = "dpvsetup.exe"
    Private Const _DEFAULT_AUDIOWIZ_ARG_TEST As String = "/t"

    'ExamWizard executable
    Private Const _DEFAULT_EXAM_EXE As String = "SEplayer.exe"
    Private Const _DEFAULT_EXAM_WIZARD As String = "SEWizard.exe"
    Private Const _DEFAULT_EXAM_VIEWER As String = "RSLViewer.exe"

    Private Const _SUPPORTED_MEDIAFILES_FILE As String = "SupportedFile.dat"
    Private Const _BASICLICENSE_UPDATE_EXE As String = "TutorBasicLicenseUpdate.exe"
    Private Const _BASICLICENSE_UPDATE_EXE_COMMAND_RESTART As String = "RestartApp"
    ''' <summary>
    ''' Assigned once per instance by calling CMCCommon.CMCCommonDefs.GetLicenseManagerAppPath while
    ''' the field initializers run. Being ReadOnly, it keeps that first result for the life of the
    ''' form, and if the call throws, construction of the form fails with it.
    ''' </summary>
    Private ReadOnly _LICENSEACTIVATION_EXE As String = CMCCommon.CMCCommonDefs.GetLicenseManagerAppPath
    Private Const _SETUPDLL_NAME As String = "TSetup.dll"
    ''' <summary>
    ''' Not a constant: LICFILE_NAME has a setter, so the license file name can be replaced on a
    ''' given instance.
    ''' </summary>
    Private _LICFILE_NAME As String = "study.lic"

    ' Waitscreen related params
    Private Const _WAITSCREEN_EXENAME As String = "WScreen.exe"
    ''' <summary>
    ''' The wait-screen timings are declared as strings rather than numbers, so their properties
    ''' return text such as "15000". A caller that needs arithmetic must parse them, and nothing
    ''' here ensures they stay numeric.
    ''' </summary>
    Private Const _WAITSCREEN_SHOWTIME As String = "15000"
    Private Const _WAITSCREEN_WAIT_BEFOREKILLING As String = "5000"
    Private Const _WAITSCREEN_RESTART_DELAY_BEFORE As String = "1000"
    Private Const _WAITSCREEN_RESTART_DELAY_AFTER As String = "10000"

    'Modes which TutorPlayer.exe can start:
    Private Const _APPMODE_TUTOR As Integer = 0
    Private Const _APPMODE_SPEAKER As Integer = 1
    Private Const _APPMODE_SKINNY As Integer = 2
    Private Const _APPMODE_DLI_TECH As Integer = 3
    ''' <summary>
    ''' Has the same value as _APPMODE_TUTOR (both 0), so the default mode and the tutor mode cannot
    ''' be told apart by value.
    ''' </summary>
    Private Const _APPMODE_DEF As Integer = 0

    Private Const _APPNAME_TUTOR As String = "Tutor"
    Private Const _APPNAME_SPEAKER As String = "Speaker"

    Private Const _QUICKTIME_VERSION_MIN As Integer = 7
    Private Const _OLD_TUTORPLAYER As String = "Student.exe"
    Private Const _DEFAULT_TUTORPLAYER As String = "TutorPlayer.exe"

    Private Const _CMDLINE_ARG_SELECT_TUTOR As String = "SELECT_TUTOR"

    ''' <summary>
    ''' Public constants, unlike the private ones above. They can be read as
    ''' frmBrandSVA._DEFAULT_FLASHING_INTERVAL without an instance, as well as through the matching
    ''' properties.
    ''' </summary>
    Public Const _DEFAULT_FLASHING_INTERVAL As Integer = 350
    Public Const _DEFAULT_FLASHING_COUNT As Integer = 8

    Private _CLASSROOM_BACK_COLOR As Color = ColorTranslator.FromWin32(RGB(255, 255, 255))
    Private _CLASSROOM_BORDERLINE_WIDTH As Integer = 3
    ''' <summary>
    ''' Built the same RGB-to-FromWin32 way; LICENSE_BG_COLOR can replace it on an instance.
    ''' </summary>
    Private _LICENSE_BG_COLOR As Color = ColorTranslator.FromWin32(RGB(179, 210, 240))
    ''' <summary>
    ''' Copied once from the CurrentBrand object while the form is being built. Color is a
    ''' structure, so later changes to that object, or assigning a different one through the
    ''' CurrentBrand property, leave this value as it was; use the APPTEXT_COLOR setter to change
    ''' it.
    ''' </summary>
    Private _APPTEXT_COLOR As Color = _CurrentBrand.ForeGroundColor
    ''' <summary>
    ''' Same one-time copy as the text color, taken from CurrentBrand.BackGroundColor.
    ''' </summary>
    Private _APPBG_COLOR As Color = _CurrentBrand.BackGroundColor
    ''' <summary>
    ''' The six session background colors A to F line up by position with the six entries of
    ''' _SES_LABEL.
    ''' </summary>
    Private _SES_A_BACKGROUND_COLOR As Color = ColorTranslator.FromWin32(RGB(255, 255, 255))
    Private _SES_B_BACKGROUND_COLOR As Color = ColorTranslator.FromWin32(RGB(246, 212, 120))
    Private _SES_C_BACKGROUND_COLOR As Color = ColorTranslator.FromWin32(RGB(115, 182, 123))
    Private _SES_D_BACKGROUND_COLOR As Color = ColorTranslator.FromWin32(RGB(231, 112, 106))
    Private _SES_E_BACKGROUND_COLOR As Color = ColorTranslator.FromWin32(RGB(170, 115, 182))
    Private _SES_F_BACKGROUND_COLOR As Color = ColorTranslator.FromWin32(RGB(171, 141, 76))
    ''' <summary>
    ''' Six labels, one per session color field, in the same order. Arrays are reference types, so
    ''' the SES_LABEL getter hands out this very array, and changing an element through it changes
    ''' the labels every later caller sees.
    ''' </summary>
    Private _SES_LABEL As String() = {"A", "B", "C", "D", "E", "F"}

    ''' <summary>
    ''' Source of the three registry paths below; the backslashes separate registry subkeys, so the
    ''' branch itself spans three levels.
    ''' </summary>
    Private _APPLICATION_BRANCH As String = "SyneNia\Assist\TeamLeader"

    ''' <summary>
    ''' This is built once at construction, giving "Software\SyneNia\Assist\TeamLeader\Settings".
    ''' Setting APPLICATION_BRANCH later does not rebuild it.
    ''' </summary>
    Private _REGKEY_SETTINGS As String = "Software\" & _APPLICATION_BRANCH & "\Settings"
    ''' <summary>
    ''' Built from _REGKEY_SETTINGS during construction, giving
    ''' "Software\SyneNia\Assist\TeamLeader\Settings\Content extensions" with the default branch. It
    ''' is a snapshot, so replacing REGKEY_SETTINGS later leaves this path under the old key.
    ''' </summary>
    Private _REGKEY_CONTENTEXTENSIONS As String = _REGKEY_SETTINGS & "\Content extensions"
    ''' <summary>
    ''' Another snapshot derived from the settings path, with "\Streamers" appended.
    ''' </summary>
    Private _REGKEY_STREAMERS As String = _REGKEY_SETTINGS & "\Streamers"

    Public Sub New()
        ' In VB the instance field initializers run right after MyBase.New returns, so every value
        ' above, including the GetLicenseManagerAppPath call, is already set before
        ' InitializeComponent runs. None of those initializers can rely on anything
        ' InitializeComponent creates.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()


    End Sub

    ''' <summary>
    ''' Returns the image at iIndex from ilstStudSource, or Nothing when iIndex lies outside 0 to
    ''' Count-1. With four images, index 3 returns the last image, while 4 or -1 return Nothing
    ''' instead of raising ArgumentOutOfRangeException, so callers must handle a Nothing result.
    ''' </summary>
    Public Function GetStudScreenPicture(ByVal iIndex As Integer) As System.Drawing.Image Implements BrandCommon.GetStudScreenPicture
        ' And evaluates both comparisons, unlike AndAlso. Both are plain integer tests, so the
        ' outcome is the same either way.
        If iIndex >= 0 And iIndex < ilstStudSource.Images.Count Then
            Return ilstStudSource.Images.Item(iIndex)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Same bounds rule as GetStudScreenPicture, applied to ilstStudPC: a negative index or one at
    ''' or past Count gives Nothing.
    ''' </summary>
    Public Function GetStudPicture(ByVal iIndex As Integer) As System.Drawing.Image Implements BrandCommon.GetStudPicture
        If iIndex >= 0 And iIndex < ilstStudPC.Images.Count Then
            Return ilstStudPC.Images.Item(iIndex)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Same bounds rule again, here over ilstStudRecIcons.
    ''' </summary>
    Public Function GetStudRecorderPicture(ByVal iIndex As Integer) As System.Drawing.Image Implements BrandCommon.GetStudRecorderPicture
        If iIndex >= 0 And iIndex < ilstStudRecIcons.Images.Count Then
            Return ilstStudRecIcons.Images.Item(iIndex)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Chooses the image list by connection type. Tutor connections use ilstStudSessionIcons, N810
    ''' connections use ilstStudSessionIconsN810, and any other type yields Nothing even for a valid
    ''' index.
    ''' </summary>
    Public Function GetStudSessionPicture(ByVal connType As TutorCommon.StudentConnectionType, ByVal iIndex As Integer) As System.Drawing.Image _
      Implements BrandCommon.GetStudSessionPicture
        ' The index is checked against ilstStudSessionIcons only, including for N810 connections.
        ' An index that is valid there must also exist in ilstStudSessionIconsN810, so both lists
        ' need at least the same number of images.
        If iIndex >= 0 And iIndex < ilstStudSessionIcons.Images.Count Then
            If connType = TutorCommon.StudentConnectionType.Tutor Then
                Return ilstStudSessionIcons.Images.Item(iIndex)
            ElseIf connType = TutorCommon.StudentConnectionType.N810 Then
                Return ilstStudSessionIconsN810.Images.Item(iIndex)
            End If
        End If

        ' Reached both for an out-of-range index and for a connection type that matches neither
        ' branch.
        Return Nothing
    End Function
    ''' <summary>
    ''' Properties backed by a Const are read-only, as here. Only fields declared without Const get
    ''' a setter.
    ''' </summary>
    Public ReadOnly Property ANONYMOUS_TUTOR_PATH() As String Implements BrandCommon.ANONYMOUS_TUTOR_PATH
        Get
            Return _ANONYMOUS_TUTOR_PATH
        End Get
    End Property

    Public ReadOnly Property ANONYMOUS_TUTOR_TUTORFILE() As String _
      Implements BrandCommon.ANONYMOUS_TUTOR_TUTORFILE
        Get
            Return _ANONYMOUS_TUTOR_TUTORFILE
        End Get
    End Property

    ''' <summary>
    ''' Starts as the CurrentBrand background color captured at construction. Setting it changes
    ''' only this stored copy, not CurrentBrand.
    ''' </summary>
    Public Property APPBG_COLOR() As System.Drawing.Color Implements BrandCommon.APPBG_COLOR
        Get
            Return _APPBG_COLOR
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _APPBG_COLOR = Value
        End Set
    End Property

    Public Property APPLICATION_BRANCH() As String Implements BrandCommon.APPLICATION_BRANCH
        Get
            Return _APPLICATION_BRANCH
        End Get
        Set(ByVal Value As String)
            ' Stores the new branch only. To move the settings to another registry branch, set
            ' REGKEY_SETTINGS, REGKEY_CONTENTEXTENSIONS and REGKEY_STREAMERS as well, because each
            ' of them keeps its own copy of the path.
            _APPLICATION_BRANCH = Value
        End Set
    End Property

    Public ReadOnly Property APPMODE_DEF() As Integer _
      Implements BrandCommon.APPMODE_DEF
        Get
            ' Returns 0, the same value that APPMODE_TUTOR returns.
            Return _APPMODE_DEF
        End Get
    End Property

    Public ReadOnly Property APPMODE_DLI_TECH() As Integer _
      Implements BrandCommon.APPMODE_DLI_TECH
        Get
            ' The four named modes take the values 0 to 3. APPMODE_DEF adds no fifth value,
            ' because it repeats the tutor mode.
            Return _APPMODE_DLI_TECH
        End Get
    End Property

    Public ReadOnly Property APPMODE_SKINNY() As Integer _
      Implements BrandCommon.APPMODE_SKINNY
        Get
            Return _APPMODE_SKINNY
        End Get
    End Property

    Public ReadOnly Property APPMODE_SPEAKER() As Integer _
      Implements BrandCommon.APPMODE_SPEAKER
        Get
            Return _APPMODE_SPEAKER
        End Get
    End Property

    Public ReadOnly Property APPMODE_TUTOR() As Integer _
      Implements BrandCommon.APPMODE_TUTOR
        Get
            Return _APPMODE_TUTOR
        End Get
    End Property

    Public ReadOnly Property APPNAME_SPEAKER() As String _
      Implements BrandCommon.APPNAME_SPEAKER
        Get
            Return _APPNAME_SPEAKER
        End Get
    End Property

    ''' <summary>
    ''' Also the starting value of THISAPPLICATION_NAME. That property can later be changed through
    ''' its setter, while this one always stays "Tutor".
    ''' </summary>
    Public ReadOnly Property APPNAME_TUTOR() As String Implements BrandCommon.APPNAME_TUTOR
        Get
            Return _APPNAME_TUTOR
        End Get
    End Property

    Public Property APPTEXT_COLOR() As System.Drawing.Color Implements BrandCommon.APPTEXT_COLOR
        Get
            Return _APPTEXT_COLOR
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Replaces only the stored copy; CurrentBrand.ForeGroundColor keeps its own value.
            _APPTEXT_COLOR = Value
        End Set
    End Property

    Public ReadOnly Property BASICLICENSE_UPDATE_EXE() As String _
      Implements BrandCommon.BASICLICENSE_UPDATE_EXE
        Get
            Return _BASICLICENSE_UPDATE_EXE
        End Get
    End Property

    Public ReadOnly Property BASICLICENSE_UPDATE_EXE_COMMAND_RESTART() As String _
      Implements BrandCommon.BASICLICENSE_UPDATE_EXE_COMMAND_RESTART
        Get
            Return _BASICLICENSE_UPDATE_EXE_COMMAND_RESTART
        End Get
    End Property

    Public Property CLASSROOM_BACK_COLOR() As System.Drawing.Color _
      Implements BrandCommon.CLASSROOM_BACK_COLOR
        Get
            Return _CLASSROOM_BACK_COLOR
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _CLASSROOM_BACK_COLOR = Value
        End Set
    End Property

    Public Property CLASSROOM_BORDERLINE_WIDTH() As Integer _
      Implements BrandCommon.CLASSROOM_BORDERLINE_WIDTH
        Get
            Return _CLASSROOM_BORDERLINE_WIDTH
        End Get
        Set(ByVal Value As Integer)
            ' No range check is applied: any Integer, including zero or a negative value, is
            ' stored as given.
            _CLASSROOM_BORDERLINE_WIDTH = Value
        End Set
    End Property

    Public ReadOnly Property CMDLINE_ARG_SELECT_TUTOR() As String _
      Implements BrandCommon.CMDLINE_ARG_SELECT_TUTOR
        Get
            Return _CMDLINE_ARG_SELECT_TUTOR
        End Get
    End Property

    ''' <summary>
    ''' Replacing the brand object does not refresh APPTEXT_COLOR or APPBG_COLOR, which were copied
    ''' from the original instance. Set them too if the new brand's colors should apply.
    ''' </summary>
    Public Property CurrentBrand() As CurrentBrand Implements BrandCommon.CurrentBrand
        Get
            Return _CurrentBrand
        End Get
        Set(ByVal Value As CurrentBrand)
            _CurrentBrand = Value
        End Set
    End Property

    Public ReadOnly Property DEFAULT_ACTIVITY_TYPE() As Integer _
      Implements BrandCommon.DEFAULT_ACTIVITY_TYPE
        Get
            Return _DEFAULT_ACTIVITY_TYPE
        End Get
    End Property

    Public ReadOnly Property DEFAULT_AUDIOWIZ_ARG_TEST() As String _
      Implements BrandCommon.DEFAULT_AUDIOWIZ_ARG_TEST
        Get
            Return _DEFAULT_AUDIOWIZ_ARG_TEST
        End Get
    End Property

    Public ReadOnly Property DEFAULT_AUDIOWIZ_EXE() As String _
      Implements BrandCommon.DEFAULT_AUDIOWIZ_EXE
        Get
            Return _DEFAULT_AUDIOWIZ_EXE
        End Get
    End Property

    Public ReadOnly Property DEFAULT_CLASSFILE_TEMPLATE() As String _
      Implements BrandCommon.DEFAULT_CLASSFILE_TEMPLATE
        Get
            Return _DEFAULT_CLASSFILE_TEMPLATE
        End Get
    End Property

    ' Corridor params
    Public Property DEFAULT_CORRIDOR_NAME() As String _
      Implements BrandCommon.DEFAULT_CORRIDOR_NAME
        Get
            Return _DEFAULT_CORRIDOR_NAME
        End Get
        Set(ByVal Value As String)
            _DEFAULT_CORRIDOR_NAME = Value
        End Set
    End Property

    Public ReadOnly Property DEFAULT_EXAM_EXE() As String Implements BrandCommon.DEFAULT_EXAM_EXE
        Get
            Return _DEFAULT_EXAM_EXE
        End Get
    End Property

    Public ReadOnly Property DEFAULT_EXAM_VIEWER() As String _
      Implements BrandCommon.DEFAULT_EXAM_VIEWER
        Get
            Return _DEFAULT_EXAM_VIEWER
        End Get
    End Property

    Public ReadOnly Property DEFAULT_EXAM_WIZARD() As String Implements BrandCommon.DEFAULT_EXAM_WIZARD
        Get
            Return _DEFAULT_EXAM_WIZARD
        End Get
    End Property

    Public ReadOnly Property DEFAULT_FLASHING_COUNT() As Integer _
      Implements BrandCommon.DEFAULT_FLASHING_COUNT
        Get
            Return _DEFAULT_FLASHING_COUNT
        End Get
    End Property

    Public ReadOnly Property DEFAULT_FLASHING_INTERVAL() As Integer _
      Implements BrandCommon.DEFAULT_FLASHING_INTERVAL
        Get
            ' Returns the public constant 350 unchanged; this class attaches no unit to it and
            ' does not use it itself.
            Return _DEFAULT_FLASHING_INTERVAL
        End Get
    End Property

    Public ReadOnly Property DEFAULT_HELPFILE_POSTFIX() As String _
      Implements BrandCommon.DEFAULT_HELPFILE_POSTFIX
        Get
            Return _DEFAULT_HELPFILE_POSTFIX
        End Get
    End Property

    Public Property DEFAULT_HELPFILE_PREFIX() As String _
      Implements BrandCommon.DEFAULT_HELPFILE_PREFIX
        Get
            Return _DEFAULT_HELPFILE_PREFIX
        End Get
        Set(ByVal Value As String)
            _DEFAULT_HELPFILE_PREFIX = Value
        End Set
    End Property

    Public Property DEFAULT_INTERNET_BROWSERS() As String Implements BrandCommon.DEFAULT_INTERNET_BROWSERS
        Get
            Return _DEFAULT_INTERNET_BROWSERS
        End Get
        Set(ByVal Value As String)
            ' Replaces the whole list as one string; the setter neither splits nor checks the
            ' semicolon-separated format.
            _DEFAULT_INTERNET_BROWSERS = Value
        End Set
    End Property

    Public Property DEFAULT_INTERNET_PORTS() As String Implements BrandCommon.DEFAULT_INTERNET_PORTS
        Get
            Return _DEFAULT_INTERNET_PORTS
        End Get
        Set(ByVal Value As String)
            _DEFAULT_INTERNET_PORTS = Value
        End Set
    End Property

    Public ReadOnly Property DEFAULT_LANGUAGE_FILE() As String _
      Implements BrandCommon.DEFAULT_LANGUAGE_FILE
        Get
            Return _DEFAULT_LANGUAGE_FILE
        End Get
    End Property

    ' Tutor
    Public ReadOnly Property DEFAULT_TUTOR_CONFFILE_PATH() As String _
      Implements BrandCommon.DEFAULT_TUTOR_CONFFILE_PATH
        Get
            Return _DEFAULT_TUTOR_CONFFILE_PATH
        End Get
    End Property

    Public ReadOnly Property DEFAULT_TUTORPLAYER() As String Implements BrandCommon.DEFAULT_TUTORPLAYER
        Get
            ' DEFAULT_TUTORPLAYER and OLD_TUTORPLAYER return two separate executable names; this
            ' class exposes both and does not choose between them.
            Return _DEFAULT_TUTORPLAYER
        End Get
    End Property

    Public ReadOnly Property DEFAULT_UPDATE_EXE() As String _
      Implements BrandCommon.DEFAULT_UPDATE_EXE
        Get
            Return _DEFAULT_UPDATE_EXE
        End Get
    End Property

    ' Defaults for web sites (registration, usergroup, support):
    Public ReadOnly Property DEFAULT_WEBCOMPANY() As String Implements BrandCommon.DEFAULT_WEBCOMPANY
        Get
            Return _DEFAULT_WEBCOMPANY
        End Get
    End Property

    ''' <summary>
    ''' Writable even though the other web defaults are constants, so this address alone can be
    ''' replaced on an instance.
    ''' </summary>
    Public Property DEFAULT_WEBMODULECHECK() As String _
      Implements BrandCommon.DEFAULT_WEBMODULECHECK
        Get
            Return _DEFAULT_WEBMODULECHECK
        End Get
        Set(ByVal Value As String)
            _DEFAULT_WEBMODULECHECK = Value
        End Set
    End Property

    Public ReadOnly Property DEFAULT_WEBSUPPORT() As String Implements BrandCommon.DEFAULT_WEBSUPPORT
        Get
            Return _DEFAULT_WEBSUPPORT
        End Get
    End Property

    Public ReadOnly Property DEFAULT_WEBUSERCLUB() As String Implements BrandCommon.DEFAULT_WEBUSERCLUB
        Get
            Return _DEFAULT_WEBUSERCLUB
        End Get
    End Property
    Public ReadOnly Property DEFAULT_CULTURE() As String Implements BrandCommon.DEFAULT_CULTURE
        Get
            ' A read-only view of a non-constant field, so the culture stays as initialized for
            ' the life of the instance.
            Return _DEFAULT_CULTURE
        End Get
    End Property

    Public ReadOnly Property EXTENSION_APPLIST() As String Implements BrandCommon.EXTENSION_APPLIST
        Get
            Return _EXTENSION_APPLIST
        End Get
    End Property

    Public ReadOnly Property EXTENSION_CLASSFILE() As String Implements BrandCommon.EXTENSION_CLASSFILE
        Get
            Return _EXTENSION_CLASSFILE
        End Get
    End Property

    Public ReadOnly Property EXTENSION_CLASSFILE_TEMPLATE() As String _
      Implements BrandCommon.EXTENSION_CLASSFILE_TEMPLATE
        Get
            Return _EXTENSION_CLASSFILE_TEMPLATE
        End Get
    End Property

    Public ReadOnly Property EXTENSION_TUTORFILE() As String Implements BrandCommon.EXTENSION_TUTORFILE
        Get
            Return _EXTENSION_TUTORFILE
        End Get
    End Property

    Public ReadOnly Property EXTENSION_WEB_RULE() As String Implements BrandCommon.EXTENSION_WEB_RULE
        Get
            Return _EXTENSION_WEB_RULE
        End Get
    End Property

    Public Property LICENSE_BG_COLOR() As System.Drawing.Color Implements BrandCommon.LICENSE_BG_COLOR
        Get
            Return _LICENSE_BG_COLOR
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _LICENSE_BG_COLOR = Value
        End Set
    End Property

    Public ReadOnly Property LICENSEACTIVATION_EXE() As String _
      Implements BrandCommon.LICENSEACTIVATION_EXE
        Get
            ' Returns the path captured at construction, not the result of a fresh call to
            ' GetLicenseManagerAppPath.
            Return _LICENSEACTIVATION_EXE
        End Get
    End Property

    Public Property LICFILE_NAME() As String Implements BrandCommon.LICFILE_NAME
        Get
            Return _LICFILE_NAME
        End Get
        Set(ByVal Value As String)
            _LICFILE_NAME = Value
        End Set
    End Property

    Public ReadOnly Property OLD_TUTORPLAYER() As String Implements BrandCommon.OLD_TUTORPLAYER
        Get
            Return _OLD_TUTORPLAYER
        End Get
    End Property

    Public ReadOnly Property QUICKTIME_VERSION_MIN() As Integer _
      Implements BrandCommon.QUICKTIME_VERSION_MIN
        Get
            Return _QUICKTIME_VERSION_MIN
        End Get
    End Property

    Public Property REGKEY_CONTENTEXTENSIONS() As String _
      Implements BrandCommon.REGKEY_CONTENTEXTENSIONS
        Get
            Return _REGKEY_CONTENTEXTENSIONS
        End Get
        Set(ByVal Value As String)
            ' Setting this path stands on its own: it does not change REGKEY_SETTINGS, and changes
            ' to REGKEY_SETTINGS do not touch it.
            _REGKEY_CONTENTEXTENSIONS = Value
        End Set
    End Property

    Public Property REGKEY_SETTINGS() As String Implements BrandCommon.REGKEY_SETTINGS
        Get
            Return _REGKEY_SETTINGS
        End Get
        Set(ByVal Value As String)
            ' Only this path changes. REGKEY_CONTENTEXTENSIONS and REGKEY_STREAMERS were built
            ' from the old value at construction and keep pointing under it.
            _REGKEY_SETTINGS = Value
        End Set
    End Property

    Public Property REGKEY_STREAMERS() As String Implements BrandCommon.REGKEY_STREAMERS
        Get
            ' Starts as REGKEY_SETTINGS plus "\Streamers", e.g.
            ' "Software\SyneNia\Assist\TeamLeader\Settings\Streamers" with the default branch.
            Return _REGKEY_STREAMERS
        End Get
        Set(ByVal Value As String)
            _REGKEY_STREAMERS = Value
        End Set
    End Property

    Public Property SES_A_BACKGROUND_COLOR() As System.Drawing.Color _
      Implements BrandCommon.SES_A_BACKGROUND_COLOR
        Get
            Return _SES_A_BACKGROUND_COLOR
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Each session color has its own setter; changing one leaves the other colors and the
            ' labels as they were.
            _SES_A_BACKGROUND_COLOR = Value
        End Set
    End Property

    Public Property SES_B_BACKGROUND_COLOR() As System.Drawing.Color _
      Implements BrandCommon.SES_B_BACKGROUND_COLOR
        Get
            Return _SES_B_BACKGROUND_COLOR
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _SES_B_BACKGROUND_COLOR = Value
        End Set
    End Property

    Public Property SES_C_BACKGROUND_COLOR() As System.Drawing.Color _
      Implements BrandCommon.SES_C_BACKGROUND_COLOR
        Get
            Return _SES_C_BACKGROUND_COLOR
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _SES_C_BACKGROUND_COLOR = Value
        End Set
    End Property

    Public Property SES_D_BACKGROUND_COLOR() As System.Drawing.Color _
      Implements BrandCommon.SES_D_BACKGROUND_COLOR
        Get
            Return _SES_D_BACKGROUND_COLOR
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _SES_D_BACKGROUND_COLOR = Value
        End Set
    End Property

    Public Property SES_E_BACKGROUND_COLOR() As System.Drawing.Color _
      Implements BrandCommon.SES_E_BACKGROUND_COLOR
        Get
            Return _SES_E_BACKGROUND_COLOR
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _SES_E_BACKGROUND_COLOR = Value
        End Set
    End Property

    Public Property SES_F_BACKGROUND_COLOR() As System.Drawing.Color _
      Implements BrandCommon.SES_F_BACKGROUND_COLOR
        Get
            Return _SES_F_BACKGROUND_COLOR
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _SES_F_BACKGROUND_COLOR = Value
        End Set
    End Property

    Public Property SES_LABEL() As String() Implements BrandCommon.SES_LABEL
        Get
            Return _SES_LABEL
        End Get
        Set(ByVal Value As String())
            ' Stores the caller's array reference without copying it or checking its length. A
            ' later change to that array therefore shows through here, and nothing keeps it at six
            ' entries to match the six session colors.
            _SES_LABEL = Value
        End Set
    End Property

    Public ReadOnly Property SETUPDLL_NAME() As String Implements BrandCommon.SETUPDLL_NAME
        Get
            Return _SETUPDLL_NAME
        End Get
    End Property

    Public ReadOnly Property SUPPORTED_MEDIAFILES_FILE() As String _
      Implements BrandCommon.SUPPORTED_MEDIAFILES_FILE
        Get
            Return _SUPPORTED_MEDIAFILES_FILE
        End Get
    End Property

    Public Property THISAPP_COPYRIGHT_TEXT() As String Implements BrandCommon.THISAPP_COPYRIGHT_TEXT
        Get
            Return _THISAPP_COPYRIGHT_TEXT
        End Get
        Set(ByVal Value As String)
            _THISAPP_COPYRIGHT_TEXT = Value
        End Set
    End Property

    Public ReadOnly Property THISAPP_RELEASE_CANDIDATE() As Integer _
      Implements BrandCommon.THISAPP_RELEASE_CANDIDATE
        Get
            ' Backed by the constant 0, so every instance reports the same value.
            Return _THISAPP_RELEASE_CANDIDATE
        End Get
    End Property

    Public Property THISAPP_TRADEMARK_TEXT() As String Implements BrandCommon.THISAPP_TRADEMARK_TEXT
        Get
            Return _THISAPP_TRADEMARK_TEXT
        End Get
        Set(ByVal Value As String)
            _THISAPP_TRADEMARK_TEXT = Value
        End Set
    End Property

    Public Property THISAPP_TYPE() As String Implements BrandCommon.THISAPP_TYPE
        Get
            Return _THISAPP_TYPE
        End Get
        Set(ByVal Value As String)
            _THISAPP_TYPE = Value
        End Set
    End Property

    Public Property THISAPPLICATION_NAME() As String Implements BrandCommon.THISAPPLICATION_NAME
        Get
            Return _THISAPPLICATION_NAME
        End Get
        Set(ByVal Value As String)
            ' Starts as "Tutor" through _APPNAME_TUTOR; changing it leaves APPNAME_TUTOR
            ' untouched.
            _THISAPPLICATION_NAME = Value
        End Set
    End Property

    Public Property THISAPPLICATION_NUMBER() As String _
      Implements BrandCommon.THISAPPLICATION_NUMBER
        Get
            Return _THISAPPLICATION_NUMBER
        End Get
        Set(ByVal Value As String)
            _THISAPPLICATION_NUMBER = Value
        End Set
    End Property

    Public Property THISBRAND_LINECOLOR() As System.Drawing.Color _
      Implements BrandCommon.THISBRAND_LINECOLOR
        Get
            Return _THISBRAND_LINECOLOR
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _THISBRAND_LINECOLOR = Value
        End Set
    End Property


    Public ReadOnly Property THISCOMPANY_NAME() As String Implements BrandCommon.THISCOMPANY_NAME
        Get
            Return _THISCOMPANY_NAME
        End Get
    End Property

    Public ReadOnly Property WAITSCREEN_EXENAME() As String _
      Implements BrandCommon.WAITSCREEN_EXENAME
        Get
            Return _WAITSCREEN_EXENAME
        End Get
    End Property

    Public ReadOnly Property WAITSCREEN_RESTART_DELAY_AFTER() As String _
      Implements BrandCommon.WAITSCREEN_RESTART_DELAY_AFTER
        Get
            Return _WAITSCREEN_RESTART_DELAY_AFTER
        End Get
    End Property

    Public ReadOnly Property WAITSCREEN_RESTART_DELAY_BEFORE() As String _
      Implements BrandCommon.WAITSCREEN_RESTART_DELAY_BEFORE
        Get
            Return _WAITSCREEN_RESTART_DELAY_BEFORE
        End Get
    End Property

    Public ReadOnly Property WAITSCREEN_SHOWTIME() As String _
      Implements BrandCommon.WAITSCREEN_SHOWTIME
        Get
            ' Returns the text "15000", not a number, as do the other wait-screen timing
            ' properties.
            Return _WAITSCREEN_SHOWTIME
        End Get
    End Property

    Public ReadOnly Property WAITSCREEN_WAIT_BEFOREKILLING() As String _
      Implements BrandCommon.WAITSCREEN_WAIT_BEFOREKILLING
        Get
            Return _WAITSCREEN_WAIT_BEFOREKILLING
        End Get
    End Property

    Public Property ilstExpandCollapse() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstExpandCollapse
        Get
            ' The image-list and picture-box properties from here on return and replace the form's
            ' own component fields. A setter swaps the object that later getters return, while
            ' references fetched earlier keep pointing at the previous object.
            Return _ilstExpandCollapse
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstExpandCollapse = Value
        End Set
    End Property

    Public Property ilstListViewIcons() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstListViewIcons
        Get
            Return _ilstListViewIcons
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstListViewIcons = Value
        End Set
    End Property

    Public Property ilstSesFiles() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstSesFiles
        Get
            Return _ilstSesFiles
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstSesFiles = Value
        End Set
    End Property

    Public Property ilstTabButtonGray() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstTabButtonGray
        Get
            Return _ilstTabButtonGray
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstTabButtonGray = Value
        End Set
    End Property

    Public Property picStudVolumeBG() As System.Windows.Forms.PictureBox _
      Implements BrandCommon.picStudVolumeBG
        Get
            Return _picStudVolumeBG
        End Get
        Set(ByVal Value As System.Windows.Forms.PictureBox)
            _picStudVolumeBG = Value
        End Set
    End Property

#Region "Public Property functions and image list"

    Public Property ilstButton150_20() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstButton150_20
        Get
            ' This field also backs ilstButton150_20_STS, so a list set through either property is
            ' returned by both.
            Return _ilstButton150_20
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstButton150_20 = Value
        End Set
    End Property

    ''' <summary>
    ''' This brand has no separate STS button images, so the STS buttons use the 150x20 list.
    ''' </summary>
    Public Property ilstButton150_20_STS() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstButton150_20_STS
        Get
            Return _ilstButton150_20
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            ' Writes the shared 150x20 field, so this setter also changes what ilstButton150_20
            ' returns.
            _ilstButton150_20 = Value
        End Set
    End Property

    Public Property ilstButton30_20() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstButton30_20
        Get
            Return _ilstButton30_20
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstButton30_20 = Value
        End Set
    End Property
    Public Property ilstButton30_20_new() As System.Windows.Forms.ImageList Implements BrandCommon.ilstButton30_20_new
        Get
            Return _ilstButton30_20_new
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstButton30_20_new = Value
        End Set
    End Property

    Public Property ilstButton50_20() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstButton50_20
        Get
            Return _ilstButton50_20
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstButton50_20 = Value
        End Set
    End Property


    Public Property ilstButton75_20() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstButton75_20
        Get
            Return _ilstButton75_20
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstButton75_20 = Value
        End Set
    End Property

    Public Property ilstButtonIcons() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstButtonIcons
        Get
            Return _ilstButtonIcons
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstButtonIcons = Value
        End Set
    End Property

    Public Property ilstFollowStatus() As System.Windows.Forms.ImageList Implements BrandCommon.ilstFollowStatus
        Get
            Return _ilstFollowStatus
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstFollowStatus = Value
        End Set
    End Property

    Public Property ilstMute() As System.Windows.Forms.ImageList Implements BrandCommon.ilstMute
        Get
            Return _ilstMute
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstMute = Value
        End Set
    End Property

    Public Property ilstSelectionIcons() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstSelectionIcons
        Get
            Return _ilstSelectionIcons
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstSelectionIcons = Value
        End Set
    End Property

    Public Property ilstSesActiveTabs() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstSesActiveTabs
        Get
            Return _ilstSesActiveTabs
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstSesActiveTabs = Value
        End Set
    End Property

    Public Property ilstSesPassiveTabs() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstSesPassiveTabs
        Get
            Return _ilstSesPassiveTabs
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstSesPassiveTabs = Value
        End Set
    End Property

    Public Property ilstStudFailure() As System.Windows.Forms.ImageList Implements BrandCommon.ilstStudFailure
        Get
            Return _ilstStudFailure
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstStudFailure = Value
        End Set
    End Property

    Public Property ilstStudHelp() As System.Windows.Forms.ImageList Implements BrandCommon.ilstStudHelp
        Get
            Return _ilstStudHelp
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstStudHelp = Value
        End Set
    End Property


    Public Property ilstStudPC() As System.Windows.Forms.ImageList Implements BrandCommon.ilstStudPC
        Get
            ' GetStudPicture indexes this list. Replacing it changes both the images that lookup
            ' returns and the Count it checks against.
            Return _ilstStudPC
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstStudPC = Value
        End Set
    End Property

    Public Property ilstStudRecIcons() As System.Windows.Forms.ImageList Implements BrandCommon.ilstStudRecIcons
        Get
            ' GetStudRecorderPicture reads this list for both its bounds check and its result.
            Return _ilstStudRecIcons
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstStudRecIcons = Value
        End Set
    End Property

    Public Property ilstStudSessionIcons() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstStudSessionIcons
        Get
            ' Supplies the bound that GetStudSessionPicture checks for every connection type, and
            ' the images it returns for Tutor connections.
            Return _ilstStudSessionIcons
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstStudSessionIcons = Value
        End Set
    End Property

    Public Property ilstStudSessionIconsN810() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstStudSessionIconsN810
        Get
            ' Read by GetStudSessionPicture only for N810 connections, and then with an index
            ' already checked against ilstStudSessionIcons, so this list should be at least as
            ' long as that one.
            Return _ilstStudSessionIconsN810
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstStudSessionIconsN810 = Value
        End Set
    End Property

    Public Property ilstStudSource() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstStudSource
        Get
            ' GetStudScreenPicture uses this list for its bounds check and its result.
            Return _ilstStudSource
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstStudSource = Value
        End Set
    End Property

    Public Property ilstTabStuds() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstTabStuds
        Get
            Return _ilstTabStuds
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstTabStuds = Value
        End Set
    End Property


    Public Property ilstTwinBtnLeft_A() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstTwinBtnLeft_A
        Get
            ' Left twin-button lists come in six variants, A to F, while the right side uses the
            ' single ilstTwinBtnRight list.
            Return _ilstTwinBtnLeft_A
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstTwinBtnLeft_A = Value
        End Set
    End Property

    Public Property ilstTwinBtnLeft_B() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstTwinBtnLeft_B
        Get
            Return _ilstTwinBtnLeft_B
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstTwinBtnLeft_B = Value
        End Set
    End Property


    Public Property ilstTwinBtnLeft_C() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstTwinBtnLeft_C
        Get
            Return _ilstTwinBtnLeft_C
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstTwinBtnLeft_C = Value
        End Set
    End Property

    Public Property ilstTwinBtnLeft_D() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstTwinBtnLeft_D
        Get
            Return _ilstTwinBtnLeft_D
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstTwinBtnLeft_D = Value
        End Set
    End Property

    Public Property ilstTwinBtnLeft_E() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstTwinBtnLeft_E
        Get
            Return _ilstTwinBtnLeft_E
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstTwinBtnLeft_E = Value
        End Set
    End Property

    Public Property ilstTwinBtnLeft_F() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstTwinBtnLeft_F
        Get
            Return _ilstTwinBtnLeft_F
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstTwinBtnLeft_F = Value
        End Set
    End Property

    Public Property ilstTwinBtnRight() As System.Windows.Forms.ImageList _
      Implements BrandCommon.ilstTwinBtnRight
        Get
            ' One list serves the right side for every left variant A to F.
            Return _ilstTwinBtnRight
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstTwinBtnRight = Value
        End Set
    End Property
    Public Property ilstTabButton() As System.Windows.Forms.ImageList Implements BrandCommon.ilstTabButton
        Get
            Return _ilstTabButton
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstTabButton = Value
        End Set
    End Property
    Public Property picFollowStatusBG() As System.Windows.Forms.PictureBox Implements BrandCommon.picFollowStatusBG
        Get
            Return _picFollowStatusBG
        End Get
        Set(ByVal Value As System.Windows.Forms.PictureBox)
            _picFollowStatusBG = Value
        End Set
    End Property

    Public Property picSpeaker() As System.Windows.Forms.PictureBox _
      Implements BrandCommon.picSpeaker
        Get
            Return _picSpeaker
        End Get
        Set(ByVal Value As System.Windows.Forms.PictureBox)
            _picSpeaker = Value
        End Set
    End Property

    Public Property picThumbNail() As System.Windows.Forms.PictureBox _
      Implements BrandCommon.picThumbNail
        Get
            ' Returns the stored PictureBox itself, not a copy of its image, so changes made
            ' through the returned control affect the one the form holds.
            Return _picThumbNail
        End Get
        Set(ByVal Value As System.Windows.Forms.PictureBox)
            _picThumbNail = Value
        End Set
    End Property

#End Region

End Class
End Namespace
