' Coordinates one classroom session: it holds a clsSession model through WithEvents and the
' activity view for that session's current activity. It passes culture, pause, CD/DVD player and
' connection notices on to the activity view, and it keeps the session's user list. It also
' answers queries about which users are accepted, grouped, positioned or playing audio. When the
' model raises ActivityChanged, the view is rebuilt for the new activity type, the activity is
' published as STM properties, any open player is closed, and each student's model, chairman and
' conference marks are cleared. Model must be assigned before almost every member is called,
' because they dereference it without checking for Nothing.
Imports BrandPridelio.TutorCommon
Imports GUICommon.Enums
Imports NCommon
Imports RoundTableLogic

Public Class clsSessionController
    Implements IDisposable


    ''' <summary>
    ''' Declared WithEvents so the handlers in the SessionModel Events region follow whatever
    ''' session is assigned through Model; assigning a new session detaches them from the old one.
    ''' </summary>
    Private WithEvents m_oModel As clsSession
    ''' <summary>
    ''' Owned by this controller: replaced only in CreateActivityView and disposed in Dispose; every
    ''' forwarding method skips it while it is Nothing.
    ''' </summary>
    Private m_ActView As clsActivityView
    ''' <summary>
    ''' Shared, so the cursor is loaded once, on the first switch to compatible selection in any
    ''' controller, and then reused by all of them.
    ''' </summary>
    Private Shared m_oMicCursor As Cursor

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' Only the activity view is released; the session model and its users are not touched, and
    ''' m_ActView keeps its reference after disposal.
    ''' </summary>
    Private Sub Dispose(disposing As Boolean)
        If disposing Then
            If m_ActView IsNot Nothing Then
                m_ActView.Dispose()
            End If
        End If
    End Sub

    Friend Property Model() As clsSession
        Get
            Return m_oModel
        End Get
        Set(ByVal Value As clsSession)
            m_oModel = Value
        End Set
    End Property

    Friend ReadOnly Property ActivityView() As clsActivityView
        Get
            Return m_ActView
        End Get
    End Property

    ''' <summary>
    ''' Refreshes the session view first, then the activity view if one exists, then stamps the
    ''' current culture on every session user, accepted or not.
    ''' </summary>
    Friend Sub CultureChanged()
        Model.View.CultureChanged()
        If Not m_ActView Is Nothing Then
            m_ActView.CultureChanged()
        End If
        'SESSION STUDENTS.
        For Each oStud As clsUser In Model.Users.Values
            oStud.Culture = LOCAL.CurrentCulture
        Next
    End Sub
    Public Sub PauseActivity(bPause As Boolean)
        If Not m_ActView Is Nothing Then
            m_ActView.PauseActivity(bPause)
        End If
    End Sub

    ''' <summary>
    ''' Track info is forwarded only when the session's audio source has the same ID as the CD entry
    ''' in AUDIOSOURCES; any other source, or a missing source or view, drops the notice.
    ''' </summary>
    Public Sub CDPlayerTrackInfoChanged(oTrack As clsCDTrack)
        If Not Model.AudioSource Is Nothing Then
            If Not m_ActView Is Nothing Then
                Dim oAudioSourceCD As clsAudioSource = CType(AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_CD.ToString), clsAudioSource)
                If Model.AudioSource.ID = oAudioSourceCD.ID Then
                    m_ActView.CDPlayerTrackInfoChanged(oTrack)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The same player state goes out with True when the session uses the CD source and with False
    ''' when it uses the DVD source; if the session's source matches neither ID, nothing is
    ''' forwarded.
    ''' </summary>
    Public Sub CDPlayerStateChanged(iState As Integer)
        If Not Model.AudioSource Is Nothing Then
            If Not m_ActView Is Nothing Then
                Dim oAudioSourceCD As clsAudioSource = CType(AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_CD.ToString), clsAudioSource)
                If Model.AudioSource.ID = oAudioSourceCD.ID Then
                    m_ActView.CDPlayerStateChanged(iState, True)
                End If
                ' The variable is reused to hold the DVD entry for the second ID comparison.
                oAudioSourceCD = CType(AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_DVD.ToString), clsAudioSource)
                If Model.AudioSource.ID = oAudioSourceCD.ID Then
                    m_ActView.CDPlayerStateChanged(iState, False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The view is told first; on a disconnect every user then loses Accepted, so the accepted-user
    ''' queries below return nothing until users are accepted again.
    ''' </summary>
    Friend Sub ConnectionChanged(bConnected As Boolean)
        If Not m_ActView Is Nothing Then
            m_ActView.ConnectionChanged(bConnected)
        End If

        'RESET ACCEPTED VALUE.
        If bConnected = False Then
            For Each oStud As clsUser In Model.Users.Values
                oStud.Accepted = False
            Next
        End If


    End Sub

    ''' <summary>
    ''' Results are keyed by ID string, the same key StudentAdd uses, so the SortedList orders them
    ''' by string comparison (e.g. "10" sorts before "9"), not numerically.
    ''' </summary>
    Friend Function GetAcceptedUsers() As SortedList(Of String, clsUser)
        Dim oAcceptedUsers As New SortedList(Of String, clsUser)
        For Each oS As clsUser In Model.Users.Values
            If oS.Accepted Then
                oAcceptedUsers.Add(oS.ID.ToString, oS)
            End If
        Next
        Return oAcceptedUsers
    End Function

    Friend Function GetNotAcceptedUsers() As SortedList(Of String, clsUser)
        Dim oNotAcceptedUsers As New SortedList(Of String, clsUser)
        For Each oS As clsUser In Model.Users.Values
            If Not oS.Accepted Then
                oNotAcceptedUsers.Add(oS.ID.ToString, oS)
            End If
        Next
        Return oNotAcceptedUsers
    End Function
    ''' <summary>
    ''' A missing "player/file/state" property is read as EVENT_STOPPED; a present value goes
    ''' through CInt, so a value that cannot convert to an integer throws.
    ''' </summary>
    Friend Function GetUserPlayerFileState(ByVal oStud As clsUser) As TEventCallback
        Dim iFileState As TEventCallback = TEventCallback.EVENT_STOPPED
        Dim iTemp As Object = oStud.GetSTMProperty("player/file/state")
        If iTemp IsNot Nothing Then
            iFileState = CType(CInt(iTemp), TEventCallback)
        End If
        Return iFileState
    End Function

    ''' <summary>
    ''' Only accepted users whose player reports playing or paused count; stopped, unset or any
    ''' other state counts as no file open.
    ''' </summary>
    Friend Function GetUsersCountWhoHasAudioFileOpen() As Integer
        Dim iCount As Integer
        For Each oS As clsUser In Model.Users.Values
            If oS.Accepted Then
                Select Case GetUserPlayerFileState(oS)
                    Case TEventCallback.EVENT_PLAYING, TEventCallback.EVENT_PAUSED
                        iCount += 1
                End Select
            End If
        Next
        Return iCount
    End Function

    Friend Function GetAcceptedUsersCount() As Integer
        Dim iCount As Integer
        For Each oS As clsUser In Model.Users.Values
            If oS.Accepted Then
                iCount += 1
            End If
        Next
        Return iCount
    End Function
    ''' <summary>
    ''' The activity type is read from each user's own Session rather than from Model, and only
    ''' interpreting-STS users in the interpreter role are counted.
    ''' </summary>
    Friend Function GetAcceptedInterpretersCount() As Integer
        Dim iCount As Integer
        For Each oS As clsUser In Model.Users.Values
            If oS.Accepted Then
                If oS.Session.ActivityType = ACTIVITIES.ACTIVITY_INTERPRETING_STS Then
                    If oS.STSRole = InterpretingControl.Role.rInterpreter Then
                        iCount += 1
                    End If
                End If
            End If
        Next
        Return iCount
    End Function

    ''' <summary>
    ''' Method returns not-grouped users in the session.
    ''' </summary>
    Friend Function GetUnGroupedUsers(ByVal oType As Object) As SortedList(Of String, clsUser)
        ' Only the runtime type of oType matters: a clsGroup selects accepted users with no Group,
        ' a Conference selects accepted users with no Conference, and any other type returns an
        ' empty list.
        Dim oUnGroupedUsers As New SortedList(Of String, clsUser)
        For Each oS As clsUser In Model.Users.Values
            If oS.Accepted Then
                If TypeOf oType Is clsGroup Then
                    If oS.Group Is Nothing Then
                        oUnGroupedUsers.Add(oS.ID.ToString, oS)
                    End If
                End If
                If TypeOf oType Is Conference Then
                    If oS.Conference Is Nothing Then
                        oUnGroupedUsers.Add(oS.ID.ToString, oS)
                    End If
                End If
            End If
        Next
        Return oUnGroupedUsers
    End Function

    ' The purpose of this method is not to change the order of students when zoomed view is switched on/off.
    Friend Function GetConnectedUsersInFixedOrder() As SortedList(Of String, clsUser)
        ' Positioned users are keyed by a run of zeros whose length equals their position, e.g.
        ' position 3 gives "000"; SortedList then orders these keys by length, so users come out
        ' in position order however the view is zoomed.
        Dim oUsersFixed As New SortedList(Of String, clsUser)
        Dim oUsersWithoutPos As New SortedList(Of String, clsUser)
        Dim oAcceptedUsers As New SortedList(Of String, clsUser)
        Dim iMaxPos As Integer = -1000
        Dim iIndex As Integer
        For Each oU As clsUser In Model.Users.Values
            If oU.Accepted = True Then oAcceptedUsers.Add(oU.ID.ToString, oU)
        Next
        For Each oS As clsUser In oAcceptedUsers.Values
            ' Val reads the leading number and Math.Abs drops a sign, so "-4" becomes 4 and key
            ' "0000". PadLeft(0) leaves "0" unchanged, so positions 0 and 1 both map to "0".
            If Len(oS.ClassroomPos) > 0 Then
                iIndex = CInt(Math.Abs(Val(oS.ClassroomPos)))
                Dim sTemp As String = "0".PadLeft(iIndex, "0"c)
                If iIndex > iMaxPos Then iMaxPos = iIndex
                ' When two users share a position key, the first in ID-key order keeps it and the
                ' later one is handled as if it had no position.
                If oUsersFixed.ContainsKey(sTemp) = False Then
                    oUsersFixed.Add(sTemp, oS)
                Else
                    oUsersWithoutPos.Add(oS.ID.ToString, oS)
                End If
            Else
                oUsersWithoutPos.Add(oS.ID.ToString, oS)
            End If
        Next
        'WE SHOULD ASSIGN POSITIONS FOR STUDENTS WITHOUT POSITIONS IN INCREASING SORT BY NAME.
        Dim oFreePosStudents As SortedList(Of String, clsUser) = Sort_UsersList(oUsersWithoutPos, UserSortMode.SORTMODE_NAME)
        ' Users without a usable position are added under the keys returned by Sort_UsersList, so
        ' where they land among the zero-string keys depends on those keys; a key equal to an
        ' existing one makes SortedList.Add throw.
        For i As Integer = 0 To oFreePosStudents.Count - 1
            Dim oS As clsUser = CType(oFreePosStudents.Values(i), clsUser)
            oUsersFixed.Add(oFreePosStudents.Keys(i), oS)
        Next
        Return oUsersFixed

    End Function

    ''' <summary>
    ''' Computes the bounding box of all student views: Left/Top start at the classroom width/height
    ''' and Right/Bottom at 0, so the first view replaces them. For example, views at X=10 and
    ''' X=200, each 100 wide, give Left 10 and Right 300. If no user has a view, the box stays
    ''' inverted.
    ''' </summary>
    Friend Sub UpdateStudentLocationArea()
        Model.StudentsLocationArea.Left = APPMODEL.ClassRoomBorders.Right - APPMODEL.ClassRoomBorders.Left
        Model.StudentsLocationArea.Right = 0
        Model.StudentsLocationArea.Top = APPMODEL.ClassRoomBorders.Bottom - APPMODEL.ClassRoomBorders.Top
        Model.StudentsLocationArea.Bottom = 0

        For Each oS As clsUser In Model.Users.Values
            If Not oS.View Is Nothing Then
                If Model.StudentsLocationArea.Left > oS.Location.X Then Model.StudentsLocationArea.Left = oS.Location.X
                If Model.StudentsLocationArea.Right < oS.Location.X + oS.View.StudentWidth Then Model.StudentsLocationArea.Right = oS.Location.X + oS.View.StudentWidth
                If Model.StudentsLocationArea.Top > oS.Location.Y Then Model.StudentsLocationArea.Top = oS.Location.Y
                If Model.StudentsLocationArea.Bottom < oS.Location.Y + oS.View.StudentHeight Then Model.StudentsLocationArea.Bottom = oS.Location.Y + oS.View.StudentHeight
            End If
        Next

    End Sub

    ''' <summary>
    ''' Switching to the type already shown exits without doing anything, so that view and its state
    ''' survive. Otherwise the old view is disposed and detached from the session before its
    ''' replacement is created, and an unknown type falls back to a self-access view.
    ''' </summary>
    Private Sub CreateActivityView(ByVal iType As Integer)
        'Create Activity View.
        If m_ActView IsNot Nothing Then
            If m_ActView.ActivityType = iType Then Exit Sub
            m_ActView.Dispose()
            m_ActView.Session = Nothing
            m_ActView.Model = Nothing
            m_ActView = Nothing
        End If
        Select Case iType
            Case ACTIVITIES.ACTIVITY_SELFACCESS
                m_ActView = New clsSelfAccessActivityView()
            Case ACTIVITIES.ACTIVITY_VOCAB
                m_ActView = New clsVocabActivityView()
            Case ACTIVITIES.ACTIVITY_WEBBROWSING
                m_ActView = New clsWebBrowsingActivityView()
            Case ACTIVITIES.ACTIVITY_TUTORING
                m_ActView = New clsTutoringActivityView()
            Case ACTIVITIES.ACTIVITY_LISTENING_COMP
                m_ActView = New clsListeningCompActivityView()
            Case ACTIVITIES.ACTIVITY_GROUP_DISCUSSION
                m_ActView = New clsDiscussionActivityView()
            Case ACTIVITIES.ACTIVITY_MODEL_IMITATION
                m_ActView = New clsModelImitationActivityView()
            Case ACTIVITIES.ACTIVITY_READING_PRACTICE
                m_ActView = New clsReadingPracticeActivityView()
            Case ACTIVITIES.ACTIVITY_ASSESSMENT_PREDEFINED
                m_ActView = New clsAPTestActivityView()
            Case ACTIVITIES.ACTIVITY_EXAM
                m_ActView = New clsExamActivityView()
            Case ACTIVITIES.ACTIVITY_ROUNDTABLE
                m_ActView = New clsRoundTableActivityView()
            Case ACTIVITIES.ACTIVITY_CUSTOM
                m_ActView = New clsCustomActivityView()
            Case ACTIVITIES.ACTIVITY_TEM4
                m_ActView = New clsTEM4ActivityView()
            Case ACTIVITIES.ACTIVITY_TEM8
                m_ActView = New clsTEM8ActivityView()
            Case ACTIVITIES.ACTIVITY_EXERCISE
                m_ActView = New clsExerciseActivityView()
            Case ACTIVITIES.ACTIVITY_PHONE
                m_ActView = New clsPhoneActivityView()
            Case ACTIVITIES.ACTIVITY_PRONOUNCE
                m_ActView = New clsPronounceActivityView()
            Case ACTIVITIES.ACTIVITY_VIDEOPAIRING
                m_ActView = New clsVideoPairingActivityView()
            Case ACTIVITIES.ACTIVITY_INTERPRETING_STS
                m_ActView = New clsInterpretingSTSActivityView()
            Case ACTIVITIES.ACTIVITY_INTERPRETING
                m_ActView = New clsInterpretingActivityView()
            Case Else
                m_ActView = New clsSelfAccessActivityView()
        End Select
        ' Session and Model have to be set before Initialize, since the new view has no other link
        ' to the session or activity.
        m_ActView.Session = Model
        m_ActView.Model = Model.Activity
        m_ActView.Initialize()
    End Sub

    Public Sub ModuleInfoChanged()
        Model.View.UpdateActivityList(APPMODEL.TutorPreference.Activities)
    End Sub

    ''' <summary>
    ''' A Nothing student is only logged. A student already present is just re-linked to this
    ''' session, with no count change, no app-controller registration and no view notice.
    ''' </summary>
    Public Sub StudentAdd(ByVal oStud As clsUser)
        If oStud Is Nothing Then
            APPLOG.WriteLine("Student NOT added to session, becausee student is nothing")
        Else
            If Model.Users.ContainsKey(oStud.ID.ToString) = False Then
                Model.Users.Add(oStud.ID.ToString, oStud)
                oStud.SessionID = Model.ID
                oStud.Session = Model
                Model.UserCount = Model.Users.Count 'TRIGERS STUDENTCOUNT CHANGED EVENT.
                ' The app controller is told before the activity view, and the view hears last, so
                ' it already finds the student in Users and the count updated.
                APPMODEL.Controller.UserAdd(oStud)
                If m_ActView IsNot Nothing Then
                    m_ActView.StudentJoinedSession(oStud)
                End If
            Else
                APPLOG.WriteLine("Student NOT added to session ID: " & oStud.ID.ToString & "  Student was already populated.")
                'TEMPORARILY USED TO KEEP STUDENT IN SESSION WHEN SUPER GROUP CHECKED/UNCHECKED.
                oStud.SessionID = Model.ID
                oStud.Session = Model
            End If
        End If

    End Sub
    ''' <summary>
    ''' The activity view is notified before the user leaves Users, so it can still see the student.
    ''' The count is updated whether or not the student is disposed; an unknown ID is logged and a
    ''' Nothing student is ignored.
    ''' </summary>
    Public Sub StudentRemove(ByVal oStud As clsUser, bDispose As Boolean)
        If oStud IsNot Nothing Then
            If Model.Users.ContainsKey(oStud.ID.ToString) Then
                If m_ActView IsNot Nothing Then
                    m_ActView.StudentLeftSession(oStud)
                End If
                Model.Users.Remove(oStud.ID.ToString)

                If APPMODEL.ExtremeLogging Then
                    APPLOG.WriteLine("Student removed from session ID: " & oStud.ID.ToString & "  Session: " & Model.Label)
                End If
                If bDispose Then
                    APPMODEL.Controller.UserRemove(oStud)
                    oStud.Dispose()
                    ' STMUser is cleared only when the app controller, after UserRemove, no longer
                    ' has any student for that workstation number and domain in MySTM's corridor.
                    If APPMODEL.Controller.GetStudentByWorkstationInfo(oStud.WSNumber, oStud.WSDomain, MySTM.Corridor) Is Nothing Then
                        If oStud.STMUser IsNot Nothing Then
                            oStud.STMUser = Nothing
                        End If
                    End If
                End If
                Model.UserCount = Model.Users.Count 'TRIGERS STUDENTCOUNT CHANGED EVENT.
            Else
                APPLOG.WriteLine("Student NOT removed from session.  Unidentified student ID: " & oStud.ID.ToString)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Unlike StudentRemove, the activity view gets no per-student notice here; every student is
    ''' disposed, the list is cleared, the count is published, and the app controller's users are
    ''' then removed as a whole.
    ''' </summary>
    Public Sub StudentRemoveAll()
        'COLLECTION MUST BE RESET BEFORE WE START REMOVING STUDENTS BECAUSE MODEL REQUESTS WORKSTATIONINDICATOR
        'ON STUDENT DISPOSAL.
        For Each oS As clsUser In Model.Users.Values
            APPLOG.WriteLine("Student removed from session: " & Model.Label & "  Name: " & oS.Name & "  ID: " & oS.ID.ToString)
            oS.Dispose()
            oS = Nothing
        Next
        Model.Users.Clear()
        Model.UserCount = Model.Users.Count 'TRIGERS STUDENTCOUNT CHANGED EVENT.

        APPMODEL.Controller.UserRemoveAll()

    End Sub


#Region " SessionModel Events "

    ''' <summary>
    ''' Order matters here: the new activity view is built before the session view and app
    ''' controller hear of the change. Activity name and type are written to STM only when an STM
    ''' session exists. An active audio source has its file cleared and its player closed, and the
    ''' session state is reset to SESSION_UNKNOWN.
    ''' </summary>
    Private Sub m_oModel_ActivityChanged(ByVal oActivity As clsActivity) Handles m_oModel.ActivityChanged
        '-----------------------------------------------------------------------------------------
        'SYNC. VIEW WITH MODEL.

        CreateActivityView(oActivity.Type)
        Model.View.SetActivityItem(oActivity)
        clsAppController.ActivityChanged(Model)
        'WRITE SESSION ACTIVITY STATUS ON STM SESSION PROPERTIES.
        If Not Model.STMSession Is Nothing Then
            Model.SetSTMProperty("activity_name", oActivity.Name, True, False)
            Model.SetSTMProperty("activity_id", oActivity.Type, True, False)
        End If
        If Not Model.AudioSource Is Nothing Then
            Model.AudioSourceFile = Nothing

            If MySTM IsNot Nothing Then
                MySTM.PlayerClose(Model)
            End If
        End If
        Model.State = SessionStates.SESSION_UNKNOWN
        APPMODEL.ClassroomControls.View.ActivityChanged(oActivity)
        '----------------------------------------------------------------------------------

        Dim sCustActivity As String = "  ActivityType: " & oActivity.Type.ToString
        If Not oActivity.CustomActivity Is Nothing Then
            sCustActivity = "  ActivityType: " & oActivity.Type.ToString & "  ActivityID: " & oActivity.CustomActivity.Id
        End If
        ' Once the application is ready, a blank line and a trailing dash run mark each activity
        ' change in the log; during startup a single plain line is written.
        If APPMODEL.ApplicationReadyToRocknRoll Then
            APPLOG.WriteLine()
            APPLOG.WriteLine("Session activity changed     ID: " & Model.ID.ToString & "  Activity: " & oActivity.Name & sCustActivity & "  ---------")
        Else
            APPLOG.WriteLine("Session activity changed     ID: " & Model.ID.ToString & "  Activity: " & oActivity.Name & sCustActivity)
        End If
        AppView.AppStatusWrite(LOCAL.Text("ACT_CHANGED_TO", "Activity changed to") & " " & oActivity.Name, True)

        ' Clears per-student model marks, chairman flags and conference links, so nothing from the
        ' previous activity is carried into the new one.
        RemoveModelStudentInformation()
        RemoveChairmanInfoFromCurrentSessionStudents()
        RemoveConferenceInfoFromCurrentSessionStudents()
    End Sub

    ''' <summary>
    ''' All model marks are cleared first; then only the given user is marked, as the model when it
    ''' equals the session's audio source user. The local workstation is never marked.
    ''' </summary>
    Private Sub m_oModel_AudioSourceUserChanged(ByVal oUser As clsUser) Handles m_oModel.AudioSourceUserChanged
        RemoveModelStudentInformation()
        'MODEL USER.
        If Not oUser Is Nothing Then
            'MASTER WORKSTATION CHAIR OF A MODEL 
            If Not oUser.Equals(MYWORKSTATION) Then
                If Model.AudioSourceUser.Equals(oUser) Then
                    oUser.View.ModelUserChanged(True)
                Else
                    oUser.View.ModelUserChanged(False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every session user must have a View here, since it is called without a Nothing check;
    ''' besides the model mark, the chairman flag is also cleared.
    ''' </summary>
    Private Sub RemoveModelStudentInformation()
        For Each oS As clsUser In Model.Users.Values
            oS.View.ModelUserChanged(False)
            oS.Chairman = False 'CLEAR PREVIOUS MODEL WORKSTATION ON MY GUI.
        Next
    End Sub
    Public Sub RemoveChairmanInfoFromCurrentSessionStudents()
        For Each oS As clsUser In Model.Users.Values
            oS.Chairman = False
        Next
    End Sub
    Public Sub RemoveConferenceInfoFromCurrentSessionStudents()
        For Each oS As clsUser In Model.Users.Values
            oS.Conference = Nothing
        Next
    End Sub
    ''' <summary>
    ''' Hit-tests each student view against the selection rectangle at up to five probe points: near
    ''' top-left (X+15, Y+15), near top-right (X+W-10, Y+15), the center, bottom-left and
    ''' bottom-right. Any probe inside highlights the student. For example, a view at (100,50) sized
    ''' 80x60 against Left 160, Right 300, Top 40, Bottom 200 fails the first probe at X=115 but
    ''' passes the second at (170,65).
    ''' </summary>
    Private Sub m_oModel_StudentSelectionAreaChanged() Handles m_oModel.StudentSelectionAreaChanged
        Dim bHilight As Boolean
        Dim bSameSession, bInRange As Boolean
        Dim iXY As Integer
        For Each oS As clsUser In Model.Users.Values
            If Not oS.View Is Nothing Then

                iXY = oS.Location.X + 15
                bInRange = IsInRange(iXY, New Point(Model.StudentSelectionArea.Left, Model.StudentSelectionArea.Right))
                iXY = oS.Location.Y + 15
                bInRange = bInRange AndAlso IsInRange(iXY, New Point(Model.StudentSelectionArea.Top, Model.StudentSelectionArea.Bottom))
                bHilight = bInRange

                If bHilight = False Then
                    iXY = oS.Location.X + oS.View.StudentWidth - 10
                    bInRange = IsInRange(iXY, New Point(Model.StudentSelectionArea.Left, Model.StudentSelectionArea.Right))
                    iXY = oS.Location.Y + 15
                    bInRange = bInRange AndAlso IsInRange(iXY, New Point(Model.StudentSelectionArea.Top, Model.StudentSelectionArea.Bottom))
                    bHilight = bHilight Or bInRange
                End If


                ' The center probe is always evaluated; the Or keeps any hit already found by the
                ' earlier probes.
                iXY = CInt(oS.Location.X + oS.View.StudentWidth / 2)
                bInRange = IsInRange(iXY, New Point(Model.StudentSelectionArea.Left, Model.StudentSelectionArea.Right))
                iXY = CInt(oS.Location.Y + oS.View.StudentHeight / 2)
                bInRange = bInRange AndAlso IsInRange(iXY, New Point(Model.StudentSelectionArea.Top, Model.StudentSelectionArea.Bottom))
                bHilight = bHilight Or bInRange

                If bHilight = False Then
                    iXY = oS.Location.X
                    bInRange = IsInRange(iXY, New Point(Model.StudentSelectionArea.Left, Model.StudentSelectionArea.Right))
                    iXY = oS.Location.Y + oS.View.StudentHeight
                    bInRange = bInRange AndAlso IsInRange(iXY, New Point(Model.StudentSelectionArea.Top, Model.StudentSelectionArea.Bottom))
                    bHilight = bHilight Or bInRange
                End If

                If bHilight = False Then
                    iXY = oS.Location.X + oS.View.StudentWidth
                    bInRange = IsInRange(iXY, New Point(Model.StudentSelectionArea.Left, Model.StudentSelectionArea.Right))
                    iXY = oS.Location.Y + oS.View.StudentHeight
                    bInRange = bInRange AndAlso IsInRange(iXY, New Point(Model.StudentSelectionArea.Top, Model.StudentSelectionArea.Bottom))
                    bHilight = bHilight Or bInRange
                End If

                ' The selection mode is read from APPMODEL.ActiveSession, not from Model. In
                ' instruct mode a hit counts only when the student's session state is unknown or
                ' this session is in the audio-source state; otherwise the highlight is forced
                ' off.
                If APPMODEL.ActiveSession.StudentSelectionState = StudSelectionState.SESSTUD_SELECTION_INSTRUCT Then
                    bSameSession = oS.Session.State = SessionStates.SESSION_UNKNOWN
                    bSameSession = bSameSession Or Model.State = SessionStates.SESSION_AUDIOSOURCE
                    If bSameSession Then
                        oS.Hilight = bHilight
                    Else
                        oS.Hilight = False
                    End If
                Else
                    oS.Hilight = bHilight
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Raised through the UserCount assignments in StudentAdd, StudentRemove and StudentRemoveAll;
    ''' it refreshes the session tab count and then the activity view.
    ''' </summary>
    Private Sub m_oModel_UserCountChanged() Handles m_oModel.StudentCountChanged
        'UPDATE SESSION STUDENT-COUNT.
        AppView.SesTabView.StudentCountChanged(Model)

        If Not m_ActView Is Nothing Then
            m_ActView.StudentCountChanged()
        End If


    End Sub

    ''' <summary>
    ''' Only accepted users are changed. Showing thumbnails adds one to APPMODEL's start delay
    ''' counter per accepted user. Hiding them reassigns Location to itself so its setter runs again
    ''' with the thumbnail off, and then the picture is reset.
    ''' </summary>
    Private Sub m_oModel_StudentThumbNailStateChanged(ByVal bVisible As Boolean) Handles m_oModel.StudentThumbNailStateChanged
        For Each oS As clsUser In Model.Users.Values
            If oS.Accepted Then
                If bVisible Then APPMODEL.ThumbNailStartDelayCounter += 1

                oS.ThumbNailView = bVisible
                If bVisible = False Then
                    oS.Location = oS.Location
                End If
                oS.View.SetStudPicture()

            End If
        Next
    End Sub

    Private Sub m_oModel_SelectedStudentChanged() Handles m_oModel.SelectedStudentChanged

        ' The selection state is reset to NONE before the STM calls, so a failed transfer does not
        ' leave the session waiting for another click.
        If Model.StudentSelectionState = StudSelectionState.SESSTUD_SELECTION_TRANSFER Then

            Model.ScreenTransferSourceUser = Model.SelectedStudent
            Model.StudentSelectionState = StudSelectionState.SESSTUD_SELECTION_NONE
            ' The And is not short-circuiting, so SessionInstruct runs even when ScreenTransfer
            ' returns False; success is reported only when both calls return True.
            If MySTM.ScreenTransfer(Model, Model.ScreenTransferSourceUser, True) _
            And MySTM.SessionInstruct(Model, Model.ScreenTransferSourceUser, True, False) Then
                'SET SCREEN TRANSFER SOURCE.
                'TUTOR CAN HAVE ONLY 1 SCREEN TRANSFER SOURCE THAT IS INSTRUCTED TO HIS ENTIRE SESSION.
                AppView.AppStatusWrite(LOCAL.Text("SES_SCREENSOURCE_SETTO", "Screen transfer source set to") & " " & Model.ScreenTransferSourceUser.Name, True)
            Else
                'SELECTION FAILED/ SOURCE STILL WASN'T TRANSFERRED/ MAIN CLASS IS NOT AWARE OF NEW SOURCE USER.
                APPLOG.WriteLine("Selecting screen transfer source to session FAILED     ID: " & Model.ID.ToString)
                AppView.AppStatusWrite(LOCAL.Text("SES_SCREENSOURCE_SET_FAILED", "Screen transfer source selection failed"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' ClassroomControls is updated only when its state differs from the model's. The mic cursor is
    ''' set only for compatible selection; in other states AppView keeps its current cursor, and the
    ''' classroom panel always copies it.
    ''' </summary>
    Private Sub m_oModel_StudentSelectionStateChanged() Handles m_oModel.StudentSelectionStateChanged
        If Not APPMODEL.ClassroomControls Is Nothing Then
            If Not APPMODEL.ClassroomControls.StudentSelectionState = Model.StudentSelectionState Then
                'changed triggers - causes existing selection to be cleared 
                APPMODEL.ClassroomControls.StudentSelectionState = Model.StudentSelectionState
            End If
        End If

        If Model.StudentSelectionState = StudSelectionState.SESSTUD_SELECTION_COMPATIBLE Then
            ' The cursor is loaded from a resource named "Mic3.ico" looked up relative to this
            ' type.
            If m_oMicCursor Is Nothing Then m_oMicCursor = New Cursor(Me.GetType(), "Mic3.ico")
            AppView.Cursor = m_oMicCursor
        End If
        AppView.pnlClassroom.Cursor = AppView.Cursor

    End Sub

    ''' <summary>
    ''' Publishes every session state change to STM as its integer value under "SessionState".
    ''' </summary>
    Private Sub m_oModel_StateChanged(ByVal iState As SessionStates) Handles m_oModel.StateChanged
        Model.SetSTMProperty("SessionState", CInt(iState), False, False)
    End Sub

#End Region

End Class
