' Supplies one brand's fixed names, file extensions, executable names, registry-style key paths,
' colours and image lists through the BrandCommon interface, so other code can read branding
' without knowing which brand class it holds. Image lists and picture boxes are passed out by
' reference through get/set properties, and the GetStud*Picture functions turn an index into an
' image from one of those lists, returning Nothing when the index falls outside it. Scalar values
' come from the private constants and fields at the end of the class: constants back the read-only
' properties, while plain fields back the writable ones and can be overwritten after construction.
' Several fields are computed from others when the form is built (the anonymous tutor file name,
' the registry keys, and the text and background colours read from the CurrentBrand instance).
' Their declaration order therefore matters, and later changes to the source values are not
' carried into the derived ones.
Imports System.Drawing
Imports CMCCommon

Namespace BrandPridelio
''' <summary>
''' Deriving from Form lets the designer-generated InitializeComponent build the brand's image lists
''' and picture boxes as components of this form, which the interface properties below then hand
''' out.
''' </summary>
Public Class frmBrandFTE
    Inherits System.Windows.Forms.Form
    Implements BrandCommon

    ' This class specifies a single point interface which all classes may use 
    ' the current brand and all default branding information defined in a 
    ' specific brand project.
    '
    ' This class shall be instantiated by a specific branded class for each
    ' branded project.

    Private _CurrentBrand As CurrentBrand = New CurrentBrand
    ''' <summary>
    ''' Replacing the CurrentBrand object through this setter does not refresh APPTEXT_COLOR or
    ''' APPBG_COLOR. Those were read from the instance created by the field initializer when the
    ''' form was constructed.
    ''' </summary>
    Public Property CurrentBrand() As CurrentBrand Implements BrandCommon.CurrentBrand
        Get
            ' Returns the same object each time, so a caller that changes its state changes it for
            ' every other holder of this form.
            Return _CurrentBrand
        End Get
        Set(ByVal Value As CurrentBrand)
            _CurrentBrand = Value
        End Set
    End Property

    ''' <summary>
    ''' Construction order is MyBase.New, then all instance field initializers in declaration order,
    ''' then InitializeComponent. Derived strings and colours are therefore fixed before any
    ''' designer code runs.
    ''' </summary>
    Public Sub New()
        ' VB runs the field initializers right after this call. _CurrentBrand at the top is
        ' created before _APPTEXT_COLOR and _APPBG_COLOR read from it at the bottom of the class.
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns the backing ImageList reference itself, so every caller shares one list object and
    ''' edits to its Images collection are seen everywhere. GetStudRecorderPicture indexes into this
    ''' list.
    ''' </summary>
    Public Property ilstStudRecIcons() As ImageList Implements BrandCommon.ilstStudRecIcons
        Get
            Return _ilstStudRecIcons
        End Get
        Set(ByVal Value As ImageList)
            _ilstStudRecIcons = Value
        End Set
    End Property

    ''' <summary>
    ''' Typed with the fully qualified ImageList name while others use the short name; both refer to
    ''' the same System.Windows.Forms.ImageList type.
    ''' </summary>
    Public Property ilstStudHelp() As System.Windows.Forms.ImageList Implements BrandCommon.ilstStudHelp
        Get
            Return _ilstStudHelp
        End Get
        Set(ByVal Value As ImageList)
            _ilstStudHelp = Value
        End Set
    End Property

    ''' <summary>
    ''' Like the other image-list properties, the setter swaps the whole list reference. Callers
    ''' that cached the old reference keep using the old list.
    ''' </summary>
    Public Property ilstSelectionIcons() As ImageList Implements BrandCommon.ilstSelectionIcons
        Get
            Return _ilstSelectionIcons
        End Get
        Set(ByVal Value As ImageList)
            _ilstSelectionIcons = Value
        End Set
    End Property

    Public Property ilstButtonIcons() As ImageList Implements BrandCommon.ilstButtonIcons
        Get
            Return _ilstButtonIcons
        End Get
        Set(ByVal Value As ImageList)
            _ilstButtonIcons = Value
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

    ''' <summary>
    ''' Hands out the PictureBox control itself rather than its Image. A caller that changes the
    ''' control's properties affects every other user of this brand object.
    ''' </summary>
    Public Property picThumbNail() As System.Windows.Forms.PictureBox Implements BrandCommon.picThumbNail
        Get
            Return _picThumbNail
        End Get
        Set(ByVal Value As System.Windows.Forms.PictureBox)
            _picThumbNail = Value
        End Set
    End Property

    ''' <summary>
    ''' Source list for GetStudPicture; this list's Images.Count is the exclusive upper bound for
    ''' indices that method accepts.
    ''' </summary>
    Public Property ilstStudPC() As ImageList Implements BrandCommon.ilstStudPC
        Get
            Return _ilstStudPC
        End Get
        Set(ByVal Value As ImageList)
            _ilstStudPC = Value
        End Set
    End Property

    ''' <summary>
    ''' Source list for GetStudScreenPicture, whose range check runs against this list's image
    ''' count.
    ''' </summary>
    Public Property ilstStudSource() As System.Windows.Forms.ImageList Implements BrandCommon.ilstStudSource
        Get
            Return _ilstStudSource
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstStudSource = Value
        End Set
    End Property

    ''' <summary>
    ''' ilstButton50_20, ilstButton30_20, ilstButton75_20 and ilstButton150_20 each have their own
    ''' backing field. Of these, ilstButton150_20 alone also has a second accessor that shares its
    ''' field.
    ''' </summary>
    Public Property ilstButton50_20() As System.Windows.Forms.ImageList Implements BrandCommon.ilstButton50_20
        Get
            Return _ilstButton50_20
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstButton50_20 = Value
        End Set
    End Property

    Public Property ilstSesPassiveTabs() As System.Windows.Forms.ImageList Implements BrandCommon.ilstSesPassiveTabs
        Get
            Return _ilstSesPassiveTabs
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstSesPassiveTabs = Value
        End Set
    End Property

    Public Property ilstSesActiveTabs() As System.Windows.Forms.ImageList Implements BrandCommon.ilstSesActiveTabs
        Get
            Return _ilstSesActiveTabs
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstSesActiveTabs = Value
        End Set
    End Property

    Public Property ilstTabStuds() As System.Windows.Forms.ImageList Implements BrandCommon.ilstTabStuds
        Get
            Return _ilstTabStuds
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstTabStuds = Value
        End Set
    End Property

    Public Property picSpeaker() As System.Windows.Forms.PictureBox Implements BrandCommon.picSpeaker
        Get
            Return _picSpeaker
        End Get
        Set(ByVal Value As System.Windows.Forms.PictureBox)
            _picSpeaker = Value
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

    Public Property ilstButton30_20() As System.Windows.Forms.ImageList Implements BrandCommon.ilstButton30_20
        Get
            Return _ilstButton30_20
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstButton30_20 = Value
        End Set
    End Property

    ''' <summary>
    ''' Session icons for the NORMAL connection type. GetStudSessionPicture checks its index against
    ''' this list's count for both connection types.
    ''' </summary>
    Public Property ilstStudSessionIcons() As ImageList Implements BrandCommon.ilstStudSessionIcons
        Get
            Return _ilstStudSessionIcons
        End Get
        Set(ByVal Value As ImageList)
            _ilstStudSessionIcons = Value
        End Set
    End Property

    Public Property ilstTwinBtnRight() As System.Windows.Forms.ImageList Implements BrandCommon.ilstTwinBtnRight
        Get
            Return _ilstTwinBtnRight
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstTwinBtnRight = Value
        End Set
    End Property

    ''' <summary>
    ''' ilstTwinBtnLeft_A to _F are six independent lists with their own fields; no code here
    ''' relates one suffix to another.
    ''' </summary>
    Public Property ilstTwinBtnLeft_F() As System.Windows.Forms.ImageList Implements BrandCommon.ilstTwinBtnLeft_F
        Get
            Return _ilstTwinBtnLeft_F
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstTwinBtnLeft_F = Value
        End Set
    End Property

    Public Property ilstTwinBtnLeft_D() As System.Windows.Forms.ImageList Implements BrandCommon.ilstTwinBtnLeft_D
        Get
            Return _ilstTwinBtnLeft_D
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstTwinBtnLeft_D = Value
        End Set
    End Property

    Public Property ilstTwinBtnLeft_A() As System.Windows.Forms.ImageList Implements BrandCommon.ilstTwinBtnLeft_A
        Get
            Return _ilstTwinBtnLeft_A
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstTwinBtnLeft_A = Value
        End Set
    End Property

    Public Property ilstTwinBtnLeft_C() As System.Windows.Forms.ImageList Implements BrandCommon.ilstTwinBtnLeft_C
        Get
            Return _ilstTwinBtnLeft_C
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstTwinBtnLeft_C = Value
        End Set
    End Property

    Public Property ilstTwinBtnLeft_E() As System.Windows.Forms.ImageList Implements BrandCommon.ilstTwinBtnLeft_E
        Get
            Return _ilstTwinBtnLeft_E
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstTwinBtnLeft_E = Value
        End Set
    End Property

    Public Property ilstTwinBtnLeft_B() As System.Windows.Forms.ImageList Implements BrandCommon.ilstTwinBtnLeft_B
        Get
            Return _ilstTwinBtnLeft_B
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstTwinBtnLeft_B = Value
        End Set
    End Property

    Public Property ilstButton75_20() As System.Windows.Forms.ImageList Implements BrandCommon.ilstButton75_20
        Get
            Return _ilstButton75_20
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstButton75_20 = Value
        End Set
    End Property

    Public Property ilstButton150_20() As System.Windows.Forms.ImageList Implements BrandCommon.ilstButton150_20
        Get
            Return _ilstButton150_20
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstButton150_20 = Value
        End Set
    End Property

    ''' <summary>
    ''' This brand has no separate STS button images, so the STS buttons use the 150x20 list.
    ''' </summary>
    Public Property ilstButton150_20_STS() As System.Windows.Forms.ImageList Implements BrandCommon.ilstButton150_20_STS
        Get
            ' Reads the same field as ilstButton150_20, so both properties return the identical
            ' ImageList instance.
            Return _ilstButton150_20
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            ' Assigning through this property also replaces the list returned by ilstButton150_20,
            ' because the two share one field.
            _ilstButton150_20 = Value
        End Set
    End Property

    Public Property ilstFollowStatus() As ImageList Implements BrandCommon.ilstFollowStatus
        Get
            Return _ilstFollowStatus
        End Get
        Set(ByVal Value As ImageList)
            _ilstFollowStatus = Value
        End Set
    End Property

    Public Property picFollowStatusBG() As PictureBox Implements BrandCommon.picFollowStatusBG
        Get
            Return _picFollowStatusBG
        End Get
        Set(ByVal Value As PictureBox)
            _picFollowStatusBG = Value
        End Set
    End Property

    Public Property ilstTabButton() As ImageList Implements BrandCommon.ilstTabButton
        Get
            Return _ilstTabButton
        End Get
        Set(ByVal Value As ImageList)
            _ilstTabButton = Value
        End Set
    End Property

    '--- Ilstes for N810 devices ----------------------------------- 
    Public Property ilstStudSessionIconsN810() As ImageList Implements BrandCommon.ilstStudSessionIconsN810
        Get
            ' Read by GetStudSessionPicture when the connection type is N810, using an index that
            ' was range-checked against ilstStudSessionIcons rather than against this list.
            Return _ilstStudSessionIconsN810
        End Get
        Set(ByVal Value As ImageList)
            _ilstStudSessionIconsN810 = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept separate from ilstButton30_20; setting one does not affect the other.
    ''' </summary>
    Public Property ilstButton30_20_new() As ImageList Implements BrandCommon.ilstButton30_20_new
        Get
            Return _ilstButton30_20_new
        End Get
        Set(ByVal Value As ImageList)
            _ilstButton30_20_new = Value
        End Set
    End Property
    '--------------------------------------------------------------------------------------
    ' Description: Metod returns the Student screen picture
    '    based on index and device.
    '    This is used by student and teacherobject to the 
    '    update consistent screens on TutorLot schools and
    '    Expert conference.
    '
    '    ReGarding to FTO 5.0, only normal images are used. TutorLot
    '    does not support N810 version of devices.
    ' 
    ' History:
    '
    '     2007-03-09  If iIndex is out of index, return null and do not try to return image.
    '
    '--------------------------------------------------------------------------------------
    Public Function GetStudScreenPicture(iIndex As Integer) As Image Implements BrandCommon.GetStudScreenPicture

        ' Both comparisons must hold. With an 8-image list, indices 0 to 7 return an image; -1 or
        ' 8 fall to the Else branch.
        If ((iIndex >= 0) And (iIndex < Me.ilstStudSource.Images.Count)) Then
            Return (Me.ilstStudSource.Images(iIndex))
        Else
            ' Callers must be ready for Nothing, since an out-of-range index is answered with no
            ' image rather than an exception.
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Same bounds pattern as GetStudScreenPicture, but against ilstStudPC. With 3 images, index 2
    ''' returns the third image and index 3 returns Nothing.
    ''' </summary>
    Public Function GetStudPicture(iIndex As Integer) As Image Implements BrandCommon.GetStudPicture
        If ((iIndex >= 0) And (iIndex < Me.ilstStudPC.Images.Count)) Then
            Return (Me.ilstStudPC.Images(iIndex))
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Maps a recorder-state index to an image in ilstStudRecIcons, and returns Nothing for
    ''' negative or too-large indices.
    ''' </summary>
    Public Function GetStudRecorderPicture(iIndex As Integer) As Image Implements BrandCommon.GetStudRecorderPicture
        If ((iIndex >= 0) And (iIndex < Me.ilstStudRecIcons.Images.Count)) Then
            Return (Me.ilstStudRecIcons.Images(iIndex))
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Chooses the list by connection type and the image by index. It returns Nothing when the
    ''' index is out of range or connType is neither NORMAL nor N810.
    ''' </summary>
    Public Function GetStudSessionPicture(connType As TutorCommon.StudentConnectionType, iIndex As Integer) As Image Implements BrandCommon.GetStudSessionPicture

        ' The range test uses the NORMAL list's count whichever connection type is passed in.
        If (iIndex >= 0) And (iIndex < Me.ilstStudSessionIcons.Images.Count) Then
            ' NORMAL connections read from ilstStudSessionIcons at the already-checked index.
            If connType = TutorCommon.StudentConnectionType.NORMAL Then

                Return (Me.ilstStudSessionIcons.Images(iIndex))
            ElseIf connType = TutorCommon.StudentConnectionType.N810 Then

                ' N810 connections read the same index position from the N810 list.
                Return (Me.ilstStudSessionIconsN810.Images(iIndex))
            End If
        End If

        ' Reached for out-of-range indices and for any other StudentConnectionType value, because
        ' neither inner branch returned.
        Return Nothing

    End Function


    ''' <summary>
    ''' Read-only properties like this one are backed by Const fields, so their values are fixed
    ''' when the code is compiled and cannot be changed per instance.
    ''' </summary>
    Public ReadOnly Property ANONYMOUS_TUTOR_PATH As String Implements BrandCommon.ANONYMOUS_TUTOR_PATH
        Get
            Return _ANONYMOUS_TUTOR_PATH
        End Get
    End Property

    ''' <summary>
    ''' Returns "Anonymous.TCF": the path constant, a dot, and the tutor file extension joined at
    ''' compile time.
    ''' </summary>
    Public ReadOnly Property ANONYMOUS_TUTOR_TUTORFILE As String Implements BrandCommon.ANONYMOUS_TUTOR_TUTORFILE
        Get
            Return _ANONYMOUS_TUTOR_TUTORFILE
        End Get
    End Property

    ''' <summary>
    ''' Starts as the background colour reported by CurrentBrand during construction; the setter
    ''' overrides it for this instance only.
    ''' </summary>
    Public Property APPBG_COLOR As Color Implements BrandCommon.APPBG_COLOR
        Get
            Return _APPBG_COLOR
        End Get
        Set(value As Color)
            _APPBG_COLOR = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the writable branch string. The settings, content-extension and streamer keys were
    ''' built from its initial value.
    ''' </summary>
    Public Property APPLICATION_BRANCH As String Implements BrandCommon.APPLICATION_BRANCH
        Get
            Return _APPLICATION_BRANCH
        End Get
        Set(value As String)
            _APPLICATION_BRANCH = value
        End Set
    End Property

    ''' <summary>
    ''' Resolves to 0, the same value as APPMODE_TUTOR, because the default mode constant is defined
    ''' as that constant.
    ''' </summary>
    Public ReadOnly Property APPMODE_DEF As Integer Implements BrandCommon.APPMODE_DEF
        Get
            Return _APPMODE_DEF
        End Get
    End Property

    Public ReadOnly Property APPMODE_DLI_TECH As Integer Implements BrandCommon.APPMODE_DLI_TECH
        Get
            Return _APPMODE_DLI_TECH
        End Get
    End Property

    ''' <summary>
    ''' Mode values 0 to 3 are distinct integers, so callers can compare a stored mode against these
    ''' properties.
    ''' </summary>
    Public ReadOnly Property APPMODE_SKINNY As Integer Implements BrandCommon.APPMODE_SKINNY
        Get
            Return _APPMODE_SKINNY
        End Get
    End Property

    Public ReadOnly Property APPMODE_SPEAKER As Integer Implements BrandCommon.APPMODE_SPEAKER
        Get
            Return _APPMODE_SPEAKER
        End Get
    End Property

    Public ReadOnly Property APPMODE_TUTOR As Integer Implements BrandCommon.APPMODE_TUTOR
        Get
            Return _APPMODE_TUTOR
        End Get
    End Property

    Public ReadOnly Property APPNAME_SPEAKER As String Implements BrandCommon.APPNAME_SPEAKER
        Get
            Return _APPNAME_SPEAKER
        End Get
    End Property

    Public ReadOnly Property APPNAME_TUTOR As String Implements BrandCommon.APPNAME_TUTOR
        Get
            Return _APPNAME_TUTOR
        End Get
    End Property

    ''' <summary>
    ''' Starts as CurrentBrand's foreground colour at construction and is independent of it
    ''' afterwards.
    ''' </summary>
    Public Property APPTEXT_COLOR As Color Implements BrandCommon.APPTEXT_COLOR
        Get
            Return _APPTEXT_COLOR
        End Get
        Set(value As Color)
            _APPTEXT_COLOR = value
        End Set
    End Property

    Public ReadOnly Property BASICLICENSE_UPDATE_EXE As String Implements BrandCommon.BASICLICENSE_UPDATE_EXE
        Get
            Return _BASICLICENSE_UPDATE_EXE
        End Get
    End Property

    ''' <summary>
    ''' Returns the fixed argument string "RestartApp", stored apart from the executable name in
    ''' BASICLICENSE_UPDATE_EXE.
    ''' </summary>
    Public ReadOnly Property BASICLICENSE_UPDATE_EXE_COMMAND_RESTART As String Implements BrandCommon.BASICLICENSE_UPDATE_EXE_COMMAND_RESTART
        Get
            Return _BASICLICENSE_UPDATE_EXE_COMMAND_RESTART
        End Get
    End Property

    ''' <summary>
    ''' Writable colour seeded from a Win32 RGB value, so a caller may reassign it for this
    ''' instance.
    ''' </summary>
    Public Property CLASSROOM_BACK_COLOR As Color Implements BrandCommon.CLASSROOM_BACK_COLOR
        Get
            Return _CLASSROOM_BACK_COLOR
        End Get
        Set(value As Color)
            _CLASSROOM_BACK_COLOR = value
        End Set
    End Property

    ''' <summary>
    ''' Writable integer that starts at 3; nothing here validates the range of a value assigned
    ''' later.
    ''' </summary>
    Public Property CLASSROOM_BORDERLINE_WIDTH As Integer Implements BrandCommon.CLASSROOM_BORDERLINE_WIDTH
        Get
            Return _CLASSROOM_BORDERLINE_WIDTH
        End Get
        Set(value As Integer)
            _CLASSROOM_BORDERLINE_WIDTH = value
        End Set
    End Property

    Public ReadOnly Property CMDLINE_ARG_SELECT_TUTOR As String Implements BrandCommon.CMDLINE_ARG_SELECT_TUTOR
        Get
            Return _CMDLINE_ARG_SELECT_TUTOR
        End Get
    End Property

    ''' <summary>
    ''' Returns 1.
    ''' </summary>
    Public ReadOnly Property DEFAULT_ACTIVITY_TYPE As Integer Implements BrandCommon.DEFAULT_ACTIVITY_TYPE
        Get
            Return _DEFAULT_ACTIVITY_TYPE
        End Get
    End Property

    Public ReadOnly Property DEFAULT_AUDIOWIZ_ARG_TEST As String Implements BrandCommon.DEFAULT_AUDIOWIZ_ARG_TEST
        Get
            Return _DEFAULT_AUDIOWIZ_ARG_TEST
        End Get
    End Property

    Public ReadOnly Property DEFAULT_AUDIOWIZ_EXE As String Implements BrandCommon.DEFAULT_AUDIOWIZ_EXE
        Get
            Return _DEFAULT_AUDIOWIZ_EXE
        End Get
    End Property

    ''' <summary>
    ''' Returns "TemplateClass.CCT", which is the template base name joined with
    ''' EXTENSION_CLASSFILE_TEMPLATE.
    ''' </summary>
    Public ReadOnly Property DEFAULT_CLASSFILE_TEMPLATE As String Implements BrandCommon.DEFAULT_CLASSFILE_TEMPLATE
        Get
            Return _DEFAULT_CLASSFILE_TEMPLATE
        End Get
    End Property

    Public Property DEFAULT_CORRIDOR_NAME As String Implements BrandCommon.DEFAULT_CORRIDOR_NAME
        Get
            Return _DEFAULT_CORRIDOR_NAME
        End Get
        Set(value As String)
            _DEFAULT_CORRIDOR_NAME = value
        End Set
    End Property

    Public ReadOnly Property DEFAULT_EXAM_EXE As String Implements BrandCommon.DEFAULT_EXAM_EXE
        Get
            Return _DEFAULT_EXAM_EXE
        End Get
    End Property

    Public ReadOnly Property DEFAULT_EXAM_VIEWER As String Implements BrandCommon.DEFAULT_EXAM_VIEWER
        Get
            Return _DEFAULT_EXAM_VIEWER
        End Get
    End Property

    Public ReadOnly Property DEFAULT_EXAM_WIZARD As String Implements BrandCommon.DEFAULT_EXAM_WIZARD
        Get
            Return _DEFAULT_EXAM_WIZARD
        End Get
    End Property

    ''' <summary>
    ''' Together with DEFAULT_FLASHING_INTERVAL: if each count is one timer tick, 8 ticks at 350
    ''' apart span 2800 milliseconds.
    ''' </summary>
    Public ReadOnly Property DEFAULT_FLASHING_COUNT As Integer Implements BrandCommon.DEFAULT_FLASHING_COUNT
        Get
            Return _DEFAULT_FLASHING_COUNT
        End Get
    End Property

    Public ReadOnly Property DEFAULT_FLASHING_INTERVAL As Integer Implements BrandCommon.DEFAULT_FLASHING_INTERVAL
        Get
            Return _DEFAULT_FLASHING_INTERVAL
        End Get
    End Property

    ''' <summary>
    ''' Returns "chm" with no leading dot; this class does not join it with DEFAULT_HELPFILE_PREFIX.
    ''' </summary>
    Public ReadOnly Property DEFAULT_HELPFILE_POSTFIX As String Implements BrandCommon.DEFAULT_HELPFILE_POSTFIX
        Get
            Return _DEFAULT_HELPFILE_POSTFIX
        End Get
    End Property

    ''' <summary>
    ''' Writable, unlike the postfix, so the help file prefix can be changed at runtime while the
    ''' postfix stays constant.
    ''' </summary>
    Public Property DEFAULT_HELPFILE_PREFIX As String Implements BrandCommon.DEFAULT_HELPFILE_PREFIX
        Get
            Return _DEFAULT_HELPFILE_PREFIX
        End Get
        Set(value As String)
            _DEFAULT_HELPFILE_PREFIX = value
        End Set
    End Property

    ''' <summary>
    ''' One semicolon-delimited string of executable names; callers that need separate entries must
    ''' split it on ';'.
    ''' </summary>
    Public Property DEFAULT_INTERNET_BROWSERS As String Implements BrandCommon.DEFAULT_INTERNET_BROWSERS
        Get
            Return _DEFAULT_INTERNET_BROWSERS
        End Get
        Set(value As String)
            _DEFAULT_INTERNET_BROWSERS = value
        End Set
    End Property

    Public Property DEFAULT_INTERNET_PORTS As String Implements BrandCommon.DEFAULT_INTERNET_PORTS
        Get
            Return _DEFAULT_INTERNET_PORTS
        End Get
        Set(value As String)
            _DEFAULT_INTERNET_PORTS = value
        End Set
    End Property

    Public ReadOnly Property DEFAULT_LANGUAGE_FILE As String Implements BrandCommon.DEFAULT_LANGUAGE_FILE
        Get
            Return _DEFAULT_LANGUAGE_FILE
        End Get
    End Property

    Public ReadOnly Property DEFAULT_TUTOR_CONFFILE_PATH As String Implements BrandCommon.DEFAULT_TUTOR_CONFFILE_PATH
        Get
            Return _DEFAULT_TUTOR_CONFFILE_PATH
        End Get
    End Property

    Public ReadOnly Property DEFAULT_TUTORPLAYER As String Implements BrandCommon.DEFAULT_TUTORPLAYER
        Get
            Return _DEFAULT_TUTORPLAYER
        End Get
    End Property

    Public ReadOnly Property DEFAULT_UPDATE_EXE As String Implements BrandCommon.DEFAULT_UPDATE_EXE
        Get
            Return _DEFAULT_UPDATE_EXE
        End Get
    End Property

    Public ReadOnly Property DEFAULT_WEBCOMPANY As String Implements BrandCommon.DEFAULT_WEBCOMPANY
        Get
            Return _DEFAULT_WEBCOMPANY
        End Get
    End Property

    ''' <summary>
    ''' Backed by a plain field rather than a Const, so the setter can redirect it after
    ''' construction.
    ''' </summary>
    Public Property DEFAULT_WEBMODULECHECK As String Implements BrandCommon.DEFAULT_WEBMODULECHECK
        Get
            Return _DEFAULT_WEBMODULECHECK
        End Get
        Set(value As String)
            _DEFAULT_WEBMODULECHECK = value
        End Set
    End Property

    Public ReadOnly Property DEFAULT_WEBSUPPORT As String Implements BrandCommon.DEFAULT_WEBSUPPORT
        Get
            Return _DEFAULT_WEBSUPPORT
        End Get
    End Property

    Public ReadOnly Property DEFAULT_WEBUSERCLUB As String Implements BrandCommon.DEFAULT_WEBUSERCLUB
        Get
            Return _DEFAULT_WEBUSERCLUB
        End Get
    End Property

    ''' <summary>
    ''' Has no setter, yet is backed by a non-Const field that starts as "en"; outside code can only
    ''' read it.
    ''' </summary>
    Public ReadOnly Property DEFAULT_CULTURE As String Implements BrandCommon.DEFAULT_CULTURE
        Get
            Return _DEFAULT_CULTURE
        End Get
    End Property

    ''' <summary>
    ''' Extensions are stored without a leading dot; where a full name is built here, as in the
    ''' anonymous tutor file, the dot is added by concatenation.
    ''' </summary>
    Public ReadOnly Property EXTENSION_APPLIST As String Implements BrandCommon.EXTENSION_APPLIST
        Get
            Return _EXTENSION_APPLIST
        End Get
    End Property

    Public ReadOnly Property EXTENSION_CLASSFILE As String Implements BrandCommon.EXTENSION_CLASSFILE
        Get
            Return _EXTENSION_CLASSFILE
        End Get
    End Property

    Public ReadOnly Property EXTENSION_CLASSFILE_TEMPLATE As String Implements BrandCommon.EXTENSION_CLASSFILE_TEMPLATE
        Get
            Return _EXTENSION_CLASSFILE_TEMPLATE
        End Get
    End Property

    Public ReadOnly Property EXTENSION_TUTORFILE As String Implements BrandCommon.EXTENSION_TUTORFILE
        Get
            Return _EXTENSION_TUTORFILE
        End Get
    End Property

    Public ReadOnly Property EXTENSION_WEB_RULE As String Implements BrandCommon.EXTENSION_WEB_RULE
        Get
            Return _EXTENSION_WEB_RULE
        End Get
    End Property

    Public Property LICENSE_BG_COLOR As Color Implements BrandCommon.LICENSE_BG_COLOR
        Get
            Return _LICENSE_BG_COLOR
        End Get
        Set(value As Color)
            _LICENSE_BG_COLOR = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other executable names, this value comes from
    ''' CMCCommonDefs.GetLicenseManagerAppPath at construction, not from a compile-time constant.
    ''' </summary>
    Public ReadOnly Property LICENSEACTIVATION_EXE As String Implements BrandCommon.LICENSEACTIVATION_EXE
        Get
            Return _LICENSEACTIVATION_EXE
        End Get
    End Property

    ''' <summary>
    ''' Writable file name that starts as "study.lic".
    ''' </summary>
    Public Property LICFILE_NAME As String Implements BrandCommon.LICFILE_NAME
        Get
            Return _LICFILE_NAME
        End Get
        Set(value As String)
            _LICFILE_NAME = value
        End Set
    End Property

    Public ReadOnly Property OLD_TUTORPLAYER As String Implements BrandCommon.OLD_TUTORPLAYER
        Get
            Return _OLD_TUTORPLAYER
        End Get
    End Property

    ''' <summary>
    ''' Returns the integer 7 for callers to compare against.
    ''' </summary>
    Public ReadOnly Property QUICKTIME_VERSION_MIN As Integer Implements BrandCommon.QUICKTIME_VERSION_MIN
        Get
            Return _QUICKTIME_VERSION_MIN
        End Get
    End Property

    ''' <summary>
    ''' The setter replaces this string only; it is not rebuilt from REGKEY_SETTINGS when that
    ''' changes.
    ''' </summary>
    Public Property REGKEY_CONTENTEXTENSIONS As String Implements BrandCommon.REGKEY_CONTENTEXTENSIONS
        Get
            Return _REGKEY_CONTENTEXTENSIONS
        End Get
        Set(value As String)
            _REGKEY_CONTENTEXTENSIONS = value
        End Set
    End Property

    Public Property REGKEY_SETTINGS As String Implements BrandCommon.REGKEY_SETTINGS
        Get
            Return _REGKEY_SETTINGS
        End Get
        Set(value As String)
            _REGKEY_SETTINGS = value
        End Set
    End Property

    Public Property REGKEY_STREAMERS As String Implements BrandCommon.REGKEY_STREAMERS
        Get
            Return _REGKEY_STREAMERS
        End Get
        Set(value As String)
            _REGKEY_STREAMERS = value
        End Set
    End Property

    ''' <summary>
    ''' The six SES_*_BACKGROUND_COLOR properties pair by letter with the six entries of SES_LABEL,
    ''' "A" to "F".
    ''' </summary>
    Public Property SES_A_BACKGROUND_COLOR As Color Implements BrandCommon.SES_A_BACKGROUND_COLOR
        Get
            Return _SES_A_BACKGROUND_COLOR
        End Get
        Set(value As Color)
            _SES_A_BACKGROUND_COLOR = value
        End Set
    End Property

    Public Property SES_B_BACKGROUND_COLOR As Color Implements BrandCommon.SES_B_BACKGROUND_COLOR
        Get
            Return _SES_B_BACKGROUND_COLOR
        End Get
        Set(value As Color)
            _SES_B_BACKGROUND_COLOR = value
        End Set
    End Property

    Public Property SES_C_BACKGROUND_COLOR As Color Implements BrandCommon.SES_C_BACKGROUND_COLOR
        Get
            Return _SES_C_BACKGROUND_COLOR
        End Get
        Set(value As Color)
            _SES_C_BACKGROUND_COLOR = value
        End Set
    End Property

    Public Property SES_D_BACKGROUND_COLOR As Color Implements BrandCommon.SES_D_BACKGROUND_COLOR
        Get
            Return _SES_D_BACKGROUND_COLOR
        End Get
        Set(value As Color)
            _SES_D_BACKGROUND_COLOR = value
        End Set
    End Property

    Public Property SES_E_BACKGROUND_COLOR As Color Implements BrandCommon.SES_E_BACKGROUND_COLOR
        Get
            Return _SES_E_BACKGROUND_COLOR
        End Get
        Set(value As Color)
            _SES_E_BACKGROUND_COLOR = value
        End Set
    End Property

    Public Property SES_F_BACKGROUND_COLOR As Color Implements BrandCommon.SES_F_BACKGROUND_COLOR
        Get
            Return _SES_F_BACKGROUND_COLOR
        End Get
        Set(value As Color)
            _SES_F_BACKGROUND_COLOR = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the array itself, not a copy, so changing an element through one caller changes the
    ''' labels seen by all.
    ''' </summary>
    Public Property SES_LABEL As String() Implements BrandCommon.SES_LABEL
        Get
            Return _SES_LABEL
        End Get
        Set(value As String())
            _SES_LABEL = value
        End Set
    End Property

    Public ReadOnly Property SETUPDLL_NAME As String Implements BrandCommon.SETUPDLL_NAME
        Get
            Return _SETUPDLL_NAME
        End Get
    End Property

    Public ReadOnly Property SUPPORTED_MEDIAFILES_FILE As String Implements BrandCommon.SUPPORTED_MEDIAFILES_FILE
        Get
            Return _SUPPORTED_MEDIAFILES_FILE
        End Get
    End Property

    Public Property THISAPP_COPYRIGHT_TEXT As String Implements BrandCommon.THISAPP_COPYRIGHT_TEXT
        Get
            Return _THISAPP_COPYRIGHT_TEXT
        End Get
        Set(value As String)
            _THISAPP_COPYRIGHT_TEXT = value
        End Set
    End Property

    ''' <summary>
    ''' Returns 0.
    ''' </summary>
    Public ReadOnly Property THISAPP_RELEASE_CANDIDATE As Integer Implements BrandCommon.THISAPP_RELEASE_CANDIDATE
        Get
            Return _THISAPP_RELEASE_CANDIDATE
        End Get
    End Property

    Public Property THISAPP_TRADEMARK_TEXT As String Implements BrandCommon.THISAPP_TRADEMARK_TEXT
        Get
            Return _THISAPP_TRADEMARK_TEXT
        End Get
        Set(value As String)
            _THISAPP_TRADEMARK_TEXT = value
        End Set
    End Property

    ''' <summary>
    ''' Writable string with an initial value fixed by its field initializer.
    ''' </summary>
    Public Property THISAPP_TYPE As String Implements BrandCommon.THISAPP_TYPE
        Get
            Return _THISAPP_TYPE
        End Get
        Set(value As String)
            _THISAPP_TYPE = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as "Tutor", copied from the APPNAME_TUTOR constant; assigning it does not change
    ''' APPNAME_TUTOR.
    ''' </summary>
    Public Property THISAPPLICATION_NAME As String Implements BrandCommon.THISAPPLICATION_NAME
        Get
            Return _THISAPPLICATION_NAME
        End Get
        Set(value As String)
            _THISAPPLICATION_NAME = value
        End Set
    End Property

    ''' <summary>
    ''' Writable identifier string that starts as "Study".
    ''' </summary>
    Public Property THISAPPLICATION_NUMBER As String Implements BrandCommon.THISAPPLICATION_NUMBER
        Get
            Return _THISAPPLICATION_NUMBER
        End Get
        Set(value As String)
            _THISAPPLICATION_NUMBER = value
        End Set
    End Property

    ''' <summary>
    ''' Writable colour built from a Win32 RGB triple at construction.
    ''' </summary>
    Public Property THISBRAND_LINECOLOR As Color Implements BrandCommon.THISBRAND_LINECOLOR
        Get
            Return _THISBRAND_LINECOLOR
        End Get
        Set(value As Color)
            _THISBRAND_LINECOLOR = value
        End Set
    End Property

    Public ReadOnly Property THISCOMPANY_NAME As String Implements BrandCommon.THISCOMPANY_NAME
        Get
            Return _THISCOMPANY_NAME
        End Get
    End Property

    Public ReadOnly Property WAITSCREEN_EXENAME As String Implements BrandCommon.WAITSCREEN_EXENAME
        Get
            Return _WAITSCREEN_EXENAME
        End Get
    End Property

    ''' <summary>
    ''' The WAITSCREEN_* values are returned as strings, not integers, so callers must parse them
    ''' before using them as numbers.
    ''' </summary>
    Public ReadOnly Property WAITSCREEN_RESTART_DELAY_AFTER As String Implements BrandCommon.WAITSCREEN_RESTART_DELAY_AFTER
        Get
            Return _WAITSCREEN_RESTART_DELAY_AFTER
        End Get
    End Property

    Public ReadOnly Property WAITSCREEN_RESTART_DELAY_BEFORE As String Implements BrandCommon.WAITSCREEN_RESTART_DELAY_BEFORE
        Get
            Return _WAITSCREEN_RESTART_DELAY_BEFORE
        End Get
    End Property

    Public ReadOnly Property WAITSCREEN_SHOWTIME As String Implements BrandCommon.WAITSCREEN_SHOWTIME
        Get
            Return _WAITSCREEN_SHOWTIME
        End Get
    End Property

    ''' <summary>
    ''' Returns "5000" as text.
    ''' </summary>
    Public ReadOnly Property WAITSCREEN_WAIT_BEFOREKILLING As String Implements BrandCommon.WAITSCREEN_WAIT_BEFOREKILLING
        Get
            Return _WAITSCREEN_WAIT_BEFOREKILLING
        End Get
    End Property

    ''' <summary>
    ''' Grey variant list for tab buttons, held apart from ilstTabButton.
    ''' </summary>
    Public Property ilstTabButtonGray() As System.Windows.Forms.ImageList Implements BrandCommon.ilstTabButtonGray
        Get
            Return _ilstTabButtonGray
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstTabButtonGray = Value
        End Set
    End Property

    Public Property ilstListViewIcons() As System.Windows.Forms.ImageList Implements BrandCommon.ilstListViewIcons
        Get
            Return _ilstListViewIcons
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstListViewIcons = Value
        End Set
    End Property

    Public Property ilstExpandCollapse() As System.Windows.Forms.ImageList Implements BrandCommon.ilstExpandCollapse
        Get
            Return _ilstExpandCollapse
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstExpandCollapse = Value
        End Set
    End Property

    Public Property ilstSesFiles() As System.Windows.Forms.ImageList Implements BrandCommon.ilstSesFiles
        Get
            Return _ilstSesFiles
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _ilstSesFiles = Value
        End Set
    End Property

    ''' <summary>
    ''' Passes out the PictureBox control itself, like the other picture-box properties.
    ''' </summary>
    Public Property picStudVolumeBG() As System.Windows.Forms.PictureBox Implements BrandCommon.picStudVolumeBG
        Get
            Return _picStudVolumeBG
        End Get
        Set(ByVal Value As System.Windows.Forms.PictureBox)
            _picStudVolumeBG = Value
        End Set
    End Property


    ''' <summary>
    ''' Const fields may refer to each other in any order, so _ANONYMOUS_TUTOR_TUTORFILE can use
    ''' _EXTENSION_TUTORFILE, which is declared three lines below it.
    ''' </summary>
    Private Const _ANONYMOUS_TUTOR_PATH As String = "Anonymous"
    ''' <summary>
    ''' Evaluated by the compiler to "Anonymous.TCF".
    ''' </summary>
    Private Const _ANONYMOUS_TUTOR_TUTORFILE As String = _ANONYMOUS_TUTOR_PATH & "." & _EXTENSION_TUTORFILE
    Private Const _EXTENSION_CLASSFILE_TEMPLATE As String = "CCT"
    Private Const _EXTENSION_CLASSFILE As String = "CCF"
    Private Const _EXTENSION_TUTORFILE As String = "TCF"
    Private Const _EXTENSION_WEB_RULE As String = "RUL"

    Private Const _EXTENSION_APPLIST As String = "APL"

    Private Const _DEFAULT_ACTIVITY_TYPE As Integer = 1  ' used in Online Assessments
    ''' <summary>
    ''' Evaluated by the compiler to "TemplateClass.CCT".
    ''' </summary>
    Private Const _DEFAULT_CLASSFILE_TEMPLATE As String = "TemplateClass." & _EXTENSION_CLASSFILE_TEMPLATE
    Private Const _DEFAULT_TUTOR_CONFFILE_PATH As String = "Tutors"
    Private Const _DEFAULT_WEBCOMPANY As String = "http://www.pridelio.com"
    Private Const _DEFAULT_WEBUSERCLUB As String = "http://www.userclub.example"
    Private Const _DEFAULT_WEBSUPPORT As String = "http://www.pridelio.com/Support/Contact_Pridelio_Support.iw3"
    ''' <summary>
    ''' A plain field rather than a Const, so DEFAULT_WEBMODULECHECK's setter can change it.
    ''' </summary>
    Private _DEFAULT_WEBMODULECHECK As String = "http://www.pridelio.com/products/teachingict/study500/registration/"
    Private _DEFAULT_HELPFILE_PREFIX As String = "Study"
    Private Const _DEFAULT_HELPFILE_POSTFIX As String = "chm"
    Private _DEFAULT_CORRIDOR_NAME As String = "StudyCorridor"
    Private _DEFAULT_INTERNET_PORTS As String = ""
    ''' <summary>
    ''' A single string of executable names separated by semicolons.
    ''' </summary>
    Private _DEFAULT_INTERNET_BROWSERS As String = "iexplore.exe;edge.exe;msedge.exe;firefox.exe;opera.exe;chrome.exe;safari.exe"

    Private Const _DEFAULT_UPDATE_EXE As String = "WiseUpdt.exe"

    Private Const _DEFAULT_LANGUAGE_FILE As String = "StudyLocalization"
    Private Const _DEFAULT_AUDIOWIZ_EXE As String = "dpvsetup.exe"
    Private Const _DEFAULT_AUDIOWIZ_ARG_TEST As String = "/t"
    Private Const _DEFAULT_EXAM_EXE As String = "SEplayer.exe"
    Private Const _DEFAULT_EXAM_WIZARD As String = "SEWizard.exe"
    Private Const _DEFAULT_EXAM_VIEWER As String = "RSLViewer.exe"

    Private Const _SUPPORTED_MEDIAFILES_FILE As String = "SupportedFile.dat"
    Private Const _BASICLICENSE_UPDATE_EXE As String = "TutorBasicLicenseUpdate.exe"
    Private Const _BASICLICENSE_UPDATE_EXE_COMMAND_RESTART As String = "RestartApp"

    ''' <summary>
    ''' A ReadOnly field, not a Const: the CMCCommonDefs call runs once for each form instance
    ''' during field initialization, and the result cannot be reassigned afterwards.
    ''' </summary>
    Private ReadOnly _LICENSEACTIVATION_EXE As String = CMCCommon.CMCCommonDefs.GetLicenseManagerAppPath()
    Private Const _SETUPDLL_NAME As String = "TSetup.dll"
    Private _LICFILE_NAME As String = "study.lic"

    ' used waitscreen variables
    Private Const _WAITSCREEN_EXENAME As String = "WScreen.exe"
    ''' <summary>
    ''' Numeric values are kept as strings, so they can be passed on as text without conversion.
    ''' </summary>
    Private Const _WAITSCREEN_SHOWTIME As String = "15000"
    Private Const _WAITSCREEN_WAIT_BEFOREKILLING As String = "5000"
    Private Const _WAITSCREEN_RESTART_DELAY_BEFORE As String = "1000"
    Private Const _WAITSCREEN_RESTART_DELAY_AFTER As String = "10000"


    ' Specifies the application modes
    Private Const _APPMODE_TUTOR As Integer = 0
    ''' <summary>
    ''' Mode numbers run 0 to 3 with no gaps.
    ''' </summary>
    Private Const _APPMODE_SPEAKER As Integer = 1
    Private Const _APPMODE_SKINNY As Integer = 2
    Private Const _APPMODE_DLI_TECH As Integer = 3

    ''' <summary>
    ''' A Const alias, so it follows _APPMODE_TUTOR if that value is ever changed.
    ''' </summary>
    Private Const _APPMODE_DEF As Integer = _APPMODE_TUTOR   ' Default appmode

    ' Specifies the application names
    Private Const _APPNAME_TUTOR As String = "Tutor"
    Private Const _APPNAME_SPEAKER As String = "Speaker"

    ' Minimum version of Quicktime
    Private Const _QUICKTIME_VERSION_MIN As Integer = 7

    ' Specifies the Tutor player
    Private Const _OLD_TUTORPLAYER As String = "Student.exe"
    Private Const _DEFAULT_TUTORPLAYER As String = "TutorPlayer.exe"

    ' Defines the Command line arguments
    Private Const _CMDLINE_ARG_SELECT_TUTOR As String = "SELECT_TUTOR"


    ' constants for flashing timer and image in system tary
    Public Const _DEFAULT_FLASHING_INTERVAL As Integer = 350    ' milliseconds
    ''' <summary>
    ''' Public Const, so other code can read it directly from the class as well as through
    ''' DEFAULT_FLASHING_COUNT.
    ''' </summary>
    Public Const _DEFAULT_FLASHING_COUNT As Integer = 8

    Private Const _THISCOMPANY_NAME As String = "Northwind Learning"
    ''' <summary>
    ''' RGB packs red in the low byte, as in 155 + 176*256 + 142*65536 = 9351323, and
    ''' ColorTranslator.FromWin32 reads that layout back into R=155, G=176, B=142.
    ''' </summary>
    Private _THISBRAND_LINECOLOR As Color = ColorTranslator.FromWin32(RGB(155, 176, 142))

    ''' <summary>
    ''' Copies the constant's value "Tutor" into a writable field.
    ''' </summary>
    Private _THISAPPLICATION_NAME As String = _APPNAME_TUTOR
    Private _THISAPPLICATION_NUMBER As String = "Study"  ' set this as string -- "Study500 as defult value
    Private _THISAPP_COPYRIGHT_TEXT As String = "Copyright © PRIDELIO Corporation 2024. All rights reserved."
    Private _THISAPP_TRADEMARK_TEXT As String = "PRIDELIO is a registered trademark of PRIDELIO Corporation."
    Private _THISAPP_TYPE As String = ""
    Private Const _THISAPP_RELEASE_CANDIDATE As Integer = 0
    Private _DEFAULT_CULTURE As String = "en"

    ''' <summary>
    ''' All three channels are 243, so the result does not depend on byte order.
    ''' </summary>
    Private _CLASSROOM_BACK_COLOR As Color = ColorTranslator.FromWin32(RGB(243, 243, 243)) ' Grey
    ''' <summary>
    ''' Starting width of 3; the setter accepts any integer.
    ''' </summary>
    Private _CLASSROOM_BORDERLINE_WIDTH As Integer = 3
    ''' <summary>
    ''' Converted at construction with the same RGB and FromWin32 pairing as the other colours.
    ''' </summary>
    Private _LICENSE_BG_COLOR As Color = ColorTranslator.FromWin32(RGB(179, 210, 240))

    ''' <summary>
    ''' Depends on _CurrentBrand being initialized earlier in declaration order. If this line moved
    ''' above that field's declaration, it would read Nothing and fail.
    ''' </summary>
    Private _APPTEXT_COLOR As Color = _CurrentBrand.ForeGroundColor()
    ''' <summary>
    ''' Captured once here; a CurrentBrand assigned later through the property setter does not
    ''' change this value.
    ''' </summary>
    Private _APPBG_COLOR As Color = _CurrentBrand.BackGroundColor()

    ''' <summary>
    ''' Session colours A to F, each converted from a Win32 RGB triple when the form is constructed.
    ''' </summary>
    Private _SES_A_BACKGROUND_COLOR As Color = ColorTranslator.FromWin32(RGB(103, 161, 219))
    Private _SES_B_BACKGROUND_COLOR As Color = ColorTranslator.FromWin32(RGB(246, 212, 120))
    Private _SES_C_BACKGROUND_COLOR As Color = ColorTranslator.FromWin32(RGB(115, 182, 123))
    Private _SES_D_BACKGROUND_COLOR As Color = ColorTranslator.FromWin32(RGB(231, 112, 106))
    Private _SES_E_BACKGROUND_COLOR As Color = ColorTranslator.FromWin32(RGB(170, 115, 182))
    Private _SES_F_BACKGROUND_COLOR As Color = ColorTranslator.FromWin32(RGB(171, 141, 76))
    ''' <summary>
    ''' Six labels, one for each SES_*_BACKGROUND_COLOR letter from A to F.
    ''' </summary>
    Private _SES_LABEL As String() = {"A", "B", "C", "D", "E", "F"}

    ''' <summary>
    ''' Joined between "Software\" and "\Settings" in the next field, which gives a key path four
    ''' levels deep under Software.
    ''' </summary>
    Private _APPLICATION_BRANCH As String = "Pridelio\Study\Tutor"
    ''' <summary>
    ''' Built from _APPLICATION_BRANCH when the form is constructed, giving
    ''' "Software\Pridelio\Study\Tutor\Settings". This only works while _APPLICATION_BRANCH is
    ''' declared above it; moved below, it would still read Nothing here. Setting APPLICATION_BRANCH
    ''' afterwards does not rebuild this key.
    ''' </summary>
    Private _REGKEY_SETTINGS As String = "Software\" & _APPLICATION_BRANCH & "\Settings"
    ''' <summary>
    ''' Derived from the settings key at construction, giving
    ''' "Software\Pridelio\Study\Tutor\Settings\Content extensions". Changing REGKEY_SETTINGS later
    ''' leaves this value as it was.
    ''' </summary>
    Private _REGKEY_CONTENTEXTENSIONS As String = _REGKEY_SETTINGS & "\Content extensions"
    ''' <summary>
    ''' Likewise fixed at construction to "Software\Pridelio\Study\Tutor\Settings\Streamers". Keep it
    ''' declared after _REGKEY_SETTINGS.
    ''' </summary>
    Private _REGKEY_STREAMERS As String = _REGKEY_SETTINGS & "\Streamers"

End Class

End Namespace
