Imports System.IO
Imports Tutor
Imports GUIMsg
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports RoundTable
Imports GUICommon
Imports System.Threading
Imports CmdButton

Partial Public Class frmSessionFiles
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Field initializers, including the New CmdButton and ListView instances below, run before
    ''' this call, so they already exist when InitializeComponent builds the designer controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Release the designer components only on an explicit Dispose; during finalization the
        ' other managed objects may already have been collected.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs on both paths so the base form always frees its window handle and child controls.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlSesFiles As System.Windows.Forms.Panel
    Friend WithEvents pnlTutorFiles As System.Windows.Forms.Panel
    Friend WithEvents lblTutorfiles As System.Windows.Forms.Label
    Friend WithEvents lblSessionfiles As System.Windows.Forms.Label
    Friend WithEvents pnlWait As System.Windows.Forms.Panel
    Friend WithEvents lblWait As System.Windows.Forms.Label
    Friend WithEvents ttip As System.Windows.Forms.ToolTip
    Friend WithEvents lnkWaitCancel As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlPlayerGUI As System.Windows.Forms.Panel
    Friend WithEvents lblPlayerGUI As System.Windows.Forms.Label
    Friend WithEvents lnkClose As System.Windows.Forms.LinkLabel
    ''' <summary>
    ''' Windows.Forms timers tick on the UI thread, so their handlers may touch controls directly,
    ''' but a long handler blocks repainting.
    ''' </summary>
    Friend WithEvents tmrStatus As System.Windows.Forms.Timer
    Friend WithEvents tmrTutorFilesUpdate As System.Windows.Forms.Timer
    Friend WithEvents cmnuFileOperations As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuPreview As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCreateFolder As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCopyTo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCopyToClipboard As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPasteClipboard As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSep2 As System.Windows.Forms.MenuItem
    Friend WithEvents pnlCommonControls As System.Windows.Forms.Panel
    Friend WithEvents cmnuSettings As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuSesFilesFolder As System.Windows.Forms.MenuItem

#Region "Variable Declarations"

    'This variable is used to disable drawing and processing activity during repaint/resize events
    Dim m_bClosing As Boolean                       'User is closing this file
    Dim m_bFormLoaded As Boolean                    'Indicates form has completed loading. Is used to prevent repaint/resize until form is fully drawn
    Dim m_bSessionFoldersShared As Boolean          'Used in checking session files folders permissions
    Dim m_bCreatingFolder As Boolean
    Dim m_bRenaming As Boolean
    Dim m_bPlayerCommandSent As Boolean             'Keeps track of player play/stop "toggle" - Windows media player is buggy (!)
    Dim m_bSplitterMoving As Boolean
    Dim m_iFileLaunchMode As Integer                'Keeps track of whether to copy, copy/launch, launch file locally, launch files remotely
    Dim m_iSplitterPosY As Integer
    Dim m_iSesFilesHeight As Integer = 250          'default location of splitter between ses and tutor files
    Dim m_oModel As clsAppModel                     'Keeps track of app environment (button positions, student files, tutor files, launchfiles, etc...
    Dim m_sSelectedSesID As String                  'Currently selected session # (Set to 1000 for tutor)
    Dim m_sSelectedTargetText As String = ""        'The currently selected buttons target text
    Dim m_sSelectedSourceText As String = ""        'The currently selected buttons source text
    Dim m_sSelectedSesFilelistID As String = "0"    'The currently selected buttons filelist ID (Combo box)
    Dim m_sSelectedSesLabel As String = "A"
    Dim m_sSelectedMouseUpFilelistID As String      'The currently selected buttons context menu Filelist ID (context menu)
    Dim m_sNewSubFolderName As String               'Used to refresh (create) subfolders in session files list
    Dim m_sFolderCreateResultText As String = ""    'Keeps track of status when creating folders
    Dim m_sFileToLaunch As String = ""              'Filename to be launched (after the form has loaded)
    Dim m_oKeyCode As Keys                          'used to trap form shortcut keys
    ''' <summary>
    ''' Work on this thread runs off the UI thread, so it must use Invoke or BeginInvoke to update
    ''' lblStatus, pnlWait or the lists.
    ''' </summary>
    Private threadCopyFile As System.Threading.Thread   'Thread to monitor file copy
    Private m_oFileCopyInfo As clsFileCopyInfo      'Filelist object containing multiple filecopy objects
    ''' <summary>
    ''' Created with the form, but its events arrive on a thread-pool thread unless
    ''' SynchronizingObject is set, so handlers must marshal to the UI thread before touching
    ''' controls.
    ''' </summary>
    Private watcher As New FileSystemWatcher        'Filesystemwatcher to monitor file system changes on the tutor files directory
#End Region

#Region "Tutor Designer Variable Declarations"

    ''' <summary>
    ''' Declared without WithEvents, so its events can only be wired with AddHandler, not with a
    ''' Handles clause.
    ''' </summary>
    Dim btnSes As New CmdButton.CmdButton
    Private WithEvents btnAll As New CmdButton.CmdButton
    Private WithEvents btnCopytoSes As New CmdButton.CmdButton
    Private WithEvents btnCopytoTutor As New CmdButton.CmdButton
    Private WithEvents btnAddFile As New CmdButton.CmdButton
    Private WithEvents btnRemoveFile As New CmdButton.CmdButton
    Private WithEvents btnLaunch As New CmdButton.CmdButton
    Private WithEvents btnCopyLaunch As New CmdButton.CmdButton
    Private WithEvents btnLaunchFrom As New CmdButton.CmdButton
    Private WithEvents btnPreview As New CmdButton.CmdButton
    Private WithEvents btnCloseFile As New CmdButton.CmdButton
    Private WithEvents btnCloseAllFiles As New CmdButton.CmdButton
    Private WithEvents btnCreateDir As New CmdButton.CmdButton
    Private WithEvents btnDirUp As New CmdButton.CmdButton
    Private WithEvents btnClose As New CmdButton.CmdButton
    Private WithEvents btnMenu As New CmdButton.CmdButton
    Private WithEvents btnHandout As New CmdButton.CmdButton
    Private WithEvents btnAnywhere As New CmdButton.CmdButton
    ''' <summary>
    ''' Not WithEvents either, so the same AddHandler rule applies to this list.
    ''' </summary>
    Private lstSesFiles As New System.Windows.Forms.ListView
    Private WithEvents lstTutorFiles As New System.Windows.Forms.ListView
    Dim xoffset As Integer = 10
    Dim yoffset As Integer = 10
    ''' <summary>
    ''' Non-generic SortedList: all keys in one list must be comparable with each other, and adding
    ''' an existing key throws ArgumentException.
    ''' </summary>
    Dim m_colButtons As New SortedList
    Dim m_colFileLists As New SortedList
    Dim m_colDefaultFolders As New SortedList
    Dim m_colFileWatchers As New SortedList
    Dim m_colCopyFiles As New SortedList
    Dim m_colCopyingFiles As New SortedList

    Dim m_oCurrentAudioFile As FileInfo
    Dim m_oFile As FileInfo
    Dim m_oDir As DirectoryInfo
    Dim m_oCurrentTutorDirectory As DirectoryInfo

    ''' <summary>
    ''' Windows network management status codes built on NERR_BASE 2100, for example 2118 is 2100 +
    ''' 18.
    ''' </summary>
    Const NERR_UnknownDevDir As Integer = 2116
    Const NERR_RedirectedPath As Integer = 2117
    Const NERR_DuplicateShare As Integer = 2118

    ''' <summary>
    ''' Starts as Nothing, so check it before enumerating.
    ''' </summary>
    Dim files As List(Of FileInfo) = Nothing
    Dim fileCount As Integer
    ''' <summary>
    ''' Private, so no outside code can lock on the same object.
    ''' </summary>
    Dim myLock As New Object

#End Region

End Class
