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
    ''' </summary>
    Private WithEvents picVolSlider As System.Windows.Forms.PictureBox
    Private WithEvents picMute As System.Windows.Forms.PictureBox
    Private WithEvents lblVolScale As System.Windows.Forms.Label
    Private WithEvents btnAllCall As CmdButton.CmdButton
    Private WithEvents btnSessionCall As CmdButton.CmdButton
    Private WithEvents btnAllPCControls As CmdButton.CmdButton
    Private WithEvents btnSessionPCControls As CmdButton.CmdButton
    Private WithEvents btnAllScreenControls As CmdButton.CmdButton
    Private WithEvents btnSessionScreenControls As CmdButton.CmdButton
    Private WithEvents btnAllHomeWork As CmdButton.CmdButton
    Private WithEvents btnSessionHomeWork As CmdButton.CmdButton
    Private WithEvents btnAllWebBrowser As CmdButton.CmdButton
    Private WithEvents btnSessionWebBrowser As CmdButton.CmdButton
    Private WithEvents btnAllMessages As CmdButton.CmdButton
    Private WithEvents btnSessionMessages As CmdButton.CmdButton
    Private WithEvents btnAllChat As CmdButton.CmdButton
    Private WithEvents btnSessionChat As CmdButton.CmdButton
    Private WithEvents btnAllTimer As CmdButton.CmdButton
    Private WithEvents btnSessionTimer As CmdButton.CmdButton
    Private WithEvents btnAllWhiteBoard As CmdButton.CmdButton
    Private WithEvents btnSessionWhiteBoard As CmdButton.CmdButton
    ''' <summary>
    ''' These are Windows Forms timers, so each Tick runs on the UI thread. Tick handlers can
    ''' update controls directly without Invoke.
    ''' </summary>
    Private WithEvents tmrThumbNailStartDelay As System.Windows.Forms.Timer
    Private WithEvents tmrWhiteBoardStartDelay As System.Windows.Forms.Timer
    Private WithEvents tmrWebBrowserStartDelay As System.Windows.Forms.Timer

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
