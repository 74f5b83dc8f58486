' Declares the controls and the test state of a Windows Forms form used to run repeating system
' tests. Labels, check boxes, interval text boxes and timers are laid out on tab pages for an
' activity test, an audio test, a per-student audio test, a thumbnail test, a response test and a
' monitor-view test. There are also labels for thread counts and a process ID. The fields after
' the controls hold one loop counter per test, the current students, a file name, state values and
' start times shared between the tests' handlers.
Imports BrandPridelio
Imports GUICommon.FileRedirector
Imports GUICommon
Imports GUICommon.Enums

Partial Public Class frmSystemTest
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods of this class attach to each control's events through Handles
    ''' clauses. Assigning a new control to one of these fields moves those handlers to that new
    ''' control.
    ''' </summary>
    Friend WithEvents lblSession As System.Windows.Forms.Label
    ''' <summary>
    ''' System.Windows.Forms.Timer raises Tick on the form's UI thread, so a Tick handler can update
    ''' these labels and check boxes directly. Its Interval is an Integer number of milliseconds, so
    ''' text from an interval box has to be converted to a number before it can be assigned.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents rtxtStuds As System.Windows.Forms.RichTextBox
    Friend WithEvents lblStudCount As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tmrAudiotest As System.Windows.Forms.Timer
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents gbActivityTest As System.Windows.Forms.GroupBox
    Friend WithEvents lblSesState As System.Windows.Forms.Label
    Friend WithEvents chkStart As System.Windows.Forms.CheckBox
    Friend WithEvents txtInterval As System.Windows.Forms.TextBox
    Friend WithEvents lblCurLoop As System.Windows.Forms.Label
    Friend WithEvents lblMediaSource As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkRecProgTrack As System.Windows.Forms.CheckBox
    Friend WithEvents lblActivity As System.Windows.Forms.Label
    Friend WithEvents chkStudTrack As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblAuditestStatus As System.Windows.Forms.Label
    Friend WithEvents chkAudiotestStart As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtAudiotestInterval As System.Windows.Forms.TextBox
    Friend WithEvents lblAuditestCounter As System.Windows.Forms.Label
    Friend WithEvents chkStudMonitor As System.Windows.Forms.CheckBox
    Friend WithEvents chkSessionCall As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllCall As System.Windows.Forms.CheckBox
    Friend WithEvents tmrStudAudioTest As System.Windows.Forms.Timer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkThumbnail As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tmrThumbnailTest As System.Windows.Forms.Timer
    Friend WithEvents txtThumbnailInterval As System.Windows.Forms.TextBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkResponseTest As System.Windows.Forms.CheckBox
    Friend WithEvents txtRespnseInterval As System.Windows.Forms.TextBox
    Friend WithEvents txtResponse As System.Windows.Forms.TextBox
    Friend WithEvents tmrResponseTest As System.Windows.Forms.Timer
    Friend WithEvents chkPlayerResponse As System.Windows.Forms.CheckBox
    Friend WithEvents chkPropertyResponse As System.Windows.Forms.CheckBox
    Friend WithEvents btnTestResponse As System.Windows.Forms.Button
    Friend WithEvents lblTestFile As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents txtThumbNail As System.Windows.Forms.TextBox
    Friend WithEvents lblThumbNailStatus As System.Windows.Forms.Label
    Friend WithEvents btnThumbtest As System.Windows.Forms.Button
    Friend WithEvents lblResponseStarttime As System.Windows.Forms.Label
    Friend WithEvents lblThumbStarttime As System.Windows.Forms.Label
    Friend WithEvents lblActivityStarttime As System.Windows.Forms.Label
    Friend WithEvents lblAudioStarttime As System.Windows.Forms.Label
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents btnUserInfo As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents lnkSnapshotInterval As System.Windows.Forms.LinkLabel
    Friend WithEvents lblMonitorTestStarttime As System.Windows.Forms.Label
    Friend WithEvents lblMonitorViewTestStatus As System.Windows.Forms.Label
    ''' <summary>
    ''' Three thread-count labels (start, current, difference) and the process ID label only display
    ''' text.
    ''' </summary>
    Friend WithEvents lblThreadsDiff As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents lblThreadsCur As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents lblThreadsStart As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents lblPID As System.Windows.Forms.Label
    Friend WithEvents rbMP3 As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Holds Nothing until assigned, like the other reference-type fields below. Reading a member
    ''' through it before then throws a NullReferenceException.
    ''' </summary>
    Private TestSession As clsSession

    ''' <summary>
    ''' Integer fields start at 0 and the Boolean at False when the form is created, so every
    ''' counter begins at zero without an initialiser.
    ''' </summary>
    Private m_iAudioLoop As Integer
    Private m_iActivityLoop As Integer
    Private m_iResponseLoop As Integer
    Private m_iThumbLoop As Integer
    Private m_iMonitorViewTestLoop As Integer
    Private m_bGroupAudio As Boolean
    Private m_iWebLoop As Integer

    ''' <summary>
    ''' As an enum field it starts at whichever TutorCommon.UserSortMode value is 0.
    ''' </summary>
    Private m_iAutoScanOrder As TutorCommon.UserSortMode

    Private m_oCurStud As clsUser
    Private m_oMonitorViewStud As clsUser
    ''' <summary>
    ''' This String has no initialiser, so it is Nothing until assigned, unlike the start and time
    ''' strings further down, which have initialisers.
    ''' </summary>
    Private m_sFileFullname As String

    ''' <summary>
    ''' Enum fields default to the underlying value 0, whether or not that value names a member of
    ''' the enum.
    ''' </summary>
    Private AudioTestState As AudioTestStates
    Private StudAudioTestState As StudAudioTestStates
    Private m_lThumbNailStartTime As Long

    ''' <summary>When each test was started (text shown and logged, and ticks) and how long it ran.</summary>
    Private m_sActivityTestStarted As String = ""
    ''' <summary>
    ''' Long fields start at 0, so a zero here looks the same as a start time that was never
    ''' recorded.
    ''' </summary>
    Private l_lActivityTestStart As Long
    Private m_sActivityTestTime As String = ""
    Private m_sAudioTestStarted As String = ""
    Private l_lAudioTestStart As Long
    Private m_sAudioTestTime As String = ""
    ''' <summary>
    ''' Unlike the activity and audio tests, the thumbnail test keeps only a start text in this
    ''' group, with no tick count or elapsed-time string beside it.
    ''' </summary>
    Private m_sThumbTestStarted As String = ""
    ''' <summary>The index, in scan order, of the student whose audio is tested next.</summary>
    Private m_iStudentAudioTestLoop As Integer
End Class
