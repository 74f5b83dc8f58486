Imports System.Windows.Forms
Imports CmdButton.CmdButton.ButtonMouseClickEventArgs
Imports TutorUtils
Imports System.Drawing.Imaging
Imports Tutor400.Controls.GridEx

Partial Public Class clsClassroomControlsView
    Inherits clsMenuServer

#Region "Member declarations"
    ''' <summary>
    ''' These flags start as False and these levels start at 0. Any code reading them before
    ''' they are first set gets those defaults.
    ''' </summary>
    Private m_bRepaintViewCorners As Boolean
    Private m_bMixerVolumeMuted As Boolean
    Private m_bWaitingForStream As Boolean
    Private m_iVolSliderOffset As Integer
    Private m_iMicLevel As Integer
    Private m_iSpeakerLevel As Integer

    ''' <summary>
    ''' WithEvents lets this class handle the model's events with Handles clauses. Assigning a
    ''' different model moves those handlers to the new instance, and assigning Nothing detaches
    ''' them.
    ''' </summary>
    Private WithEvents m_oModel As clsClassroomControlsModel

    ''' <summary>
    ''' Only controls declared WithEvents can be wired with Handles clauses. picBG, picSpeaker
    ''' and the plain labels raise no events handled that way here.
    ''' Auto-properties with New initializers are assigned only after the clsMenuServer constructor
    ''' returns, so code run from the base constructor sees Nothing here.
    ''' </summary>
    Private WithEvents picVolSlider As New System.Windows.Forms.PictureBox
    Private WithEvents picMute As New System.Windows.Forms.PictureBox
    Private WithEvents lblVolScale As New System.Windows.Forms.Label
    ''' <summary>
    ''' Each action has an All button and a Session button; add new actions as a pair.
    ''' </summary>
    Private WithEvents btnAllCall As New CmdButton.CmdButton
    Private WithEvents btnSessionCall As New CmdButton.CmdButton
    Private WithEvents btnAllPCControls As New CmdButton.CmdButton
    Private WithEvents btnSessionPCControls As New CmdButton.CmdButton
    Private WithEvents btnAllScreenControls As New CmdButton.CmdButton
    Private WithEvents btnSessionScreenControls As New CmdButton.CmdButton
    Private WithEvents btnAllHomeWork As New CmdButton.CmdButton
    Private WithEvents btnSessionHomeWork As New CmdButton.CmdButton
    Private WithEvents btnAllWebBrowser As New CmdButton.CmdButton
    Private WithEvents btnSessionWebBrowser As New CmdButton.CmdButton
    Private WithEvents btnAllMessages As New CmdButton.CmdButton
    Private WithEvents btnSessionMessages As New CmdButton.CmdButton
    Private WithEvents btnAllChat As New CmdButton.CmdButton
    Private WithEvents btnSessionChat As New CmdButton.CmdButton
    Private WithEvents btnAllTimer As New CmdButton.CmdButton
    Private WithEvents btnSessionTimer As New CmdButton.CmdButton
    Private WithEvents btnAllWhiteBoard As New CmdButton.CmdButton
    Private WithEvents btnSessionWhiteBoard As New CmdButton.CmdButton
    ''' <summary>
    ''' These are Windows Forms timers, so each Tick runs on the UI thread. Tick handlers can
    ''' update controls directly without Invoke.
    ''' </summary>
    Private WithEvents tmrThumbNailStartDelay As New System.Windows.Forms.Timer
    'the following timer is used as a delay when whiteboard is activated
    Private WithEvents tmrWhiteBoardStartDelay As New System.Windows.Forms.Timer
    'the following timer is used as a delay when web browser is activated
    Private WithEvents tmrWebBrowserStartDelay As New System.Windows.Forms.Timer

    ''' <summary>
    ''' Every lock and role flag below starts as False.
    ''' </summary>
    Private is_keyboard_locked As Boolean
    Private is_screen_locked As Boolean
    Private is_mouse_locked As Boolean
    Private is_voice_insert_locked As Boolean

    Private is_students As Boolean
    Private is_screen_receiver As Boolean
    Private is_screen_source As Boolean
    Private is_screen_source_area As Boolean
    Private is_thumbnail As Boolean

#End Region

#Region "Events"

#End Region

#Region "Properties"
#End Region

#Region "Methods"
#End Region

End Class
