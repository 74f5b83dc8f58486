' A connected classroom for the session activities' tests, and Reach, by which all the tests reach
' the program's Friend members.
Imports System.Reflection
Imports System.Threading
Imports GUICommon.Enums
Imports Tutor400

''' <summary>
''' A connected classroom, built for a test and disposed after it: the program's state as the start
''' builds it (TutorState), a class of four students in session B sitting at the stand-in's
''' workstations, then the program's own connection to the state-manager stand-in, whose events are
''' queued (Events) and delivered on the test's thread. The tests begin behind the licence check: the
''' licence request made at the login is answered by the stand-in's refusal, and that answer is held
''' back, so the program goes on as a granted licence lets it.
''' </summary>
Public Class SessionActivitiesClassroom
    Implements IDisposable

    Public Shared Events As HeldEvents
    Private ReadOnly m_oState As TutorState

    Public Sub New()
        ' The stand-in posts its events to the context its Initialize finds.
        Events = New HeldEvents
        Dim oContext As SynchronizationContext = SynchronizationContext.Current
        WindowsFormsSynchronizationContext.AutoInstall = False
        SynchronizationContext.SetSynchronizationContext(Events)
        Try
            m_oState = New TutorState()
        Finally
            SynchronizationContext.SetSynchronizationContext(oContext)
            WindowsFormsSynchronizationContext.AutoInstall = True
        End Try
        With TutorState.Model
            ' The main window's handle, as it is shown.
            Dim hWnd As IntPtr = .View.Handle
            ' The activities the tutor's preferences show besides those always shown.
            Reach.Set(TutorState.Model, "ViewInfo", CInt(Reach.Get(TutorState.Model, "ViewInfo")) Or APPVIEWINFO.LISTENING_COMPREHENSION Or APPVIEWINFO.VIDEOVOCABULARY)
            For Each oSes As clsSession In .Sessions.Values
                oSes.Controller.ModuleInfoChanged()
            Next
            ' The exam wizard is installed, and the network is a wireless one, where discussions are held.
            .ExamWizardInstalled = True
            .ConnectionMode = BrandPridelio.TutorCommon.ConnectionType.FastWLAN
            For i As Integer = 1 To 4
                .Sessions("1").Controller.StudentAdd(New clsUser With {.ID = i, .Name = "Student " & i, .WSDomain = "CLASSROOM", .WSNumber = i.ToString, .ComputerName = "STUDENT-0" & i, .LoginName = "student0" & i, .Location = New Point(60 * i, 60)})
            Next
            clsAppController.PopulateStudents()
            .ActiveSessionID = "1"
            .ActiveSession = .Sessions("1")
            .ApplicationReadyToRocknRoll = True
            .StudentFilesCollectionPath = IO.Path.Combine(IO.Path.GetTempPath(), "tutor400-collect")
        End With
        Dim oSTM As Object = Reach.Global("MySTM")
        Assert.True(CBool(Reach.Call(oSTM, "Connect")))
        ' Connected, server version, logging in, logged in, login done: the login done asks for the
        ' licence last, and its refusal is the last event queued then.
        Events.Deliver(5)
        Events.HoldBackLast()
        ' What a licence's answer does, as soon as it comes: its time-out stops; a granted licence
        ' goes on to check the modules, recording among them, which joining the classroom waits for.
        ' Here Study 1200's, its module licences giving pronunciation and conference interpreting.
        CType(Reach.Get(oSTM, "tmrLicenseTimeOut"), Windows.Forms.Timer).Enabled = False
        With TutorState.Model
            .License.ProductID = 92
            .PronounceAvailable = True
            .InterpretingSTSLicenseAvailable = True
        End With
        TutorState.Model.Controller.CheckModuleLicenses()
        Events.Deliver()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_oState.Dispose()
    End Sub

End Class

''' <summary>The program's Friend members, reached by name.</summary>
Public Module Reach
    Private Const ANY As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    Public Function [Global](ByVal sName As String) As Object
        Return GetType(clsAppModel).Assembly.GetType("Tutor400.modMain").GetField(sName).GetValue(Nothing)
    End Function

    ''' <summary>A member's value; a dotted path goes member by member.</summary>
    Public Function [Get](ByVal o As Object, ByVal sName As String) As Object
        For Each sPart As String In sName.Split("."c)
            o = Member(o, sPart).GetValue(o)
        Next
        Return o
    End Function

    Public Sub [Set](ByVal o As Object, ByVal sName As String, ByVal value As Object)
        Member(o, sName).SetValue(o, value)
    End Sub

    Public Function [Call](ByVal o As Object, ByVal sName As String, ByVal ParamArray aArgs() As Object) As Object
        For Each t As Type In Types(o)
            For Each m As MethodInfo In t.GetMethods(ANY Or BindingFlags.DeclaredOnly)
                If m.Name = sName AndAlso m.GetParameters().Length = aArgs.Length Then Return m.Invoke(o, aArgs)
            Next
        Next
        Throw New MissingMethodException(o.GetType().Name, sName)
    End Function

    ''' <summary>A field or property by name, of the type or a base type.</summary>
    Private Function Member(ByVal o As Object, ByVal sName As String) As Object
        For Each t As Type In Types(o)
            Dim p As PropertyInfo = t.GetProperty(sName, ANY Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing AndAlso p.GetIndexParameters().Length = 0 Then Return p
            Dim f As FieldInfo = t.GetField(sName, ANY Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return f
        Next
        Throw New MissingMemberException(o.GetType().Name, sName)
    End Function

    Private Iterator Function Types(ByVal o As Object) As IEnumerable(Of Type)
        Dim t As Type = o.GetType()
        Do While t IsNot Nothing
            Yield t
            t = t.BaseType
        Loop
    End Function

End Module
