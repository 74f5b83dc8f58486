Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Management
Imports Pridelio.File.ClassFile
Imports Pridelio.File.TutorFile
Imports Pridelio
Imports Pridelio.TutorCommon
Imports Tutor400.MessageResourceProvider

Imports System.Collections.Generic
Imports System.IO

''' <summary>
''' Members of a Module are shared, so these fields work as process-wide globals reachable from
''' every form and class without qualification. Main assigns them, and they are read on the UI
''' thread as well as on the splash and watchdog threads.
''' </summary>
Module modMain

    '''<summary>
    ''' Singletons
    '''</summary>
    Public LOCAL As clsLocalization
    Public AUDIOSOURCES As clsAudioSources
    Public ACTIVITIES As clsActivities
    Public BRAND As BrandPridelio.BrandCommon
    Public APPVIEW As frmAppView
    Public APPMODEL As clsAppModel
    Public APPLOG As clsAppLogWrapper
    ''' <summary>
    ''' Checked for Nothing in ShowExceptionLog before its current log file is opened.
    ''' </summary>
    Private EXCLOG As clsAppLogWrapper
    Public MySTM As clsSTMController
    ''' <summary>
    ''' WithEvents lets the Handles clauses of m_fWait_Closed and m_fWait_FormClosing attach to
    ''' whatever form is stored here. One instance is reused by every ShowWaitMessage call until
    ''' CloseWaitMessage disposes it and sets the field back to Nothing.
    ''' </summary>
    Private WithEvents m_fWait As frmWaitMessage

    Public MYWORKSTATION As clsUser
    Public RegLOCALMACHINE As clsRegLocalMachine
    Public RegCURRENTUSER As clsRegCurrentUser
    Public APPSETTINGS As clsAppSettings

    Private threadSplashScreen As Threading.Thread
    Private threadWatchDog As Threading.Thread

    ''' <summary>
    ''' Holds the external wait-screen process started last: either the startup splash from
    ''' ShowWaitScreen or the exit watchdog from ExecuteProcessWatchDog. CloseWaitScreen and
    ''' CloseProcessWatchDog both kill whatever process this field refers to at that moment.
    ''' </summary>
    Private m_oWaitProcess As Process
    ''' <summary>
    ''' Set in Main before the splash thread starts, because ShowWaitScreen reads it on that thread
    ''' to build its ShowText argument.
    ''' </summary>
    Private m_sLoadingText As String

    Private Const WM_MY_REMOTEEXIT As Integer = &H404 ' WM_USER + 4

    ''' <summary>
    ''' Raised from m_fWait_Closed with the closing form as sender and Nothing as the event
    ''' arguments.
    ''' </summary>
    Public Event OnWaitMessageClosed As FormClosedEventHandler
    ''' <summary>
    ''' Assigned to MYWORKSTATION.ID in Main once the mandatory registry checks have passed.
    ''' </summary>
    Public MYWORKSTATION_ID As Integer = 10000
    ''' <summary>
    ''' Name of the subfolder that CreateSessionFileFolders creates under the chosen root before the
    ''' per-session folders.
    ''' </summary>
    Friend TEXT_TUTOR_FOLDER As String = "TUTOR"

    '''<summary>
    ''' Removes the .mff file association
    ''' of the current user.
    '''</summary>
    Private Sub SetMFFAssociation()

        ' If the Classes key cannot be opened, regKey is Nothing and each DeleteSubKey call below
        ' throws inside its Try, so the method does nothing. RegistryKey.DeleteSubKey also throws
        ' when the key is missing or still has subkeys. The empty Catch blocks swallow every such
        ' case, so a start that finds nothing to remove goes on silently.
        Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\Classes", True)
        Try
            regKey.DeleteSubKey(".mff")
        Catch
        End Try
        Try
            ' Removes only the command key and leaves its shell and open parents in place. It runs
            ' whether or not removing the extension key above succeeded.
            regKey.DeleteSubKey("Mff\\shell\\open\\command")
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' STAThread is needed for the Windows Forms dialogs and for the WebBrowser control created in
    ''' LogEnvironmentData. Each Exit Sub below ends startup quietly after its dialog, while the End
    ''' statement in the second-instance branch stops the process at once.
    ''' </summary>
    <STAThread()>
    Public Sub Main()

        '''<summary>
        ''' Enable Windows visual styles
        '''</summary>
        System.Windows.Forms.Application.EnableVisualStyles()
        System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(False)

        ' On a demo installation the student processes are handled before anything else is set up.
        ' LaunchDemoStudents kills the running processes named Student and starts four new ones on
        ' a separate thread, so Main goes on without waiting for them.
        If IsDemoInstallation() Then
            LaunchDemoStudents(4)
        End If

        ' BRAND is chosen from the registry before any dialog appears, since every message box
        ' below takes its caption from BRAND.THISAPPLICATION_NAME.
        BRAND = GetBrand()
        APPLOG = New clsAppLogWrapper("Tutor")

        LOCAL = New clsLocalization
        AUDIOSOURCES = New clsAudioSources
        ACTIVITIES = New clsActivities
        APPMODEL = New clsAppModel
        APPVIEW = New frmAppView
        MySTM = New clsSTMController

        MYWORKSTATION = New clsUser
        RegLOCALMACHINE = New clsRegLocalMachine
        RegCURRENTUSER = New clsRegCurrentUser
        APPSETTINGS = New clsAppSettings

        Dim oProc As Process = Process.GetCurrentProcess()

        '''<summary>
        ''' Set processor affinity
        ''' On older computers affinity should be set to 1
        '''</summary>
        Dim iAffinity As Integer = -1
        ' Receives one of three log texts after the affinity attempt; it is written into the
        ' startup log header further down.
        Dim sProcAffinity As String

        System.Windows.Forms.Application.DoEvents()

        ' A password cached in the local-machine registry gates startup. When one is present the
        ' user must pass frmPassword, and Cancel ends Main before the affinity, single-instance
        ' and settings checks run. With no cached password the dialog is skipped.
        Dim sCachePassword As String = RegLOCALMACHINE.Password
        If Not sCachePassword Is Nothing Then
            Dim fPwd As New frmPassword
            fPwd.Password = sCachePassword
            fPwd.ShowDialog()
            If fPwd.DialogResult = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            fPwd.Dispose()
            fPwd = Nothing
        End If

        ' SetProcessorAffinity writes the registry value into iAffinity through its ByRef
        ' parameter before it decides. The branches then pick the log text from the return value
        ' and from that value. Example: a registry value of 0 returns False and logs the
        ' discarded-value text ending in 0, while a returned value of -1 selects the exception
        ' text.
        If SetProcessorAffinity(oProc, iAffinity) = True Then
            sProcAffinity = "ProcessorAffinity  Set to value: " & iAffinity.ToString

        ElseIf iAffinity = -1 Then
            sProcAffinity = "ProcessorAffinity left to it's original value. Getting or Setting caused exception. "

        Else
            sProcAffinity = "ProcessorAffinity left to it's original value. Setting was discarded by unaccepted registry value: " & iAffinity.ToString
        End If

        '''<summary>
        ''' Launch Tutor UI
        '''</summary>
        If Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName).Length > 1 Then

            '''<summary>
            ''' A second instance of the application is being executed.
            ''' Try to send Windows message to the other process...
            '''</summary>
            If ActivatePrevInstance(System.Diagnostics.Process.GetCurrentProcess.ProcessName) = False Then
                ' ActivatePrevInstance found no process of this name with a main window, which the
                ' message treats as an instance in another user's session. Event ID 1 selects the
                ' matching text in WriteToWindowsEventLog. Whether or not a window was found, the
                ' End below terminates this second instance.
                WriteToWindowsEventLog(1)
                System.Windows.Forms.MessageBox.Show(String.Concat(
                    "Another instance of ",
                    System.Diagnostics.Process.GetCurrentProcess.ProcessName,
                    " is already running in another user's session on this computer. You cannot run two instances at a same time."
                ),
                BRAND.THISAPPLICATION_NAME,
                      MessageBoxButtons.OK, MessageBoxIcon.Exclamation,
                      MessageBoxDefaultButton.Button1,
                      LOCAL.MessageBoxOption)
            End If
            End
        End If

        ' Settings are initialized only after the single-instance check, so a second instance ends
        ' before touching them.
        APPSETTINGS.Initialize()

        APPSETTINGS.SingleRead = False

        ' Naming the thread labels it in debuggers and thread listings.
        System.Threading.Thread.CurrentThread.Name = "Tutor UI main thread"

        '''<summary>
        ''' Write to Trace
        '''</summary>
        Dim sAppVer As String = FileVersionInfo.GetVersionInfo(
        System.Reflection.Assembly.GetExecutingAssembly.Location).FileVersion

        ' The log header records the executable name, the installed and file versions, the brand
        ' and the affinity outcome. LogEnvironmentData then appends the environment details right
        ' after it.
        With APPLOG
            .TraceOutput = False
            .WriteLine()
            .WriteLine("//////////////////////////////////////")
            .WriteLine("////                              ////")
            .WriteLine("////         " & APPMODEL.EXEName & "            ////")
            .WriteLine("////                              ////")
            .WriteLine("//////////////////////////////////////")
            .WriteLine()
            .WriteLine("Version: " & RegLOCALMACHINE.InstallVersion & "   (" & sAppVer & ")")
            .WriteLine()
            .WriteLine()
            .WriteLine("Compiled version   Release")
            .WriteLine("Current brand      " & BRAND.CurrentBrand.BrandID.ToString)
            .WriteLine(sProcAffinity)

            ' The raw command line is logged before the quotes are removed. Stripping double
            ' quotes lets the select-tutor argument match whether or not it was quoted. IndexOf
            ' must return more than 0, so a match at the very first character does not count;
            ' Environment.CommandLine begins with the executable path.
            Dim sCmdLine As String = System.Environment.CommandLine
            APPLOG.WriteLine("Cmdline            " & sCmdLine)
            sCmdLine = sCmdLine.Replace(Chr(34).ToString, "")

            If sCmdLine.IndexOf(BRAND.CMDLINE_ARG_SELECT_TUTOR, StringComparison.OrdinalIgnoreCase) > 0 Then
                '''<summary>
                ''' For immediate Tutor file selection Dialog opening
                '''</summary>
                APPMODEL.SelectTutorAtStartup = True
            End If

            .WriteLine()
        End With

        LogEnvironmentData()

        '''<summary>
        ''' Verify language resources (dll-file)
        '''</summary>
        If LOCAL.Initialize() = False Then
            ' Missing language resources are not fatal: Yes continues with some texts possibly
            ' missing, and No ends startup.
            APPLOG.WriteLine(Logger.MessageLevel.LogError, "Language resource file(s) are missing")
            If System.Windows.Forms.MessageBox.Show(
            "Language resource file(s) cannot be found. You may continue, but some of the application texts may be missing." & vbCrLf & vbCrLf & "Do you want to continue?",
            BRAND.THISAPPLICATION_NAME,
            MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation,
            MessageBoxDefaultButton.Button1,
            LOCAL.MessageBoxOption) = Windows.Forms.DialogResult.No Then
                Exit Sub
            End If
            APPLOG.WriteLine(" Continuing without language resources")
        End If

        '''<summary>
        ''' Verify common application settings folder
        ''' Make sure the folder exists and current user has
        ''' Write access to the folder
        '''</summary>
        If APPSETTINGS.VerifySettingsFolder Then
            ' IsSettingsFolderWritable fills bHasAccess and sErrorText through its ByRef
            ' parameters. AndAlso skips the writability test when a settings file already exists.
            ' bHasAccess True leads to the privileges message, and False leads to the exception
            ' message that includes sErrorText; both end startup.
            Dim bHasAccess As Boolean
            Dim sErrorText As String = ""
            If Not APPSETTINGS.SettingsFileExists AndAlso Not APPSETTINGS.IsSettingsFolderWritable(bHasAccess, sErrorText) Then
                If bHasAccess Then
                    System.Windows.Forms.MessageBox.Show(String.Concat(
                    LOCAL.Text("CTF_DLG_APPDIR_ERR_1", "Current user does not have writing privileges to the application settings directory."),
                    " ",
                    LOCAL.Text("CTF_DLG_APPDIR_ERR_5", "Application can not be used, until sufficient privileges are granted to the current user."),
                    vbNewLine, vbNewLine,
                    LOCAL.Text("CTF_DLG_USER", "User:"), "  ",
                    Environment.UserName, vbNewLine,
                    LOCAL.Text("CTF_DLG_DIR", "Directory:"), "  ",
                    APPSETTINGS.Folder),
                    BRAND.THISAPPLICATION_NAME,
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation,
                    MessageBoxDefaultButton.Button1,
                    LOCAL.MessageBoxOption)
                    Exit Sub

                Else
                    System.Windows.Forms.MessageBox.Show(String.Concat(
                    LOCAL.Text("CTF_DLG_APPDIR_ERR_3", "Exception when writing to the application settings directory."),
                    " ",
                    LOCAL.Text("CTF_DLG_APPDIR_ERR_6", "Application can not be used, until the reason for the exception is resolved."),
                    vbNewLine, vbNewLine,
                    LOCAL.Text("CTF_DLG_USER", "User:"), "  ",
                    Environment.UserName, vbNewLine,
                    LOCAL.Text("CTF_DLG_DIR", "Directory:"), "  ",
                    APPSETTINGS.Folder, vbNewLine,
                    LOCAL.Text("CTF_DLG_EXCEPTION", "Exception:"), "  ",
                    sErrorText),
                    BRAND.THISAPPLICATION_NAME,
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation,
                    MessageBoxDefaultButton.Button1,
                    LOCAL.MessageBoxOption)
                    Exit Sub
                End If
            End If
        Else
            ' A False result from VerifySettingsFolder always ends startup with the privileges
            ' message, whatever caused the failure.
            System.Windows.Forms.MessageBox.Show(String.Concat(
                    LOCAL.Text("CTF_DLG_APPDIR_ERR_1", "Current user does not have writing privileges to the application settings directory."),
                    " ",
                    LOCAL.Text("CTF_DLG_APPDIR_ERR_5", "Application can not be used, until sufficient privileges are granted to the current user."),
                    vbNewLine, vbNewLine,
                    LOCAL.Text("CTF_DLG_USER", "User:"), "  ",
                    Environment.UserName, vbNewLine,
                    LOCAL.Text("CTF_DLG_DIR", "Directory:"), "  ",
                    APPSETTINGS.Folder),
                    BRAND.THISAPPLICATION_NAME,
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation,
                    MessageBoxDefaultButton.Button1,
                    LOCAL.MessageBoxOption)
            Exit Sub

        End If

        ' Audio sources and activities are initialized only once the settings folder checks above
        ' have passed.
        AUDIOSOURCES.Initialize()
        ACTIVITIES.Initialize()

        '''<summary>
        ''' Verify All Tutor settings. If settings file is missing or it can't
        ''' be read, clear it and use default values instead.
        '''</summary>
        If APPSETTINGS.VerifySettingsFile = False Then

            ' An unreadable or unacceptable settings file is cleared so that default values apply.
            ' Startup stops only when clearing it fails.
            APPLOG.WriteLine("Continuing with default application settings -> Clearing old settings file...")
            '''<summary>
            ''' If Exception occured when reading or the file does
            ''' not fulfill Tutor requirements, try to clear it.
            '''</summary>
            If APPSETTINGS.ClearSettingsFile = False Then
                APPLOG.WriteLine("Old Tutor.Settings file cannot be renamed/deleted -> Exiting...")
                MessageBox.Show(LOCAL.Text("APP_DLG_SETTINGSFILE_3", "Could not clear application settings file. Cannot continue."),
                BRAND.THISAPPLICATION_NAME,
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation,
                MessageBoxDefaultButton.Button1,
                LOCAL.MessageBoxOption)

                Exit Sub
            End If
            APPLOG.WriteLine("Continuing with default application settings")
        End If

        '''<summary>
        ''' Tutor Settings path is needed before
        ''' tutor.conf file can be read.
        '''</summary>
        Dim sConfPath As String
        ' Becomes True only when the configured path is empty or contains invalid path characters.
        ' The '%' case below exits instead of offering the default path.
        Dim bShowPathBrowser As Boolean

        '''<summary>
        ''' Verify TutorConfPath
        ''' Tutor.conf file path. If path is empty or
        ''' it does not exist, ask from user if we
        ''' should continue with default path
        '''</summary>
        sConfPath = APPSETTINGS.TutorConfPath

        ' The checks run in order and stop at the first match: an empty path skips the character
        ' check, and a path with invalid characters is not tested for a leading '%'. A value that
        ' still starts with '%' is taken as an environment variable that was not expanded, and
        ' startup ends without offering a default. Example: a configured value such as %X%\Conf
        ' ends startup here.
        If sConfPath.Length = 0 Then
            bShowPathBrowser = True

        ElseIf IsInvalidPathChars(sConfPath, False) Then
            bShowPathBrowser = True

        ElseIf sConfPath.StartsWith("%", StringComparison.OrdinalIgnoreCase) Then
            MessageBox.Show(
            LOCAL.Text("APP_DLG_ENVIRVAR_NOTSET", "Required environment variable is not set. Please restart the PC.") & vbNewLine & vbNewLine &
            LOCAL.Text("APP_DLG_ENVIRVARNAME", "Variable name:") & " " & sConfPath & vbNewLine & vbNewLine,
              BRAND.THISAPPLICATION_NAME,
            MessageBoxButtons.OK, MessageBoxIcon.Exclamation,
            MessageBoxDefaultButton.Button1,
            LOCAL.MessageBoxOption)
            Exit Sub
        End If
        If bShowPathBrowser Then
            APPLOG.WriteLine("TutorConfPath does not exist or it contains forbidden chars -> Info to user   " & "Path = " & sConfPath)
            If MessageBox.Show(
            LOCAL.Text("APP_DLG_CONFPATH_ERR_1", "Tutor configuration path has not been set or it has been changed to unusable.") & vbNewLine & vbNewLine &
            LOCAL.Text("APP_DLG_CONFPATH_ERR_2", "Path:") & " " & sConfPath & vbNewLine & vbNewLine &
            LOCAL.Text("APP_DLG_CONFPATH_ERR_3", "Do you want to continue with default path setting?"),
            BRAND.THISAPPLICATION_NAME,
            MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation,
            MessageBoxDefaultButton.Button1,
            LOCAL.MessageBoxOption) = System.Windows.Forms.DialogResult.No Then
                APPLOG.WriteLine("Exiting application...   ")
                Exit Sub

            Else
                '''<summary>
                ''' Set default path
                '''</summary>
                sConfPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) &
                            System.IO.Path.DirectorySeparatorChar &
                            BRAND.DEFAULT_TUTOR_CONFFILE_PATH

                ' The default is CommonApplicationData joined with
                ' BRAND.DEFAULT_TUTOR_CONFFILE_PATH. It goes only into APPMODEL.TutorConfPath
                ' below and is not written back to APPSETTINGS here.
                APPLOG.WriteLine("Continuing with default path = " & sConfPath)
                APPLOG.WriteLine()
            End If
        End If

        '''<summary>
        ''' Verify mandatory registry values from
        ''' CMCSettings \ Current User \ Software \ TutorCMC
        '''</summary>
        If VerifyMandatoryRegistrySettings() Then

            ' Everything from here to the end of Main runs only when
            ' VerifyMandatoryRegistrySettings returns True. On False that function has already
            ' offered the configuration dialog, and Main simply returns.
            MYWORKSTATION.ID = MYWORKSTATION_ID
            MYWORKSTATION.Name = LOCAL.Text("TEXT_TUTOR_LCASE", "Tutor")

            ' The loading text is resolved here on the UI thread and left in m_sLoadingText for
            ' the splash thread to read.
            m_sLoadingText = LOCAL.Text("INIT_LOADING", "Loading, please wait...")

            ' The splash thread only launches the external wait-screen executable and then ends.
            ' The screen itself lives in that separate process, which CloseWaitScreen can kill
            ' through m_oWaitProcess.
            threadSplashScreen = New System.Threading.Thread(AddressOf ShowWaitScreen)
            threadSplashScreen.Priority = Threading.ThreadPriority.Highest
            threadSplashScreen.Start()

            '''<summary>
            ''' Installation
            '''</summary>
            Dim sInstType As String = RegLOCALMACHINE.InstallationType.ToUpperInvariant()
            ' Read from the registry only so that it can be written to the settings log below; it
            ' is not stored on APPMODEL.
            Dim bUtilsFlag As Integer

            '''<summary>
            ''' Use values of registry to set application properties/Brand
            '''</summary>
            With APPMODEL

                '''<summary>
                ''' Application
                '''</summary>
                .ApplicationMode = RegLOCALMACHINE.ApplicationMode

                ' Skinny application mode or a demo installation forces remote audio. Every other
                ' case takes the audio mode from APPSETTINGS.
                If .ApplicationMode.Equals(BRAND.APPMODE_SKINNY) _
                Or .IsDemoInstallation Then
                    .AudioMode = BrandPridelio.TutorCommon.AudioModeType.Remote
                Else
                    .AudioMode = APPSETTINGS.AudioMode
                End If

                .AppType = ""
                ' A stored window state of 0 restores a normal window and any other value opens
                ' maximized. IIf returns Object, hence the CType back to FormWindowState.
                .WinState = CType(IIf(RegCURRENTUSER.AppWinState = 0, FormWindowState.Normal, FormWindowState.Maximized), FormWindowState)
                .Size = RegCURRENTUSER.AppSize
                .Location = RegCURRENTUSER.AppLocation

                .TutorLoginMode = APPSETTINGS.TutorLoginMode

                '''<summary>
                ''' Paths
                '''</summary>
                .TutorConfPath = sConfPath
                ' Both derived paths are built from TutorConfPath after the line above has set it,
                ' so these three assignments must stay in this order.
                .TemplateClassFileName = .TutorConfPath & System.IO.Path.DirectorySeparatorChar & BRAND.DEFAULT_CLASSFILE_TEMPLATE
                .ClassDirectoryForAnonymousTutor = .TutorConfPath & System.IO.Path.DirectorySeparatorChar & BRAND.ANONYMOUS_TUTOR_PATH

                .FileCollectType = APPSETTINGS.FileCollectType
                .FileLaunchMode = APPSETTINGS.FileLaunchMode
                .AlwaysShare = APPSETTINGS.AlwaysShare
                .FileCollectSeparateAsStereo = APPSETTINGS.FileCollectSeparateAsStereo

                '''<summary>
                ''' Features
                '''</summary>
                .ThumbNailMode = RegLOCALMACHINE.ThumbNailMode
                .ThumbNailInterval = APPSETTINGS.ThumbNailInterval
                .SnapShotInterval = APPSETTINGS.SnapShotInterval
                ' ScreenTransfer is a bit set. Screen transfer is enabled only when the Disabled
                ' bit is clear and this is not a demo installation. Example: with only the
                ' ShowInWindow bit set, transfer stays enabled but ScreenTransferFullScreen below
                ' becomes False.
                .ScreenTransferEnabled = (APPSETTINGS.ScreenTransfer And BrandPridelio.TutorCommon.ScreenTransferFlag.Disabled) = 0 And Not APPMODEL.IsDemoInstallation

                ' Windows versions with major number 6 or higher map to the Vista value, and all
                ' older ones map to XP.
                .OSVersion = CType(IIf(Environment.OSVersion.Version.Major >= 6, BrandPridelio.TutorCommon.WinOSVersion.Vista, BrandPridelio.TutorCommon.WinOSVersion.XP), BrandPridelio.TutorCommon.WinOSVersion)
                .StudentNameSelection = APPSETTINGS.StudentNameSelection
                .StudentIdentificationSelection = APPSETTINGS.StudentIdentificationSelection
                .StreamTutorMediaFile = APPSETTINGS.StreamTutorMediaFile
                .StreamCD = APPSETTINGS.StreamTutorCD
                .InternetBlockingEnabled = APPSETTINGS.BlockInternet
                .BlockOtherBrowsers = APPSETTINGS.BlockBrowsers

                '''<summary>
                ''' On the air screen transfer
                '''</summary>
                .ScreenTransferFullScreen = (APPSETTINGS.ScreenTransfer And BrandPridelio.TutorCommon.ScreenTransferFlag.ShowInWindow) = 0
                ' These flag tests, and the OnTheAirSizeSuppressed test below, read opposite to
                ' the flag names: a clear bit switches the feature on. A ScreenTransfer value of 0
                ' therefore gives full screen, stay on top and the expanded on-the-air size.
                .ScreenTransferStayOnTop = (APPSETTINGS.ScreenTransfer And BrandPridelio.TutorCommon.ScreenTransferFlag.OriginalTopOrder) = 0

                .TutorPlayerInstalled = RegLOCALMACHINE.IsTutorPlayerInstalled
                .TutorPlayer = APPSETTINGS.TutorPlayer
                .InternetBrowsers = APPSETTINGS.InternetBrowsers

                ' UtilsFlag is kept in a local and only logged further down.
                bUtilsFlag = RegLOCALMACHINE.UtilsFlag
                ' Only a registry value of exactly 1 enables the local streamer.
                .LocalStreamerEnabled = RegLOCALMACHINE.LocalStreamer.Equals(1)
                .ViewInfo = APPSETTINGS.ViewInfo

                ' ExamWizardInstalled is read through the class name, not through the
                ' RegLOCALMACHINE instance, so it is a shared member.
                .ExamWizardInstalled = clsRegLocalMachine.ExamWizardInstalled

                .OnTheAirSizeExpanded = (APPSETTINGS.ScreenTransfer And BrandPridelio.TutorCommon.ScreenTransferFlag.OnTheAirSizeSuppressed) = 0

                .ConnectionMode = APPSETTINGS.ConnectionMode
                .UseUnicast = APPSETTINGS.UseUnicast

                '''<summary>
                ''' Text-to-Speech
                '''</summary>
                .VersionText = RegLOCALMACHINE.InstallVersion

                .TTSPlaybackRate = APPSETTINGS.TTSPlaybackRate
                .TTSAutomaticBookmarks = APPSETTINGS.TTSAutomaticBookmarks
                .TTSAutomaticSubtitles = APPSETTINGS.TTSAutomaticSubtitles
                .TTSVoice = APPSETTINGS.TTSVoice
                .TTSExamplesFolder = RegLOCALMACHINE.TTSExamplesFolder
                .TTSBeep = APPSETTINGS.TTSAutomaticBeep
                .TTSSilence = APPSETTINGS.TTSAutomaticSilence
                .TTSSilenceFactor = APPSETTINGS.TTSAutomaticSilencePercentage

                .VADCustomSettingEnabled = APPSETTINGS.VADCustomSettingsEnabled
                .VADEnabled = APPSETTINGS.VADEnabled
                .VADSensitivity = APPSETTINGS.VADSensitivity

                ' sInstType was upper-cased when it was read, and each Case expression is
                ' upper-cased too, so the match ignores case. MultiPointEnabled and MultiStudent
                ' are never both True. Example: a registry value of MultiStudent sets MultiStudent
                ' True and MultiPointEnabled False, while an empty or unknown type clears both.
                Select Case sInstType
                    Case "multipoint".ToUpperInvariant()
                        .MultiPointEnabled = True
                        .MultiStudent = False

                    Case "multistudent".ToUpperInvariant()
                        .MultiStudent = True
                        .MultiPointEnabled = False

                    Case Else
                        .MultiPointEnabled = False
                        .MultiStudent = False

                End Select

            End With

            ' Logs only values already placed on APPMODEL, plus the local installation type and
            ' utils flag. Enum values wrapped in CInt are logged as their integer values.
            APPLOG.WriteLine()
            APPLOG.WriteLine("Application settings")
            APPLOG.WriteLine(" ApplicationLocation      " & APPMODEL.Location.ToString)
            APPLOG.WriteLine(" ApplicationMode          " & APPMODEL.ApplicationMode.ToString)
            APPLOG.WriteLine(" ApplicationSize          " & APPMODEL.Size.ToString)
            APPLOG.WriteLine(" AudioMode                " & CInt(APPMODEL.AudioMode).ToString)
            APPLOG.WriteLine(" FileCollectType          " & APPMODEL.FileCollectType.ToString)
            APPLOG.WriteLine(" FileLaunchMode           " & APPMODEL.FileLaunchMode.ToString)
            APPLOG.WriteLine(" InstallationType         " & sInstType)
            APPLOG.WriteLine(" InstallVersion           " & APPMODEL.VersionText)
            APPLOG.WriteLine(" InternetBlocking         " & APPMODEL.InternetBlockingEnabled.ToString)
            APPLOG.WriteLine(" InternetBrowsers         " & APPMODEL.InternetBrowsers)
            APPLOG.WriteLine(" MultipointEnabled        " & APPMODEL.MultiPointEnabled.ToString)
            APPLOG.WriteLine(" MultiStudent             " & APPMODEL.MultiStudent.ToString)
            APPLOG.WriteLine(" ScreenTransferEnabled    " & APPMODEL.ScreenTransferEnabled.ToString)
            APPLOG.WriteLine(" ScreenTransferFullScreen " & APPMODEL.ScreenTransferFullScreen.ToString)
            APPLOG.WriteLine(" ScreenTransferStayOnTop  " & APPMODEL.ScreenTransferStayOnTop.ToString)
            APPLOG.WriteLine(" SnapShotInterval         " & APPMODEL.SnapShotInterval.ToString)
            APPLOG.WriteLine(" StudentNameSelection     " & CInt(APPMODEL.StudentNameSelection).ToString)
            APPLOG.WriteLine(" StreamTutorMediaFile     " & APPMODEL.StreamTutorMediaFile.ToString)
            APPLOG.WriteLine(" StreamTutorCD            " & APPMODEL.StreamCD.ToString)
            APPLOG.WriteLine(" ThumbNailMode            " & APPMODEL.ThumbNailMode.ToString)
            APPLOG.WriteLine(" ThumbNailInterval        " & APPMODEL.ThumbNailInterval.ToString)

            APPLOG.WriteLine(" TutorConfPath            " & APPMODEL.TutorConfPath)
            APPLOG.WriteLine(" TutorLoginMode           " & APPMODEL.TutorLoginMode.ToString)
            APPLOG.WriteLine(" TutorPlayer              " & APPMODEL.TutorPlayer)
            APPLOG.WriteLine(" Utils                    " & bUtilsFlag.ToString)
            APPLOG.WriteLine(" ViewInfo                 " & CInt(APPMODEL.ViewInfo).ToString)
            APPLOG.WriteLine(" WinState                 " & CInt(APPMODEL.WinState).ToString)
            APPLOG.WriteLine()

            '''<summary>
            ''' Create anonymous Tutor's class file path
            '''</summary>
            CreateDirectory(APPMODEL.ClassDirectoryForAnonymousTutor, True)

            '''<summary>
            ''' Create Sessions
            '''</summary>
            CreateSessions()

            ' The .mff registry keys are removed on every start that gets this far.
            SetMFFAssociation()

            ' The anonymous tutor's class folder and the six default sessions are created above
            ' before the view is initialized. A CreateDirectory failure there shows a message but
            ' does not stop startup. Once InitializeAppView returns, the model and the log are
            ' disposed and Main ends, so anything that still needs APPMODEL or APPLOG must run
            ' before this point.
            APPMODEL.InitializeAppView()
            APPMODEL.Dispose()

            APPLOG.WriteLine("----   End of execution  ----")
            APPLOG.WriteLine()

            ' The closing marker lines are written before APPLOG is disposed; nothing in Main logs
            ' after this call.
            APPLOG.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Chooses the branding object from the InstalledProduct value under the Settings key of the
    ''' tutor registry root. Only the exact values SVA and FTE select their brand forms. A missing
    ''' key, a missing value (read as empty) or any other text falls back to frmBrand. This is an
    ''' exact, case-sensitive match, unlike the Contains checks in VerifyMandatoryRegistrySettings,
    ''' so a value such as SVA2 gets the default brand.
    ''' </summary>
    Private Function GetBrand() As BrandPridelio.BrandCommon

        Dim sInstProduct As String
        Dim rKeySetting As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(CMCCommon.CMCCommonDefs.GetTutorRegistryRoot() & "\Settings", False)
        If rKeySetting Is Nothing Then
            Return New BrandPridelio.frmBrand
        End If
        sInstProduct = CStr(rKeySetting.GetValue("InstalledProduct", ""))
        rKeySetting.Close()

        Select Case sInstProduct
            Case "SVA"
                Return New BrandPridelio.frmBrandSVA
            Case "FTE"
                Return New BrandPridelio.frmBrandFTE
            Case Else
                Return New BrandPridelio.frmBrand
        End Select

    End Function

    ''' <summary>
    ''' Makes sure sessions with IDs 0 through 5 exist in APPMODEL.Sessions, keyed by the ID string,
    ''' with labels taken from BRAND.SES_LABEL. Sessions already present under an ID are left
    ''' untouched, so a repeated call only fills gaps. The log line lists the labels of newly added
    ''' sessions, or no labels when none were missing.
    ''' </summary>
    Friend Sub CreateSessions()

        Dim oNewSession As clsSession
        Dim sSesNames As String = ""

        For i As Integer = 0 To 5
            If APPMODEL.Sessions.ContainsKey(i.ToString) = False Then
                oNewSession = New clsSession
                oNewSession.ID = i.ToString
                oNewSession.Label = BRAND.SES_LABEL(i)
                APPMODEL.Sessions.Add(oNewSession.ID.ToString, oNewSession)
                sSesNames &= oNewSession.Label & " "
                oNewSession = Nothing
            End If
        Next

        APPLOG.WriteLine("Created default sessions " & sSesNames)

    End Sub

    ''' <summary>
    ''' Creates the TUTOR folder and then one upper-cased folder per session label under sRootDir,
    ''' returning False at the first folder that cannot be created. Existing folders count as
    ''' success. CreateDirectory is called with bShowErrorMsg True, so each failure also shows a
    ''' message box. Example: root D:\Files with session labels A and b gives D:\Files\TUTOR,
    ''' D:\Files\A and D:\Files\B.
    ''' </summary>
    Public Function CreateSessionFileFolders(sRootDir As String) As Boolean

        Dim sNewDirectory As String
        Dim bDirCreated As Boolean = True
        Dim oSession As clsSession

        sNewDirectory = sRootDir & System.IO.Path.DirectorySeparatorChar & TEXT_TUTOR_FOLDER
        ' bDirCreated starts as True, so the And carries only this call's result. Inside the loop
        ' it keeps the first failure and stops there.
        bDirCreated = bDirCreated And CreateDirectory(sNewDirectory, True)

        If Not bDirCreated Then
            Return False
        End If

        For Each oSession In APPMODEL.Sessions.Values
            sNewDirectory = sRootDir & System.IO.Path.DirectorySeparatorChar & oSession.Label.ToUpperInvariant
            bDirCreated = bDirCreated And CreateDirectory(sNewDirectory, True)

            If Not bDirCreated Then
                Exit For
            End If
        Next

        Return bDirCreated

    End Function

    ''' <summary>
    ''' Asks for the folder that student files are collected into and returns it through
    ''' sDefaultPath. The return value is False only when the dialog is cancelled. When local paths
    ''' are accepted, any folder is taken and sUNCPath is set to Nothing. Otherwise
    ''' clsAppController.IsUNCPath must succeed and its network address is returned in sUNCPath. A
    ''' local folder brings up a message, and the dialog reopens at the rejected folder.
    ''' </summary>
    Public Function GetCollectionPath(ByRef sDefaultPath As String, bAcceptLocalPath As Boolean, ByRef sUNCPath As String) As Boolean

        Dim fPath As New FolderBrowserDialog
        ' Receives the network address that IsUNCPath returns through its ByRef parameter.
        Dim bNetAddress As String = ""
        Dim bPathOK As Boolean

        APPLOG.WriteLine("Selecting student files collection folder... ")
        While bPathOK = False
            fPath.SelectedPath = sDefaultPath
            fPath.Description = LOCAL.Text("FILECOL_DLG_SELECTFOLDER", "Select folder where student files will be saved")

            ' Cancel returns False at once. From the second round on, sDefaultPath already holds
            ' the folder rejected in the previous round.
            If fPath.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Return False
            End If

            sDefaultPath = fPath.SelectedPath

            If bAcceptLocalPath Then
                sUNCPath = Nothing
                Return True

            ElseIf clsAppController.IsUNCPath(fPath.SelectedPath, bNetAddress) Then
                sUNCPath = bNetAddress
                bPathOK = True

            Else
                APPLOG.WriteLine("Selected student files collection path is NOT accessible for student's -> Info to user")
                MessageBox.Show(
                        LOCAL.Text("FILECOL_DLG_NOACCESS_1", "Students has to have access to the folder where files will be collected.") & vbNewLine &
                        LOCAL.Text("FILECOL_DLG_NOACCESS_2", "Please select folder from shared network server or make sure that the folder has been shared.") &
                        vbNewLine & vbNewLine &
                        LOCAL.Text("FILECOL_DLG_FOLDER", "Folder: ") & " " & fPath.SelectedPath,
                        BRAND.THISAPPLICATION_NAME,
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation,
                        MessageBoxDefaultButton.Button1,
                        LOCAL.MessageBoxOption)
            End If

        End While
        Return True

    End Function

    '''<summary>
    ''' Get text length. Note! Many versions
    ''' -> Not multipurpose tool!
    '''</summary>
    Function GetTextLength(ByVal sText As String) As Integer

        '''<summary>
        ''' Default Textfont
        ''' For more accurate results,
        ''' use version with paramater
        '''</summary>
        Static oDefaultFont As New Drawing.Font("Microsoft Sans Serif", 8.25F, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CType(0, Byte))
        ' The default font is built once and reused on every call.
        Return GetTextLength(sText, oDefaultFont)

    End Function

    '''<summary>
    ''' Can be used to check more accurate
    ''' text length. If default font is used
    ''' -> Use shorter version
    '''</summary>
    Public Function GetTextLength(ByVal sText As String, ByVal oFont As Drawing.Font) As Integer

        ' Measures the text by putting it and the font on the label APPVIEW.lblTextLength and
        ' reading its Width. APPVIEW must already exist, and the call belongs on the UI thread
        ' that owns the label. The label keeps the last text and font afterwards, and the result
        ' is whatever width that label takes for them.
        With APPVIEW.lblTextLength
            .Text = sText
            .Font = oFont
            Return .Width
        End With

    End Function

    '''<summary>
    ''' Used to verify if Value is
    ''' inside the given range
    '''</summary>
    Public Function IsInRange(ByVal [this] As Integer, ByVal Range As Point) As Boolean

        ' Both ends are inclusive, with Range.X as the lower and Range.Y as the upper bound. When
        ' the test fails, nothing is returned explicitly and the function yields the Boolean
        ' default False. Example: 5 with (1, 5) is True and 6 is False, while a range whose X
        ' exceeds its Y matches no value.
        If [this] >= Range.X And [this] <= Range.Y Then
            Return True
        End If
    End Function

    '''<summary>
    ''' Used to verify if Point is
    ''' inside the given range
    '''</summary>
    Public Function IsInRange(ByVal IsThis As Point, ByVal InArea As clsRectangleArea) As Boolean
        ' Points on an edge count as inside. Example: with Left 0, Right 100, Top 0 and Bottom 50,
        ' the point (100, 50) is inside and (101, 50) is not.
        Dim bIsInArea As Boolean = ((IsThis.X >= InArea.Left) And
                                    (IsThis.X <= InArea.Right) And
                                    (IsThis.Y >= InArea.Top) And
                                    (IsThis.Y <= InArea.Bottom))
        Return bIsInArea
    End Function

    '''<summary>
    ''' Verify if path of filename
    ''' contains forbidden characters.
    ''' If so -> Return True
    '''</summary>
    Public Function IsInvalidPathChars(ByVal sPath As String, ByVal bNotifyUser As Boolean) As Boolean
        Dim sChar As Char
        Dim sInvalidChars As New System.Text.StringBuilder
        Dim bIsInvalid As Boolean

        ' Each character that Path.GetInvalidPathChars reports is searched for in sPath. Each one
        ' found sets the result and is appended to the list shown to the user. The wildcards '*'
        ' and '?' are then tested separately, so they are rejected whatever that list contains.
        ' Example: a path ending in name*? returns True, and the message lists * and ?.
        For i As Integer = 0 To System.IO.Path.GetInvalidPathChars.Length - 1
            sChar = System.IO.Path.GetInvalidPathChars()(i)
            If sPath.LastIndexOf(sChar) >= 0 Then
                '''<summary>
                ''' Forbidden char found
                '''</summary>
                bIsInvalid = True
                sInvalidChars = sInvalidChars.Append(sChar)
            End If
        Next

        '''<summary>
        ''' Special case: "Find File" wildcards '*' and '?'
        '''<summary>
        If sPath.LastIndexOf("*") >= 0 Then
            '''<summary>
            ''' Forbidden char found
            '''</summary>
            bIsInvalid = True
            sInvalidChars = sInvalidChars.Append("*")
        End If

        If sPath.LastIndexOf("?") >= 0 Then
            '''<summary>
            ''' Forbidden char found
            '''</summary>
            bIsInvalid = True
            sInvalidChars = sInvalidChars.Append("?")
        End If

        ' The dialog appears only when the caller asks for it. Main passes False and shows its own
        ' message instead.
        If bIsInvalid And bNotifyUser Then
            '''<summary>
            ''' Forbidden char found
            '''</summary>
            MessageBox.Show(
                   LOCAL.Text("PREFS_DLG_INV_CHARS_1", "Given folder name cannot be accepted because it contains forbidden character(s).") & vbNewLine & vbNewLine &
                   LOCAL.Text("PREFS_DLG_INV_CHARS_2", "Forbidden characters:") & " " & sInvalidChars.ToString & vbNewLine &
                   LOCAL.Text("STUD_SWUPD_DLG_FOLDER", "Folder: ") & " " & sPath,
                   BRAND.THISAPPLICATION_NAME,
                   MessageBoxButtons.OK, MessageBoxIcon.Exclamation,
                   MessageBoxDefaultButton.Button1,
                   LOCAL.MessageBoxOption)
        End If

        Return bIsInvalid

    End Function

    ''' <summary>
    ''' Replaces the path separators, '?', '%', '*', ':' and every character from
    ''' Path.GetInvalidPathChars with sReplaceWith, one pass per character. A Nothing input is
    ''' returned unchanged. Example: a/b:c with _ gives a_b_c.
    ''' </summary>
    Public Function ReplaceIllegalCharacters(ByVal sInput As String, ByVal sReplaceWith As String) As String
        Dim sChar As Char
        Dim NewStr As String

        If sInput Is Nothing Then
            Return sInput
        End If

        NewStr = sInput.Replace("\", sReplaceWith)
        NewStr = NewStr.Replace("/", sReplaceWith)
        NewStr = NewStr.Replace("?", sReplaceWith)
        NewStr = NewStr.Replace("%", sReplaceWith)
        NewStr = NewStr.Replace("*", sReplaceWith)
        NewStr = NewStr.Replace(":", sReplaceWith)

        For i As Integer = 0 To System.IO.Path.GetInvalidPathChars.Length - 1
            sChar = System.IO.Path.GetInvalidPathChars()(i)
            NewStr = NewStr.Replace(sChar, sReplaceWith)
        Next
        Return NewStr
    End Function

    ''' <summary>
    ''' Shows a folder dialog starting at sDefaultPath and returns the chosen folder, or Nothing on
    ''' Cancel. Unlike GetCollectionPath and SelectSessionFilesPath, it accepts any folder without a
    ''' UNC check.
    ''' </summary>
    Public Function SelectUpdatePath(ByVal sDefaultPath As String) As String

        Dim fPath As New FolderBrowserDialog
        fPath.SelectedPath = sDefaultPath
        fPath.Description =
            LOCAL.Text("STUD_SWUPD_DLG_SELFOLDER_1", "Select folder where the setup application will be copied.") & vbNewLine &
            LOCAL.Text("STUD_SWUPD_DLG_SELFOLDER_2", "Be sure that students have reading permission to the selected folder.")

        If fPath.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Return Nothing

        Else
            Return fPath.SelectedPath
        End If

    End Function

    ''' <summary>
    ''' Loops until an acceptable folder is chosen. When APPMODEL.FileLaunchMode is 0, the folder
    ''' must pass clsAppController.IsUNCPath; otherwise any folder is accepted. Cancel in the folder
    ''' dialog, or No or Cancel in the rejection message, returns Nothing. Yes reopens the dialog at
    ''' the original sDefaultPath, not at the rejected folder.
    ''' </summary>
    Public Function SelectSessionFilesPath(ByVal sDefaultPath As String) As String

        Dim fPath As New FolderBrowserDialog

        While True
            fPath.SelectedPath = sDefaultPath
            fPath.Description = LOCAL.Text("SESFILES_DLG_SELPATH", "Select or Make New Folder where the session and content folders will be created.")

            If fPath.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Return Nothing

            ElseIf APPMODEL.FileLaunchMode.Equals(0) Then
                Dim bNetAddress As String = ""
                Dim sSelectedPath As String = fPath.SelectedPath
                ' Select Case on a Boolean result: True leaves the loop, and the selected path is
                ' then returned after End While.
                Select Case clsAppController.IsUNCPath(sSelectedPath, bNetAddress)
                    Case True 'UnC
                        Exit While
                    Case False
                        If MessageBox.Show(
                        LOCAL.Text("SESFILES_DLG_FOLDER_ERR_1", "Selected folder cannot be accepted, because students does not have access to it.") & " " &
                        LOCAL.Text("SESFILES_DLG_SELECTFROM_SERVER", "Please select folder from shared network server.") & vbNewLine & vbNewLine &
                        LOCAL.Text("SESFILES_DLG_FOLDER", "Folder: ") & " " & sSelectedPath & vbNewLine & vbNewLine &
                        LOCAL.Text("FILECOL_DLG_NOACCESS_3", "Would you like to select it now?"),
                        BRAND.THISAPPLICATION_NAME,
                        MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation,
                        MessageBoxDefaultButton.Button1,
                        LOCAL.MessageBoxOption) = DialogResult.Yes Then
                            Continue While
                        Else
                            Return Nothing
                        End If
                End Select
            Else
                Exit While
            End If
        End While

        Return fPath.SelectedPath

    End Function

    '''<summary>
    ''' Method used to sort users based on SortMode
    ''' First check Address type -> Then sort
    '''</summary>
    Public Function Sort_UsersList(ByVal oSourceList As SortedList(Of String, clsUser),
                            ByVal eMode As BrandPridelio.TutorCommon.UserSortMode) As SortedList(Of String, clsUser)

        ' Returns a new list whose keys are built so that the SortedList's own key order gives the
        ' requested order; the values are the same user objects as in oSourceList. A mode without
        ' a Case below returns an empty list. oClassList is used only by the two descending modes,
        ' which collect the ascending order there before reversing it.
        Dim oRetList As SortedList(Of String, clsUser) = New SortedList(Of String, clsUser)
        Dim oClassList As SortedList(Of String, clsUser) = New SortedList(Of String, clsUser)

        Dim oUser As clsUser
        Dim iCount As Integer
        Dim sNum As String
        Dim sKey As String
        Dim i As Integer
        Dim sSortKeyY As String
        Dim sSortKeyX As String
        ' 'z' is the padding character for position keys. In byPosition the length of the run of
        ' 'z' grows with the position number, and a run of 1000 of them pushes users without a
        ' position to the end.
        Dim sASCIIInvalid As String = "z"c.ToString
        Dim X, Height, Width As Integer

        '''<summary>
        ''' Sort users based on UserSortMode
        '''</summary>
        Select Case eMode
            Case BrandPridelio.TutorCommon.UserSortMode.byName
                For Each oUser In oSourceList.Values
                    ' The running counter makes each key unique, so two users with the same name
                    ' are both kept, and ties between equal names are broken by the counter text.
                    ' Example: Anna and Ben from the source list give Anna_1 and Ben_2.
                    iCount += 1
                    sNum = iCount.ToString(System.Globalization.CultureInfo.InvariantCulture)
                    sKey = oUser.Name & "_" & sNum
                    'One Student name double
                    If oRetList.ContainsKey(sKey) = False Then
                        oRetList.Add(sKey, oUser)
                    End If
                Next

            Case BrandPridelio.TutorCommon.UserSortMode.byTestIDAscending
                For Each oUser In oSourceList.Values
                    ' TestID alone is the key, so a second user with the same TestID is left out
                    ' of the result. Because keys are strings, the order is textual: 10 sorts
                    ' before 9.
                    sKey = oUser.TestID.ToString(System.Globalization.CultureInfo.InvariantCulture)
                    If oRetList.ContainsKey(sKey) = False Then
                        oRetList.Add(sKey, oUser)
                    End If
                Next

            Case BrandPridelio.TutorCommon.UserSortMode.byNameDescending
                For Each oUser In oSourceList.Values
                    iCount += 1
                    sNum = iCount.ToString(System.Globalization.CultureInfo.InvariantCulture)
                    sKey = oUser.Name & "_" & sNum
                    'One Student name double

                    If oRetList.ContainsKey(sKey) = False Then
                        ' This first loop builds the ascending Name_counter keys in oClassList;
                        ' the loop below reverses them into oRetList.
                        oClassList.Add(sKey, oUser)
                    End If
                Next

                ' The i-th ascending entry gets X = Count-1-i in front of its old key, preceded by
                ' as many 9s as X has digits. Example with Anna, Ben and Carl: the keys become
                ' 9_2_Anna_1, 9_1_Ben_2 and 9_0_Carl_3, and the list then orders Carl, Ben, Anna.
                ' All X of equal digit count share the same 9s prefix, so they compare by value.
                For i = 0 To oClassList.Count - 1
                    X = oClassList.Count - 1 - i
                    oUser = oClassList.Values(i)
                    sKey = "9".PadRight(X.ToString(System.Globalization.CultureInfo.InvariantCulture).Length, "9"c) & "_" & X.ToString(System.Globalization.CultureInfo.InvariantCulture)
                    sKey &= "_" & oClassList.Keys(i)
                    oRetList.Add(sKey, oUser)
                Next

            Case BrandPridelio.TutorCommon.UserSortMode.byPosition
                For Each oUser In oSourceList.Values
                    iCount += 1
                    sNum = iCount.ToString(System.Globalization.CultureInfo.InvariantCulture)
                    ' A user without a position gets 1000 'z' characters before the name and
                    ' counter. Such users go to the end and are ordered among themselves by name.
                    If oUser.ClassroomPos.Length = 0 Then
                        sKey = sASCIIInvalid.PadLeft(1000, sASCIIInvalid.Chars(0)) & oUser.Name & "_" & sNum
                    Else
                        'Add right amount of padding before the position
                        Dim nines As Integer 'Numof 9s
                        Dim firstNumberIndex As Integer 'index of first Number (Class Number 1_ VS Section 1A_)
                        ' nines is the numeric value of all digits in the position, not a count of
                        ' digits. firstNumberIndex is where the first digit sits, or -1 when there
                        ' is none.
                        nines = GetNumericValueOfString(oUser.ClassroomPos, firstNumberIndex)
                        If nines > 0 Then 'we have a Positive Class Position
                            ' With a letter prefix, the key starts with that prefix and '_', so
                            ' users are grouped by prefix first. Next comes a run of 'z' ending in
                            ' 9, whose length grows with the number. Example: A2 gives A_z9A2_n
                            ' and A10 gives A_zzzzzzzzz9A10_n. At the fourth character, '9' meets
                            ' 'z', so A2 sorts before A10.
                            If firstNumberIndex > 0 Then 'position starts with a section prefix
                                sKey = Mid(oUser.ClassroomPos, 1, firstNumberIndex) & "_" & "9".PadLeft(nines, sASCIIInvalid.Chars(0)) & oUser.ClassroomPos & "_" & sNum
                            Else
                                ' Without a prefix, the key is nines 'z' characters followed by
                                ' the position itself. Example: 2 gives zz2_n and 10 gives ten 'z'
                                ' followed by 10_n, so 2 sorts first.
                                sKey = sASCIIInvalid.PadLeft(nines, sASCIIInvalid.Chars(0)) & oUser.ClassroomPos & "_" & sNum
                            End If
                        Else
                            ' Positions with no digits, or whose digits read as 0, keep the plain
                            ' position text as the key.
                            sKey = oUser.ClassroomPos & "_" & sNum
                        End If
                    End If
                    'One Student name double
                    If oRetList.ContainsKey(sKey) = False Then
                        oRetList.Add(sKey, oUser)
                    End If
                Next

            Case BrandPridelio.TutorCommon.UserSortMode.byPositionDescending
                For Each oUser In oSourceList.Values
                    iCount += 1
                    sNum = iCount.ToString(System.Globalization.CultureInfo.InvariantCulture)
                    If oUser.ClassroomPos.Length = 0 Then
                        ' Users without a position get a key starting with 0, which puts them near
                        ' the start of the ascending order and so near the end after the reversal
                        ' below. The other keys are built exactly as in byPosition.
                        sKey = ("0" & oUser.Name & "_" & sNum)

                    Else
                        Dim nines As Integer
                        Dim firstNumberIndex As Integer 'index of first Number (Class Number 1_ VS Section 1A_)
                        nines = GetNumericValueOfString(oUser.ClassroomPos, firstNumberIndex)
                        If nines > 0 Then
                            If firstNumberIndex > 0 Then
                                sKey = Mid(oUser.ClassroomPos, 1, firstNumberIndex) & "_" & "9".PadLeft(nines, sASCIIInvalid.Chars(0)) & oUser.ClassroomPos & "_" & sNum
                            Else
                                sKey = sASCIIInvalid.PadLeft(nines, sASCIIInvalid.Chars(0)) & oUser.ClassroomPos & "_" & sNum
                            End If
                        Else
                            sKey = oUser.ClassroomPos & "_" & sNum
                        End If

                    End If
                    'One Student name double
                    If oClassList.ContainsKey(sKey) = False Then
                        oClassList.Add(sKey, oUser)
                    End If
                Next

                ' Same reversal as in byNameDescending, except that a key already starting with
                ' 999_ keeps its key unchanged.
                For i = 0 To oClassList.Count - 1
                    X = oClassList.Count - 1 - i
                    oUser = oClassList.Values(i)
                    sKey = oClassList.Keys(i)
                    If Not sKey.StartsWith("999_", StringComparison.Ordinal) Then
                        sKey = "9".PadRight(X.ToString(System.Globalization.CultureInfo.InvariantCulture).Length, "9"c) & "_" & X.ToString(System.Globalization.CultureInfo.InvariantCulture)
                        sKey &= "_" & oClassList.Keys(i)
                    End If
                    oRetList.Add(sKey, oUser)
                Next

            Case BrandPridelio.TutorCommon.UserSortMode.byLocation_FrontToBack_LeftToRight
                For Each oUser In oSourceList.Values
                    iCount += 1
                    sNum = CStr(iCount.ToString(System.Globalization.CultureInfo.InvariantCulture))

                    ' Location keys put Y first and X second, each preceded by as many 9s as the
                    ' value has digits, so values of equal length compare by value. Example: Y 40
                    ' and X 120 give 99_40_999_120, which orders front to back by Y and then left
                    ' to right by X. A second user at the same spot gets the counter appended, and
                    ' if even that key exists, the user is left out of the result.
                    sSortKeyY = "9".PadRight(oUser.Location.Y.ToString(System.Globalization.CultureInfo.InvariantCulture).Length, "9"c)
                    sSortKeyX = "9".PadRight((oUser.Location.X).ToString(System.Globalization.CultureInfo.InvariantCulture).Length, "9"c)

                    sKey = sSortKeyY & "_" & (oUser.Location.Y).ToString(System.Globalization.CultureInfo.InvariantCulture) & "_" & sSortKeyX & "_" & (oUser.Location.X).ToString(System.Globalization.CultureInfo.InvariantCulture)
                    If oRetList.ContainsKey(sKey) = True Then
                        sKey &= "_" & sNum
                    End If
                    If oRetList.ContainsKey(sKey) = False Then
                        oRetList.Add(sKey, oUser)
                    End If
                Next

            Case BrandPridelio.TutorCommon.UserSortMode.byLocation_FrontToBack_RightToLeft
                For Each oUser In oSourceList.Values
                    iCount += 1
                    sNum = iCount.ToString(System.Globalization.CultureInfo.InvariantCulture)

                    sSortKeyY = "9".PadRight((oUser.Location.Y).ToString(System.Globalization.CultureInfo.InvariantCulture).Length, "9"c)
                    ' X is measured from the right edge of the classroom panel (panel width minus
                    ' X), which turns the same ascending order into right-to-left. Example: with
                    ' width 800, X 700 gives 100 and sorts before X 100, which gives 700.
                    ' APPVIEW.pnlClassroom must exist.
                    Width = APPVIEW.pnlClassroom.Width - oUser.Location.X
                    sSortKeyX = "9".PadRight(Width.ToString(System.Globalization.CultureInfo.InvariantCulture).Length, "9"c)

                    sKey = sSortKeyY & "_" & (oUser.Location.Y).ToString(System.Globalization.CultureInfo.InvariantCulture) & "_" & sSortKeyX & "_" & Width.ToString(System.Globalization.CultureInfo.InvariantCulture)
                    If oRetList.ContainsKey(sKey) = True Then
                        sKey &= "_" & sNum
                    End If
                    If oRetList.ContainsKey(sKey) = False Then
                        oRetList.Add(sKey, oUser)
                    End If
                Next

            Case BrandPridelio.TutorCommon.UserSortMode.byLocation_BackToFront_LeftToRight
                For Each oUser In oSourceList.Values
                    iCount += 1
                    sNum = iCount.ToString(System.Globalization.CultureInfo.InvariantCulture)
                    ' Back to front uses the distance from the bottom of the classroom panel,
                    ' height minus Y, with X unchanged.
                    Height = APPVIEW.pnlClassroom.Height - oUser.Location.Y

                    sSortKeyY = "9".PadRight(Height.ToString(System.Globalization.CultureInfo.InvariantCulture).Length, "9"c)
                    sSortKeyX = "9".PadRight((oUser.Location.X).ToString(System.Globalization.CultureInfo.InvariantCulture).Length, "9"c)

                    sKey = sSortKeyY & "_" & Height.ToString(System.Globalization.CultureInfo.InvariantCulture) & "_" & sSortKeyX & "_" & (oUser.Location.X).ToString(System.Globalization.CultureInfo.InvariantCulture)
                    If oRetList.ContainsKey(sKey) = True Then
                        sKey &= "_" & sNum
                    End If
                    If oRetList.ContainsKey(sKey) = False Then
                        oRetList.Add(sKey, oUser)
                    End If
                Next

            Case BrandPridelio.TutorCommon.UserSortMode.byLocation_BackToFront_RightToLeft
                For Each oUser In oSourceList.Values
                    iCount += 1
                    sNum = iCount.ToString(System.Globalization.CultureInfo.InvariantCulture)
                    ' Both distances are taken from the panel's bottom and right edges, giving
                    ' back-to-front, right-to-left order.
                    Height = APPVIEW.pnlClassroom.Height - oUser.Location.Y
                    Width = APPVIEW.pnlClassroom.Width - oUser.Location.X

                    sSortKeyY = "9".PadRight(Height.ToString(System.Globalization.CultureInfo.InvariantCulture).Length, "9"c)
                    sSortKeyX = "9".PadRight(Width.ToString(System.Globalization.CultureInfo.InvariantCulture).Length, "9"c)

                    sKey = sSortKeyY & "_" & Height.ToString(System.Globalization.CultureInfo.InvariantCulture) & "_" & sSortKeyX & "_" & Width.ToString(System.Globalization.CultureInfo.InvariantCulture)
                    If oRetList.ContainsKey(sKey) = True Then
                        sKey &= "_" & sNum
                    End If
                    If oRetList.ContainsKey(sKey) = False Then
                        oRetList.Add(sKey, oUser)
                    End If
                Next

        End Select

        ' The returned keys carry padding, counters and prefixes, so only their sorted order and
        ' the values are meaningful to callers.
        Return oRetList

    End Function

    Private Sub ExecuteProcessWatchDog()
        ' Runs on threadWatchDog, which StartProcessWatchDog starts. Nothing is launched during a
        ' Windows shutdown or when APPVIEW reports its system shutdown flag.
        If Environment.HasShutdownStarted Then
            Exit Sub
        End If

        Try


            If APPVIEW IsNot Nothing _
            And APPVIEW.m_bVistaSystemShutdown = True Then
                Exit Sub
            End If

            Dim sFile As String
            sFile = System.Windows.Forms.Application.StartupPath & System.IO.Path.DirectorySeparatorChar & BRAND.WAITSCREEN_EXENAME
            If New System.IO.FileInfo(sFile).Exists Then
                Dim ProcParams As New System.Text.StringBuilder
                Dim Proc As Process = Process.GetCurrentProcess
                Dim Mode As Integer = 3
                ' Mode 1: Splash screen, no kill process parameter allowed
                ' Mode 2: Splash screen, kill process defined in parameter ProcessToKill on exit
                ' Mode 3: Someone can try to kill the process. ShowTime parameter defines a time when one can make 3 clicks in certain time (2000ms) and the process gets killed
                ProcParams.Append("/").Append("Mode=").Append(Mode.ToString) _
                    .Append("/").Append("ProcessToKill=").Append(Proc.ProcessName) _
                    .Append("/").Append("ShowText=").Append(LOCAL.Text("APP_STATUS_DISCONNECTING", "Disconnecting...")) _
                    .Append("/").Append("ShowTime=").Append(BRAND.WAITSCREEN_WAIT_BEFOREKILLING) _
                    .Append("/")

                If APPMODEL.ExtremeLogging Then
                    APPLOG.WriteLine("Starting Tutor-process watchdog")
                End If
                ' The arguments are slash-delimited name=value pairs, such as
                ' /Mode=3/ProcessToKill=<this process
                ' name>/ShowText=Disconnecting.../ShowTime=<brand value>/. The started process
                ' replaces any splash process held in m_oWaitProcess.
                m_oWaitProcess = Process.Start(sFile, ProcParams.ToString)

                If APPMODEL.ExtremeLogging Then
                    APPLOG.WriteLine("Tutor-process watchdog started")
                End If

            Else
                APPLOG.WriteLine("WSreen.exe NOT found -> Process watchdog cannot be started")
            End If

        Catch Err As System.ComponentModel.Win32Exception
            ' Process.Start raises Win32Exception when the executable cannot be started. It is
            ' logged as an expected exception, so no message box appears.
            APPMODEL.OwnExceptionHandling = True
            LogException(Err)
        End Try
    End Sub

    ''' <summary>
    ''' Ends m_oWaitProcess, the watchdog that ExecuteProcessWatchDog starts (or the wait screen that
    ''' ShowWaitScreen starts). Nothing happens if that process was never started or has already exited.
    ''' </summary>
    Public Sub CloseProcessWatchDog()

        ' HasExited is tested first because Process.Kill throws on a process that has already
        ' exited. The short-circuiting AndAlso also protects against a field that is still
        ' Nothing.
        If (Not (m_oWaitProcess Is Nothing)) AndAlso
           (Not (m_oWaitProcess.HasExited)) Then
            m_oWaitProcess.Kill()
            If APPMODEL.ExtremeLogging Then
                APPLOG.WriteLine("Tutor-process watchdog killed")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns immediately. The watchdog is launched on a new Highest-priority thread, and only
    ''' when the wait-screen executable is present beside the application.
    ''' </summary>
    Public Sub StartProcessWatchDog()
        Dim sFile As String = System.Windows.Forms.Application.StartupPath &
            System.IO.Path.DirectorySeparatorChar & BRAND.WAITSCREEN_EXENAME

        If New System.IO.FileInfo(sFile).Exists Then
            threadWatchDog = New System.Threading.Thread(AddressOf ExecuteProcessWatchDog)
            threadWatchDog.Priority = Threading.ThreadPriority.Highest
            threadWatchDog.Start()
        End If
    End Sub

    ''' <summary>
    ''' Loads the class file into APPMODEL through clsClassFileHandler.Read. A missing file maps to
    ''' NotFound, and XML or argument errors map to Corrupted. Each of these cases logs the file
    ''' name, logs the exception as expected, puts a localized message in sExceptionText and returns
    ''' False. Other exception types are not caught and reach the caller; on success the ByRef
    ''' outputs keep the caller's values.
    ''' </summary>
    Public Function ReadClassFile(ByVal sFileName As String, ByRef sExceptionText As String, ByRef FailureType As BrandPridelio.TutorCommon.ClassFileFailure) As Boolean

        Try
            clsClassFileHandler.Read(sFileName, APPMODEL)

        Catch Err As System.IO.FileNotFoundException
            APPLOG.WriteLine(Logger.MessageLevel.LogError, "Reading class configuration file failed. Class file not found. File: " & sFileName)
            APPMODEL.OwnExceptionHandling = True
            LogException(Err)
            sExceptionText = LOCAL.Text("CLASS_FILE_NOTFOUND", "Class configuration file not found.")
            FailureType = BrandPridelio.TutorCommon.ClassFileFailure.NotFound
            Return False

        Catch Err As Xml.XmlException
            APPLOG.WriteLine(Logger.MessageLevel.LogError, "Reading class configuration file failed. File is corrupted. File: " & sFileName)
            APPMODEL.OwnExceptionHandling = True
            LogException(Err)
            sExceptionText = LOCAL.Text("CLASS_FILE_CORRUPTED", "Class configuration file is corrupted.")
            FailureType = BrandPridelio.TutorCommon.ClassFileFailure.Corrupted
            Return False

        Catch Err As ArgumentException
            APPLOG.WriteLine(Logger.MessageLevel.LogError, "Reading class configuration file failed. File is corrupted. File: " & sFileName)
            APPMODEL.OwnExceptionHandling = True
            LogException(Err)
            sExceptionText = LOCAL.Text("CLASS_FILE_CORRUPTED", "Class configuration file is corrupted.")
            FailureType = BrandPridelio.TutorCommon.ClassFileFailure.Corrupted
            Return False
        End Try

        Return True

    End Function


    ''' <summary>
    ''' Saves APPMODEL to the class file while the wait message is shown. An empty sException marks
    ''' success: the status bar is updated and the file is opened to everyone. Any exception text
    ''' leads instead to log lines, a status text and a message box, and the function returns False.
    ''' </summary>
    Public Function WriteClassFile(ByVal sFileName As String) As Boolean

        Dim sException As String = ""
        Try
            ShowWaitMessage(LOCAL.Text("CLASS_FILE_SAVING", "Saving class file, please wait"))
            clsClassFileHandler.Write(sFileName, APPMODEL)

        Catch Ex As Exception
            sException = Ex.Message

        Finally
            ' Finally closes the wait message whether or not Write threw, so it is gone before the
            ' error box appears.
            CloseWaitMessage()

        End Try

        If sException.Length = 0 Then
            APPVIEW.AppStatusWrite(LOCAL.Text("CTF_STATUS_CLASS_SAVED", "Class file saved."), True)
            SetFullFileAccessToEveryone(sFileName)
            Return True

        Else
            APPLOG.WriteLine(Logger.MessageLevel.LogError, "Writing class configuration file failed. File: " & sFileName)
            APPLOG.WriteLine(Logger.MessageLevel.LogError, "EXCEPTION: " & sException)
            APPVIEW.AppStatusWrite(LOCAL.Text("CLASS_FILE_SAVE_FAILED", "Class configuration file saving failed."))
            MessageBox.Show(
                LOCAL.Text("CLASS_FILE_SAVE_FAILED", "Class configuration file saving failed.") & vbNewLine & vbNewLine &
                LOCAL.Text("CLASS_FILE", "File: ") & " " & sFileName & vbNewLine & vbNewLine &
                sException,
                BRAND.THISAPPLICATION_NAME,
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation,
                MessageBoxDefaultButton.Button1,
                LOCAL.MessageBoxOption)

            Return False
        End If
    End Function

    '''<summary>
    ''' Reads Tutor preferences file (tutor.conf)
    ''' to memory variable
    ''' </summary>
    ''' <param name="sFileName"></param>
    ''' <remarks></remarks>
    Public Sub ReadTutorConfigFile(ByVal sFileName As String)

        ' An anonymous tutor always reads the fixed file under TutorConfPath, whatever file name
        ' the caller passed.
        If APPMODEL.AnonymousTutor Then
            sFileName = APPMODEL.TutorConfPath & System.IO.Path.DirectorySeparatorChar & BRAND.ANONYMOUS_TUTOR_TUTORFILE
        End If

        Dim exceptionType As BrandPridelio.TutorCommon.FileExceptionType
        ' The exception type that Read returns is not examined. Validation runs in every case and
        ' corrects out-of-range values in APPMODEL.TutorPreference.
        clsTutorFileHandler.Read(sFileName, APPMODEL.TutorPreference, exceptionType)

        '''<summary>
        ''' In case that settings are read from file, Validate setting values.
        ''' </summary>
        ValidateTutorPreferencies()
    End Sub

    '''<summary>
    ''' Write tutor preferences to file
    ''' that is located in current
    ''' tutor account folder.
    '''</summary>
    ''' <param name="sFileName"></param>
    Public Function WriteTutorConfigFile(ByVal sFileName As String) As Boolean

        ' Static, so it keeps its value between calls. Once a write has been attempted and
        ' TutorFileWritable has become False, every later call skips writing and only logs.
        Static bWriteAttempted As Boolean
        Dim oInfoExc As New clsTutorFileHandler
        Dim Exception As New Exception
        Dim exceptionType As BrandPridelio.TutorCommon.FileExceptionType

        If APPMODEL.AnonymousTutor Then
            sFileName = APPMODEL.TutorConfPath & System.IO.Path.DirectorySeparatorChar & BRAND.ANONYMOUS_TUTOR_TUTORFILE
        End If

        If bWriteAttempted And APPMODEL.TutorFileWritable = False Then
            APPLOG.WriteLine("Tutor file saving bypassed.  No write permission to file: " & sFileName)
        Else
            bWriteAttempted = True

            ' Write reports failure by returning False and fills Exception and exceptionType.
            ' Access errors on the file or its folder mark the file unwritable and ask whether to
            ' continue; any other failure shows the exception message. Example: the first call
            ' hits access denied and the user answers Yes, so True is returned; a second call is
            ' then bypassed and logs the skip.
            If clsTutorFileHandler.Write(sFileName, APPMODEL.TutorPreference, Exception, exceptionType) = False Then
                '''<summary>
                ''' If access denied -> Tutor can't save changes
                '''</summary>
                If exceptionType = BrandPridelio.TutorCommon.FileExceptionType.FileAccessException Or
                exceptionType = BrandPridelio.TutorCommon.FileExceptionType.DirectoryAccessException Then

                    APPMODEL.TutorFileWritable = False
                    If MessageBox.Show(
                    LOCAL.Text("CTF_DLG_CLASSDIR_ERR_3", "Current user does not have writing privileges to the Tutor configuration file and therefor changes in Tutor preferences will not be saved.") & " " &
                    LOCAL.Text("CTF_DLG_CONTINUE_Q", "Would you like to continue?") & vbNewLine & vbNewLine &
                    LOCAL.Text("CTF_DLG_USER", "User:") & "  " &
                    Environment.UserName & vbNewLine &
                    LOCAL.Text("CTF_DLG_FILE", "File:") & "  " &
                    sFileName,
                    BRAND.THISAPPLICATION_NAME,
                    MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation,
                    MessageBoxDefaultButton.Button1,
                    LOCAL.MessageBoxOption) = DialogResult.No Then
                        APPLOG.WriteLine("No writing privileges to the Tutor configuration folder -> Exiting...")
                        ' False is returned only when the user declines or a save is bypassed. Other
                        ' write failures show a message and still return True.
                        Return False
                    Else
                        APPLOG.WriteLine("No writing privileges to the Tutor configuration folder -> Continuing...")
                    End If

                Else
                    MessageBox.Show(LOCAL.Text("PREFS_DLG_SAVE_FAILED", "Saving Tutor file failed") & vbNewLine & vbNewLine &
                        LOCAL.Text("PREFS_DLG_FILE", "File: ") & sFileName & vbNewLine & vbNewLine &
                        Exception.Message,
                        BRAND.THISAPPLICATION_NAME,
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation,
                        MessageBoxDefaultButton.Button1,
                        LOCAL.MessageBoxOption)
                End If
            Else
                APPLOG.WriteLine("Tutor file saved             " & sFileName)
                ' A successful write opens the file to everyone, as WriteClassFile does for class
                ' files.
                SetFullFileAccessToEveryone(sFileName)
            End If
            Return True
        End If

    End Function

    ''' <summary>
    ''' Delegates to Win32SecWrapper.FileAccessSettings.SetOpenFileAccess for a file or folder path.
    ''' Any exception is logged as expected, without a message box, and does not reach the caller.
    ''' </summary>
    Public Function SetFullFileAccessToEveryone(ByVal sFileOrDirPath As String) As Boolean
        Try
            Dim oSetting As New Win32SecWrapper.FileAccessSettings
            oSetting.SetOpenFileAccess(sFileOrDirPath)

        Catch oEx As Exception
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
        End Try
    End Function

    '''<summary>
    ''' Method can be used for fetching Windows
    ''' File description for selected file extension.
    ''' </summary>
    ''' <param name="sExt"></param>
    ''' <returns></returns>
    Public Function GetFileDescriptionByExtension(ByVal sExt As String) As String

        Dim sRetDescription As String
        Dim objRegKey As Microsoft.Win32.RegistryKey = Nothing
        Dim sFileType As String

        ' An empty extension yields a single space rather than an empty string.
        If sExt.Length = 0 Then
            Return " "
        End If

        ' A leading dot is added only when the text contains no dot at all, so txt becomes .txt.
        If InStr(sExt, ".") = 0 Then
            sExt = "." & sExt
        End If

        Try
            ' Makes two registry lookups. The default value of HKEY_CLASSES_ROOT\.ext names the
            ' file type, and the default value of that type's own key is the description that is
            ' returned.
            objRegKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(sExt)
            If Not objRegKey Is Nothing Then

                sFileType = CStr(objRegKey.GetValue(Nothing))
                If Not sFileType Is Nothing Then

                    Dim objFileTypeKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(sFileType)
                    If Not objFileTypeKey Is Nothing Then

                        sFileType = CStr(objFileTypeKey.GetValue(Nothing))
                        objFileTypeKey.Close()
                        If Not sFileType Is Nothing Then
                            '''<summary>
                            ''' .throw has no type description, so it was added.
                            '''</summary>
                            If sFileType.Length = 0 Then
                                ' A type key whose description exists but is empty gets the
                                ' upper-cased extension plus the localized word File instead, for
                                ' example THROW File for .throw.
                                sFileType = sExt.Trim(".").ToUpperInvariant & " " & LOCAL.Text("SESFILES_FILETYPE", "File")
                            End If

                            Return sFileType

                        End If

                    End If

                End If

            End If

        Catch e As Exception
            APPMODEL.OwnExceptionHandling = True
            LogException(e)

        Finally
            ' Finally closes the extension key on every path, including the early Return above.
            If Not objRegKey Is Nothing Then
                objRegKey.Close()
            End If
        End Try

        '''<summary>
        ''' Add text FILE(s) for files that are without
        ''' file type description (es. ".hta" files).
        '''</summary>
        sFileType = sExt.Trim(".").ToUpperInvariant() & " " & LOCAL.Text("SESFILES_FILETYPE", "File")

        ' Reached when a key or value is missing or a registry error has been logged. The same
        ' fallback text is built, for example HTA File for .hta.
        Return sFileType

    End Function

    '''<summary>
    ''' Updating Tutor-Player.
    ''' This functionality is only usefull,
    ''' if Tutor and Student 1.1.11.x has
    ''' been merged.
    '''</summary>
    Public Sub SendUpdateRequestToTutorPlayer()

        Dim msg As New Message
        Dim oStudentCtrl As New Process

        msg.Msg = &HA55 ' Tutor send for own workstation to student to reload or update

        '''<summary>
        ''' Find student process
        '''</summary>
        oStudentCtrl = FindStudentProcess()

        ' Nothing is sent when no student process of the current user exists or when that process
        ' has no main window.
        If IsNothing(oStudentCtrl) = False Then
            Dim hTutorPlayer As IntPtr = oStudentCtrl.MainWindowHandle

            If hTutorPlayer.Equals(IntPtr.Zero) = False Then
                SendMessageToPlayerApplication(hTutorPlayer, msg)
            End If
        End If

    End Sub

    Public Sub SendStudentCloseCommand(ByVal studHndl As IntPtr)

        ' A zero handle is ignored. Otherwise the remote-exit message is posted to the given
        ' window with the zero WParam and LParam of a new Message.
        If studHndl.Equals(IntPtr.Zero) Then
            Exit Sub
        End If

        Dim msg As New Message
        msg.Msg = WM_MY_REMOTEEXIT

        PostMessageToPlayerApplication(studHndl, msg)

    End Sub

    Sub MultiPointStudentKiller()

        Dim msg As New Message

        ' Runs only for a MultiPoint slave connection with a registry password and a current-user
        ' StudentIdentity that is not yet 95. Comparing a String with = Nothing in Visual Basic is
        ' also True for an empty string, so both null and empty passwords count as none.
        If APPSETTINGS.ConnectionMode = BrandPridelio.TutorCommon.ConnectionType.MultiPointSlave _
            And Not RegLOCALMACHINE.Password = Nothing _
            And Not RegCURRENTUSER.StudentIdentity.Equals(95) Then

            ' StudentIdentity is set to 95 before the student process is looked for, so later
            ' calls skip this block even when no student process is found.
            RegCURRENTUSER.StudentIdentity = 95

            '''<summary>
            ''' Create close message
            ''' </summary>
            msg.Msg = WM_MY_REMOTEEXIT

            '''<summary>
            ''' Looking for the older student's process in MultiPoint-mode
            ''' or Skinny in case someone has been to MultiPoint mode before.
            ''' </summary>

            Dim studProcess As Process = FindStudentProcess()

            If IsNothing(studProcess) = False Then
                Dim studHndl As IntPtr = studProcess.MainWindowHandle
                If studHndl.Equals(IntPtr.Zero) = False Then
                    ' The process is removed from the STM helper's watch list before the exit
                    ' message is sent, and its main-window handle is read again after that
                    ' removal.
                    RemoveProcessFromHelper(studProcess)
                    studHndl = studProcess.MainWindowHandle
                    SendMessageToPlayerApplication(studHndl, msg)
                End If
            End If

        End If

    End Sub

    '''<summary>
    ''' Send Message to Previous instance
    ''' "InstanceCheck" Message is hardcoded to
    ''' Student and Tutor
    '''</summary>
    Private Function ActivatePrevInstance(ByVal argStrAppToFind As String) As Boolean

        Dim hTutorApp As IntPtr = Nothing
        Dim prg As New Process()
        Dim bFind As Boolean

        '''<summary>
        '''Message value
        '''</summary>
        Dim pArray As Process() = Process.GetProcesses
        ' Scans all processes for the given name, ignoring case, and keeps the first main-window
        ' handle that is not zero. Processes without a window leave the loop going. When none is
        ' found, the function returns False and sends nothing.
        For Each prg In pArray
            If UCase(prg.ProcessName) = UCase(argStrAppToFind) Then
                hTutorApp = prg.MainWindowHandle
                If hTutorApp.Equals(IntPtr.Zero) = False Then
                    Exit For
                End If
            End If
        Next

        If hTutorApp.Equals(IntPtr.Zero) Then
            bFind = False
        Else
            bFind = True
        End If

        If bFind Then

            '''<summary>
            ''' Send Windows message to the previous instance
            ''' of Tutor.exe. This is needed to activate the
            ''' previous instance`s UI and to bring it to the top
            ''' of GUI.
            '''</summary>
            If SendMessage(hTutorApp, 2644, 0, hTutorApp) <> 0 Then
                ' A non-zero reply to the message is treated as a failed notification, so the user
                ' gets a plain already-running notice. With a zero reply the second instance ends
                ' silently.
                APPLOG.WriteLine("Second instance tried to execute (Notification to the first instance failed!)")
                MessageBox.Show(BRAND.THISAPPLICATION_NAME & " is already running!",
                                BRAND.THISAPPLICATION_NAME,
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation,
                                MessageBoxDefaultButton.Button1,
                                LOCAL.MessageBoxOption)
            End If

        End If

        ' True means a window of the same process name was found. Main ends the new instance in
        ' either case.
        Return bFind

    End Function

    Public Function CreateDirectory(ByVal sNewDir As String, ByVal bShowErrorMsg As Boolean) As Boolean

        Dim sException As String
        Try
            ' Returns True for an existing folder, or after creating it along with any missing
            ' parents, and logs only an actual creation. UnauthorizedAccess, IO (which includes a
            ' path that is too long) and NotSupported errors are logged as expected, optionally
            ' shown with their text, and return False. Other exception types, such as an
            ' ArgumentException for an empty path, reach the caller.
            Dim FSI As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(sNewDir)
            If Not FSI.Exists Then
                FSI.Create()
                APPLOG.WriteLine("Created directory: " & sNewDir)
            End If
            Return True

        Catch oEx As UnauthorizedAccessException
            sException = oEx.Message
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)

        Catch oEx As IO.IOException
            sException = oEx.Message
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)

        Catch oEx As NotSupportedException
            sException = oEx.Message
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)

        End Try

        If bShowErrorMsg Then
            MessageBox.Show(LOCAL.Text("FOLDER_CREATE_FAILED", "Creating a folder failed.") & vbNewLine & vbNewLine &
                            LOCAL.Text("FOLDER", "Folder: ") & " " & sNewDir & vbNewLine & vbNewLine & sException,
                            BRAND.THISAPPLICATION_NAME,
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation,
                            MessageBoxDefaultButton.Button1,
                            LOCAL.MessageBoxOption)
        End If

        Return False

    End Function

#Region " App settings "

    ''' <summary>
    ''' Writes the CLR, OS, machine, user and memory details into the startup log.
    ''' </summary>
    Private Sub LogEnvironmentData()
        APPLOG.WriteLine("Environment")
        APPLOG.WriteLine(" CLRVersion         " & System.Environment.Version.ToString)
        APPLOG.WriteLine(" Platform           " & System.Environment.OSVersion.Platform.ToString)
        APPLOG.WriteLine(" OSVersion          " & System.Environment.OSVersion.Version.ToString)
        APPLOG.WriteLine(" MachineName        " & System.Environment.MachineName)
        APPLOG.WriteLine(" UserDomainName     " & System.Environment.UserDomainName)
        APPLOG.WriteLine(" UserName           " & System.Environment.UserName)

        ' WebBrowser.Version reports the installed browser engine version. Creating the control
        ' needs the single-threaded apartment that Main's STAThread attribute provides.
        APPLOG.WriteLine(" IE Version         " & (New WebBrowser).Version.ToString)
        APPLOG.WriteLine(" WorkingSet         " & System.Environment.WorkingSet.ToString)
        APPLOG.WriteLine()
    End Sub

#End Region

    Private Function SetProcessorAffinity(oProcess As Process, ByRef iRetAffinity As Integer) As Boolean
        ' The registry value is accepted when it is above 0 and at most the current mask read as a
        ' number; this is a numeric comparison, not a bit test. Example: with a current mask of
        ' 15, a value of 1 is applied and returns True, 15 returns True without any change, and 0
        ' or 16 return False.
        Dim iCurrAffinity As Integer = oProcess.ProcessorAffinity.ToInt32
        'Get processor affinity value from registry.
        iRetAffinity = RegLOCALMACHINE.ProcessorAffinity

        'If registry value is larger than minimum and smaller or
        'equal to current value change it according to need.
        If (iRetAffinity > 0 And iRetAffinity <= iCurrAffinity) Then

            'Change processor affinity only if registry value
            'differs from current value.
            If (iCurrAffinity <> iRetAffinity) Then

                ' Only a value that differs from the current mask is written. It is wrapped in an
                ' IntPtr because Process.ProcessorAffinity is typed that way.
                Dim pProcInt As IntPtr = New IntPtr(iRetAffinity)
                oProcess.ProcessorAffinity = pProcInt
            End If


            Return True

        Else
            Return False
        End If
    End Function

    Private Function GetNumericValueOfString(testString As String, ByRef indexFirstNumber As Integer) As Integer
        ' Determines the numeric value of a classroom position string.
        ' Also returns the index of the first number in the string.
        indexFirstNumber = testString.IndexOfAny("0123456789".ToCharArray)
        ' Works in two passes. The first strips the digits to collect every non-digit character,
        ' and the second deletes each of those characters from the original, leaving all digits
        ' joined in order. Example: A12 gives index 1 and 12, and 2B3 gives index 0 and 23. A
        ' string without digits gives index -1 and 0, since Val of an empty string is 0. A digit
        ' run above Integer.MaxValue makes CInt throw OverflowException.
        Dim removeNumers As String = testString ' copy string for manipulation
        For index As Integer = Asc("0") To Asc("9")
            removeNumers = removeNumers.Replace(Chr(index), "") ' remove the digits
        Next
        'Remove all non-digit characters from the original string
        Dim count As Integer = removeNumers.Length
        Dim tempString As String
        For index As Integer = 1 To count
            tempString = Mid(removeNumers, index, 1) ' get the character at position
            testString = testString.Replace(tempString, "") ' Remove Character from the string
        Next
        Return CInt(Val(testString)) ' And Translate it Back to Number
    End Function

    Private Sub ValidateTutorPreferencies()

        With APPMODEL.TutorPreference

            Dim iValue As Integer
            Dim iMax As Integer

            ' AutoScanInterval must lie in 5 to 180 inclusive. Any other value, such as 4 or 181,
            ' is logged and reset to 10.
            iValue = .AutoScanInterval
            If iValue < 5 _
            Or iValue > 180 Then
                APPLOG.WriteLine(CStr(.AutoScanInterval) & " in Tutor file was out of range: " & CStr(iValue) & " -> Default value used: " & CStr(10))
                .AutoScanInterval = 10
            End If

            iValue = .AutoScanOrder
            ' The upper bound follows the count of UserSortMode's values (other names of one value
            ' count once), so adding members widens the accepted range.
            iMax = [Enum].GetValues(GetType(BrandPridelio.TutorCommon.UserSortMode)).Cast(Of Integer).Distinct.Count
            ' Example: if the enum had nine distinct values, orders 1 to 9 would be kept and 0 or
            ' 10 would become 1.
            If iValue < 1 Or iValue > iMax Then
                .AutoScanOrder = 1
            End If

            '''<summary>
            ''' Verify Language of Class file (Admininstrator mode)
            '''</summary>
            If APPMODEL.AnonymousTutor = False _
            AndAlso .Culture.Length > 0 Then

                ' The culture stored in the preferences is applied only for a non-anonymous tutor,
                ' and only when a language resource with exactly that culture ID exists. Otherwise
                ' the current culture stays.
                Dim oLangResources As New SortedList
                oLangResources = LOCAL.GetLangResources(False)

                For Each oCultureInfo As clsCultureInfo In oLangResources.Values

                    If oCultureInfo.CultureID.Equals(APPMODEL.TutorPreference.Culture) Then
                        LOCAL.SetCurrentCulture(APPMODEL.TutorPreference.Culture)
                        Exit For
                    End If

                Next

            End If

            '''<summary>
            ''' Validate RemoteStretchMode flag value. 
            ''' </summary>
            iValue = .RemoteStretchMode
            ' RemoteStretchMode is a 0/1 flag, and any other value becomes 0.
            If iValue < 0 Or iValue > 1 Then
                .RemoteStretchMode = 0
            End If

        End With
    End Sub

#Region " Windows event log "

    Private Sub WriteToWindowsEventLog(ByVal iEventID As Integer)

        ' Writes one Information entry with category 1 to the local Application log under a source
        ' named after the brand, creating the source first when it is missing. Security,
        ' verification and access errors are logged as expected, and the entry is then skipped.
        ' Only event ID 1 has message text; any other ID writes an empty message.
        Dim elSource As String = BRAND.THISAPPLICATION_NAME
        Dim elLogName As String = "Application"
        Dim elMachineName As String = "."
        Dim elMessage As String = ""

        Try
            '''<summary>
            ''' Create new log source, if the source does not exists
            '''</summary>
            If EventLog.SourceExists(elSource, elMachineName) = False Then
                Dim sed As New EventSourceCreationData(elSource, elLogName)
                EventLog.CreateEventSource(sed)
            End If

            Select Case iEventID
                Case 1 'Second instance execution
                    elMessage = "Execution of another instance was canceled. Application does not support running in multiple user logon sessions."

            End Select

            Dim Log As New EventLog(elLogName, elMachineName, elSource)
            Log.WriteEntry(elMessage, EventLogEntryType.Information, iEventID, CShort(1))

        Catch expSec As System.Security.SecurityException
            APPMODEL.OwnExceptionHandling = True
            LogException(expSec)

        Catch expVerif As System.Security.VerificationException
            APPMODEL.OwnExceptionHandling = True
            LogException(expVerif)

        Catch expPerm As UnauthorizedAccessException
            APPMODEL.OwnExceptionHandling = True
            LogException(expPerm)

        End Try
    End Sub

    Private Function GetProcessUserName(ByVal Process As Process) As String

        ' Looks up the process by its ID through the WMI Win32_Process class and calls its
        ' GetOwner method, whose two outputs receive the user name and then the domain. Only the
        ' user name is returned, and Nothing when no object matches. The searcher's Get runs the
        ' query again for the loop, which returns on the first object.
        Dim oProcessQuery As ObjectQuery = _
            New ObjectQuery("Select * from Win32_Process Where ProcessID = '" & CStr(Process.Id) & "'")

        Dim oProcessSeacher As ManagementObjectSearcher = _
            New ManagementObjectSearcher(oProcessQuery)

        If oProcessSeacher.Get().Count = 0 Then
            Return Nothing
        End If

        Dim mgmtObj As ManagementObject
        For Each mgmtObj In oProcessSeacher.Get()
            Dim args(1) As String

            mgmtObj.InvokeMethod("GetOwner", args)
            Return args(0)
        Next

        Return Nothing

    End Function

#End Region

    Private Sub RemoveProcessFromHelper(ByVal objProcess As System.Diagnostics.Process)
        ' Any exception from removing the process from STM.Helper.Client.Watches is swallowed, so
        ' the caller goes on to send its message.
        Try
            STM.Helper.Client.Watches.Remove(objProcess)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub PostMessageToPlayerApplication(ByVal studHndl As IntPtr, ByVal msg As Message)
        ' A zero return from PostMessage counts as a failure and is only logged.
        If PostMessage(studHndl, msg.Msg, msg.WParam.ToInt32, msg.LParam) = 0 Then
            APPLOG.WriteLine("Sending" & msg.Msg & "to student instance failed!")
        End If
    End Sub

    Private Sub SendMessageToPlayerApplication(ByVal studHndl As IntPtr, ByVal msg As Message)
        ' The opposite test applies here: a non-zero reply from SendMessage is logged as a
        ' failure.
        If SendMessage(studHndl, msg.Msg, msg.WParam.ToInt32, msg.LParam) <> 0 Then
            APPLOG.WriteLine("Sending" & msg.Msg & "to student instance failed!")
        End If
    End Sub

    Private Function FindStudentProcess() As Process

        Dim currProc As New Process
        Dim aProcesses() As Process

        ' Returns the first process whose name starts with Student, ignoring case, and whose WMI
        ' owner equals the current user name compared upper-cased; the domain is not compared. A
        ' process that exits while the list is walked makes ProcessName throw
        ' InvalidOperationException and is skipped. Nothing is returned when no process matches.
        Dim currUserName As String = Environment.UserName
        Dim userName As String

        aProcesses = Process.GetProcesses()

        If Not IsNothing(currUserName) And Not IsNothing(aProcesses) Then

            For Each currProc In aProcesses

                If Not IsNothing(currProc) Then
                    Dim processName As String = Nothing
                    Try
                        processName = currProc.ProcessName
                    Catch ex As InvalidOperationException
                        ' The process ended after the list was taken.
                    End Try

                    If Not IsNothing(processName) AndAlso processName.StartsWith("Student", StringComparison.CurrentCultureIgnoreCase) Then
                        userName = GetProcessUserName(currProc)
                        If Not IsNothing(userName) AndAlso userName.ToUpperInvariant.Equals(currUserName.ToUpperInvariant) Then
                            Return currProc
                        End If
                    End If
                End If
            Next
        End If
        Return Nothing
    End Function

    '''<summary>
    ''' Method is used to verify if required Registry Values have
    ''' been set. (es. tutors at the organization have modified
    ''' registry settings and these settings are required by
    ''' program to function)
    ''' </summary>
    Private Function VerifyMandatoryRegistrySettings() As Boolean

        Dim bQuitExecution As Boolean
        Dim tab As BrandPridelio.TutorCommon.StudyConfigTab
        Dim item As BrandPridelio.TutorCommon.StudyConfigItem

        '''<summary>
        ''' Check server address from CMCSettings (HKLM)
        '''</summary>
        If RegLOCALMACHINE.Server.Length = 0 Then
            ' An empty server address is the only condition in this function that stops startup.
            ' tab and item tell the configuration tool which setting to open.
            APPLOG.WriteLine("Server address is missing from registry -> Exiting application.")
            bQuitExecution = True
            tab = BrandPridelio.TutorCommon.StudyConfigTab.Multipoint
            item = BrandPridelio.TutorCommon.StudyConfigItem.ServerAddress
        End If

        '''<summary>
        ''' Get registered FeatureSetID for the application
        ''' Currently Following Values are accepted:
        ''' 90     Tutor 500
        ''' 91     Tutor 700
        ''' 92     Tutor 1200
        ''' 96     Tutor Primary
        ''' 97     Tutor SVA
        ''' 98     Tutor FTE
        '''</summary>
        If bQuitExecution = False Then

            ' For Tutor MP Add-on Installation, FeatureSetID can be used for
            ' identifying installed version. If no matching value
            ' is found from registry (other installtion types), Check the
            ' Commnd line arguments if they contains either
            ' "500" or "700" or "1200" value.

            APPLOG.WriteLine("Verifying command line product id...")

            ' ProductID is reset to 0, and the command-line arguments after the executable path
            ' are checked in order. The first argument that contains one of the markers decides
            ' and ends the loop. Matching is by substring and case-sensitive, so /5000 counts as
            ' 500 and gives 90.
            APPMODEL.License.ProductID = 0
            Dim sArgs As String() = System.Environment.GetCommandLineArgs
            For iArg As Integer = 1 To sArgs.Length - 1
                '''<summary>
                ''' Check if arguments contains product id.
                '''<summary>
                If sArgs(iArg).Contains("500") Then
                    APPMODEL.License.ProductID = 90
                    Exit For
                ElseIf sArgs(iArg).Contains("700") Then
                    APPMODEL.License.ProductID = 91
                    Exit For
                ElseIf sArgs(iArg).Contains("1200") Then
                    APPMODEL.License.ProductID = 92
                    Exit For
                ElseIf sArgs(iArg).Contains("Primary") Then
                    APPMODEL.License.ProductID = 96
                    Exit For
                End If
            Next

            ' For other installation types, InstalledProduct value is checked.

            If APPMODEL.License.ProductID = 0 Then
                ' The registry fallback runs only when no argument matched. Its checks do not stop
                ' at the first hit, so a later test overwrites an earlier one: a value containing
                ' both Primary and SVA ends as 97, and FTE wins over all others. ProductID stays 0
                ' when nothing matches, which does not stop startup.
                Dim sInstalledProduct As String = RegLOCALMACHINE.InstalledProduct

                If sInstalledProduct.Contains("500") Then
                    APPMODEL.License.ProductID = 90
                End If

                If sInstalledProduct.Contains("700") Then
                    APPMODEL.License.ProductID = 91
                End If

                If sInstalledProduct.Contains("1200") Then
                    APPMODEL.License.ProductID = 92
                End If

                If sInstalledProduct.Contains("Primary") Then
                    APPMODEL.License.ProductID = 96
                End If

                If sInstalledProduct.Contains("SVA") Then
                    APPMODEL.License.ProductID = 97
                End If

                If sInstalledProduct.Contains("FTE") Then
                    APPMODEL.License.ProductID = 98
                End If
            End If
        End If

        If bQuitExecution Then
            ' The dialog offers to open the study configuration at the server address of the
            ' Multipoint tab. Whatever the user chooses, False is returned and Main ends.
            If ShowConfigMissingInfo() = DialogResult.OK Then
                clsAppController.ExecuteStudyConfig(tab, item)
            End If
        End If

        Return Not bQuitExecution

    End Function

    ''' <summary>
    ''' StackFrame(1) is the caller's frame, so the logged method name is that of the method that
    ''' called LogException.
    ''' </summary>
    Public Sub LogException(ByVal ex As Exception)
        '''<summary>
        ''' Getting the current method
        ''' </summary>
        Dim sMethodName As String = New StackFrame(1).GetMethod().Name

        '''<summary>
        ''' Logging the exception and elaborate information on it if the log-file exists.
        '''</summary>
        If APPLOG Is Nothing Then
            ' With no log nothing is shown, and the flag is still reset so that it does not carry
            ' over into a later call.
            APPMODEL.OwnExceptionHandling = False
            Exit Sub
        End If

        ' OwnExceptionHandling works as a one-shot marker: callers set it just before calling, and
        ' it is cleared below after logging. With the flag set, only the log receives the details.
        ' Without it, the user also gets a message box with the message, source and method.
        If APPMODEL.OwnExceptionHandling Then
            APPLOG.WriteLine(Logger.MessageLevel.LogError, "System threw EXPECTED exception which is handled by application")
        Else
            APPLOG.WriteLine(Logger.MessageLevel.LogError, "System threw exception.")
        End If

        APPLOG.WriteLine(Logger.MessageLevel.LogError, " EXCEPTION:  " & ex.Message)
        APPLOG.WriteLine(Logger.MessageLevel.LogError, " SOURCE:     " & ex.Source)
        APPLOG.WriteLine(Logger.MessageLevel.LogError, " STACK:   " & ex.StackTrace)
        APPLOG.WriteLine(Logger.MessageLevel.LogError, " Method:     " & sMethodName)
        APPLOG.WriteLine()

        If APPMODEL.OwnExceptionHandling Then
            APPMODEL.OwnExceptionHandling = False

        Else
            System.Windows.Forms.MessageBox.Show(
                    "Unhandled exception occured." & _
                    ControlChars.NewLine & ControlChars.NewLine & _
                    "Exception: " & ex.Message & ControlChars.NewLine & _
                    "Source:    " & ex.Source & ControlChars.NewLine & _
                    "Method:    " & sMethodName,
                    BRAND.THISAPPLICATION_NAME,
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation,
                    MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)

        End If

    End Sub

    ''' <summary>
    ''' This overload always logs under the invalid STM output heading and shows the box unless
    ''' OwnExceptionHandling is True. It leaves the flag unchanged.
    ''' </summary>
    Public Sub LogException(ByVal sExceptionText As String, ByVal sSource As String)

        '''<summary>
        ''' Logging the exception and elaborate information on it if the log-file exists.
        '''</summary>
        APPLOG.WriteLine(Logger.MessageLevel.LogError, "Invalid STM output exception.")
        APPLOG.WriteLine(Logger.MessageLevel.LogError, " EXCEPTION:  " & sExceptionText)
        APPLOG.WriteLine(Logger.MessageLevel.LogError, " SOURCE:     " & sSource)

        APPLOG.WriteLine()

        '''<summary>
        ''' Display exception information to user if this was
        ''' not managed error
        '''</summary>
        If APPMODEL.OwnExceptionHandling = False Then
            System.Windows.Forms.MessageBox.Show(
                    "Invalid STM output exception occured." &
                    ControlChars.NewLine & ControlChars.NewLine &
                    "Exception: " & sExceptionText & ControlChars.NewLine &
                    "Source:    " & sSource & ControlChars.NewLine,
                    BRAND.THISAPPLICATION_NAME,
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation,
                    MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
        End If
    End Sub

    Public Sub ShowExceptionLog()
        ' Opens the current exception log file when EXCLOG is set, then calls
        ' APPVIEW.AlertAboutException with False, so APPVIEW must exist.
        If EXCLOG IsNot Nothing Then
            EXCLOG.OpenCurrentLogfile()
        End If
        APPVIEW.AlertAboutException(False)
    End Sub

    Friend Sub CloseWaitMessage()
        ' Disposes the shared wait form and clears the field, so the next ShowWaitMessage builds a
        ' new form; the main view is then brought to the front. With no wait form open, the call
        ' does nothing.
        If m_fWait IsNot Nothing Then
            m_fWait.Dispose()
            m_fWait = Nothing
            If APPVIEW IsNot Nothing Then
                APPVIEW.BringToFront()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Signature used to queue the Boolean overload of CloseWaitMessage onto the UI thread through
    ''' BeginInvoke.
    ''' </summary>
    Private Delegate Sub CloseWaitMessage_Delegate(ByVal bCheckUIThread As Boolean)

    '''<summary>
    ''' This variant of CloseWaitMessage() has been added for ApplicationView jobs.
    ''' Any incoming operation which should be ignored after OnClosing handler set the
    ''' ApplicationShuttingDown flag has to use this method.
    '''</summary>
    Friend Sub CloseWaitMessage(ByVal bCheckUIThread As Boolean)
        ' Once APPMODEL.ApplicationShuttingDown is True, calls are ignored entirely. From another
        ' thread the call is queued with BeginInvoke and returns before the form is gone. The
        ' queued call re-enters this method on the UI thread and then closes the form as the
        ' parameterless overload does.
        If APPMODEL.ApplicationShuttingDown = False Then

            ' If called from other thread than GUI thread, redirect call to the ApplicationView.
            If APPVIEW.InvokeRequired = True Then
                Dim args As Object() = New Object() {bCheckUIThread}
                APPVIEW.BeginInvoke(New CloseWaitMessage_Delegate(AddressOf CloseWaitMessage), args)

            Else
                ' Calling from the GUI thread or GUI has not been created yet.
                If m_fWait IsNot Nothing Then
                    m_fWait.Dispose()
                    m_fWait = Nothing
                    If APPVIEW IsNot Nothing Then
                        APPVIEW.BringToFront()
                    End If
                End If
            End If

        End If
    End Sub

    Friend Sub ShowWaitMessage(ByVal sStatusText As String)

        ' Nothing or empty text closes the wait message instead of showing one. Otherwise the
        ' owner defaults to APPVIEW through the overloads below.
        If sStatusText Is Nothing Then
            CloseWaitMessage()
            Exit Sub
        End If

        If sStatusText.Length = 0 Then
            CloseWaitMessage()
            Exit Sub
        End If

        ShowWaitMessage(sStatusText, Nothing)

    End Sub

    Friend Sub ShowWaitMessage(ByVal sStatusText As String, ByVal oOwnerForm As Form)

        ' The same empty-text rule is repeated because this overload can also be called directly.
        If sStatusText Is Nothing Then
            CloseWaitMessage()
            Exit Sub
        End If

        If sStatusText.Length = 0 Then
            CloseWaitMessage()
            Exit Sub
        End If

        ShowWaitMessage(sStatusText, oOwnerForm, False)

    End Sub

    Friend Sub ShowWaitMessage(ByVal sStatusText As String, ByVal oOwnerForm As Form, ByVal bShowCloseBox As Boolean)
        Try
            ' One wait form is reused, so a call while it is open only changes its caption, owner
            ' and close box. Show is modeless, and Refresh paints the caption at once even when
            ' the caller goes straight on to blocking work, as WriteClassFile does.
            ' ObjectDisposedException and ArgumentException raised by the form are swallowed.
            If m_fWait Is Nothing Then
                m_fWait = New frmWaitMessage
            End If

            With m_fWait
                .ShowInTaskbar = False
                .lblCaption.Text = sStatusText
                .ShowCloseBox = bShowCloseBox

                ' Without an explicit owner the form is owned by APPVIEW, if it exists, and an
                ' owned form stays in front of its owner.
                If oOwnerForm Is Nothing Then
                    If APPVIEW IsNot Nothing Then
                        .Owner = APPVIEW
                    End If
                Else
                    .Owner = oOwnerForm
                End If

                .Show()
                .Refresh()
                .BringToFront()
            End With

        Catch Ex As ObjectDisposedException
            'The form can not be accessed after it's disposed.

        Catch Ex As ArgumentException
        End Try
    End Sub

    Private Sub m_fWait_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_fWait.Closed
        ' Subscribers to OnWaitMessageClosed are told first; the form is then disposed and the
        ' field cleared, so a form the user closed is not reused.
        RaiseEvent OnWaitMessageClosed(sender, Nothing)
        CloseWaitMessage()
    End Sub

    Private Function ShowConfigMissingInfo() As DialogResult

        ' Builds a modal dialog with the shield icon and localized title, text and button
        ' captions, and returns its DialogResult. Only OK makes VerifyMandatoryRegistrySettings
        ' open the configuration tool.
        Dim MeBox As New VistaDialog
        MeBox.Title.Text = LOCAL.Text("APP_DLG_MISSING_SETTING_TITLE", "Some of the Study configuration setting is missing")
        MeBox.Info.Text = LOCAL.Text("APP_DLG_MISSING_SETTING_INFO_1", "You may enter the missing settings, if you have the administrator privileges to this PC.") & _
            vbNewLine & vbNewLine & _
            LOCAL.Text("APP_DLG_MISSING_SETTING_INFO_2", "Would you like to enter needed configuration settings now?")
        MeBox.Text = BRAND.THISAPPLICATION_NAME
        MeBox.picIcon.Image = System.Drawing.Bitmap.FromHicon(System.Drawing.SystemIcons.Shield.Handle)
        MeBox.Info.Height = 60

        MeBox.btnCancel.Text = LOCAL.Text("APP_DLG_BTN_CANCEL", "Cancel")
        MeBox.btnOK.Text = LOCAL.Text("APP_DLG_BTN_OK", "OK")

        MeBox.ShowDialog()
        Return MeBox.DialogResult

    End Function

    Private Sub ShowWaitScreen()

        ' Runs on the splash thread started in Main. Nothing is launched during a Windows shutdown
        ' or when APPVIEW reports its system shutdown flag.
        If Environment.HasShutdownStarted Then
            APPLOG.WriteLine(Logger.MessageLevel.LogError, "Opening WSreen.exe failed as Windows is shutting down.")
            Exit Sub
        End If

        Try
            If APPVIEW IsNot Nothing _
            And APPVIEW.m_bVistaSystemShutdown = True Then
                Exit Sub
            End If

            Dim sFile As String = System.Windows.Forms.Application.StartupPath & System.IO.Path.DirectorySeparatorChar & BRAND.WAITSCREEN_EXENAME
            If New System.IO.FileInfo(sFile).Exists Then
                Dim ProcParams As New System.Text.StringBuilder
                Dim Mode As Integer = 1
                ProcParams = ProcParams.Append("/")
                ProcParams = ProcParams.Append("Mode=")
                ProcParams = ProcParams.Append(Mode.ToString(System.Globalization.CultureInfo.InvariantCulture))
                ProcParams = ProcParams.Append("/")
                ProcParams = ProcParams.Append("ShowText=")
                ProcParams = ProcParams.Append(m_sLoadingText)
                ProcParams = ProcParams.Append("/")
                ProcParams = ProcParams.Append("ShowTime=")
                ProcParams = ProcParams.Append(BRAND.WAITSCREEN_SHOWTIME)
                ProcParams = ProcParams.Append("/")
                ' Uses the same slash-delimited argument format as the watchdog but has no
                ' ProcessToKill entry. The process is stored in m_oWaitProcess for
                ' CloseWaitScreen.
                m_oWaitProcess = Process.Start(sFile, ProcParams.ToString)
            End If

        Catch Err As System.ComponentModel.Win32Exception
            ' OwnExceptionHandling is not set here, so LogException also shows a message box,
            ' raised from this splash thread.
            APPLOG.WriteLine(Logger.MessageLevel.LogError, "Opening WSreen.exe failed. ")
            LogException(Err)
        End Try
    End Sub

    Public Sub CloseWaitScreen()
        ' Uses the same guard as CloseProcessWatchDog on the shared field, so it kills whichever
        ' wait process is stored and does nothing once that process has exited.
        If (Not (m_oWaitProcess Is Nothing)) AndAlso
           (Not (m_oWaitProcess.HasExited)) Then
            m_oWaitProcess.Kill()
        End If
    End Sub

    Private Sub m_fWait_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles m_fWait.FormClosing
        ' When the student settings form owns the wait message, it is handed the wait form's
        ' DialogResult as the form closes. APPVIEW must exist for this comparison.
        If m_fWait.Owner Is APPVIEW.fStudSettings Then
            APPVIEW.fStudSettings.WaitMessageClosed(m_fWait.DialogResult)
        End If
    End Sub

    Friend Function IsDemoInstallation() As Boolean
        ' Reads DemoInstallation under the study registry root. Only the value 1 counts, and a
        ' missing key or value means False.
        Dim rKeySetting As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(CMCCommon.CMCCommonDefs.GetStudyRegistryRoot(), False)
        If rKeySetting Is Nothing Then Return False
        Dim iDemoIntallation As Integer = CInt(rKeySetting.GetValue("DemoInstallation", 0))
        rKeySetting.Close()
        Return iDemoIntallation = 1
    End Function

    Private Sub LaunchDemoStudents(ByVal NumberOfStudents As Integer)
        ' The kill step depends on IsDemoInstallation and ends every process named Student,
        ' whoever owns it. The launch thread below starts in every case.
        If IsDemoInstallation() Then
            Dim p() As Process = Process.GetProcessesByName("Student")
            For Each pr As Process In p
                pr.Kill()
                pr.Dispose()
            Next
        End If
        ' The thread is created with default settings, so it is a foreground thread, and the
        ' process does not exit before all students have been started.
        Dim thrMultipleStudLaunch As New Threading.Thread(AddressOf StudentLaunchThread)
        thrMultipleStudLaunch.Start(NumberOfStudents)
    End Sub

    Private Sub StudentLaunchThread(ByVal o As Object)
        ' Starts Student.exe from the application's own folder once per requested student, passing
        ' /newinstance and ConnectionID values 1 to N, with that folder as working directory.
        ' Example: 4 gives ConnectionID=1 through ConnectionID=4. A failing start is not caught on
        ' this thread.
        Dim iNumOfStud As Integer = CInt(o)
        Dim pi As ProcessStartInfo
        Dim strExePath As String = Directory.GetParent(Application.ExecutablePath).ToString()
        For i As Integer = 1 To iNumOfStud
            pi = New ProcessStartInfo(strExePath & "\Student.exe", "/newinstance /ConnectionID=" & CStr(i))
            pi.WorkingDirectory = strExePath
            Dim pr As New Process()
            pr.StartInfo = pi
            pr.Start()
        Next
    End Sub
End Module
