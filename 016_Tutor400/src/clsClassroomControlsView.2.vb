Option Strict Off
Option Explicit On

Imports ICSharpCode.SharpZipLib.Zip
Imports Pridelio.HelperClient
Imports Pridelio.GUICommon
Imports CmdButton
Imports File_Mgr
Imports Pridelio.Main.Win32SecWrapper
Imports Pridelio.SharpZip
Imports Pridelio.Logger.Logger
Imports Pridelio.Common.CTranslatedChapter
Imports Pridelio.Common.CAllClasses
Imports Pridelio.Common
Imports BrandTutor.Interfaces.Menus
Imports Pridelio.Common.CMCCommon
Imports Pridelio.Common.CRoots
Imports Pridelio.Common.CPoll

Partial Public Class clsClassroomControlsView
	Inherits clsMenuServer

#Region "       Properties"

    Private picBG As New PictureBox
    Private picTalkingTo As New PictureBox
    Private picSpeaker As New PictureBox
    Private picVolumeBG As New PictureBox

    ''' <summary>
    ''' Auto-properties with New initializers are assigned only after the clsMenuServer constructor
    ''' returns, so code run from the base constructor sees Nothing here.
    ''' </summary>
    Private Property picVolSlider As New PictureBox
    Private Property picMute As New PictureBox
    Private Property lblVolScale As New Label
    Private ttip As New ToolTip
    Private picUserFollowingStatus As New PictureBox
    ''' <summary>
    ''' Each action has an All button and a Session button; add new actions as a pair.
    ''' </summary>
    Private Property btnAllCall As New CmdButton.CmdButton
    Private Property btnSessionCall As New CmdButton.CmdButton
    Private Property btnAllPCControls As New CmdButton.CmdButton
    Private Property btnSessionPCControls As New CmdButton.CmdButton
    Private Property btnAllScreenControls As New CmdButton.CmdButton
    Private Property btnSessionScreenControls As New CmdButton.CmdButton
    Private Property btnAllHomeWork As New CmdButton.CmdButton
    Private Property btnSessionHomeWork As New CmdButton.CmdButton
    Private Property btnAllWebBrowser As New CmdButton.CmdButton
    Private Property btnSessionWebBrowser As New CmdButton.CmdButton
    Private Property btnAllMessages As New CmdButton.CmdButton
    Private Property btnSessionMessages As New CmdButton.CmdButton
    Private Property btnAllChat As New CmdButton.CmdButton
    Private Property btnSessionChat As New CmdButton.CmdButton
    Private Property btnAllTimer As New CmdButton.CmdButton
    Private Property btnSessionTimer As New CmdButton.CmdButton
    Private Property btnAllWhiteBoard As New CmdButton.CmdButton
    Private Property btnSessionWhiteBoard As New CmdButton.CmdButton
    Private Property tmrThumbNailStartDelay As New Timer()
    'the following timer is used as a delay when whiteboard is activated
    Private Property tmrWhiteBoardStartDelay As New Timer()
    'the following timer is used as a delay when web browser is activated
    Private Property tmrWebBrowserStartDelay As New Timer()
    ''' <summary>
    ''' Assigning a new Timer to a WithEvents field moves its Handles-clause handlers to the new
    ''' instance and detaches them from the old one.
    ''' </summary>
    Private WithEvents tmrAudioLevel As New Timer()
    Private WithEvents tmrAudioButtonDisable As New Timer()
    Private sesButtonImagelist As New ImageList
    Private lblAudioStatus As New Label
    Private lblSpeakerLevel As New Label
    Private lblMicLevel As New Label
    ''' <summary>
    ''' Only the three WithEvents gauge labels can have Handles clauses; the BG and Percent labels
    ''' cannot.
    ''' </summary>
    Private WithEvents lblFollowIdle As New Label
    Private lblFollowIdleBG As New Label
    Private lblFollowIdlePercent As New Label
    Private WithEvents lblFollowConfused As New Label
    Private lblFollowConfusedBG As New Label
    Private lblFollowConfusedPercent As New Label
    Private WithEvents lblFollowLost As New Label
    Private lblFollowLostBG As New Label
    Private lblFollowLostPercent As New Label
    Private WithEvents btnStudFeedback As New CmdButton.CmdButton
    Private WithEvents btnPollQuery As New CmdButton.CmdButton
    Private WithEvents btnSkyDrive As New CmdButton.CmdButton

    ''' <summary>
    ''' These colors are instance fields rather than Const, so each view can reassign them at
    ''' runtime.
    ''' </summary>
    Private AUDIO_ON_COLOR As Drawing.Color = Drawing.Color.Black
    Private AUDIO_OFF_COLOR As Drawing.Color = Drawing.Color.LightGray
    Private AUDIO_ALL_AUDIOS_OFF_COLOR As Drawing.Color = Drawing.Color.IndianRed

#End Region

End Class
