' The Preferences window (Tools > Preferences) as the tutor uses it once logged in: each option is
' clicked, typed or chosen on the window itself, then read back from the settings file or the tutor
' file it is saved in. The settings file is moved to the test's own folder.
Imports System.IO
Imports System.Linq
Imports BrandPridelio.TutorCommon
Imports Tutor400

<Collection("Tutor400")>
Public Class PreferencesTests
    Implements IClassFixture(Of TutorState), IDisposable

    Private ReadOnly m_sDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "prefs-" & Guid.NewGuid().ToString("N"))).FullName
    Private ReadOnly m_oPrefs As frmPreferencies

    Public Sub New(ByVal oState As TutorState)
        Reach.Set(Settings, "m_sAppSettingFilename", Path.Combine(m_sDir, "Tutor.Settings"))
        With TutorState.Model
            .AnonymousTutor = False
            .TutorPreference = New clsTutorPreferencies With {.Name = "Ann", .ClassDirectory = m_sDir, .ConfigFileName = Path.Combine(m_sDir, "Ann.TCF")}
            .ActiveSession = .Sessions("0")
        End With
        CType(Reach.Get(Reach.Global("APPVIEW"), "mnuPreferencies"), MenuItem).PerformClick()
        m_oPrefs = Application.OpenForms.OfType(Of frmPreferencies).Single()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Press("btnClose")
        Directory.Delete(m_sDir, True)
    End Sub

    <Fact>
    Public Sub EveryTabSectionAndOptionHasItsText()
        ' The designer names each control by its name; the texts come from the language.
        Dim lstNamed As New List(Of String)
        Dim oControls As New Stack(Of Control)({m_oPrefs})
        Do While oControls.Count > 0
            Dim oControl As Control = oControls.Pop()
            For Each oChild As Control In oControl.Controls
                oControls.Push(oChild)
            Next
            Dim sText As String = If(TypeOf oControl Is CmdButton.CmdButton, CType(oControl, CmdButton.CmdButton).ButtonText, oControl.Text)
            Dim bShowsText As Boolean = TypeOf oControl Is Label OrElse TypeOf oControl Is ButtonBase OrElse TypeOf oControl Is GroupBox OrElse TypeOf oControl Is CmdButton.CmdButton
            If bShowsText AndAlso oControl.Name.Length > 0 AndAlso sText = oControl.Name Then lstNamed.Add(oControl.Name)
        Loop
        ' Their values: the classroom server once connected, the wait text while waiting.
        Assert.Equal({"lblServer", "lblWait"}, lstNamed.OrderBy(Function(s) s))
        Assert.Equal("- Activities", Ctl(Of Label)("lblActivity").Text.Replace("+", "-"))
        Assert.Equal("Settings", Ctl(Of CmdButton.CmdButton)("btnSettings").ButtonText)
        Assert.Equal(Ctl(Of CmdButton.CmdButton)("btnLogin").Right, Ctl(Of CmdButton.CmdButton)("btnSettings").Left)
        Assert.Equal("Use students' names", Ctl(Of MenuItem)("mnuName").Text)
        Assert.Equal("Status", Ctl(Of ColumnHeader)("colStatus").Text)
    End Sub

    <Fact>
    Public Sub LanguageChosenIsSavedAsTheTutorsAndTheDefaultLanguage()
        Click("chkListLanguage")
        Dim cboLanguages As ComboBox = Ctl(Of ComboBox)("cboLanguages")
        cboLanguages.SelectedItem = cboLanguages.Items.Cast(Of clsCultureInfo).Single(Function(c) CStr(Reach.Get(c, "CultureID")) = "fi")
        Assert.Equal("fi", CType(Reach.Global("LOCAL"), clsLocalization).CurrentCulture)
        Assert.Equal("fi", ReadTutorFile().Culture)

        Click("chkSaveDefLang")
        Assert.Equal("fi", ReadSettings().Culture)
        Assert.False(Ctl(Of CheckBox)("chkSaveDefLang").Enabled)
    End Sub

    <Fact>
    Public Sub TutorNameFoldersAutoscanOrderAndThumbnailSizeAreSavedInTheTutorFile()
        Dim sMedia As String = Directory.CreateDirectory(Path.Combine(m_sDir, "media")).FullName
        Dim sSessionFiles As String = Directory.CreateDirectory(Path.Combine(m_sDir, "sessions")).FullName
        Edit("lnkTutorNameEdit", "Bea Moss")
        Edit("lnkMediaFileDirEdit", sMedia & Path.DirectorySeparatorChar)
        TutorState.Model.FileLaunchMode = FileLaunchType.CopyAndLaunch
        Edit("lnkSessionFolderEdit", sSessionFiles)
        Ctl(Of MenuItem)("mnuNameDesc").PerformClick()
        Dim thumbSlider As TrackBar = Ctl(Of TrackBar)("thumbSlider")
        thumbSlider.Value = thumbSlider.Maximum
        Reach.Call(thumbSlider, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))

        With ReadTutorFile()
            Assert.Equal({"Bea Moss", sMedia}, {.Name, .MediaFileFolder})
            Assert.Equal(sSessionFiles, TutorState.Model.SessionFilesPath)
            Assert.Equal(CInt(UserSortMode.NameDESC), .AutoScanOrder)
            Assert.Equal(thumbSlider.Maximum, .ThumbNailSizeClassroom.Height)
        End With
        Assert.Equal(sMedia, Ctl(Of LinkLabel)("lnkMediaFileDirEdit").Text)
        ' Each session has its own folder under the session files folder.
        Assert.Equal({"A", "B", "C", "D", "E", "F", "TUTOR"}, Directory.GetDirectories(sSessionFiles).Select(AddressOf Path.GetFileName).OrderBy(Function(s) s))
        Assert.Contains("Students' names in descending order", Ctl(Of LinkLabel)("lnkAutoscanScanOrder").Text)
    End Sub

    <Fact>
    Public Sub LoginAndStudentNamingAreSavedInTheSettings()
        Click("chkLoginRequest")
        Click("rbStudNameIP")
        Click("rbLoginName")

        Dim oSettings As clsAppSettings = ReadSettings()
        Assert.Equal(CInt(TutorLoginModes.Required), oSettings.TutorLoginMode)
        Assert.Equal(StudentNameSelectionType.IPAddress, CType(Reach.Get(oSettings, "StudentNameSelection"), StudentNameSelectionType))
        Assert.Equal(StudentIdentificationSelectionType.UserName, CType(Reach.Get(oSettings, "StudentIdentificationSelection"), StudentIdentificationSelectionType))
    End Sub

    ''' <summary>The tutor that the login window took from the settings stays the last tutor when an option is saved.</summary>
    <Fact>
    Public Sub LastTutorStaysWhenAnOptionIsSaved()
        ReadSettings().LastTutor = "Ann"
        Assert.Equal("Ann", Settings.LastTutor)
        Click("chkLoginRequest")
        Assert.Equal("Ann", ReadSettings().LastTutor)
    End Sub

    <Fact>
    Public Sub ActivityShownAndTutoringWindowModeAreSavedInTheViewFlags()
        Click("chkTutoring")
        Click("chkTutoringMinimized")
        Dim iFlags As ViewFlag = ReadSettings().ViewInfo
        Assert.Equal(ViewFlag.ViewTutoringActivity Or ViewFlag.Not_Minimized, iFlags And (ViewFlag.ViewTutoringActivity Or ViewFlag.Not_Minimized))

        Click("chkTutoring")
        Assert.Equal(ViewFlag.None, ReadSettings().ViewInfo And ViewFlag.ViewTutoringActivity)
    End Sub

    <Fact>
    Public Sub AudioOptionsAndTheTutorPlayerAreSaved()
        Press("btnSettings")
        Click("chkMediaFileTransferMode")
        Click("chkVADCustomSettingsEnabled")
        Click("rbVADOn")
        Ctl(Of TrackBar)("tbVADSensitivity").Value = -60
        Edit("lnkTutorPlayerEdit", "/opt/tutorplayer/TutorPlayer.exe")

        Dim oSettings As clsAppSettings = ReadSettings()
        Assert.True(oSettings.StreamTutorMediaFile)
        Assert.True(oSettings.VADCustomSettingsEnabled)
        Assert.True(oSettings.VADEnabled)
        Assert.Equal(-60, oSettings.VADSensitivity)
        Assert.Equal("/opt/tutorplayer/TutorPlayer.exe", oSettings.TutorPlayer)
        Assert.True(Ctl(Of TrackBar)("tbVADSensitivity").Visible)
        Assert.Equal("/opt/tutorplayer/TutorPlayer.exe", Ctl(Of LinkLabel)("lnkTutorPlayerEdit").Text)
    End Sub

    ''' <summary>Sharing every file launches them from the shared folder, so that mode is forced and locked.</summary>
    <Fact>
    Public Sub FileOptionsAreSavedAndAlwaysSharingForcesLaunchFromTheSharedFolder()
        Dim chkFileLaunchMode As CheckBox = Ctl(Of CheckBox)("chkFileLaunchMode")
        If chkFileLaunchMode.Checked Then Click("chkFileLaunchMode")
        Assert.Equal(CInt(FileLaunchType.CopyAndLaunch), ReadSettings().FileLaunchMode)
        Click("chkCollectSplitChannels")
        Click("rbWav")
        Click("chkFileAlwaysShare")

        Dim oSettings As clsAppSettings = ReadSettings()
        Assert.True(oSettings.FileCollectSeparateAsStereo)
        Assert.Equal(CInt(FileCollectType.CollectAsWav), oSettings.FileCollectType)
        Assert.True(oSettings.AlwaysShare)
        Assert.Equal(CInt(FileLaunchType.LaunchFromSharedFolder), oSettings.FileLaunchMode)
        Assert.False(chkFileLaunchMode.Enabled)
    End Sub

    <Fact>
    Public Sub InternetBlockingAndTheAllowedBrowsersAreSaved()
        Dim bBlocking As Boolean = Ctl(Of CheckBox)("chkInternet").Checked
        Click("chkInternet")
        Click("chkBlockOtherBrowsers")
        Edit("lnkInternetBrowserEdit", "firefox, chrome||opera")

        Dim oSettings As clsAppSettings = ReadSettings()
        Assert.Equal(Not bBlocking, oSettings.BlockInternet)
        Assert.Equal(Ctl(Of CheckBox)("chkBlockOtherBrowsers").Checked, oSettings.BlockBrowsers)
        Assert.Equal("firefox;chrome;opera", oSettings.InternetBrowsers)
    End Sub

    ''' <summary>The options are saved as the flags the start reads: a set flag turns its option off.</summary>
    <Fact>
    Public Sub ScreenTransferOptionsAreSavedAsFlags()
        If Ctl(Of CheckBox)("chkDisableScreenTransfer").Checked Then Click("chkDisableScreenTransfer")
        For Each sOption As String In {"chkFullScreen", "chkStayOnTop", "chkOnTheAir"}
            If Not Ctl(Of CheckBox)(sOption).Checked Then Click(sOption)
        Next
        Assert.Equal(0, CInt(ReadSettings().ScreenTransfer))

        Click("chkStayOnTop")
        Click("chkDisableScreenTransfer")
        Assert.Equal(ScreenTransferFlag.Disabled Or ScreenTransferFlag.OriginalTopOrder, ReadSettings().ScreenTransfer)
        Assert.False(Ctl(Of Panel)("pnlScreenTransfer").Enabled)
    End Sub

    <Fact>
    Public Sub SpeechOptionsAreSaved()
        If Not Ctl(Of CheckBox)("chkTTSSilence").Checked Then Click("chkTTSSilence")
        Ctl(Of TrackBar)("tbSilenceRatio").Value = 240
        Ctl(Of TrackBar)("tbPlaybackRate").Value = 3
        Dim bBeep As Boolean = Ctl(Of CheckBox)("chkTTSBeep").Checked
        Click("chkTTSBeep")

        Dim oSettings As clsAppSettings = ReadSettings()
        Assert.True(oSettings.TTSAutomaticSilence)
        Assert.Equal(240, oSettings.TTSAutomaticSilencePercentage)
        Assert.Equal(3, oSettings.TTSPlaybackRate)
        Assert.Equal(Not bBeep, oSettings.TTSAutomaticBeep)
        Assert.EndsWith("(240%)", Ctl(Of CheckBox)("chkTTSSilence").Text)
    End Sub

    <Fact>
    Public Sub ConnectionTypeAndUnicastAreSaved()
        Dim bUnicast As Boolean = Ctl(Of CheckBox)("chkUnicast").Checked
        Click("rbWLANFast")
        Click("chkUnicast")

        Dim oSettings As clsAppSettings = ReadSettings()
        Assert.Equal(ConnectionType.FASTWLAN, oSettings.ConnectionMode)
        Assert.Equal(Not bUnicast, oSettings.UseUnicast)
    End Sub

    <Fact>
    Public Sub VideoStreamSetupChosenIsSaved()
        For Each sChoice As String In {"rbStreamRateLow", "rbVideoSizeCIF", "rbDeinterlaceX", "rbNormNTSC", "rbComposite1"}
            Click(sChoice)
        Next

        Dim oSetup As New SortedList
        Assert.True(ReadSettings().ReadVideoStreamerProperties(oSetup))
        Assert.Equal({"low", "cif", "x", "ntsc", "compo1"}, {oSetup(6), oSetup(14), oSetup(16), oSetup(22), oSetup(27)})
    End Sub

    ''' <summary>A section title opens and closes its section; the sections below follow it.</summary>
    <Fact>
    Public Sub SectionsExpandAndCollapse()
        Dim lblAudio As Label = Ctl(Of Label)("lblAudio")
        Dim pnlAudio As Panel = Ctl(Of Panel)("pnlAudio")
        Assert.StartsWith("+", lblAudio.Text)
        Click("lblAudio")
        Assert.StartsWith("-", lblAudio.Text)
        Assert.Equal(CInt(pnlAudio.Tag), pnlAudio.Height)
        Assert.Equal(pnlAudio.Bottom, Ctl(Of Panel)("pnlFolders").Top)

        Click("picCollapseAll")
        Assert.Equal(lblAudio.Bottom, pnlAudio.Height)
        Assert.StartsWith("+", lblAudio.Text)
    End Sub

    <Fact>
    Public Sub ExtendedLoggingIsSetAndRemovingTheLogsDeletesTheLogFiles()
        Dim sData As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", m_sDir)
        Try
            Dim sLogs As String = CType(Reach.Global("APPLOG"), clsAppLogWrapper).FilePath
            Dim sOldLog As String = Path.Combine(Directory.CreateDirectory(Path.Combine(sLogs, "old")).FullName, "Tutor_old.log")
            File.WriteAllText(sOldLog, "x")
            Click("rbLogsExtended")
            Click("lnkLogsRemove")
            Assert.True(TutorState.Model.ExtremeLogging)
            Assert.False(File.Exists(sOldLog))
        Finally
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", sData)
            TutorState.Model.ExtremeLogging = False
        End Try
    End Sub

    ''' <summary>The intervals and the autoscan period are asked in seconds and kept in milliseconds or seconds.</summary>
    <Fact>
    Public Sub IntervalsAskedAreSaved()
        Answer("20")
        Reach.Call(Ctl(Of LinkLabel)("lnkThumbNailInterval"), "OnLinkClicked", New LinkLabelLinkClickedEventArgs(New LinkLabel.Link()))
        Answer("45")
        Click("lnkAutoscanPeriod")

        Assert.Equal(20000, ReadSettings().ThumbNailInterval)
        Assert.Equal(45, ReadTutorFile().AutoScanInterval)
        Assert.EndsWith("= 45", Ctl(Of LinkLabel)("lnkAutoscanPeriod").Text)
    End Sub

    ''' <summary>A new class directory takes the tutor's class files along when the tutor says so.</summary>
    <Fact>
    Public Sub ClassDirectoryChangedTakesTheClassFilesAlong()
        File.WriteAllText(Path.Combine(m_sDir, "3A.CCF"), "<Classroom ClassName=""3A""/>")
        Dim sNewDir As String = Directory.CreateDirectory(Path.Combine(m_sDir, "classes")).FullName
        Answer(Nothing, DialogResult.Yes)
        Edit("lnkClassDirEdit", sNewDir)

        Assert.True(File.Exists(Path.Combine(sNewDir, "3A.CCF")))
        Assert.Equal(sNewDir, ReadTutorFile().ClassDirectory)
    End Sub

    ''' <summary>A video streamer added by its address is listed and saved; removing it takes it away again.</summary>
    <Fact>
    Public Sub VideoStreamerAddedIsListedAndSavedThenRemoved()
        Press("btnLiveStream")
        Answer("10.1.2.3")
        Press("btnStreamServerAdd")
        Dim lstStreamers As ListView = Ctl(Of ListView)("lstStreamers")
        Assert.Equal("10.1.2.3", lstStreamers.Items(0).Text)
        Assert.Equal("10.1.2.3", CType(ReadStreamers().GetByIndex(0), Hashtable)(Streamer.Properties.ServerAddress.ToString))

        lstStreamers.Items(0).Selected = True
        Answer(Nothing, DialogResult.Yes)
        Press("btnStreamServerRemove")
        Assert.Empty(lstStreamers.Items)
        Assert.Equal(0, ReadStreamers().Count)
    End Sub

    ''' <summary>
    ''' An option that cannot be written stays chosen for this run; the next one is not even tried
    ''' and the red link tells so. The link writes the settings again.
    ''' </summary>
    <Fact>
    Public Sub UnwritableSettingsAreKeptAndTheLinkSavesThemLater()
        Dim oSettings As clsAppSettings = Settings
        Dim sFile As String = CStr(Reach.Get(oSettings, "m_sAppSettingFilename"))
        oSettings.ShowWriteErrors = False
        Reach.Set(oSettings, "m_sAppSettingFilename", Path.Combine(m_sDir, "missing", "Tutor.Settings"))
        Click("chkUnicast")
        Dim bUnicast As Boolean = TutorState.Model.UseUnicast
        Assert.Equal(Ctl(Of CheckBox)("chkUnicast").Checked, bUnicast)
        Assert.False(oSettings.WritingPossible)
        Click("chkInternet")
        Assert.Equal(Color.Red, Ctl(Of LinkLabel)("lnkApplicationException").LinkColor)
        Assert.False(File.Exists(sFile))

        Reach.Set(oSettings, "m_sAppSettingFilename", sFile)
        Dim lnkApplicationException As LinkLabel = Ctl(Of LinkLabel)("lnkApplicationException")
        Reach.Call(lnkApplicationException, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(lnkApplicationException.Links(0)))
        Assert.True(oSettings.WritingPossible)
        Assert.Equal(bUnicast, ReadSettings().UseUnicast)
    End Sub

#Region "The window and the files"

    Private Shared ReadOnly Property Settings As clsAppSettings
        Get
            Return CType(Reach.Global("APPSETTINGS"), clsAppSettings)
        End Get
    End Property

    ''' <summary>The settings as a new start reads them from the file.</summary>
    Private Function ReadSettings() As clsAppSettings
        Dim oSettings As New clsAppSettings
        oSettings.Initialize()
        Reach.Set(oSettings, "m_sAppSettingFilename", Path.Combine(m_sDir, "Tutor.Settings"))
        Return oSettings
    End Function

    Private Function ReadStreamers() As SortedList
        Dim oSettings As clsAppSettings = ReadSettings()
        Return CType(Reach.Call(oSettings, "ReadInstalledVideoStreamers"), SortedList)
    End Function

    Private Function ReadTutorFile() As clsTutorPreferencies
        Dim oTutor As clsTutorPreferencies = TutorState.Model.TutorPreference
        Try
            TutorState.Model.TutorPreference = New clsTutorPreferencies
            TutorState.Run("ReadTutorConfigFile", oTutor.ConfigFileName)
            Return TutorState.Model.TutorPreference
        Finally
            TutorState.Model.TutorPreference = oTutor
        End Try
    End Function

    Private Function Ctl(Of T)(ByVal sName As String) As T
        Return CType(Reach.Get(m_oPrefs, sName), T)
    End Function

    ''' <summary>A click on a check box, radio button, label or picture.</summary>
    Private Sub Click(ByVal sName As String)
        Reach.Call(Reach.Get(m_oPrefs, sName), "OnClick", EventArgs.Empty)
    End Sub

    Private Sub Press(ByVal sName As String)
        Dim oButton As Object = Reach.Get(m_oPrefs, sName)
        Reach.Call(oButton, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
        Reach.Call(oButton, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
    End Sub

    ''' <summary>A click on a value opens its editor in its place; Enter accepts the typed text.</summary>
    Private Sub Edit(ByVal sName As String, ByVal sText As String)
        Dim oLink As LinkLabel = Ctl(Of LinkLabel)(sName)
        Reach.Call(oLink, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
        Dim oEditor As TxtInput.InputCtrl = oLink.Parent.Controls.OfType(Of TxtInput.InputCtrl).Single()
        Dim txtInput As TextBox = CType(Reach.Get(oEditor, "txtInputCtrl"), TextBox)
        txtInput.Text = sText
        Reach.Call(txtInput, "OnKeyDown", New KeyEventArgs(Keys.Enter))
    End Sub

    ''' <summary>The next dialog the window opens gets this text and answer.</summary>
    Private Sub Answer(ByVal sText As String, Optional ByVal eAnswer As DialogResult = DialogResult.OK)
        Dim tmrAnswer As New Timer With {.Interval = 50}
        AddHandler tmrAnswer.Tick, Sub()
                                       Dim oDialog As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal)
                                       If oDialog Is Nothing Then Return
                                       tmrAnswer.Dispose()
                                       If sText IsNot Nothing Then oDialog.Controls.OfType(Of TextBox).Single().Text = sText
                                       oDialog.DialogResult = eAnswer
                                   End Sub
        tmrAnswer.Start()
    End Sub

#End Region

End Class
