' Declares the private controls, timers, image list and colors held by this part of the partial
' view class. Each one is created by its New initializer when an instance is built. Nothing here
' adds them to a form, positions them or handles their events.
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

    Private ttip As New ToolTip
    Private picUserFollowingStatus As New PictureBox
    ''' <summary>
    ''' WithEvents lets methods with a Handles clause receive these timers' events.
    ''' </summary>
    Private WithEvents tmrAudioLevel As New Timer()
    Private WithEvents tmrAudioButtonDisable As New Timer()
    Private sesButtonImagelist As New ImageList
    Private lblAudioStatus As New Label
    Private lblSpeakerLevel As New Label
    Private lblMicLevel As New Label
    ''' <summary>
    ''' Each follow status (idle, confused, lost) has three labels: a WithEvents label, a background
    ''' label and a percent label; only the first of each set can be handled.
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
    ''' Despite their constant-style names, these are ordinary instance fields, so each view
    ''' instance can change its own audio colors.
    ''' </summary>
    Private AUDIO_ON_COLOR As Drawing.Color = Drawing.Color.Black
    Private AUDIO_OFF_COLOR As Drawing.Color = Drawing.Color.LightGray
    Private AUDIO_ALL_AUDIOS_OFF_COLOR As Drawing.Color = Drawing.Color.IndianRed

#End Region

End Class
