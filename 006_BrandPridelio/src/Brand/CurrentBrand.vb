' Supplies the branding for one product line: fixed names, file names and folder suffixes as
' constants, per-product display names chosen by a product ID, German module names, fixed colours,
' and artwork read from controls on a private frmImages form. Each CurrentBrand creates its own
' frmImages when it is constructed, and every image accessor reads from that one form, so the
' object should stay undisposed while its images are still being requested. The product-specific
' names keep their initial values until UpdateProductNames is called with a known ID. Dispose
' releases the form.
Namespace BrandPridelio
Public Class CurrentBrand
    Implements IDisposable

    ''' <summary>
    ''' Set once Dispose has run, so a second Dispose call does not dispose the form again.
    ''' </summary>
    Private m_disposed As Boolean

    ' <summary>
    ' Disposes resources
    ' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not m_disposed Then
            ' Only the public Dispose passes True here; a call with False just marks the object
            ' disposed and leaves the form untouched.
            If disposing Then
                frmImages_Instance.Dispose()
            End If
        End If
        ' Set outside both checks, so any call marks the object disposed, even when disposing is
        ' False.
        m_disposed = True
    End Sub

    ' <summary>
    ' Standard method to dispose resources.
    ' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Created by the field initializer when the CurrentBrand is constructed and never shown here;
    ''' it serves only as a store of designer-set pictures, background images and image lists.
    ''' </summary>
    Private frmImages_Instance As New frmImages

    ''' <summary>
    ''' Pridelio and TUTOR share the value 0 with Study, so a BrandID set from either name compares
    ''' equal to BrandType.Study.
    ''' </summary>
    Public Enum BrandType
        Study = 0
        DSLL = 1
        HP = 2
        ' Other names that callers use for these values
        Pridelio = Study
        TUTOR = Study
    End Enum

    'Class variables based on current brand
    Public Const DEFAULT_HELPFILE_PREFIX As String = "Study"
    Public Const DEFAULT_CULTURE As String = "en"
    Public Const DEFAULT_APPSETTINGS_FOLDER_POSTFIX As String = " Study"
    Public Const LICFILE_NAME As String = "study.lic"
    Public Const APPLICATION_BRANCH As String = "Study\Tutor"
    Public Const DEFAULT_WEBMODULECHECK As String = "http://www.vendor.example/products/teachingict/study500/registration/"

    Public THISAPPLICATION_NAME As String = "Study - Tutor" ' This has changed from "Study 500 - Tutor" as this should not be product specific.
    ''' <summary>
    ''' Starts as the help file prefix and is replaced only when UpdateProductNames matches a
    ''' product ID.
    ''' </summary>
    Public THISAPPLICATION_NUMBER As String = DEFAULT_HELPFILE_PREFIX 'used by the help library
    'CORRIDOR MONITOR MODEL TYPE - this is what gets sent to the corridor server when the student PC starts up the teacher monitor in given model
    Public Const DEFAULT_CORRIDOR_NAME As String = "StudyCorridor" 'THIS SHOULD NOT CHANGE PER PLATFORM  - THIS WILL MATCH THE CORRIDOR SERVER 5 NAME
    ''' <summary>
    ''' Stays empty unless UpdateProductNames matches a product ID.
    ''' </summary>
    Public THISAPP_TYPE As String = ""

    Public Const IsDowngradePossible As Boolean = True
    Public BrandID As BrandType = BrandType.Study

    ''' <summary>
    ''' Sets the application name, help library name and type together from one product ID. An ID
    ''' not listed, such as 0, leaves all three at their current values, so after several calls the
    ''' last matching ID wins. For example, 92 gives "Study 1200 - Tutor", "Study 1200" and
    ''' "STUDY1200_TUTOR".
    ''' </summary>
    Public Sub UpdateProductNames(ByVal iProductID As Integer)
        Select Case iProductID
            Case 90
                THISAPPLICATION_NAME = "Study 500 - Tutor"
                THISAPPLICATION_NUMBER = "Study 500" 'used by the help library
                THISAPP_TYPE = "STUDY500_TUTOR"
            Case 91
                THISAPPLICATION_NAME = "Study 700 - Tutor"
                THISAPPLICATION_NUMBER = "Study 700" 'used by the help library
                THISAPP_TYPE = "STUDY700_TUTOR"
            Case 63
                THISAPPLICATION_NAME = "Study 1100 - Tutor"
                THISAPPLICATION_NUMBER = "Study 1100" 'used by the help library
                THISAPP_TYPE = "STUDY1100_TUTOR"
            Case 92
                THISAPPLICATION_NAME = "Study 1200 - Tutor"
                THISAPPLICATION_NUMBER = "Study 1200" 'used by the help library
                THISAPP_TYPE = "STUDY1200_TUTOR"
            Case 93
                THISAPPLICATION_NAME = "Study 1280 - Tutor"
                THISAPPLICATION_NUMBER = "Study 1280" 'used by the help library
                THISAPP_TYPE = "STUDY1280_TUTOR"
            Case 96
                THISAPPLICATION_NAME = "Study Primary - Tutor"
                THISAPPLICATION_NUMBER = "Study Primary" 'used by the help library
                THISAPP_TYPE = "STUDYPRIMARY_TUTOR"
        End Select
    End Sub

    ''' <summary>
    ''' Maps a DSLL module to its German display name.
    ''' </summary>
    Public Function GetDSLLModuleName(ByVal iModuleID As GUICommon.Enums.ModuleTypesDSLL) As String
        Select Case iModuleID
            Case GUICommon.Enums.ModuleTypesDSLL.LL
                Return "Digitales Sprach- und Lernlabor"
            Case GUICommon.Enums.ModuleTypesDSLL.GLM
                Return "Gruppenmodul"
            Case GUICommon.Enums.ModuleTypesDSLL.PUR
                Return "Prof. Rekordermodul"
            Case GUICommon.Enums.ModuleTypesDSLL.VM
                Return "Videomodul"
            Case GUICommon.Enums.ModuleTypesDSLL.IW
                Return "Interaktives Whiteboard"
            Case GUICommon.Enums.ModuleTypesDSLL.EM
                Return "Prüfungsmodul"
            Case GUICommon.Enums.ModuleTypesDSLL.VideoLiveModule
                Return "PRIDELIO Video Live -Modul"
            Case GUICommon.Enums.ModuleTypesDSLL.BlackboardLMSModule
                Return "Blackboard LMS-Unterstützungsmodul"
            Case GUICommon.Enums.ModuleTypesDSLL.VotingModule
                Return "Abstimmungsmodul"
        End Select
        ' Any module value not listed above falls through the Select and gets the same name as LL.
        Return "Digitales Sprach- und Lernlabor"
    End Function

    ''' <summary>
    ''' Each image accessor below returns the picture set on the named control of the form; the
    ''' stretch variants read the control's BackgroundImage instead of its Image.
    ''' </summary>
    Public Function AppLogoImage() As System.Drawing.Image
        Return frmImages_Instance.picLogo.Image
    End Function

    Public Function AppTitleBGImage() As System.Drawing.Image
        Return frmImages_Instance.picTitleBG.Image
    End Function

    Public Function AppCornerTopRightImage() As System.Drawing.Image
        Return frmImages_Instance.picCornerTopRight.Image
    End Function

    Public Function AppTitleStretchBGImage() As System.Drawing.Image
        Return frmImages_Instance.picTitleStretch.BackgroundImage
    End Function

    Public Function AppRightBorderImage() As System.Drawing.Image
        Return frmImages_Instance.picRightBorder.Image
    End Function

    Public Function AppRightStretchBGImage() As System.Drawing.Image
        Return frmImages_Instance.picRightStretch.BackgroundImage
    End Function

    Public Function AppCornerBottomRightImage() As System.Drawing.Image
        Return frmImages_Instance.picCornerBottomRight.Image
    End Function

    Public Function AppBottomRightImage() As System.Drawing.Image
        Return frmImages_Instance.picBottomRight.Image
    End Function

    Public Function AppBottomLeftImage() As System.Drawing.Image
        Return frmImages_Instance.picBottomLeft.Image
    End Function

    Public Function AppLeftStretchBGImage() As System.Drawing.Image
        Return frmImages_Instance.picLeftStretch.BackgroundImage
    End Function

    Public Function AppBottomStretchBGImage() As System.Drawing.Image
        Return frmImages_Instance.picBottomStretch.BackgroundImage
    End Function

    ''' <summary>
    ''' Colours are fixed RGB values built on each call, not read from the form.
    ''' </summary>
    Public Function BackGroundColor() As System.Drawing.Color
        Return Color.FromArgb(229, 240, 250)
    End Function

    Public Function ForeGroundColor() As System.Drawing.Color
        Return Color.FromArgb(85, 141, 194)
    End Function

    Public Function IvonaLogo() As System.Drawing.Image
        Return frmImages_Instance.picIvonaLogo.Image
    End Function

    Public Function CompanyLogo() As System.Drawing.Image
        Return frmImages_Instance.picCompanyLogo.Image
    End Function

    ''' <summary>
    ''' Returns Nothing for an index outside the image list, for example -1 or a value equal to
    ''' Images.Count, instead of indexing past its end.
    ''' </summary>
    Public Function GetMinMaxCloseImage(ByVal iIndex As Integer) As System.Drawing.Image
        If iIndex >= 0 And iIndex < frmImages_Instance.ilstAppButtons.Images.Count Then
            Return frmImages_Instance.ilstAppButtons.Images(iIndex)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Same bounds check as GetMinMaxCloseImage, made against the volume slider image list, so an
    ''' out-of-range index yields Nothing.
    ''' </summary>
    Public Function GetVolumeSliderImage(ByVal iIndex As Integer) As System.Drawing.Image
        If iIndex >= 0 And iIndex < frmImages_Instance.ilstVolSlider.Images.Count Then
            Return frmImages_Instance.ilstVolSlider.Images(iIndex)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Same bounds check again, against the mute image list.
    ''' </summary>
    Public Function GetVolumeMuteImage(ByVal iIndex As Integer) As System.Drawing.Image
        If iIndex >= 0 And iIndex < frmImages_Instance.ilstMute.Images.Count Then
            Return frmImages_Instance.ilstMute.Images(iIndex)
        End If
        Return Nothing
    End Function

    Public Function VolumeSliderBGImage() As System.Drawing.Image
        Return frmImages_Instance.picVolumeBG.Image
    End Function

    Public Function TalkingToImage() As System.Drawing.Image
        Return frmImages_Instance.picTalkingTo.Image
    End Function

    ''' <summary>
    ''' Another fixed RGB colour, built on each call like the other colours.
    ''' </summary>
    Public Function TwinButtonBackGroundColor() As System.Drawing.Color
        Return Color.FromArgb(166, 200, 234)
    End Function
End Class
End Namespace
