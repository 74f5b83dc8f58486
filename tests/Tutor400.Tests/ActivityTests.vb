' Session A's activities as the tutor runs them from the activity list, which offers the licensed
' product's: the exam, the AP exam and the TEM4 and TEM8 oral tests, and the test dialog of the TEM
' tests. Each step is a click on the activity's panel; what the students would read is read back
' from the state-manager stand-in.
' The classroom begins behind the licence check (SessionActivitiesClassroom).
Imports System.IO
Imports System.Linq
Imports GUICommon.TEMActivity
Imports Tutor400

<Collection("Tutor400")>
Public Class ActivityTests
    Implements IDisposable

    Private ReadOnly m_oRoom As New SessionActivitiesClassroom
    Private ReadOnly m_sDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "activities-" & Guid.NewGuid().ToString("N"))).FullName

    Public Sub New()
        ' The settings file that a step may write, in the test's own folder.
        Reach.Set(Reach.Global("APPSETTINGS"), "m_sAppSettingFilename", Path.Combine(m_sDir, "Tutor.Settings"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ForgetWindows()
        For Each f As Form In Application.OpenForms.OfType(Of Viewer.ViewerForm).ToList()
            f.Dispose()
        Next
        m_oRoom.Dispose()
        Directory.Delete(m_sDir, True)
    End Sub

    Private Shared ReadOnly Property Session As clsSession
        Get
            Return TutorState.Model.Sessions("1")
        End Get
    End Property

    Private Shared ReadOnly Property View As Object
        Get
            Return Reach.Get(Session, "Controller.ActivityView")
        End Get
    End Property

    Private Shared ReadOnly Property State As GUICommon.Enums.SessionStates
        Get
            Return CType(Reach.Get(Session, "State"), GUICommon.Enums.SessionStates)
        End Get
    End Property

    Private Shared ReadOnly Property Students As List(Of clsUser)
        Get
            Return CType(Reach.Call(Reach.Get(Session, "Controller"), "GetAcceptedUsers"), SortedList(Of String, clsUser)).Values.ToList()
        End Get
    End Property

    ''' <summary>
    ''' Picks the activity in the session's activity list, with every activity shown, as the
    ''' Preferences' activity boxes show them.
    ''' </summary>
    Private Sub Choose(ByVal iType As Integer)
        TutorState.Model.ViewInfo = CType(&H1FFFFC, BrandPridelio.TutorCommon.ViewFlag)
        Reach.Call(Reach.Get(Session, "Controller"), "ModuleInfoChanged")
        Dim cbo As ComboBox = CType(Reach.Get(Session, "View.cboxActivities"), ComboBox)
        cbo.SelectedItem = cbo.Items.Cast(Of Object).Single(Function(a) CInt(Reach.Get(a, "Type")) = iType)
        SessionActivitiesClassroom.Events.Deliver()
        Assert.Equal(iType, CInt(Reach.Get(View, "ActivityType")))
    End Sub

    ''' <summary>
    ''' Answers the next file collect dialog with the folder, as the teacher picks it and collects.
    ''' </summary>
    Private Sub CollectInto(ByVal sCollect As String)
        OnDialog(Of frmFileCollect)(Sub(f)
                                        Reach.Get(f, "txtCollectPath").Text = sCollect
                                        Click(f, "btnCollect")
                                    End Sub)
    End Sub

    ''' <summary>
    ''' The list offers the licensed product's activities, a module's only with its licence, and the
    ''' custom activities of the settings folder.
    ''' </summary>
    <Fact>
    Public Sub TheListOffersAModuleOnlyWithItsLicenceAndTheCustomActivities()
        File.WriteAllText(Path.Combine(m_sDir, "quiz.activity"), "<CustomActivity Id=""quiz"" Name=""Pub quiz"" />")
        Reach.Set(Reach.Global("APPSETTINGS"), "m_sFolder", m_sDir)
        Dim cbo As ComboBox = CType(Reach.Get(Session, "View.cboxActivities"), ComboBox)
        Dim pOffered As Func(Of Integer, IEnumerable(Of Object)) = Function(iType) cbo.Items.Cast(Of Object).Where(Function(a) CInt(Reach.Get(a, "Type")) = iType)
        For Each bLicensed As Boolean In {False, True}
            TutorState.Model.InterpretingSTSLicenseAvailable = bLicensed
            TutorState.Model.Controller.CheckModuleLicenses()
            Assert.Equal("Pub quiz", Reach.Get(pOffered(clsActivity.ACT_CUSTOM_ACTIVITY).Single(), "Name"))
            Assert.Equal(bLicensed, pOffered(clsActivity.ACT_INTERPRETING_STS).Any())
        Next
    End Sub

    <Fact>
    Public Sub ExamIsHandedOutFromTheCollectionFolderItsViewerWatchesACallPausesItAndEndClosesIt()
        ' An exam with the list of the files it needs beside it.
        Dim sCollect As String = Path.Combine(m_sDir, "collect")
        File.WriteAllText(Path.Combine(m_sDir, "unit.exm"), "exam")
        File.WriteAllText(Path.Combine(m_sDir, "unit.exm.cfg"), "pic.png")
        File.WriteAllText(Path.Combine(m_sDir, "pic.png"), "picture")
        ' The folder keeps a file of the same name from an earlier exam.
        File.WriteAllText(Path.Combine(Directory.CreateDirectory(sCollect).FullName, "pic.png"), "old")
        Choose(clsActivity.ACT_EXAM)
        Session.ExamFile = New FileInfo(Path.Combine(m_sDir, "unit.exm"))

        CollectInto(sCollect)
        Click(View, "btnStartActivity")
        SessionActivitiesClassroom.Events.Deliver()
        Assert.Equal({"pic.png", "unit.exm"}, Directory.GetFiles(sCollect).Select(Function(s) Path.GetFileName(s)).OrderBy(Function(s) s))
        Assert.Equal("picture", File.ReadAllText(Path.Combine(sCollect, "pic.png")))
        Assert.Equal(GUICommon.Enums.SessionStates.Active, State)
        Dim sProgram As String = STM.Names.Workstation.Programs._Path & "/" & CStr(Reach.Global("BRAND").DEFAULT_EXAM_EXE)
        Assert.Equal("""" & sCollect & Path.DirectorySeparatorChar & "unit.exm""", Session.GetSTMProperty(sProgram & "/" & CMCCommon.CMCCommonDefs.RROBJ_PRGCTRL_PROP_ARGUMENTS))
        Assert.NotEqual(0, CInt(Session.GetSTMProperty("player_locked")))
        Dim oViewer As Viewer.ViewerForm = Application.OpenForms.OfType(Of Viewer.ViewerForm).Single()
        Assert.Equal(sCollect & Path.DirectorySeparatorChar, Reach.Get(oViewer, "watcherPath"))

        ' A call to the session pauses the exam; the call's end continues it, launched once.
        Dim oSTM As clsSTMController = CType(Reach.Global("MySTM"), clsSTMController)
        oSTM.SessionCall(Session, True)
        Assert.Equal(GUICommon.Enums.SessionStates.Paused, State)
        oSTM.SessionCall(Session, False)
        Assert.Equal(GUICommon.Enums.SessionStates.Active, State)
        Assert.Single(Application.OpenForms.OfType(Of Viewer.ViewerForm))

        Click(View, "btnEndActivity")
        SessionActivitiesClassroom.Events.Deliver()
        Assert.Equal(GUICommon.Enums.SessionStates.Stopped, State)
        Assert.Null(Session.GetSTMProperty(sProgram))
        Assert.Equal(0, CInt(Session.GetSTMProperty("player_locked")))
        ' The viewer stays, its progress still running.
        Assert.True(oViewer.Visible)
    End Sub

    <Fact>
    Public Sub ExamCancelledAtItsFolderDoesNotStart()
        File.WriteAllText(Path.Combine(m_sDir, "unit.exm"), "exam")
        Choose(clsActivity.ACT_EXAM)
        Session.ExamFile = New FileInfo(Path.Combine(m_sDir, "unit.exm"))
        OnDialog(Of frmFileCollect)(Sub(f)
                                        Reach.Get(f, "txtCollectPath").Text = Path.Combine(m_sDir, "collect")
                                        Click(f, "btnClose")
                                    End Sub)
        Click(View, "btnStartActivity")
        SessionActivitiesClassroom.Events.Deliver()
        Assert.Equal(GUICommon.Enums.SessionStates.Unknown, State)
        Assert.False(Directory.Exists(Path.Combine(m_sDir, "collect")))
        Assert.Empty(Application.OpenForms.OfType(Of Viewer.ViewerForm))
    End Sub

    <Fact>
    Public Sub ExamWhoseListedFileIsMissingSaysSoAndStartsOnlyOnceTheFileIsCopied()
        Dim sCollect As String = Path.Combine(m_sDir, "collect")
        File.WriteAllText(Path.Combine(m_sDir, "unit.exm"), "exam")
        File.WriteAllText(Path.Combine(m_sDir, "unit.exm.cfg"), "pic.png")
        Choose(clsActivity.ACT_EXAM)
        Session.ExamFile = New FileInfo(Path.Combine(m_sDir, "unit.exm"))
        Dim lstMessages As New List(Of String)
        For Each bMissing As Boolean In {True, False}
            If bMissing Then OnMessage(lstMessages) Else File.WriteAllText(Path.Combine(m_sDir, "pic.png"), "picture")
            CollectInto(sCollect)
            Click(View, "btnStartActivity")
            SessionActivitiesClassroom.Events.Deliver()
            Assert.Equal(If(bMissing, GUICommon.Enums.SessionStates.Unknown, GUICommon.Enums.SessionStates.Active), State)
        Next
        Assert.StartsWith("Could not copy the test file", Assert.Single(lstMessages))
        Assert.True(File.Exists(Path.Combine(sCollect, "pic.png")))
    End Sub

    <Fact>
    Public Sub ExamPreviewWithoutTheExamPlayerSaysSoOnceAndStopsWaiting()
        ' The exam player is not in this source: the preview copies the exam and cannot open it.
        Dim sExam As String = "preview-" & Guid.NewGuid().ToString("N") & ".exm"
        File.WriteAllText(Path.Combine(m_sDir, sExam), "exam")
        ' Its listed file, of which an earlier preview left a copy.
        File.WriteAllText(Path.Combine(m_sDir, sExam & ".cfg"), sExam & ".png")
        File.WriteAllText(Path.Combine(m_sDir, sExam & ".png"), "picture")
        File.WriteAllText(Path.Combine(Path.GetTempPath(), sExam & ".png"), "old")
        Session.ExamFile = New FileInfo(Path.Combine(m_sDir, sExam))
        Choose(clsActivity.ACT_EXAM)
        Dim lstMessages As New List(Of String)
        OnMessage(lstMessages)
        OnMessage(lstMessages)
        Try
            Click(View, "btnPreview")
            Assert.True(File.Exists(Path.Combine(Path.GetTempPath(), sExam)))
            Assert.Equal("picture", File.ReadAllText(Path.Combine(Path.GetTempPath(), sExam & ".png")))
        Finally
            File.Delete(Path.Combine(Path.GetTempPath(), sExam))
            File.Delete(Path.Combine(Path.GetTempPath(), sExam & ".png"))
        End Try
        Assert.StartsWith("Exam file could not be opened.", Assert.Single(lstMessages))
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) TypeOf f Is frmWaitMessage)
    End Sub

    <Fact>
    Public Sub ExamWhoseCopiesAreHeldOpenSaysSoAtPreviewAndStartAndStopsWaiting()
        Dim sExam As String = "held-" & Guid.NewGuid().ToString("N") & ".exm"
        Dim sCollect As String = Directory.CreateDirectory(Path.Combine(m_sDir, "collect")).FullName
        File.WriteAllText(Path.Combine(m_sDir, sExam), "exam")
        Session.ExamFile = New FileInfo(Path.Combine(m_sDir, sExam))
        Choose(clsActivity.ACT_EXAM)
        Dim lstMessages As New List(Of String)
        ' The copies in the temp and collection folders are held open, as a running exam program holds them.
        Using fsTemp As New FileStream(Path.Combine(Path.GetTempPath(), sExam), FileMode.Create, FileAccess.ReadWrite, FileShare.None),
              fsCollect As New FileStream(Path.Combine(sCollect, sExam), FileMode.Create, FileAccess.ReadWrite, FileShare.None)
            OnMessage(lstMessages)
            Click(View, "btnPreview")
            CollectInto(sCollect)
            OnMessage(lstMessages)
            Click(View, "btnStartActivity")
            SessionActivitiesClassroom.Events.Deliver()
        End Using
        File.Delete(Path.Combine(Path.GetTempPath(), sExam))
        Assert.Equal(2, lstMessages.Count)
        Assert.StartsWith("Exam file could not be opened.", lstMessages(0))
        Assert.StartsWith("Could not copy the test file", lstMessages(1))
        Assert.Equal(GUICommon.Enums.SessionStates.Unknown, State)
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) TypeOf f Is frmWaitMessage)
    End Sub

    <Fact>
    Public Sub APExamTestsAudioTakesRecordsAndPlaysTheIDsThenRecordsTheExamThroughPauseAndContinue()
        Choose(clsActivity.ACT_APTEST)
        Dim oStud As clsUser = Students(0)
        Assert.Equal(GUICommon.Enums.GetPlayerLockRegularActivity, CInt(oStud.GetSTMProperty("player_locked")))

        Click(View, "btnTestAudio")
        Assert.Equal(GUICommon.Enums.SessionStates.Active, State)
        Click(View, "btnTestAudio")
        Assert.Equal(GUICommon.Enums.SessionStates.Stopped, State)

        Click(View, "btnStudID")
        Assert.Equal(8, CInt(oStud.GetSTMProperty("Activities/APExam/DigitCount")))
        For i As Integer = 0 To Students.Count - 1
            StudentSets(Students(i), "Activities/APExam/UserID", "2024000" & i)
        Next
        Assert.Equal("20240000", oStud.TestID)
        Assert.Equal("AskingIDDone", Reach.Get(View, "m_CurrentState").ToString)

        Click(View, "btnRecordID")
        Assert.True(CBool(oStud.GetSTMProperty("player/record")))
        Click(View, "btnRecordID")
        Assert.False(CBool(oStud.GetSTMProperty("player/record")))

        ' The recorded IDs played back: the student whose player did not play is named, also in
        ' a translated text.
        Click(View, "btnPlayId")
        Assert.Equal(0, CInt(oStud.GetSTMProperty("player/seek")))
        For i As Integer = 0 To 2
            StudentSets(Students(i), "player/state", 3)
        Next
        Dim lstMessages As New List(Of String)
        OnMessage(lstMessages)
        Click(View, "btnPlayId")
        Assert.EndsWith(Students(3).Name & ". Check the workstations.", String.Join("", lstMessages))
        Dim oTexts As Dictionary(Of String, String) = CType(Reach.Get(Reach.Global("LOCAL"), "m_Texts"), Dictionary(Of String, String))
        oTexts("APTEST_STUDENTPLAYERS_NOTPLAYING") = "Diese Spieler haben die ID nicht abgespielt: {0}. Arbeitsplaetze pruefen."
        Click(View, "btnPlayId")
        OnMessage(lstMessages)
        Click(View, "btnPlayId")
        oTexts.Remove("APTEST_STUDENTPLAYERS_NOTPLAYING")
        Assert.EndsWith(Students(3).Name & ". Arbeitsplaetze pruefen.", String.Join("", lstMessages))

        Click(View, "btnStartActivity")
        Assert.Equal(GUICommon.Enums.SessionStates.Active, State)
        Assert.True(CBool(oStud.GetSTMProperty("player/record")))
        Click(View, "btnStartActivity")
        Assert.Equal(GUICommon.Enums.SessionStates.Paused, State)
        Assert.False(CBool(oStud.GetSTMProperty("player/record")))
        Click(View, "btnStartActivity")
        Assert.Equal(GUICommon.Enums.SessionStates.Active, State)

        ' The end collects the students' test files.
        Dim eCollect As frmFileCollect.FileCollectType = Nothing
        OnDialog(Of frmFileCollect)(Sub(f)
                                        eCollect = f.CollectType
                                        Click(f, "btnClose")
                                    End Sub)
        Click(View, "btnEndActivity")
        Assert.Equal(GUICommon.Enums.SessionStates.Stopped, State)
        Assert.Equal(frmFileCollect.FileCollectType.APTestFile, eCollect)
        Assert.Null(oStud.GetSTMProperty("player/record"))
    End Sub

    <Fact>
    Public Sub APExamWaitsWhileTwoStudentsGiveTheSameID()
        Choose(clsActivity.ACT_APTEST)
        Click(View, "btnTestAudio")
        Click(View, "btnTestAudio")
        Click(View, "btnStudID")
        For i As Integer = 0 To Students.Count - 1
            StudentSets(Students(i), "Activities/APExam/UserID", "2024000" & (i Mod 3))
        Next
        Assert.Equal("AskingID", Reach.Get(View, "m_CurrentState").ToString)
        StudentSets(Students(3), "Activities/APExam/UserID", "20240003")
        Assert.Equal("AskingIDDone", Reach.Get(View, "m_CurrentState").ToString)
    End Sub

    ''' <summary>
    ''' A start that finds two IDs alike reopens the ID round, which the tutor can close again; an
    ''' ID changed while the exam runs leaves the exam's pause alone.
    ''' </summary>
    <Fact>
    Public Sub APExamReopensTheIDRoundAtAStartWithTwoIDsAlikeAndKeepsTheExamAtAChangedID()
        Choose(clsActivity.ACT_APTEST)
        Click(View, "btnTestAudio")
        Click(View, "btnTestAudio")
        Click(View, "btnStudID")
        For i As Integer = 0 To Students.Count - 1
            StudentSets(Students(i), "Activities/APExam/UserID", "2024000" & i)
        Next
        Click(View, "btnRecordID")
        Click(View, "btnRecordID")
        StudentSets(Students(0), "Activities/APExam/UserID", "20240001")
        OnDialog(Of frmStudIDCloseDialog)(Sub(f) Click(f, "btnApply"))
        Click(View, "btnStartActivity")
        Assert.Equal("AskingID", Reach.Get(View, "m_CurrentState").ToString)
        Assert.True(CType(Reach.Get(View, "btnStudID"), Control).Enabled)

        For i As Integer = 0 To 1
            StudentSets(Students(i), "Activities/APExam/UserID", "2024000" & i)
        Next
        Assert.Equal("AskingIDDone", Reach.Get(View, "m_CurrentState").ToString)
        Click(View, "btnRecordID")
        Click(View, "btnRecordID")
        Click(View, "btnStartActivity")
        Assert.Equal(GUICommon.Enums.SessionStates.Active, State)
        StudentSets(Students(1), "Activities/APExam/UserID", "20240009")
        Click(View, "btnStartActivity")
        Assert.Equal(GUICommon.Enums.SessionStates.Paused, State)
    End Sub

    ''' <summary>
    ''' The TEM tests take the students' IDs of 14 characters and the institute's data; their
    ''' result database is Jet's, which Mono lacks, so the test parts stay closed.
    ''' </summary>
    <Theory, InlineData(clsActivity.ACT_TEM4), InlineData(clsActivity.ACT_TEM8)>
    Public Sub TEMTestTakesIDsAndTheInstituteThenStopsAtItsResultDatabase(ByVal iType As Integer)
        Choose(iType)
        Click(View, "btnStudID")
        Assert.All(Students, Sub(u) Assert.Equal("Waiting for ID...", u.TestID))
        Assert.Equal(0, CInt(Students(0).GetSTMProperty("player_locked")))
        For i As Integer = 0 To Students.Count - 1
            StudentSets(Students(i), "Activities/TEM/UserID", "202401010000" & i)
        Next
        Assert.Equal(TestState.RequestIDs, CType(Reach.Get(View, "m_CurrentState"), TestState))
        For i As Integer = 0 To Students.Count - 1
            StudentSets(Students(i), "Activities/TEM/UserID", "2024010100000" & i)
        Next
        Assert.Equal(TestState.IDs_DONE, CType(Reach.Get(View, "m_CurrentState"), TestState))

        ' The collection path and streamed media chosen in the preferences.
        TutorState.Model.StudentFilesCollectionPath = m_sDir
        TutorState.Model.StreamTutorMediaFile = True
        Dim sFolder As String = Nothing
        Dim lstMessages As New List(Of String)
        OnDialog(Of frmTEMView)(Sub(f)
                                    Reach.Get(f, "txtInstName").Text = "Uni"
                                    Reach.Get(f, "txtExamNr").Text = "7"
                                    sFolder = Reach.Get(f, "txtCollectPath").Text
                                    OnMessage(lstMessages)
                                    Click(f, "btnOK")
                                End Sub)
        Click(View, "btnInstituteID")
        Assert.Equal(Path.Combine(m_sDir, "Uni_7"), sFolder)
        Assert.True(Directory.Exists(sFolder))
        Assert.Equal({"Initializing the database failed."}, lstMessages)
        Assert.False(CType(Reach.Get(View, "pnlTestBG"), Control).Enabled)
    End Sub

    <Fact>
    Public Sub TEMRetellPlaysTheFileThenRecordsForItsRecordingTime()
        Dim oInfo As New clsTEMInfo With {.TestState = TestState.Retell_Ready}
        Dim lstCommands As New List(Of frmTEMView.PlayerCommand)
        Using f As New frmTEMView With {.TEMInfo = oInfo}
            AddHandler f.PlayerCommandChanged, Sub(c) lstCommands.Add(c)
            OnDialog(Of frmTEMView)(Sub(d)
                                        Click(d, "btnPlayerPlay")
                                        Assert.False(CType(Reach.Get(d, "btnPlayerRecord"), Control).Enabled)
                                        Click(d, "btnPlayerPlay")
                                        Click(d, "btnPlayerRecord")
                                        For i As Integer = 0 To oInfo.RetellRecordTime
                                            Reach.Call(d, "tmrAction_Tick", Nothing, EventArgs.Empty)
                                        Next
                                    End Sub)
            Assert.Equal(DialogResult.OK, f.ShowDialog())
        End Using
        Assert.Equal(New frmTEMView.PlayerCommand() {frmTEMView.PlayerCommand.StartPlay, frmTEMView.PlayerCommand.StopPlay, frmTEMView.PlayerCommand.StartRecord}, lstCommands.ToArray())
    End Sub

    ''' <summary>
    ''' The activities that run with Start and End alone: Start starts, pauses and continues, End
    ''' ends and collects what the activity collects. A start asks about a missing media source
    ''' only where the activity has a source list.
    ''' </summary>
    <Theory>
    <InlineData(clsActivity.ACT_MODEL_IMIT, "", "StudentAudioFile", True)>
    <InlineData(clsActivity.ACT_ROUND_TABLE, "Current Media source selection is None! Are you sure you want to start the activity without Media source?", "", False)>
    <InlineData(clsActivity.ACT_PRONOUNCE, "", "PronounceFiles", False)>
    Public Sub ActivityStartsPausesContinuesAndEnds(ByVal iType As Integer, ByVal sQuestion As String, ByVal sCollected As String, ByVal bRecords As Boolean)
        Choose(iType)
        Dim oStud As clsUser = Students(0)
        Dim lstMessages As New List(Of String)
        OnMessage(lstMessages)
        Click(View, "btnStartActivity")
        Assert.Equal(sQuestion, String.Join("", lstMessages))
        Assert.Equal(GUICommon.Enums.SessionStates.Active, State)
        Assert.Equal(If(bRecords, CObj(True), Nothing), oStud.GetSTMProperty("player/record"))
        Click(View, "btnStartActivity")
        Assert.Equal(GUICommon.Enums.SessionStates.Paused, State)
        Assert.Equal("Continue", CType(Reach.Get(View, "btnStartActivity"), CmdButton.CmdButton).ButtonText)
        Click(View, "btnStartActivity")
        Assert.Equal(GUICommon.Enums.SessionStates.Active, State)

        Dim sCollectType As String = ""
        OnDialog(Of frmFileCollect)(Sub(f)
                                        sCollectType = f.CollectType.ToString
                                        Click(f, "btnClose")
                                    End Sub)
        Click(View, "btnEndActivity")
        Assert.Equal(GUICommon.Enums.SessionStates.Stopped, State)
        Assert.Equal(sCollected, sCollectType)
        Assert.False(CType(Reach.Get(View, "btnEndActivity"), Control).Enabled)
    End Sub

End Class
