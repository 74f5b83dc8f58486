' Declares the controls and working state of a Windows Forms preferences dialog. Panels group
' check boxes, radio buttons, track bars, combo boxes, labels and link labels, alongside a context
' menu of sort-order items, a folder browser dialog and a tool tip. Most controls are declared
' WithEvents, so handlers elsewhere in the partial class can attach through Handles clauses. The
' private fields hold load and input flags, the original language index and classroom directory,
' counters, and references to an external process and a thread.
Partial Public Class frmPreferencies
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Stays Nothing until something assigns it, so any code that disposes it has to test for
    ''' Nothing first or it throws NullReferenceException.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets a method in this class subscribe with a Handles clause; reassigning the
    ''' field moves those subscriptions to the new control automatically.
    ''' </summary>
    Friend WithEvents pnlTutor As System.Windows.Forms.Panel
    Friend WithEvents pnlLogin As System.Windows.Forms.Panel
    Friend WithEvents chkLoginRequest As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' One ToolTip component can supply hover text to many controls through SetToolTip, so a single
    ''' instance serves the whole dialog.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' A FolderBrowserDialog returns a folder path in SelectedPath, not a file name, whatever the
    ''' field is called.
    ''' </summary>
    Friend WithEvents dlgClassFile As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents pnlSettings As System.Windows.Forms.Panel
    Friend WithEvents pnlWlan As System.Windows.Forms.Panel
    Friend WithEvents pnlTTS As System.Windows.Forms.Panel
    Friend WithEvents lblVoices As System.Windows.Forms.Label
    Friend WithEvents cboVoices As System.Windows.Forms.ComboBox
    Friend WithEvents lblPlaybackRate As System.Windows.Forms.Label
    ''' <summary>
    ''' A TrackBar's Value is always clamped between its Minimum and Maximum, so code reading it
    ''' never sees a value outside that range.
    ''' </summary>
    Friend WithEvents tbPlaybackRate As System.Windows.Forms.TrackBar
    Friend WithEvents chkTTSBookmarks As System.Windows.Forms.CheckBox
    Friend WithEvents chkTTSSubtitles As System.Windows.Forms.CheckBox
    Friend WithEvents chkTTSBeep As System.Windows.Forms.CheckBox
    Friend WithEvents chkTTSSilence As System.Windows.Forms.CheckBox
    Friend WithEvents tbSilenceRatio As System.Windows.Forms.TrackBar
    Friend WithEvents lblWlan As System.Windows.Forms.Label
    Friend WithEvents lblTTS As System.Windows.Forms.Label
    Friend WithEvents chkDisableScreenTransfer As System.Windows.Forms.CheckBox
    Friend WithEvents pnlThumbNail As System.Windows.Forms.Panel
    Friend WithEvents lblThumbNail As System.Windows.Forms.Label
    ''' <summary>
    ''' Link labels here act as buttons: clicking raises LinkClicked, which handlers can bind
    ''' through WithEvents.
    ''' </summary>
    Friend WithEvents lnkThumbNailInterval As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkSnapshotInterval As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlAutoscan As System.Windows.Forms.Panel
    Friend WithEvents lblAutoScan As System.Windows.Forms.Label
    Friend WithEvents lnkAutoscanScanOrder As System.Windows.Forms.LinkLabel
    ''' <summary>
    ''' ContextMenu and MenuItem are the older menu classes; a MenuItem raises Click, and its
    ''' Checked property can mark the current choice.
    ''' </summary>
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuPosition As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPositionAsc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPositionDesc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuName As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNameAsc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNameDesc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLocation As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFrontToBack As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFrontToBackLeftToRight As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFrontToBackRightToLeft As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBackToFrntLeftToRight As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBackToFrntRightToLeft As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBackToFront As System.Windows.Forms.MenuItem
    Friend WithEvents lnkAutoscanPeriod As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlFolders As System.Windows.Forms.Panel
    Friend WithEvents lblFolders As System.Windows.Forms.Label
    Friend WithEvents pnlAudio As System.Windows.Forms.Panel
    ''' <summary>
    ''' Declared without WithEvents, so this control and the panel below cannot be named in Handles
    ''' clauses; any event wiring for them needs AddHandler.
    ''' </summary>
    Friend lblMonitorLine As System.Windows.Forms.Label
    Friend pnlMonitorLine As System.Windows.Forms.Panel
    Friend WithEvents lblInternet As System.Windows.Forms.Label
    Friend WithEvents chkDisableAudios As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' If the rbStudName buttons sit inside this group box, Windows Forms lets only one of them be
    ''' checked at a time, because AutoCheck radio buttons are exclusive within their container.
    ''' </summary>
    Friend WithEvents gbStudName As System.Windows.Forms.GroupBox
    Friend WithEvents rbStudNameUser As System.Windows.Forms.RadioButton
    Friend WithEvents rbStudNameIP As System.Windows.Forms.RadioButton
    Friend WithEvents rbStudNamePC As System.Windows.Forms.RadioButton
    Friend WithEvents rbStudnameExisting As System.Windows.Forms.RadioButton
    Friend WithEvents rbStudNameAsk As System.Windows.Forms.RadioButton
    Friend WithEvents rbStudNameLDAP As System.Windows.Forms.RadioButton
    Friend WithEvents chkMediaFileTransferMode As System.Windows.Forms.CheckBox
    Friend WithEvents chkInternet As System.Windows.Forms.CheckBox
    Friend WithEvents pnlScreenTransfer As System.Windows.Forms.Panel
    Friend WithEvents chkStayOnTop As System.Windows.Forms.CheckBox
    Friend WithEvents chkFullScreen As System.Windows.Forms.CheckBox
    Friend WithEvents lblScreenTransfer As System.Windows.Forms.Label
    Friend WithEvents chkOnTheAir As System.Windows.Forms.CheckBox
    Friend WithEvents lnkInternetBrowserEdit As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlSystem As System.Windows.Forms.Panel
    Friend WithEvents pnlLogs As System.Windows.Forms.Panel
    Friend WithEvents lblLogsCaption As System.Windows.Forms.Label
    ''' <summary>
    ''' These two buttons are exclusive only if they share the same parent container.
    ''' </summary>
    Friend WithEvents rbLogsStandard As System.Windows.Forms.RadioButton
    Friend WithEvents rbLogsExtended As System.Windows.Forms.RadioButton
    Friend WithEvents lnkLogsOpen As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkLogsCompress As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkLogsTutor As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkStreamCompnentMissing As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkTutorFileException As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkApplicationException As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkClassFileException As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlTutorSettings As System.Windows.Forms.Panel
    Friend WithEvents lblTutorFolders As System.Windows.Forms.Label
    Friend WithEvents lnkClassDirEdit As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkClassDir As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlTutorInfo As System.Windows.Forms.Panel
    Friend WithEvents lblTutorName As System.Windows.Forms.Label
    Friend WithEvents lblTutorInfo As System.Windows.Forms.Label
    Friend WithEvents lnkTutorNameEdit As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlTutorLanguage As System.Windows.Forms.Panel
    Friend WithEvents chkListLanguage As System.Windows.Forms.CheckBox
    Friend WithEvents cboLanguages As System.Windows.Forms.ComboBox
    Friend WithEvents lblTutorLanguage As System.Windows.Forms.Label
    Friend WithEvents lnkMediaFileDirEdit As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkMediaFileDir As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkStudCollPath As System.Windows.Forms.LinkLabel

#End Region

#Region " Constants "
    ''' <summary>
    ''' Const values are fixed at compile time and copied into each place that uses them, so
    ''' changing one requires a rebuild.
    ''' </summary>
    Private Const GAP_X As Integer = 20
    Private Const GAP_Y As Integer = 10
    Private Const INDENT As Integer = 26
#End Region

#Region " Fields "
    ''' <summary>
    ''' Boolean fields start as False, so until code sets them the form counts as not loaded, the
    ''' input control as closed and opening as not denied.
    ''' </summary>
    Private m_bFormLoaded As Boolean ' Indicates whether form preferences have been loaded
    Private m_bInputCtrlOpen As Boolean ' Indicates whether the input control is opened or closed
    Private m_bOpenDenied As Boolean ' Is true when open a preference is denied. Else false
    ''' <summary>
    ''' Starts at 0, which is itself a valid list index, so code cannot tell "not yet recorded" from
    ''' "first entry" by this value alone.
    ''' </summary>
    Private m_iOrgLangIndex As Integer ' Contains the orginal set language index
    ''' <summary>
    ''' Nothing until assigned; calling a String method on it before then throws
    ''' NullReferenceException.
    ''' </summary>
    Private m_sOrgClassDir As String ' Contains the original classroom directory
    Private m_sZipFileFullname As String ' Contains the fullname of the selected zip file
    Private m_iAutoScanOrder As Integer ' Contains the current actual autoscan order
    Private m_iAutoscanInterval As Integer ' Contains the current actual autoscan interval
    ''' <summary>
    ''' Starts at 0, which lies outside every 1 to 16 offset range described below, until a value is
    ''' assigned.
    ''' </summary>
    Private m_iMonitorInputLine As Integer
    ' Contains the offset in the data for scanning the input line 1-4 is left audio left valume,
    ' 5-8 is left audio right volumne, 9-12 right audio left, 13-16 right audio right
    Private m_iLicenseQueryCount As Integer ' Keeps track of the number of times the license was successfully requested
    ''' <summary>
    ''' Both counters start at 0; with Visual Basic's default overflow checking, incrementing past
    ''' 2,147,483,647 throws OverflowException instead of wrapping.
    ''' </summary>
    Private m_iLicenseAcceptedCount As Integer ' Keeps track of the number of times the license was successfully accepted by us
    ''' <summary>
    ''' Starts at 0 until a value is stored.
    ''' </summary>
    Private m_iThumbSize As Integer ' Contains the last thumbnail poisition
#End Region

    ''' <summary>
    ''' Holds a started external process so later code can test HasExited or end it; Nothing when no
    ''' process has been assigned.
    ''' </summary>
    Private m_oSetClassroomProcess As System.Diagnostics.Process
    ''' <summary>
    ''' A Thread object is Nothing until created; once started, a thread whose IsBackground is left
    ''' False keeps the application alive after the form closes.
    ''' </summary>
    Private threadSetClassroomWatchDog As System.Threading.Thread
End Class
