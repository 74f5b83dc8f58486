' The session files, block applications, homework, program launch and video stream windows as the
' tutor works with them in a connected classroom (ScreensClassroom, which begins behind the licence
' check): each window is opened as its button or menu opens it, its buttons are pressed and its
' dialogs answered, and the result is read from the disk or from the state the stand-in keeps for
' the students.
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Tutor400

<Collection("Tutor400")>
Public Class ScreensTests
    Implements IClassFixture(Of ScreensClassroom), IDisposable

    Private ReadOnly m_oRoom As ScreensClassroom
    Private ReadOnly m_sDir As String

    Public Sub New(ByVal oRoom As ScreensClassroom)
        m_oRoom = oRoom
        m_sDir = Directory.CreateDirectory(Path.Combine(oRoom.Folder, Guid.NewGuid().ToString("N"))).FullName
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(o) o IsNot Model.View AndAlso o.Visible).ToList()
            If TypeOf f Is frmSessionFiles OrElse TypeOf f Is frmBlockApp OrElse TypeOf f Is frmHomeWorkView OrElse TypeOf f Is frmLaunchFilePrg Then f.Close()
        Next
        ScreensClassroom.Events.Deliver()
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
        Dim oDrop As New DataObject(DataFormats.FileDrop, New String() {sOutside})
        TutorState.Friendly(fFiles, "ListView_DragDrop", lstB, New DragEventArgs(oDrop, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        WaitFor(Function() File.Exists(Path.Combine(sRoot, "B", "outside.txt")))

        ' Removing the file from session A asks first.
        Dim lstA As ListView = FileList(fFiles, "0")
        WaitFor(Function() lstA.Items.Cast(Of ListViewItem).Any(Function(i) i.Text = "lesson.txt"))
        SelectItem(lstA, "lesson.txt")
        TutorState.Friendly(fFiles, "ListView_GotFocus", lstA, EventArgs.Empty)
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
        TutorState.Friendly(fFiles, "ListView_GotFocus", lstTutor, EventArgs.Empty)
        Press(Ctl(Of CmdButton.CmdButton)(fFiles, "btnCopyLaunch"))
        ' The stand-in copies the file to the session's share and the session's students open it.
        Assert.Equal({"$SHARE$SessionFiles/reading.txt"}, Documents(oSes))
        Dim oItem As ListViewItem = lstTutor.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "reading.txt")
        Assert.Equal("A", oItem.SubItems(4).Text.Trim)

        ' Closing asks whether the students may save first.
        oItem.Selected = True
        Dim bSaveOffered As Boolean
        Answer(DialogResult.Yes, Sub(fDialog)
                                     bSaveOffered = Ctl(Of CheckBox)(fDialog, "chkAllowSave").Enabled
                                     Ctl(Of CheckBox)(fDialog, "chkAllowSave").Checked = True
                                     TutorState.Friendly(fDialog, "btnCloseFiles_ButtonMouseClick", fDialog)
                                 End Sub)
        Press(Ctl(Of CmdButton.CmdButton)(fFiles, "btnCloseFile"))
        Assert.True(bSaveOffered)
        Assert.Empty(Documents(oSes))
    End Sub

#End Region

#Region " Helpers "

    ''' <summary>The documents the stand-in keeps open on the session's students.</summary>
    Private Shared Function Documents(ByVal oSes As clsSession) As String()
        Dim oDocs As STM.Objects.IStateList = DirectCast(oSes.STMSession, STM.Objects.IStateListOwner).StateListInterface.GetStateInterface(STM.Names.Workstation.Documents._Path)
        If oDocs Is Nothing Then Return {}
        Return Enumerable.Range(0, oDocs.Count).Select(Function(i) CStr(oDocs.GetStateListInterface(i).Type)).ToArray()
    End Function

    Private Shared Function FileList(ByVal fFiles As frmSessionFiles, ByVal sID As String) As ListView
        Return CType(CType(ScreensClassroom.Field(fFiles, "m_colFileLists"), SortedList)(sID), ListView)
    End Function

    ''' <summary>A control of the window, by its field name.</summary>
    Private Shared Function Ctl(Of T)(ByVal oForm As Object, ByVal sName As String) As T
        Return CType(ScreensClassroom.Field(oForm, sName), T)
    End Function

    Private Shared Sub SelectItem(ByVal lst As ListView, ByVal sText As String)
        For Each oItem As ListViewItem In lst.Items
            oItem.Selected = (oItem.Text = sText)
        Next
    End Sub

    ''' <summary>A left click on the button, as the mouse gives it.</summary>
    Private Shared Sub Press(ByVal btn As CmdButton.CmdButton)
        Dim oArgs As New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0)
        For Each sEvent As String In {"OnMouseDown", "OnMouseUp"}
            btn.GetType().GetMethod(sEvent, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(btn, {oArgs})
        Next
        ScreensClassroom.Events.Deliver()
    End Sub

    ''' <summary>The next dialog that shows is answered with eResult, after oSetUp has set its choices.</summary>
    Private Shared Sub Answer(ByVal eResult As DialogResult, Optional ByVal oSetUp As Action(Of Form) = Nothing)
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 Dim fDialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal AndAlso f.Visible)
                                 If fDialog Is Nothing Then Return
                                 tmr.Dispose()
                                 If oSetUp IsNot Nothing Then oSetUp(fDialog)
                                 fDialog.DialogResult = eResult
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
