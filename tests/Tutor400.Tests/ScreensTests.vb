' The session files, block applications, homework, program launch and video stream windows as the
' tutor works with them in a connected classroom (ScreensClassroom, which begins behind the licence
' check): each window is opened as its button or menu opens it, its buttons are pressed and its
' dialogs answered, and the result is read from the disk or from the state the stand-in keeps for
' the students.
Imports System.IO
Imports System.Linq
Imports Tutor400

<Collection("Tutor400")>
Public Class ScreensTests
    Implements IClassFixture(Of ScreensClassroom), IDisposable

    Private ReadOnly m_sDir As String
    ''' <summary>A dialog that no step answers is closed after a while and fails the test.</summary>
    Private ReadOnly m_tmrUnanswered As New Timer With {.Interval = 5000, .Enabled = True}
    Private m_sUnanswered As String

    Public Sub New(ByVal oRoom As ScreensClassroom)
        m_sDir = Directory.CreateDirectory(Path.Combine(oRoom.Folder, Guid.NewGuid().ToString("N"))).FullName
        AddHandler m_tmrUnanswered.Tick, Sub()
                                             For Each fDialog As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal AndAlso f.Visible).ToList()
                                                 m_sUnanswered &= fDialog.Text & ": " & String.Join(" ", fDialog.Controls.Cast(Of Control).Select(Function(c) c.Text)) & vbLf
                                                 fDialog.DialogResult = DialogResult.Cancel
                                             Next
                                         End Sub
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_tmrUnanswered.Dispose()
        For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(o) o IsNot Model.View AndAlso o.Visible).ToList()
            Dim oCopy As Threading.Thread = If(TypeOf f Is frmSessionFiles, CType(Reach.Get(f, "threadCopyFile"), Threading.Thread), Nothing)
            If TypeOf f Is frmSessionFiles OrElse TypeOf f Is frmBlockApp OrElse TypeOf f Is frmHomeWorkView OrElse TypeOf f Is frmLaunchFilePrg Then f.Close()
            ' The copy thread the close aborts ends here, not in the next test, whose own work could race its handler into a message box.
            oCopy?.Join()
        Next
        ScreensClassroom.Events.Deliver()
        Assert.True(m_sUnanswered Is Nothing, m_sUnanswered)
    End Sub

    Private Shared ReadOnly Property Model As clsAppModel
        Get
            Return TutorState.Model
        End Get
    End Property

#Region " Session files "

    ''' <summary>Opens session A's files on session folders below m_sDir, made as the program makes them.</summary>
    Private Function OpenSessionFiles(ByVal ParamArray aTutorFiles() As String) As frmSessionFiles
        Dim sRoot As String = Path.Combine(m_sDir, "files")
        Assert.True(TutorState.Run("CreateSessionFileFolders", sRoot))
        For Each sFile As String In aTutorFiles
            File.WriteAllText(Path.Combine(sRoot, "TUTOR", sFile), sFile)
        Next
        Model.SessionFilesPath = sRoot
        Model.SessionFilesTarget = Model.Sessions("0")
        Return Model.Controller.SessionFilesView
    End Function

    <Fact>
    Public Sub SessionFilesCopyAddAndRemoveOnDisk()
        Dim fFiles As frmSessionFiles = OpenSessionFiles("lesson.txt")
        Dim sRoot As String = Path.Combine(m_sDir, "files")

        ' Copy from the tutor's files to session A.
        SelectItem(Ctl(Of ListView)(fFiles, "lstTutorFiles"), "lesson.txt")
        Press(Ctl(Of CmdButton.CmdButton)(fFiles, "btnCopytoSes"))
        WaitFor(Function() File.Exists(Path.Combine(sRoot, "A", "lesson.txt")))

        ' Files dropped on session B's list are added to its folder.
        Dim sOutside As String = Path.Combine(m_sDir, "outside.txt")
        File.WriteAllText(sOutside, "x")
        Dim lstB As ListView = FileList(fFiles, "1")
        Drop(fFiles, "ListView_DragDrop", lstB, New DataObject(DataFormats.FileDrop, New String() {sOutside}))
        WaitFor(Function() File.Exists(Path.Combine(sRoot, "B", "outside.txt")))

        ' Removing the file from session A asks first.
        Dim lstA As ListView = FileList(fFiles, "0")
        WaitFor(Function() lstA.Items.Cast(Of ListViewItem).Any(Function(i) i.Text = "lesson.txt"))
        SelectItem(lstA, "lesson.txt")
        Reach.Call(fFiles, "ListView_GotFocus", lstA, EventArgs.Empty)
        Answer(DialogResult.Yes)
        Press(Ctl(Of CmdButton.CmdButton)(fFiles, "btnRemoveFile"))
        Assert.False(File.Exists(Path.Combine(sRoot, "A", "lesson.txt")))
        Assert.True(File.Exists(Path.Combine(sRoot, "TUTOR", "lesson.txt")))
    End Sub


    <Fact>
    Public Sub SessionFilesLaunchToStudentsThenClose()
        Dim fFiles As frmSessionFiles = OpenSessionFiles("reading.txt")
        Dim oSes As clsSession = Model.Sessions("0")
        Dim lstTutor As ListView = Ctl(Of ListView)(fFiles, "lstTutorFiles")
        SelectItem(lstTutor, "reading.txt")
        Reach.Call(fFiles, "ListView_GotFocus", lstTutor, EventArgs.Empty)
        Press(Ctl(Of CmdButton.CmdButton)(fFiles, "btnCopyLaunch"))
        ' The stand-in copies the file to the session's share and the session's students open it.
        Assert.Equal({"$SHARE$SessionFiles/reading.txt"}, States(oSes.STMSession, STM.Names.Workstation.Documents._Path))
        Dim oItem As ListViewItem = lstTutor.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "reading.txt")
        Assert.Equal("A", oItem.SubItems(4).Text.Trim)

        ' Closing asks whether the students may save first.
        oItem.Selected = True
        Dim bSaveOffered As Boolean
        Answer(DialogResult.Yes, Sub(fDialog)
                                     bSaveOffered = Ctl(Of CheckBox)(fDialog, "chkAllowSave").Enabled
                                     Ctl(Of CheckBox)(fDialog, "chkAllowSave").Checked = True
                                     Reach.Call(fDialog, "btnCloseFiles_ButtonMouseClick", fDialog)
                                 End Sub)
        Press(Ctl(Of CmdButton.CmdButton)(fFiles, "btnCloseFile"))
        Assert.True(bSaveOffered)
        Assert.Empty(States(oSes.STMSession, STM.Names.Workstation.Documents._Path))
    End Sub

    <Fact>
    Public Sub SessionFilesHandoutGoesToTheSessionsStudents()
        Dim fFiles As frmSessionFiles = OpenSessionFiles("sheet.txt")
        Dim lstTutor As ListView = Ctl(Of ListView)(fFiles, "lstTutorFiles")
        SelectItem(lstTutor, "sheet.txt")
        Reach.Call(fFiles, "ListView_GotFocus", lstTutor, EventArgs.Empty)
        Ctl(Of MenuItem)(fFiles, "mnuAddToHandouts").PerformClick()
        ScreensClassroom.Events.Deliver()
        Assert.Equal({Path.Combine(m_sDir, "files", "TUTOR", "sheet.txt")}, States(Model.Sessions("0").STMSession, STM.Names.Workstation.Handouts._Path))
        Assert.Empty(States(Model.Sessions("1").STMSession, STM.Names.Workstation.Handouts._Path))
    End Sub

    ''' <summary>A header click sorts the list clicked; a folder change notice refreshes its session's list.</summary>
    <Fact>
    Public Sub SessionFilesHeaderClickAndFolderNoticeReachTheirOwnList()
        Dim fFiles As frmSessionFiles = OpenSessionFiles("lesson.txt")
        Dim lstB As ListView = FileList(fFiles, "1")
        Reach.Call(fFiles, "ListView_GotFocus", Ctl(Of ListView)(fFiles, "lstTutorFiles"), EventArgs.Empty)
        Reach.Call(lstB, "OnColumnClick", New ColumnClickEventArgs(0))
        Assert.NotNull(lstB.ListViewItemSorter)

        ' The folder named with a closing separator.
        Dim sFolderB As String = Path.Combine(m_sDir, "files", "B")
        File.WriteAllText(Path.Combine(sFolderB, "new.txt"), "x")
        fFiles.FilesChanged(sFolderB & Path.DirectorySeparatorChar)
        Assert.Contains("new.txt", lstB.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
    End Sub

    <Fact>
    Public Sub SessionFilesPasteOfAFileDeletedMeanwhileIsReported()
        Dim fFiles As frmSessionFiles = OpenSessionFiles()
        Dim sGone As String = Path.Combine(m_sDir, "gone.txt")
        File.WriteAllText(sGone, "x")
        Clipboard.SetDataObject(New DataObject(DataFormats.FileDrop, New String() {sGone}))
        File.Delete(sGone)
        ' Pasted on a session's list, as a right click there leaves it.
        Reach.Set(fFiles, "m_sSelectedMouseUpFilelistID", "1")
        Ctl(Of MenuItem)(fFiles, "mnuPasteClipboard").PerformClick()
        Assert.Equal("Copying file failed", Ctl(Of Label)(fFiles, "lblStatus").Text)
    End Sub

#End Region

#Region " Block applications "

    <Fact>
    Public Sub BlockApplicationsDenyWritesTheListToTheStudents()
        APPVIEW_Click("mnuBlockAppView")
        Dim fBlock As frmBlockApp = Model.Controller.BlockAppView
        Dim lstDenied As ListView = Ctl(Of ListView)(fBlock, "lstDeniedApps")
        ' Names dragged onto the list join it unchecked; the students' own program never does.
        Drop(fBlock, "AppsList_DragDrop", lstDenied, New DataObject(DataFormats.Text, "notepad.exe;calc.exe;Student.exe"))
        Assert.Equal({"calc.exe", "notepad.exe"}, lstDenied.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t))

        lstDenied.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "notepad.exe").Checked = True
        Press(Ctl(Of CmdButton.CmdButton)(fBlock, "btnDeny"))
        Dim sMode As String = STM.Names.Workstation.Programs._Path & STM.Names._Separator & CMCCommon.CMCCommonDefs.RROBJ_WKSCTRL_PROP_APP_MAN_MODE
        For Each oStud As clsUser In Students
            Assert.Equal({"notepad.exe"}, oStud.GetBlockedApps(True).Keys.Cast(Of String))
            Assert.Equal(CMCCommon.CMCCommonDefs.RROBJ_WKS_APP_MODE_DENY, CInt(oStud.GetSTMProperty(sMode)))
        Next

        ' Switching the mode off lets the students run everything again.
        Press(Ctl(Of CmdButton.CmdButton)(fBlock, "btnDeny"))
        Assert.Equal(CMCCommon.CMCCommonDefs.RROBJ_WKS_APP_MODE_DEFAULT, CInt(Students.First.GetSTMProperty(sMode)))
    End Sub

    ''' <summary>A program running on the students cannot be denied (the Allow mode stays on), and a denied one cannot be launched.</summary>
    <Fact>
    Public Sub LaunchedProgramsAreNotDeniedAndDeniedOnesNotLaunched()
        Dim oRoom As Object = ClassroomState.MySTM.Classroom
        OpenProgramLaunch()
        Dim fPrg As frmLaunchFilePrg = CType(Reach.Get(Model.Controller, "fFilePrg"), frmLaunchFilePrg)
        Ctl(Of TextBox)(fPrg, "txtInput").Text = "calc"
        Press(Ctl(Of CmdButton.CmdButton)(fPrg, "btnLaunchPrg"))

        APPVIEW_Click("mnuBlockAppView")
        Dim fBlock As frmBlockApp = Model.Controller.BlockAppView
        Dim lstDenied As ListView = Ctl(Of ListView)(fBlock, "lstDeniedApps")
        Drop(fBlock, "AppsList_DragDrop", lstDenied, New DataObject(DataFormats.Text, "calc.exe;notepad.exe"))
        Dim oCalc As ListViewItem = lstDenied.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "calc.exe")
        Dim oNotepad As ListViewItem = lstDenied.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "notepad.exe")
        Dim btnAllow As CmdButton.CmdButton = Ctl(Of CmdButton.CmdButton)(fBlock, "btnAllow")
        Dim sMode As String = STM.Names.Workstation.Programs._Path & STM.Names._Separator & CMCCommon.CMCCommonDefs.RROBJ_WKSCTRL_PROP_APP_MAN_MODE
        Try
            Press(btnAllow)
            oCalc.Checked = True
            Dim iAsked As Integer
            Answer(DialogResult.OK, Sub(f) iAsked += 1)
            Press(Ctl(Of CmdButton.CmdButton)(fBlock, "btnDeny"))
            Assert.Equal(1, iAsked)
            Assert.Equal(CmdButton.CmdButton.ButtonStateType.Down, btnAllow.ButtonState)
            Assert.Equal(CMCCommon.CMCCommonDefs.RROBJ_WKS_APP_MODE_ALLOW, CInt(Students.First.GetSTMProperty(sMode)))

            oCalc.Checked = False
            oNotepad.Checked = True
            Press(Ctl(Of CmdButton.CmdButton)(fBlock, "btnDeny"))
            Assert.Equal(CMCCommon.CMCCommonDefs.RROBJ_WKS_APP_MODE_DENY, CInt(Students.First.GetSTMProperty(sMode)))
            Ctl(Of TextBox)(fPrg, "txtInput").Text = "notepad"
            Answer(DialogResult.OK, Sub(f) iAsked += 1)
            Press(Ctl(Of CmdButton.CmdButton)(fPrg, "btnLaunchPrg"))
            Assert.Equal(2, iAsked)
            Assert.DoesNotContain("notepad.exe", States(oRoom, STM.Names.Workstation.Programs._Path))
        Finally
            oNotepad.Checked = False
            If Ctl(Of CmdButton.CmdButton)(fBlock, "btnDeny").ButtonState = CmdButton.CmdButton.ButtonStateType.Down Then Press(Ctl(Of CmdButton.CmdButton)(fBlock, "btnDeny"))
            If btnAllow.ButtonState = CmdButton.CmdButton.ButtonStateType.Down Then Press(btnAllow)
            Press(Ctl(Of CmdButton.CmdButton)(fPrg, "btnCloseAll"))
        End Try
    End Sub

#End Region

#Region " Program launch "

    <Fact>
    Public Sub ProgramLaunchRecordsTheProgramOnTheStudentsKeepsTheShortcutAndCloses()
        OpenProgramLaunch()
        Dim fPrg As frmLaunchFilePrg = CType(Reach.Get(Model.Controller, "fFilePrg"), frmLaunchFilePrg)
        Ctl(Of TextBox)(fPrg, "txtInput").Text = "Gedit ""notes.txt"""
        Press(Ctl(Of CmdButton.CmdButton)(fPrg, "btnLaunchPrg"))
        Dim oRoom As Object = ClassroomState.MySTM.Classroom
        Assert.Equal({"gedit.exe"}, States(oRoom, STM.Names.Workstation.Programs._Path).Where(Function(n) n.EndsWith(".exe")))
        Dim oPrograms As STM.Objects.IStateList = DirectCast(oRoom, STM.Objects.IStateListOwner).StateListInterface.GetStateInterface(STM.Names.Workstation.Programs._Path)
        Assert.Equal("notes.txt", CStr(oPrograms.GetProperty("gedit.exe" & STM.Names._Separator & "ARGS")))
        Dim lstPrograms As ListView = Ctl(Of ListView)(fPrg, "lstPrograms")
        Assert.Equal("gedit.exe", CStr(lstPrograms.Items.Cast(Of ListViewItem).Single().Tag).Split(" "c)(0))

        ' The program typed is kept as a shortcut in the tutor's file when the window closes.
        Ctl(Of TextBox)(fPrg, "txtInput").Text = "gedit"
        Reach.Call(fPrg, "lnkAddShortcut_Click", fPrg, EventArgs.Empty)
        Assert.Equal({"gedit.exe"}, Ctl(Of ListView)(fPrg, "ListView1").Items.Cast(Of ListViewItem).Select(Function(i) CStr(i.Tag)))

        ' Closing all ends the program on the students.
        Press(Ctl(Of CmdButton.CmdButton)(fPrg, "btnCloseAll"))
        Assert.DoesNotContain("gedit.exe", States(oRoom, STM.Names.Workstation.Programs._Path))
        Press(Ctl(Of CmdButton.CmdButton)(fPrg, "btnClose"))
        Assert.Equal({"gedit.exe"}, Model.TutorPreference.ProgramShortcuts.Values.Cast(Of String))
        Assert.Contains("gedit.exe", File.ReadAllText(Path.Combine(Model.TutorConfPath, BRAND_File())))
    End Sub

    <Fact>
    Public Sub ProgramLaunchEscapeClosesAndKeepsTheShortcuts()
        OpenProgramLaunch()
        Dim fPrg As frmLaunchFilePrg = CType(Reach.Get(Model.Controller, "fFilePrg"), frmLaunchFilePrg)
        Ctl(Of TextBox)(fPrg, "txtInput").Text = "xterm"
        Reach.Call(fPrg, "lnkAddShortcut_Click", fPrg, EventArgs.Empty)
        Reach.Call(fPrg, "OnKeyDown", New KeyEventArgs(Keys.Escape))
        ScreensClassroom.Events.Deliver()
        Assert.Contains("xterm.exe", Model.TutorPreference.ProgramShortcuts.Values.Cast(Of String))
        ' Closed as the controller sees it, so the window opens again.
        Assert.Null(Reach.Get(Model.Controller, "fFilePrg"))
        Model.TutorPreference.ProgramShortcuts.Remove(CStr(Model.TutorPreference.ProgramShortcuts.Count - 1))
    End Sub

#End Region

#Region " Homework "

    <Fact>
    Public Sub HomeworkHandsOutAllowsReturningAndEndsIt()
        Model.HomeWorkTarget = ClassroomState.MySTM.Classroom
        Dim fHw As frmHomeWorkView = Model.Controller.HomeWorkView
        Dim sFile As String = Path.Combine(m_sDir, "task.txt")
        File.WriteAllText(sFile, "x")
        Drop(fHw, "lstFiles_DragDrop", Ctl(Of ListView)(fHw, "lstFiles"), New DataObject(DataFormats.FileDrop, New String() {sFile}))
        Dim oRoom As Object = ClassroomState.MySTM.Classroom
        Assert.Equal({sFile}, States(oRoom, STM.Names.Workstation.Handouts._Path))
        Assert.Equal({sFile}, Ctl(Of ListView)(fHw, "lstFiles").Items.Cast(Of ListViewItem).Select(Function(i) i.Text))

        ' Allow returning: the folder is made and shared, and every student is told where to return.
        Dim sCollect As String = Path.Combine(m_sDir, "returned")
        Ctl(Of CheckBox)(fHw, "chkOpenFolder").Checked = False
        Ctl(Of TextBox)(fHw, "txtCollectionPath").Text = sCollect
        Press(Ctl(Of CmdButton.CmdButton)(fHw, "btnCollect"))
        Assert.True(Directory.Exists(sCollect))
        For Each oStud As clsUser In Students
            Assert.Equal("Share_HomeworkCollect", CStr(oStud.GetSTMProperty("Homework")))
        Next

        ' Ending it takes the return folder away from the students.
        Press(Ctl(Of CmdButton.CmdButton)(fHw, "btnCollect"))
        Assert.Null(Students.First.GetSTMProperty("Homework"))
    End Sub

    ''' <summary>A folder dropped is refused as a folder; the return folder's generated name is selected whole.</summary>
    <Fact>
    Public Sub HomeworkRefusesAFolderAndSelectsTheNameOfTheReturnFolder()
        Model.StudentFilesCollectionPath = m_sDir & Path.DirectorySeparatorChar
        Try
            Model.HomeWorkTarget = ClassroomState.MySTM.Classroom
            Dim fHw As frmHomeWorkView = Model.Controller.HomeWorkView
            Dim txtPath As TextBox = Ctl(Of TextBox)(fHw, "txtCollectionPath")
            Assert.Equal(txtPath.Text.Substring(m_sDir.Length + 1), txtPath.SelectedText)

            Drop(fHw, "lstFiles_DragDrop", Ctl(Of ListView)(fHw, "lstFiles"), New DataObject(DataFormats.FileDrop, New String() {m_sDir}))
            Assert.Equal("Copying folder is not supported!", Ctl(Of Label)(fHw, "lblStatus").Text)
        Finally
            Model.StudentFilesCollectionPath = ""
        End Try
    End Sub

#End Region

#Region " Video stream "

    <Fact>
    Public Sub VideoStreamSelectFindsTheStreamerAndCreatesALiveStream()
        Dim oSettings As clsAppSettings = CType(Reach.Global("APPSETTINGS"), clsAppSettings)
        Dim sSettingsFile As String = CStr(Reach.Get(oSettings, "m_sAppSettingFilename"))
        Reach.Set(oSettings, "m_sAppSettingFilename", Path.Combine(m_sDir, "Tutor.Settings"))
        Try
            ' The streamer chosen in Preferences, and one that is not there.
            oSettings.AddStreamer("127.0.0.1", "", "", False)
            oSettings.AddStreamer("127.0.0.9", "", "", True)
            oSettings.SelectedStreamerAddress = "127.0.0.1"

            ' Opened as the session's media source opens it.
            Dim fSelect As New frmVideoStreamSelect With {.Target = Model.ActiveSession}
            Model.VideoStreamSelectView = fSelect
            Answer(DialogResult.None, Sub(f) Press(Ctl(Of CmdButton.CmdButton)(f, "btnOK")))
            Assert.Equal(DialogResult.OK, fSelect.ShowDialog())
            Model.VideoStreamSelectView = Nothing

            Assert.Equal("Classroom streamer", CStr(Model.VideoStreamServer.Server(Streamer.Properties.ServerName)))
            Assert.True(CBool(Reach.Call(Model.Controller, "IsVideoServerReady", Model.VideoStreamServer)))
            With Model.ActiveSession.SelectedVideoStream
                Assert.True(CBool(.Item(ClassroomState.MySTM.STREAM_NEWLIVESTREAM)))
                Assert.StartsWith(Model.TutorPreference.Name & " ", CStr(.Item(ClassroomState.MySTM.STREAM_GUINAME)))
            End With

            ' A streamer that does not answer is no ready server.
            Answer(DialogResult.No)
            Assert.False(CBool(Reach.Call(Model.Controller, "IsVideoServerReady", Model.AliveStreamServers("127.0.0.9"))))
        Finally
            Reach.Set(oSettings, "m_sAppSettingFilename", sSettingsFile)
        End Try
    End Sub

    ''' <summary>A saved file stream opens on the file source; the source chosen then stays through Refresh.</summary>
    <Fact>
    Public Sub VideoStreamSelectOpensOnTheSavedFileAndKeepsTheChosenSourceOnRefresh()
        Dim oSettings As clsAppSettings = CType(Reach.Global("APPSETTINGS"), clsAppSettings)
        Dim sSettingsFile As String = CStr(Reach.Get(oSettings, "m_sAppSettingFilename"))
        Reach.Set(oSettings, "m_sAppSettingFilename", Path.Combine(m_sDir, "Tutor.Settings"))
        Try
            oSettings.AddStreamer("127.0.0.1", "", "", False)
            oSettings.AddStreamer("127.0.0.9", "", "", True)
            ' The stream type as read from the server: File's text, in a string of its own.
            Model.ActiveSession.SelectedVideoStream = New Hashtable From {{Streamer.Properties.StreamType, New String(Streamer.HttpTexts.Properties.File.ToCharArray())}}
            Dim fSelect As New frmVideoStreamSelect With {.Target = Model.ActiveSession}
            Model.VideoStreamSelectView = fSelect
            Dim lstIndexes As New List(Of Integer)
            Answer(DialogResult.Cancel, Sub(f)
                                            Dim cboSource As ComboBox = Ctl(Of ComboBox)(f, "cboSource")
                                            WaitFor(Function() Not Ctl(Of Label)(f, "lblWait").Visible)
                                            lstIndexes.Add(cboSource.SelectedIndex)
                                            cboSource.SelectedIndex = 0
                                            Press(Ctl(Of CmdButton.CmdButton)(f, "btnRefresh"))
                                            WaitFor(Function() Not Ctl(Of Label)(f, "lblWait").Visible)
                                            lstIndexes.Add(cboSource.SelectedIndex)
                                        End Sub)
            fSelect.ShowDialog()
            Assert.Equal({1, 0}, lstIndexes)
        Finally
            Model.VideoStreamSelectView = Nothing
            Model.ActiveSession.SelectedVideoStream = New Hashtable
            Reach.Set(oSettings, "m_sAppSettingFilename", sSettingsFile)
        End Try
    End Sub

#End Region

#Region " Helpers "

    ''' <summary>The names the stand-in keeps below sPath for the item (the requests recorded on it).</summary>
    Private Shared Function States(ByVal oItem As Object, ByVal sPath As String) As String()
        Dim oList As STM.Objects.IStateList = DirectCast(oItem, STM.Objects.IStateListOwner).StateListInterface.GetStateInterface(sPath)
        If oList Is Nothing Then Return {}
        Return Enumerable.Range(0, oList.Count).Select(Function(i) CStr(oList.GetStateListInterface(i).Type)).ToArray()
    End Function

    Private Shared ReadOnly Property Students As IEnumerable(Of clsUser)
        Get
            Return Model.UsersList.Values.Where(Function(u) u.Accepted)
        End Get
    End Property

    ''' <summary>A menu item of the main window clicked.</summary>
    Private Shared Sub APPVIEW_Click(ByVal sItem As String)
        ' The window's load puts the item in its menu.
        If Reach.Get(Model.View, sItem) Is Nothing Then Reach.Call(Model.View, "AddProgramMenuItems", Model.View, EventArgs.Empty)
        Dim mnu As MenuItem = CType(Reach.Get(Model.View, sItem), MenuItem)
        mnu.PerformClick()
        ScreensClassroom.Events.Deliver()
    End Sub

    ''' <summary>Nothing in the program's menus opens Program launch: it opens when the model gets a target.</summary>
    Private Shared Sub OpenProgramLaunch()
        Model.FilePrgTarget = ClassroomState.MySTM.Classroom
        ScreensClassroom.Events.Deliver()
    End Sub

    Private Shared Function BRAND_File() As String
        Return CStr(CType(Reach.Global("BRAND"), Object).ANONYMOUS_TUTOR_TUTORFILE)
    End Function

    Private Shared Function FileList(ByVal fFiles As frmSessionFiles, ByVal sID As String) As ListView
        Return CType(CType(Reach.Get(fFiles, "m_colFileLists"), SortedList)(sID), ListView)
    End Function

    ''' <summary>A control of the window, by its field name.</summary>
    Private Shared Function Ctl(Of T)(ByVal oForm As Object, ByVal sName As String) As T
        Return CType(Reach.Get(oForm, sName), T)
    End Function

    ''' <summary>The data dropped on the list, as its drop handler takes it.</summary>
    Private Shared Sub Drop(ByVal oForm As Form, ByVal sHandler As String, ByVal lst As ListView, ByVal oData As DataObject)
        Reach.Call(oForm, sHandler, lst, New DragEventArgs(oData, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        ScreensClassroom.Events.Deliver()
    End Sub

    Private Shared Sub SelectItem(ByVal lst As ListView, ByVal sText As String)
        For Each oItem As ListViewItem In lst.Items
            oItem.Selected = (oItem.Text = sText)
        Next
    End Sub

    ''' <summary>A left click on the button, as the mouse gives it.</summary>
    Private Shared Sub Press(ByVal btn As CmdButton.CmdButton)
        Dim oArgs As New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0)
        For Each sEvent As String In {"OnMouseDown", "OnMouseUp"}
            Reach.Call(btn, sEvent, oArgs)
        Next
        ScreensClassroom.Events.Deliver()
    End Sub

    ''' <summary>The next dialog that shows is answered with eResult, after oSetUp has set its choices.</summary>
    Private Shared Sub Answer(ByVal eResult As DialogResult, Optional ByVal oSetUp As Action(Of Form) = Nothing)
        Dim tmr As New Timer With {.Interval = 50}
        Dim fSeen As Form = Nothing
        AddHandler tmr.Tick, Sub()
                                 ' Answered at the tick after it shows, once its modal loop has begun.
                                 Dim fDialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal AndAlso f.Visible)
                                 If fDialog Is Nothing OrElse fDialog IsNot fSeen Then
                                     fSeen = fDialog
                                     Return
                                 End If
                                 tmr.Dispose()
                                 Try
                                     If oSetUp IsNot Nothing Then oSetUp(fDialog)
                                 Finally
                                     If eResult <> DialogResult.None OrElse fDialog.Visible Then fDialog.DialogResult = If(eResult = DialogResult.None, DialogResult.Cancel, eResult)
                                 End Try
                             End Sub
        tmr.Start()
    End Sub

    ''' <summary>Lets the program's threads, watchers and posted work run until bDone holds (at most 10 s).</summary>
    Private Shared Sub WaitFor(ByVal bDone As Func(Of Boolean))
        Dim dEnd As Date = Now.AddSeconds(10)
        Do Until bDone()
            Assert.True(Now < dEnd, "timed out")
            Threading.Thread.Sleep(20)
            ScreensClassroom.Events.Deliver()
            Application.DoEvents()
        Loop
    End Sub

#End Region

End Class
