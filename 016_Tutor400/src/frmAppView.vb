' Declares the fields of the application's main window, which is a borderless-style form split
' across partial class files. The fields fall into a few groups: Boolean flags and Point offsets
' for moving and resizing the window, WithEvents references to the login form, the application
' model and other dialogs, and owner-drawn menu wrappers. It also declares two watchdog timers,
' two Win32 imports and the menu items, labels and picture boxes that make up the window. Every
' field starts at its default value: False, 0, Nothing or an empty Point or Size.
Option Strict On
Option Explicit On 

Imports System.ComponentModel

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.VBMath

Imports System.Drawing.Drawing2D
Imports System.Threading
Imports Tutor.Net

Imports Tutor
Imports Tutor.STM
Imports Tutor.Setup.Audio
Imports Tutor.Setup.TTS
Imports Tutor.Net.STM

Imports GUICommon

Imports VocabActivity = TutorActivity.VocabActivity
Imports Tutor.Custom
Imports MixerControl
Imports OSSpecific
Imports System.Runtime.InteropServices
Imports Tutor.Subscribtion
Imports Microsoft.Win32

Partial Public Class frmAppView : Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These flags start as False when the form is constructed, so the window begins in a state
    ''' that is neither moving nor resizing.
    ''' </summary>
    Private m_bAppMoving As Boolean
    Private m_bAppResizing As Boolean
    Private m_bRectResizing As Boolean
    Private m_bStudShiftSelection As Boolean
    Private m_bRepaintFormCorners As Boolean
    'flag to indicate whether WTSRegisterSessionNotification has been called
    Private m_bWTSRegisterSessionNotificationRegistrated As Boolean

    Private m_strBindBalloonTipText_ServerLocal As String
    Private m_strBindBalloonTipText_ServerRemote As String

    ''' <summary>
    ''' Because these are WithEvents, Handles clauses in this class bind to the object held at any
    ''' moment. Assigning a new instance moves the handlers to it, and assigning Nothing detaches
    ''' them.
    ''' </summary>
    Private WithEvents m_fLogin As frmTutorLogin
    Private WithEvents m_oModel As clsAppModel
    Private m_oSesTabsView As clsSesTabsView

    Private m_odmFile As OwnerDrawMenu
    Private m_odmTools As OwnerDrawMenu
    Private m_odmHelp As OwnerDrawMenu

    ''' <summary>
    ''' Starts at zero. DefaultCorridorFlashCount supplies the usual starting value.
    ''' </summary>
    Private m_iCorridorFlashCount As Integer 'used to control corridor lable, how many time it must flash when alarm ocurs.
    ''' <summary>
    ''' Public, so code outside this class can read and set it directly.
    ''' </summary>
    Public m_bVistaSystemShutdown As Boolean

    ''' <summary>
    ''' A Public Const is copied into each caller at compile time. Other assemblies that read it
    ''' keep the old value until they are rebuilt.
    ''' </summary>
    Public Const DefaultCorridorFlashCount As Integer = 6

    ''' <summary>
    ''' Point is a value type, so both offsets start at (0, 0) and are copied on assignment.
    ''' </summary>
    Private m_pMoveOffset As Point
    Private m_pSizeOffset As Point
    ''' <summary>
    ''' Private compile-time constant, in pixels as its name implies, so changing it only needs this
    ''' project to be rebuilt.
    ''' </summary>
    Private Const TITLE_BAR_OVERLAP_HEIGHT As Integer = 15

    Private WithEvents m_fSTM As frmSTM
    Private WithEvents m_fIconAdd As frmIconCreator

    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread, so their handlers may touch controls
    ''' directly, but a slow handler stalls the whole window.
    ''' These two timers are neither WithEvents nor added to components, so their Tick handlers need
    ''' AddHandler and components.Dispose() does not release them.
    ''' </summary>
    Private WithEvents tmrTutorPlayerWatchDog As New System.Windows.Forms.Timer
    Private WithEvents tmrSTMInitWatchDog As New System.Windows.Forms.Timer

    ''' <summary>
    ''' Win32 ExtractIconEx fills the two arrays with icon handles taken from an executable, DLL or
    ''' icon file and returns how many were extracted. Each array needs at least nIcons slots. Every
    ''' handle returned must be released with DestroyIcon, or the icons leak.
    ''' </summary>
    <DllImport("shell32.dll", EntryPoint:="ExtractIconEx")>
    Public Shared Function ExtractIconEx(libName As String, iconIndex As Integer, largeIcon As IntPtr(), smallIcon As IntPtr(), nIcons As Integer) As Integer
    End Function

    ''' <summary>
    ''' Reports whether a 32-bit process is running on 64-bit Windows. The flag is False for a
    ''' native 64-bit process. SetLastError lets Marshal.GetLastWin32Error explain a False return
    ''' value.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="IsWow64Process", SetLastError:=True)>
    Private Shared Function IsWow64Process(ByVal hProcess As IntPtr, ByRef wow64Process As Boolean) As Boolean
    End Function

    Friend WithEvents mnuStudSettings As MenuItem
    ''' <summary>
    ''' Public WithEvents, so the settings form's events reach handlers in this class while this
    ''' field holds it.
    ''' </summary>
    Public WithEvents fStudSettings As frmStudSettings
#Region "Members"
    Private m_RestoreMenuLabel As Windows.Forms.Label

    Public WithEvents SystemTestWindow As frmSystemTest
    ''' <summary>
    ''' Value-type Size and Point fields, both empty until assigned.
    ''' </summary>
    Private m_sizeSystemTestWindow As Size
    Private m_pSystemTestWindow As Point

    Friend WithEvents mnuBlockAppView As MenuItem
    Friend WithEvents mnuIconAdd As MenuItem
    Friend WithEvents mnuSoundSet As MenuItem
    Friend WithEvents mnuApplyConnectionSettings As MenuItem
    Friend WithEvents mnuOpenTutorPlayer As MenuItem

    Friend WithEvents mnuCreateAttendanceReport As MenuItem
    Friend WithEvents mnuOpenExerciseReport As MenuItem

    Friend WithEvents mnuLineFile2 As MenuItem

    Friend WithEvents pnlClassroomBG As System.Windows.Forms.Panel
    Friend WithEvents pnlClassroom As System.Windows.Forms.Panel
    Friend WithEvents vscrollClassroom As System.Windows.Forms.VScrollBar
    Friend WithEvents picMessageInfo As System.Windows.Forms.PictureBox


#End Region
    ''' <summary>
    ''' A tray icon stays visible until it is hidden or disposed. If neither happens when the
    ''' application ends, the icon lingers in the notification area.
    ''' </summary>
    Friend WithEvents NotifyIconBind As System.Windows.Forms.NotifyIcon
    ''' <summary>
    ''' Zero is the WTS flag that limits session-change notifications to the session owning the
    ''' window. A window that registers for these notifications must unregister again before it is
    ''' destroyed.
    ''' </summary>
    Private Const NOTIFY_FOR_THIS_SESSION As Integer = 0

    ''' <summary>
    ''' Components added to this container are released when it is disposed.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tmrAppStart As System.Windows.Forms.Timer

#Region " VS93 Generated Script "

    Friend WithEvents lblMainMenuTools As System.Windows.Forms.Label
    Friend WithEvents lblMainMenuHelp As System.Windows.Forms.Label
    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents lblMainMenuFile As System.Windows.Forms.Label

    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents picTitleStretch As System.Windows.Forms.PictureBox
    Friend WithEvents lblAppStatus As System.Windows.Forms.Label
    Friend WithEvents picBottom As System.Windows.Forms.PictureBox
    Friend WithEvents picLeft As System.Windows.Forms.PictureBox
    Friend WithEvents picResizeRight As System.Windows.Forms.PictureBox
    Friend WithEvents picResizeBottom As System.Windows.Forms.PictureBox
    Friend WithEvents picResizeCorner As System.Windows.Forms.PictureBox
    Friend WithEvents lblVersionInfo As System.Windows.Forms.Label
    Friend WithEvents picAppMinimize As System.Windows.Forms.PictureBox
    Friend WithEvents picAppMaximize As System.Windows.Forms.PictureBox
    Friend WithEvents picAppClose As System.Windows.Forms.PictureBox
    Friend WithEvents mnuOpenLogFile As System.Windows.Forms.MenuItem
    Friend WithEvents lblClassInfo As System.Windows.Forms.Label
    Friend WithEvents mnuClassMenu As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClassOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClassSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClassSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPreferencies As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAdmin As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTutorAdd As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCheckForUpdates As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInternet As System.Windows.Forms.MenuItem
    Friend WithEvents mnuVideos As MenuItem
    Friend WithEvents mnuWebSite As MenuItem
    Friend WithEvents mnuUserClub As MenuItem
    ''' <summary>
    ''' These are the classic ContextMenu and MenuItem types. Items are ordered by their position in
    ''' the MenuItems collection, not by the order in which they are declared here.
    ''' </summary>
    Friend WithEvents cmnuFile As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnuTools As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnuHiddenItems As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnuHelp As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLine1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLine2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAudiowizard As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUpdateStudSW As System.Windows.Forms.MenuItem
    Friend WithEvents mnuIconAlignment As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A single ToolTip component serves every control whose tooltip text is set through it.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblException As System.Windows.Forms.Label
    Friend WithEvents mnuChangeStudNames As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPCName As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUserName As System.Windows.Forms.MenuItem
    Friend WithEvents mnuIPAddress As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLDAPUserName As System.Windows.Forms.MenuItem
    Friend WithEvents lnkCorridor As System.Windows.Forms.LinkLabel
    Friend WithEvents mnuSystemTest As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAskFromStudent As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAskName As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAskPosition As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAskNameAndPos As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDisableAudio As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLine As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLineFile As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDisableMixer As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCheckStudSW As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExamWizard As System.Windows.Forms.MenuItem
    Friend WithEvents mnuContactSupport As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSendAndRun As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReadFromClassfile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSTMStatus As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTestEnCulture As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRippingTool As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
#End Region

End Class
