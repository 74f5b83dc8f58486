' The main window's File menu (class files, attendance report, exit) and Tools > Admin > Add/Remove
' tutors, as the tutor uses them once logged in: each dialog is driven on the window itself, and its
' result read back from the files written and from the program's state. The tests begin behind the
' licence check: the state is the one TutorState builds up to the tutor login, and the module check
' that a granted licence makes gives the sessions their activities.
Imports System.IO
Imports System.Linq
Imports BrandPridelio.TutorCommon
Imports Tutor400

<Collection("Tutor400")>
Public Class FileMenuTests
    Implements IClassFixture(Of TutorState), IDisposable

    Private ReadOnly m_sDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "filemenu-" & Guid.NewGuid().ToString("N"))).FullName
    Private ReadOnly m_lstShown As New List(Of String)

    Public Sub New(ByVal oState As TutorState)
        With TutorState.Model
            .AnonymousTutor = False
            .TutorConfPath = m_sDir
            .TemplateClassFileName = Path.Combine(m_sDir, "TemplateClass.CCT")
            .TutorPreference = New clsTutorPreferencies With {.Name = "Ann", .ClassDirectory = m_sDir, .ConfigFileName = Path.Combine(m_sDir, "Ann.TCF")}
            .ClassFileName = ""
            .ClassFileType = ClassFileType.Unknown
            .ApplicationShuttingDown = False
        End With
        Reach.Call(TutorState.Model.Controller, "RemoveLayoutStudents")
        TutorState.Model.Controller.CheckModuleLicenses()
        TutorState.Model.SaveClassfile = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_sDir, True)
    End Sub

    <Fact>
    Public Sub OpenRemoveListsTheClassFilesCCFMakerWritesAndRemovesTheChosenOne()
        ' CCFMaker writes its class files with a lower-case extension.
        WriteClass("3A", "3A.ccf")
        WriteClass("4C", "4C.ccf")
        Using fOpen As New frmOpenClassFile
            fOpen.Show()
            Assert.Equal({"Empty class", "3A", "4C"}, ClassList(fOpen))

            ClassItem(fOpen, "4C").Selected = True
            Answer("Yes")
            Press(fOpen, "btnRemove")
            Assert.False(File.Exists(Path.Combine(m_sDir, "4C.ccf")))
            Assert.Equal({"Empty class", "3A"}, ClassList(fOpen))
        End Using
    End Sub

    <Fact>
    Public Sub ClassSavedAsThenOpenedIsTheSameClass()
        TutorState.Model.Sessions("1").Controller.StudentAdd(New clsUser With {.ID = 7, .Name = "Cy Dunn", .WSDomain = "CLASSROOM", .WSNumber = "7", .Location = New Point(60, 120)})
        WhenShown(Of frmSaveClassfile)(Sub(f)
                                           Dim txtName As TextBox = CType(Reach.Get(f, "txtClassName"), TextBox)
                                           txtName.Text = "5B"
                                           Reach.Call(txtName, "OnKeyUp", New KeyEventArgs(Keys.B))
                                           Press(f, "btnSave")
                                       End Sub)
        Assert.Equal(DialogResult.OK, Reach.Call(TutorState.Model.Controller, "ShowSaveClassWindow"))
        Dim sFile As String = Path.Combine(m_sDir, "5B.CCF")
        Assert.Equal({sFile, ClassFileType.ClassFile.ToString, "False"}, {TutorState.Model.ClassFileName, TutorState.Model.ClassFileType.ToString, TutorState.Model.SaveClassfile.ToString})

        Reach.Call(TutorState.Model.Controller, "RemoveLayoutStudents")
        TutorState.Model.ClassName = "other"
        OpenFromDialog("5B")
        Assert.Equal({"5B", sFile}, {TutorState.Model.ClassName, TutorState.Model.ClassFileName})
        Dim oStud As clsUser = TutorState.Model.UsersList("7")
        Assert.Equal({"Cy Dunn", "1"}, {oStud.Name, oStud.SessionID})
        Assert.Equal(New Point(60, 120), oStud.Location)
    End Sub

    ''' <summary>A class that fails its check leaves the dialog open; one whose file name begins with a long number opens.</summary>
    <Fact>
    Public Sub ClassThatFailsKeepsTheDialogOpenAndANumberedOneOpens()
        WriteClass("3A", "20240105093000.ccf")
        ' Listed by its class name, but without sessions it fails the check.
        File.WriteAllText(Path.Combine(m_sDir, "6D.ccf"), "<Class><Classroom ClassName=""6D"" /></Class>")
        Dim bOpenAfterFailure As Boolean
        WhenShown(Of frmOpenClassFile)(Sub(f)
                                           ClassItem(f, "6D").Selected = True
                                           Answer("OK")
                                           Press(f, "btnOK")
                                           bOpenAfterFailure = f.Visible
                                           ClassItem(f, "3A").Selected = True
                                           Press(f, "btnOK")
                                       End Sub)
        Reach.Call(TutorState.Model.Controller, "ShowOpenClassWindow")
        Assert.True(bOpenAfterFailure)
        Assert.Equal(Path.Combine(m_sDir, "20240105093000.ccf"), TutorState.Model.ClassFileName)
    End Sub

    ''' <summary>The empty class has no file: its students go, and Save asks for a name.</summary>
    <Fact>
    Public Sub EmptyClassOpenedHasNoFileSoSaveAsksForAName()
        WriteClass("3A", "3A.ccf")
        OpenFromDialog("3A")
        Assert.Equal(2, TutorState.Model.UsersList.Count)

        OpenFromDialog("Empty class")
        Assert.Equal({"", "", ClassFileType.Unknown.ToString}, {TutorState.Model.ClassName, TutorState.Model.ClassFileName, TutorState.Model.ClassFileType.ToString})
        Assert.Empty(TutorState.Model.UsersList)

        TutorState.Model.SaveClassfile = True
        WhenShown(Of frmSaveClassfile)(Sub(f) Press(f, "btnCancel"))
        CType(Reach.Get(TutorState.Model.View, "mnuClassSave"), MenuItem).PerformClick()
        Assert.Equal({"frmOpenClassFile", "frmOpenClassFile", "frmSaveClassfile"}, m_lstShown)
    End Sub

    <Fact>
    Public Sub TutorAddedThenRemovedWithItsClassFolder()
        Using fLogin As New frmTutorLogin(frmTutorLogin.ShowMode.AddRemove)
            fLogin.Show()
            WhenShown(Of frmAddTutor)(Sub(f)
                                          Dim txtName As TextBox = CType(Reach.Get(f, "txtTutorName"), TextBox)
                                          txtName.Text = "Dan Ek"
                                          Reach.Call(txtName, "OnKeyUp", New KeyEventArgs(Keys.K))
                                          Press(f, "btnSave")
                                      End Sub)
            Press(fLogin, "btnAdd")
            Dim sFile As String = Path.Combine(m_sDir, "Dan Ek.TCF")
            Assert.Contains("Name=""Dan Ek""", File.ReadAllText(sFile))
            Assert.True(Directory.Exists(Path.Combine(m_sDir, "Dan Ek")))
            ' The window is the tutor's again once the dialog has closed.
            Assert.True(fLogin.Enabled)
            Dim lstTutors As ListView = CType(Reach.Get(fLogin, "lstTutors"), ListView)
            Assert.Equal({"Anonymous", "Dan Ek"}, lstTutors.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))

            lstTutors.Items(1).Selected = True
            Answer("Yes")
            Press(fLogin, "btnRemove")
            Assert.False(File.Exists(sFile))
            Assert.False(Directory.Exists(Path.Combine(m_sDir, "Dan Ek")))
            Assert.Equal({"Anonymous"}, lstTutors.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        End Using
    End Sub

    ''' <summary>Each session lists its accepted students; those not accepted are listed once as absent.</summary>
    <Fact>
    Public Sub AttendanceReportListsEachSessionsStudentsThenTheAbsent()
        WriteClass("3A", "3A.ccf")
        OpenFromDialog("3A")
        TutorState.Model.Sessions("1").Controller.StudentAdd(New clsUser With {.ID = 3, .Name = "Cy Dunn", .WSDomain = "CLASSROOM", .WSNumber = "3"})
        TutorState.Model.UsersList("1").Accepted = True
        TutorState.Model.UsersList("3").Accepted = True
        Dim sReport As String = Path.Combine(m_sDir, "attendance.TXT")
        WhenShownNamed("DialogForm", Sub(f)
                                         ' Mono's file dialog: its file name box and its Save button.
                                         Dim oDialog As Object = Reach.Get(f, "owner")
                                         CType(Reach.Get(oDialog, "fileNameComboBox"), ComboBox).Text = sReport
                                         CType(Reach.Get(oDialog, "openSaveButton"), Button).PerformClick()
                                     End Sub)
        CType(Reach.Get(TutorState.Model.View, "mnuCreateAttendanceReport"), MenuItem).PerformClick()
        Dim aLines() As String = File.ReadAllLines(sReport)
        Assert.StartsWith("Pridelio Study Attendance Report ", aLines(0))
        Assert.Equal({"Class name: 3A", "", "Session A (1 student)", "Ann Lee", "", "Session B (1 student)", "Cy Dunn", "", "Absent (1 student)", "Bo Park"}, aLines.Skip(1))
    End Sub

    ''' <summary>Cancel on the unsaved-changes question keeps the program running, nothing saved.</summary>
    <Fact>
    Public Sub ExitWithUnsavedChangesCancelledKeepsRunning()
        TutorState.Model.ClassFileName = Path.Combine(m_sDir, "3A.ccf")
        TutorState.Model.ClassFileType = ClassFileType.ClassFile
        TutorState.Model.SaveClassfile = True
        Answer("Cancel")
        TutorState.Model.Controller.ExitApplication(True)
        Assert.Equal({"MessageBoxForm"}, m_lstShown)
        Assert.False(TutorState.Model.ApplicationShuttingDown)
        Assert.False(TutorState.Model.View.IsDisposed)
        Assert.False(File.Exists(TutorState.Model.ClassFileName))
    End Sub

    ''' <summary>Saving a class that has no file asks for its name; cancelling that keeps the program running.</summary>
    <Fact>
    Public Sub ExitSavingAClassWithoutFileAsksForANameAndItsCancelKeepsRunning()
        TutorState.Model.SaveClassfile = True
        Answer("Yes")
        WhenShown(Of frmSaveClassfile)(Sub(f) Press(f, "btnCancel"))
        TutorState.Model.Controller.ExitApplication(True)
        Assert.Equal({"MessageBoxForm", "frmSaveClassfile"}, m_lstShown)
        Assert.False(TutorState.Model.ApplicationShuttingDown)
        Assert.False(TutorState.Model.View.IsDisposed)
    End Sub

    ''' <summary>
    ''' After a class change whose excluded students all came to the corridor, the next change
    ''' waits the corridor watcher's full five ticks for its own before giving them up.
    ''' </summary>
    <Fact>
    Public Sub NextClassChangeWaitsTheWatchersFullTimeForItsExcludedStudents()
        Dim oExcluded As SortedList = TutorState.Model.ExcludedStudents
        Reach.Call(TutorState.Model.Controller, "StartCorridorWatcher")
        oExcluded.Add("CLASSROOM:1", 1)
        For i As Integer = 1 To 3
            WatcherTick()
        Next
        oExcluded.Clear()
        WatcherTick()

        Reach.Call(TutorState.Model.Controller, "StartCorridorWatcher")
        oExcluded.Add("CLASSROOM:2", 2)
        For i As Integer = 1 To 4
            WatcherTick()
        Next
        Assert.Equal(1, oExcluded.Count)
        oExcluded.Clear()
        WatcherTick()
    End Sub

#Region " Helpers "

    ''' <summary>Writes the current class under a class name, as Save as does.</summary>
    Private Sub WriteClass(ByVal sClass As String, ByVal sFile As String)
        Reach.Call(TutorState.Model.Controller, "RemoveLayoutStudents")
        TutorState.Model.ClassName = sClass
        TutorState.Model.Sessions("0").Controller.StudentAdd(New clsUser With {.ID = 1, .Name = "Ann Lee", .WSDomain = "CLASSROOM", .WSNumber = "1"})
        TutorState.Model.Sessions("0").Controller.StudentAdd(New clsUser With {.ID = 2, .Name = "Bo Park", .WSDomain = "CLASSROOM", .WSNumber = "2", .Location = New Point(60, 0)})
        Assert.True(TutorState.Run("WriteClassFile", Path.Combine(m_sDir, sFile)))
        Reach.Call(TutorState.Model.Controller, "RemoveLayoutStudents")
        TutorState.Model.Controller.CheckModuleLicenses()
        TutorState.Model.SaveClassfile = False
    End Sub

    ''' <summary>File > Class file > Open/Remove, choosing a class and OK.</summary>
    Private Sub OpenFromDialog(ByVal sClass As String)
        WhenShown(Of frmOpenClassFile)(Sub(f)
                                           ClassItem(f, sClass).Selected = True
                                           Press(f, "btnOK")
                                       End Sub)
        Reach.Call(TutorState.Model.Controller, "ShowOpenClassWindow")
    End Sub

    Private Shared Function ClassList(ByVal fOpen As frmOpenClassFile) As IEnumerable(Of String)
        Return CType(Reach.Get(fOpen, "lstClasses"), ListView).Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
    End Function

    Private Shared Function ClassItem(ByVal fOpen As frmOpenClassFile, ByVal sClass As String) As ListViewItem
        Return CType(Reach.Get(fOpen, "lstClasses"), ListView).Items.Cast(Of ListViewItem).Single(Function(i) i.Text = sClass)
    End Function

    Private Shared Sub WatcherTick()
        Reach.Call(TutorState.Model.Controller, "tmrCorridorWatcher_Tick", Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>Acts on a window of type T as soon as it shows, from inside its modal loop.</summary>
    Private Sub WhenShown(Of T As Form)(ByVal aAct As Action(Of T))
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 Dim f As T = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(o) o.Visible)
                                 If f Is Nothing Then Return
                                 tmr.Dispose()
                                 m_lstShown.Add(GetType(T).Name)
                                 aAct(f)
                             End Sub
        tmr.Start()
    End Sub

    ''' <summary>Acts on one of the framework's own windows (a file dialog) as soon as it shows.</summary>
    Private Sub WhenShownNamed(ByVal sType As String, ByVal aAct As Action(Of Form))
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 Dim f As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(o) o.GetType().Name = sType AndAlso o.Visible)
                                 If f Is Nothing Then Return
                                 tmr.Dispose()
                                 aAct(f)
                             End Sub
        tmr.Start()
    End Sub

    ''' <summary>Answers the next message box with the button of that text.</summary>
    Private Sub Answer(ByVal sButton As String)
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 Dim f As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(o) o.GetType().Name = "MessageBoxForm" AndAlso o.Visible)
                                 If f Is Nothing Then Return
                                 tmr.Dispose()
                                 m_lstShown.Add("MessageBoxForm")
                                 f.Controls.OfType(Of Button).Single(Function(b) b.Text.Replace("&", "") = sButton).PerformClick()
                             End Sub
        tmr.Start()
    End Sub

    ''' <summary>A click on one of the program's own buttons.</summary>
    Private Shared Sub Press(ByVal oForm As Form, ByVal sName As String)
        Dim oButton As Object = Reach.Get(oForm, sName)
        Reach.Call(oButton, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
        Reach.Call(oButton, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
    End Sub

#End Region

End Class
