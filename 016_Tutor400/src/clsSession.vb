' Keeps the model of one classroom session: the view and controller that receive it as Model, its
' users, the audio source choice, an activity timer and a media player, plus queries and writes
' against the session's shared state. Player callbacks travel from the player through
' IPlayerOperationsWrapper into IPlayerEventsWrapper events. This class handles those events on
' the UI thread and turns them into PlayerState changes, controller calls and visual player
' updates. Queries read the session's state list, and property writes go through the state
' manager's common operations. ID must be set before Initialize, and Initialize must run before
' any player call.
Imports Tutor400.modMain
Imports GUICommon
Imports System.IO
Imports Logger
Imports BrandPridelio.TutorCommon
Imports NCommon
Imports CMCCommon


''' <summary>
''' Acts as the model behind clsSessionView and clsSessionController, which both receive it through
''' their Model property. Its events tell listeners about changes made through the property setters.
''' </summary>
Public Class clsSession
    Implements iSTMItem, IDisposable, iClassRoomControls, iStudentSelection, iAutomonitor, iSessionBasic

#Region "Public enums"

    ''' <summary>
    ''' Negative pseudo-states are written into PlayerState by the track-state branch of the event
    ''' callback. Being negative, they stay apart from the positive callback codes that are stored
    ''' in the same property.
    ''' </summary>
    Private Enum PlayerCallbackEvent As Integer
        EUnKnown = 0
        EnablePlay = -1
        EnableStop = -2
    End Enum

#End Region

#Region "Delegates"

    ''' <summary>
    ''' Matches the annotation handler's signature, including the ByRef annotation, so the handler
    ''' can be queued on the UI thread with BeginInvoke and the same two arguments.
    ''' </summary>
    Public Delegate Sub Delegate_Player_eventPlayerAnnotationCallback(ByVal a_Type As NCommon.TAnnotationCallType, ByRef a_Annotation As NCommon.IPlayerAnnotation)

#End Region

#Region "Events"

    ''' <summary>
    ''' Each of these events is raised by the setter of the matching property below, on every set,
    ''' even when the new value equals the old one.
    ''' </summary>
    Friend Event AudioSourceChanged(ByVal oAudioSource As clsAudioSource)
    Friend Event AudioSourceUserChanged(ByVal oUser As clsUser)
    Friend Event AudioSourceGroupChanged(ByVal oGroup As clsGroup)
    Friend Event ActivityChanged(ByVal oActivity As clsActivity)
    Friend Event StudentCountChanged()
    Friend Event StudentSelectionAreaChanged()
    Friend Event StudentThumbNailStateChanged(ByVal bVisible As Boolean)
    Friend Event StateChanged(ByVal iState As GUICommon.Enums.SessionStates)
    Friend Event PlayerStateChanged(ByVal iState As Integer)
    Public Event SelectedStudentChanged() Implements iStudentSelection.SelectedStudentChanged
    Public Event StudentSelectionStateChanged() Implements iStudentSelection.StudentSelectionStateChanged

#End Region

#Region "global variables"

    Private m_bActivated As Boolean
    Private m_bAutomonitor As Boolean
    Private m_bThumbNailView As Boolean

    Friend is_PausedByCall As Boolean

    Private m_ID As String
    Private m_iStudentCount As Integer
    Private m_iPlayerState As Integer
    Private m_sLabel As String
    Private m_oBackgroundColor As Color
    Public SelectedVideoStream As New Hashtable
    Public ExamFile As IO.FileInfo
    Public ExamCollectionFolder As String
    Private m_oFile As IO.FileInfo
    ''' <summary>
    ''' Starts at BRAND.DEFAULT_ACTIVITY_TYPE in Initialize and then follows the activity's Type
    ''' whenever Activity is set.
    ''' </summary>
    Private m_iActivityType As Integer
    Private m_sActivityTypeID As String
    ''' <summary>
    ''' Written only through State, which raises StateChanged. The activity timer sets it to
    ''' eStopped when a tick asks for the activity to stop.
    ''' </summary>
    Private m_iSessionState As Enums.SessionStates
    Private m_StudSelectionState As StudSelectionState
    Private m_TEMInfo As clsTEMInfo = Nothing
    Private m_oActivity As clsActivity
    Private m_oAudioSource As clsAudioSource
    Private m_oAudioSourceUser As clsUser
    Private m_oAudioSourceGroup As clsGroup
    Private m_oSTMSes As STM.Objects.ISession
    Private m_oScreenTransferSource As clsUser
    Private m_oSessView As clsSessionView
    Private m_oSessController As clsSessionController
    Private m_oSelectedStudent As clsUser
    ''' <summary>
    ''' The students area is created in Initialize. The selection borders are assigned only through
    ''' StudentSelectionArea, so they stay Nothing until then.
    ''' </summary>
    Private m_oStudentsArea As clsRectangleArea
    Private m_oSelBorders As clsRectangleArea
    ''' <summary>
    ''' Created with its own timer view when the session is constructed. WithEvents routes its Tick
    ''' and Ended events to the two handlers in the timer region for the whole life of the session.
    ''' </summary>
    Private WithEvents m_tmrActivityTimer As clsActivityTimer = New clsActivityTimer(New ctrlTimerView)
    ''' <summary>
    ''' Holds the last countdown written to the shared activitytimer property. TimeSpan.MinValue
    ''' means nothing is published, and the tick and end handlers test or restore that value.
    ''' </summary>
    Private m_iPreviousTimerValue As TimeSpan = TimeSpan.MinValue
    ''' <summary>
    ''' Created in Initialize, so it is Nothing before that call. Dispose disposes every user in it
    ''' and then clears it.
    ''' </summary>
    Friend Users As SortedList(Of String, clsUser)
    Friend FileLaunchCollection As New SortedList(Of String, clsFileLaunchInfo)
    '********************************************
    '----- interfaces for player abstraction ----
    'Handles
    Private WithEvents m_iPlayerEvents As IPlayerEventsWrapper
    'Calls
    Private m_iPlayer As IPlayerOperationsWrapper

    '********************************************
    '-------- interfaces for visual player
    'Handles
    Private WithEvents m_VisualPlayer As New VisualPlayer.CVisualPlayer
    '********************************************
    '----------------- non c-like player ------------
    Private m_Player As NPlayerApi.CPlayerApi
    '********************************************
    '---------------- Annotations storage -----------
    Private CurrentAnnotations As clsAnnotation
    '******************************************************
    Private m_pVideoLocation As New Point(-100, -100)
    '******************************************************
#End Region

#Region "Init/Close"

    ''' <summary>
    ''' Turns raw player event codes into session state. Codes 2, 3, 38, 15 and 37 are stored in
    ''' PlayerState, and 16 stores a pseudo-state derived from the track flags. Codes 10 and 26 send
    ''' track details to the controller, 17, 18, 20, 24, 25, 27 and 28 pass the code to the
    ''' controller, and 41 loads the annotations. Any other code is ignored.
    ''' </summary>
    Private Sub Player_eventPlayerEventCallback(ByVal a_PlayerEvent As TEventCallback) Handles m_iPlayerEvents.eventPlayerEventCallback
        ' Callbacks that arrive once shutdown has begun are dropped before any view or player
        ' object is touched.
        If APPMODEL.ApplicationShuttingDown Then
            Exit Sub
        End If

        ' Callbacks can arrive on a thread other than the UI thread. BeginInvoke queues this same
        ' method on the UI thread with the same argument and returns at once, so the queued call
        ' passes this test and runs the dispatch below.
        If APPVIEW.InvokeRequired Then
            Dim arguments() As Object = New Object() {a_PlayerEvent}
            APPVIEW.BeginInvoke(New Action(Of TEventCallback)(AddressOf Player_eventPlayerEventCallback), arguments)
            Exit Sub
        End If

        Dim lErrorCode As Long = 0
        Dim sSymbolicError As String = ""
        Dim iValue As Integer
        ' The event is reduced to a number with Val for the Select below, while ToString still
        ' supplies its name for the log lines.
        iValue = Val(a_PlayerEvent)

        Select Case iValue
            Case 2, 3, 38
                APPLOG.WriteLine("-> TEventCallback            " & iValue & ": " & a_PlayerEvent.ToString)
                ' The raw code itself becomes the player state, so PlayerStateChanged listeners
                ' receive 2, 3 or 38.
                PlayerState = iValue

                ' The session files view is optional and is told the same code only when it
                ' exists.
                If APPMODEL.Controller.SessionFilesView Is Nothing = False Then
                    APPMODEL.Controller.SessionFilesView.PlayerStateChanged(iValue)
                End If
            Case 15
                APPLOG.WriteLine("-> TEventCallback            " & iValue & ": " & a_PlayerEvent.ToString)
                PlayerState = iValue

                If APPMODEL.Controller.SessionFilesView Is Nothing = False Then
                    APPMODEL.Controller.SessionFilesView.PlayerStateChanged(iValue)
                End If

                ' Besides recording the state, code 15 also resets the visual player when one is
                ' present.
                If IVisualPlayer Is Nothing = False Then
                    IVisualPlayer.Reset()
                End If

            Case 16
                Dim lTrackState As Long = 0
                ' Reads the track state flags: playing maps to EnablePlay (-1) and paused maps to
                ' EnableStop (-2). Both tests run, so with both flags set PlayerState is raised
                ' twice and ends at -2. With neither flag set, PlayerState keeps its old value.
                IPlayer.GetPropertyInt(TProperty.ETrackStateInfo, lTrackState, 0)
                If (lTrackState And CInt(TTrackState.EPlaying)) <> 0 Then
                    PlayerState = CInt(PlayerCallbackEvent.EnablePlay)
                End If
                If (lTrackState And CInt(TTrackState.EPaused)) <> 0 Then
                    PlayerState = CInt(PlayerCallbackEvent.EnableStop)
                End If

            Case 10, 26
                ' Builds a track snapshot from four property reads that share one Long buffer.
                ' Each read overwrites the buffer, so each value is stored in clsCDTrack before
                ' the next read.
                Dim oCDData As New clsCDTrack
                Dim lCDInfo As Long = 0

                Call IPlayer.GetPropertyInt(TProperty.ETotalTracks, lCDInfo, 0)
                oCDData.TotalTracks = Val(lCDInfo)
                Call IPlayer.GetPropertyInt(TProperty.ETrackNumber, lCDInfo, 0)
                oCDData.Number = Val(lCDInfo)
                Call IPlayer.GetPropertyInt(TProperty.ETrackPosition, lCDInfo, 0)
                oCDData.PosSec = Val(lCDInfo)
                Call IPlayer.GetPropertyInt(TProperty.ETrackDuration, lCDInfo, 0)
                oCDData.Duration = Val(lCDInfo)

                Controller.CDPlayerTrackInfoChanged(oCDData)

            ' These codes, and the two in the next case, are not stored in PlayerState. Both
            ' groups go to the same controller method, and only their log prefix differs.
            Case 17, 18, 20, 24, 25
                APPLOG.WriteLine("-> CDPlayerEvent             " & iValue & ": " & a_PlayerEvent.ToString)
                Controller.CDPlayerStateChanged(iValue)

            Case 27, 28
                APPLOG.WriteLine("-> DVDPlayerEvent            " & iValue & ": " & a_PlayerEvent.ToString)
                Controller.CDPlayerStateChanged(iValue)

            Case 41
                ' A fresh clsAnnotation is made before each load because GetAnnotations only ever
                ' sets the Exists flags to True. Reusing the old object would keep flags left over
                ' from a previous file.
                CurrentAnnotations = New clsAnnotation
                ' GetAnnotations returns True in every case, so this block always runs. It tells
                ' the visual player which cut point kinds exist and shows the video teaser
                ' whenever playing video is not enabled.
                If GetAnnotations() Then
                    IVisualPlayer.SetPropertyBool(VisualPlayer.VisualPlayerProperty.pHasVideoCutpointEnabled, CurrentAnnotations.VideoExists)
                    IVisualPlayer.SetPropertyBool(VisualPlayer.VisualPlayerProperty.pHasImageCutpointEnabled, CurrentAnnotations.ImageExists)
                    IVisualPlayer.SetPropertyBool(VisualPlayer.VisualPlayerProperty.pHasTextCutpointEnabled, CurrentAnnotations.TextExists)
                    IVisualPlayer.SetPropertyBool(VisualPlayer.VisualPlayerProperty.pHtml, CurrentAnnotations.HtmlExists)
                    IVisualPlayer.ShowTeaser = Not APPMODEL.PlayVideoEnabled
                    IVisualPlayer.SetProperty(VisualPlayer.VisualPlayerProperty.pVideoTeaserText, LOCAL.Text("VIDEO_NO_MODULE", "Video can be seen only if Video module is installed"))

                    ' For HTML annotations the visual player receives four values: the player
                    ' document's bare file name (the path removed by Path.GetFileName), the
                    ' localized close prompt, the main window height as text, and the HTML
                    ' annotation's file name.
                    If CurrentAnnotations.HtmlExists Then
                        Dim sFilename As String = ""
                        IPlayer.GetPropertyString(TProperty.EDocumentName, sFilename, 0)
                        sFilename = IO.Path.GetFileName(sFilename)
                        IVisualPlayer.SetProperty(VisualPlayer.VisualPlayerProperty.pHtmlName, sFilename)
                        IVisualPlayer.SetProperty(VisualPlayer.VisualPlayerProperty.pExerciseCloseQuery, LOCAL.Text("ExerciseCloseQuery", "Close exercise?"))
                        IVisualPlayer.SetProperty(VisualPlayer.VisualPlayerProperty.pHeight, APPVIEW.Height.ToString)
                        IVisualPlayer.SetProperty(VisualPlayer.VisualPlayerProperty.pHtml, CurrentAnnotations.Html)
                    End If
                End If

            Case 37
                ' In the error branch, the symbolic error and the numeric code are read first.
                ' Then 37 is recorded as the player state, and the text is logged as an error and
                ' shown in red in the status line.
                IPlayer.GetPropertyString(TProperty.ESymbolicError, sSymbolicError, 0)
                IPlayer.GetPropertyInt(TProperty.EErrorCode, lErrorCode, 0)
                PlayerState = iValue
                APPLOG.WriteLine(MessageLevel.Error, "-> EEventCallbackError        Error: " & sSymbolicError & " Errcode: " & Convert.ToString(CInt(lErrorCode)))
                APPVIEW.AppStatusWriteRed(LOCAL.Text("APP_DLG_EXCEPTION", "Exception:") & sSymbolicError & " Code: " & Convert.ToString(CInt(lErrorCode)) & "!", False)

        End Select
    End Sub


    ''' <summary>
    ''' Forwards annotation callbacks to the visual player after choosing the name it shows. While
    ''' the workstation streams video, the name is the stream's GUI name, then the stream path, then
    ''' the annotation's own file name; otherwise it is the annotation's file name. Like the event
    ''' callback, it is dropped during shutdown and queued on the UI thread when needed.
    ''' </summary>
    Private Sub Player_eventPlayerAnnotationCallback(ByVal a_Type As TAnnotationCallType, ByRef a_Annotation As IPlayerAnnotation) Handles m_iPlayerEvents.eventPlayerAnnotationCallback
        If APPMODEL.ApplicationShuttingDown Then
            Exit Sub
        End If

        ' The annotation is placed in the argument array, so the queued call receives the
        ' reference but cannot write a replacement back to the original caller, which has already
        ' returned.
        If APPVIEW.InvokeRequired Then
            Dim arguments() As Object = New Object() {a_Type, a_Annotation}
            APPVIEW.BeginInvoke(New Delegate_Player_eventPlayerAnnotationCallback(AddressOf Player_eventPlayerAnnotationCallback), arguments)
            Exit Sub
        End If

        Dim sPath As String = ""
        Dim sFilename As String = ""

        If MYWORKSTATION.is_video_streaming(sPath) = True Then
            sFilename = MySTM.StreamGUIName

            ' A Nothing GUI name falls back to the path that is_video_streaming reported. If that
            ' fallback is empty, the length test below switches to the annotation file name.
            If sFilename Is Nothing Then
                sFilename = sPath
            End If

            If sFilename.Length = 0 Then
                sFilename = a_Annotation.iFilename
            End If
        Else
            sFilename = a_Annotation.iFilename
        End If

        ' The chosen name is set on the visual player before HandleAnnotations runs for this
        ' annotation.
        IVisualPlayer.SetProperty(VisualPlayer.VisualPlayerProperty.pHtmlName, sFilename)

        ' X = -100 is the value the field starts with. The first annotation moves the point to the
        ' origin, and later calls leave it alone.
        If m_pVideoLocation.X = -100 Then
            m_pVideoLocation.X = 0
            m_pVideoLocation.Y = 0
        End If

        IVisualPlayer.HandleAnnotations(New VisualPlayer.PlayerAnnotationEventArgs(a_Type, a_Annotation))

        ' Showing or hiding the video frame changes the stream window's visibility. The classroom
        ' view is therefore told, and any wait message is closed. On show, the annotation's form,
        ' if it has one, is brought to the front.
        If a_Type = TAnnotationCallType.EVideoFrameShow Or a_Type = TAnnotationCallType.EVideoFrameHide Then
            APPMODEL.ClassroomControls.View.VideoStreamWindowVisibilityChanged()
            CloseWaitMessage()
        End If
        If a_Type = TAnnotationCallType.EVideoFrameShow Then
            If CType(a_Annotation, NCommon.IAnnotationWithForms).iForm IsNot Nothing Then
                CType(a_Annotation, NCommon.IAnnotationWithForms).iForm.BringToFront()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills CurrentAnnotations from the player. The list is cleared, each annotation is added
    ''' under its iId, and a type flag is set for each kind seen. With several HTML annotations,
    ''' Html keeps the last one's file name. It always returns True, and CurrentAnnotations must
    ''' already be set before the call.
    ''' </summary>
    Private Function GetAnnotations() As Boolean
        CurrentAnnotations.AnnotationsList.Clear()

        Dim annotations As List(Of NCommon.IPlayerAnnotation) = IPlayer.GetAnnotations()
        For Each oValue As NCommon.IPlayerAnnotation In annotations
            CurrentAnnotations.AnnotationsList.Add(oValue.iId, oValue)

            If oValue.iType = TAnnotationType.EVideo Then CurrentAnnotations.VideoExists = True
            If oValue.iType = TAnnotationType.EImage Then CurrentAnnotations.ImageExists = True
            If oValue.iType = TAnnotationType.ESubtitle Then CurrentAnnotations.SubtitleExists = True
            If oValue.iType = TAnnotationType.EText Then CurrentAnnotations.TextExists = True
            If oValue.iType = TAnnotationType.EHtml Then
                CurrentAnnotations.HtmlExists = True
                CurrentAnnotations.Html = oValue.iFilename
            End If
        Next

        Return True
    End Function
    ''' <summary>
    ''' Releases owned objects in this order: view, every user and then the list, the selected
    ''' student, the session reference, the controller, the player wrapper, the player and last the
    ''' visual player. The wrapper goes before the player so the player's callbacks are unhooked
    ''' before the player itself is disposed.
    ''' </summary>
    Private Sub Dispose(ByVal disposing As Boolean)
        If disposing Then

            If Not m_oSessView Is Nothing Then
                m_oSessView.Dispose()
            End If

            If Not Users Is Nothing Then
                For Each oUser As clsUser In Users.Values
                    oUser.Dispose()
                Next
                Users.Clear()
            End If

            If Not Me.m_oSelectedStudent Is Nothing Then
                m_oSelectedStudent.Dispose()
                m_oSelectedStudent = Nothing
            End If

            ' The shared-state session is only dereferenced here, not disposed.
            If Not STMSession Is Nothing Then
                STMSession = Nothing
            End If

            If Not m_oSessController Is Nothing Then
                m_oSessController.Dispose()
            End If

            If Not m_iPlayer Is Nothing Then
                m_iPlayer.Dispose()
                m_iPlayer = Nothing
            End If

            ' Dispose of managed objects.
            If Not m_Player Is Nothing Then
                m_Player.Dispose()
                m_Player = Nothing
            End If

            If Not m_VisualPlayer Is Nothing Then
                m_VisualPlayer.Dispose()
                m_VisualPlayer = Nothing
            End If
        End If

        ' Release unmanaged resources.
        ' none
    End Sub 'Dispose

    ''' <summary>
    ''' Entry point for IDisposable: runs the managed cleanup above and asks the garbage collector
    ''' not to finalize this object.
    ''' </summary>
    Friend Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub 'Dispose

    ''' <summary>
    ''' Builds the session's parts in order. ID must already be set, because UpdateBorderColor picks
    ''' the background color from it. The view and the controller both receive this object as Model,
    ''' and the view is initialized immediately.
    ''' </summary>
    Public Sub Initialize()
        Me.m_iActivityType = BRAND.DEFAULT_ACTIVITY_TYPE
        Me.UpdateBorderColor()

        Me.m_oSessView = New clsSessionView
        With Me.m_oSessView
            .Model = Me
            .Initialize()
        End With

        Me.m_oSessController = New clsSessionController
        Me.m_oSessController.Model = Me
        Me.m_oStudentsArea = New clsRectangleArea

        Me.Users = New SortedList(Of String, clsUser)

        m_oAudioSource = New clsAudioSource

        ' The player is built on the audio source object taken from the state manager's player
        ' operations and on the main window. The wrapper then hooks the player's callbacks, and
        ' assigning its Events to the WithEvents field connects this class's two player handlers.
        Dim cmc As IExternalAudioSource = Nothing
        MySTM.Statemanager.PlayerOperations.GetCMCObject(cmc)

        m_Player = New NPlayerApi.CPlayerApi(cmc, APPVIEW)
        m_iPlayer = New IPlayerOperationsWrapper(m_Player)

        m_iPlayerEvents = m_iPlayer.Events

        ' The visual player, created with its field, drives playback through the same wrapper, and
        ' its DockWindows setting is turned off.
        IVisualPlayer.PlayerInterface = m_iPlayer
        IVisualPlayer.DockWindows = False
    End Sub
#End Region

#Region "Session activity timer"

    ''' <summary>
    ''' On each tick, the elapsed time is shown on the session tab. While students should see the
    ''' countdown, the shared activitytimer property is kept in step with it, and the session is
    ''' stopped when the tick asks for it.
    ''' </summary>
    Private Sub ActivityDuration_Tick(ByVal sender As Object, ByVal e As clsActivityTimer.ActivityTimerEventArgs) Handles m_tmrActivityTimer.Tick
        APPVIEW.SesTabView.DurationChanged(e.ElapsedTime, Me)

        If e.ShowStudents Then
            ' A write happens only when the countdown's TotalSeconds changes, and the value is
            ' marked visible to all and not inherited. Example: ticks of 90 s, 90 s and 89 s give
            ' two writes, 90 then 89. The first tick always writes, because MinValue never equals
            ' a real countdown.
            If e.CountdownTime.TotalSeconds <> m_iPreviousTimerValue.TotalSeconds Then
                m_iPreviousTimerValue = e.CountdownTime
                Me.SetSTMProperty("activitytimer", e.CountdownTime.TotalSeconds, False, True)
            End If
        Else
            ' Once students should no longer see the countdown, the property is removed once and
            ' the marker reset, so later ticks skip the removal.
            If (Me.m_iPreviousTimerValue <> TimeSpan.MinValue) Then
                Me.m_iPreviousTimerValue = TimeSpan.MinValue
                Me.RemoveSTMProperty("activitytimer", False)
            End If
        End If

        ' Setting State raises StateChanged, and this happens after the property update for the
        ' same tick.
        If e.StopActivity Then
            Me.State = Enums.SessionStates.eStopped
        End If
    End Sub

    ''' <summary>
    ''' When the timer ends, the shared property is removed and the marker reset, whether or not a
    ''' countdown was published.
    ''' </summary>
    Private Sub m_tmrActivityTimer_Ended(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_tmrActivityTimer.Ended
        Me.m_iPreviousTimerValue = TimeSpan.MinValue
        Me.RemoveSTMProperty("activitytimer", False)
    End Sub

#End Region

#Region "Friend properties"

    ''' <summary>
    ''' Identifier and STMItem expose the session's ID and its shared-state session, so the session
    ''' can be passed wherever an iSTMItem is expected.
    ''' </summary>
    Public ReadOnly Property Identifier() As String Implements iSTMItem.Identifier
        Get
            Return ID
        End Get
    End Property

    Public ReadOnly Property STMItem As STM.Objects.IItem Implements iSTMItem.STMItem
        Get
            Return STMSession
        End Get
    End Property

    Public ReadOnly Property SessionTimer As clsActivityTimer
        Get
            Return Me.m_tmrActivityTimer
        End Get
    End Property

    ''' <summary>
    ''' Setting this property shows or hides the session view and brings it to the front on
    ''' activation. Without a view, only the flag is stored and a warning is logged.
    ''' </summary>
    Friend Property Activited() As Boolean
        Get
            Return Me.m_bActivated
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bActivated = Value
            If View Is Nothing Then
                APPLOG.WriteLine(MessageLevel.Warning, " Cannot activate session view <- Session view = Nothing")
            Else
                View.Visible = Value
                If Value Then View.BringToFront()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Setting Activity copies the activity's Type into ActivityType and raises ActivityChanged.
    ''' The value must not be Nothing, because its Type is read.
    ''' </summary>
    Friend Property Activity() As clsActivity
        Get
            Return Me.m_oActivity
        End Get
        Set(ByVal Value As clsActivity)
            Me.m_oActivity = Nothing
            Me.m_oActivity = Value
            Me.ActivityType = Me.m_oActivity.Type
            RaiseEvent ActivityChanged(Me.m_oActivity)
        End Set
    End Property

    Friend Property ActivityType() As Integer
        Get
            Return Me.m_iActivityType
        End Get
        Set(ByVal Value As Integer)
            Me.m_iActivityType = Value
        End Set
    End Property

    Friend Property ActivityTypeID() As String
        Get
            Return Me.m_sActivityTypeID
        End Get
        Set(ByVal Value As String)
            Me.m_sActivityTypeID = Value
        End Set
    End Property

    Friend Property AudioSource() As clsAudioSource
        Get
            Return Me.m_oAudioSource
        End Get
        Set(ByVal Value As clsAudioSource)
            If Me.m_oAudioSource Is Nothing Then Me.m_oAudioSource = New clsAudioSource
            Me.m_oAudioSource = Value
            RaiseEvent AudioSourceChanged(Me.m_oAudioSource)
        End Set
    End Property

    Public Property AudioSourceFile() As IO.FileInfo
        Get
            Return Me.m_oFile
        End Get
        Set(ByVal value As IO.FileInfo)
            m_oFile = value
        End Set
    End Property


    ''' <summary>
    ''' AudioSourceGroup and AudioSourceUser are kept mutually exclusive. Setting one to a value
    ''' clears the other field directly, without raising the other's change event. Setting Nothing
    ''' leaves the other as it is.
    ''' </summary>
    Friend Property AudioSourceGroup() As clsGroup
        Get
            Return Me.m_oAudioSourceGroup
        End Get
        Set(ByVal Value As clsGroup)
            Me.m_oAudioSourceGroup = Value
            If Not Value Is Nothing Then
                Me.m_oAudioSourceUser = Nothing
            End If
            RaiseEvent AudioSourceGroupChanged(Me.m_oAudioSourceGroup)
        End Set
    End Property

    Friend Property AudioSourceUser() As clsUser
        Get
            Return Me.m_oAudioSourceUser
        End Get
        Set(ByVal Value As clsUser)
            Me.m_oAudioSourceUser = Value
            If Not Value Is Nothing Then
                Me.m_oAudioSourceGroup = Nothing
            End If
            RaiseEvent AudioSourceUserChanged(Me.m_oAudioSourceUser)
        End Set
    End Property

    ''' <summary>
    ''' Returns the group when one is set, otherwise the user, which may also be Nothing.
    ''' </summary>
    Friend ReadOnly Property AudioSourceItem() As iSTMItem
        Get
            If Not Me.AudioSourceGroup Is Nothing Then Return Me.AudioSourceGroup
            Return Me.AudioSourceUser
        End Get
    End Property

    Friend Property AutomonitorView() As Boolean Implements iAutomonitor.AutomonitorView
        Get
            Return Me.m_bAutomonitor
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bAutomonitor = Value
        End Set
    End Property

    Friend Property BackGroundColor() As Color
        Get
            Return Me.m_oBackgroundColor
        End Get
        Set(ByVal Value As Color)
            Me.m_oBackgroundColor = Value
        End Set
    End Property

    Public Property ID() As String
        Get
            Return Me.m_ID
        End Get
        Set(ByVal Value As String)
            Me.m_ID = Value
        End Set
    End Property


    Public Property Label() As String Implements iSessionBasic.Label
        Get
            Return Me.m_sLabel
        End Get
        Set(ByVal Value As String)
            Me.m_sLabel = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds either a raw player event code or a PlayerCallbackEvent value. Every set raises
    ''' PlayerStateChanged, even when the value is unchanged.
    ''' </summary>
    Friend Property PlayerState() As Integer
        Get
            Return Me.m_iPlayerState
        End Get
        Set(ByVal Value As Integer)
            Me.m_iPlayerState = Value
            RaiseEvent PlayerStateChanged(Me.m_iPlayerState)
        End Set
    End Property

    Friend Property ScreenTransferSourceUser() As clsUser
        Get
            Return Me.m_oScreenTransferSource
        End Get
        Set(ByVal Value As clsUser)
            Me.m_oScreenTransferSource = Value
        End Set
    End Property

    Friend ReadOnly Property StudentsLocationArea() As clsRectangleArea
        Get
            Return Me.m_oStudentsArea
        End Get
    End Property

    ''' <summary>
    ''' Setting Nothing disposes the current selected student before dropping it. Every set raises
    ''' SelectedStudentChanged.
    ''' </summary>
    Public Property SelectedStudent() As clsUser Implements iStudentSelection.SelectedStudent
        Get
            Return Me.m_oSelectedStudent
        End Get
        Set(ByVal Value As clsUser)
            If Value Is Nothing Then
                If Not Me.m_oSelectedStudent Is Nothing Then
                    Me.m_oSelectedStudent.Dispose()
                    Me.m_oSelectedStudent = Nothing
                End If
            Else
                If Me.m_oSelectedStudent Is Nothing Then Me.m_oSelectedStudent = New clsUser
                Me.m_oSelectedStudent = Value
            End If
            RaiseEvent SelectedStudentChanged()
        End Set
    End Property

    Friend Property State() As Enums.SessionStates
        Get
            Return Me.m_iSessionState
        End Get
        Set(ByVal Value As Enums.SessionStates)
            Me.m_iSessionState = Value
            RaiseEvent StateChanged(Me.m_iSessionState)
        End Set
    End Property

    Friend Property StudentSelectionArea() As clsRectangleArea
        Get
            Return Me.m_oSelBorders
        End Get
        Set(ByVal Value As clsRectangleArea)
            Me.m_oSelBorders = Value
            RaiseEvent StudentSelectionAreaChanged()
        End Set
    End Property

    Friend Property StudentSelectionState() As StudSelectionState Implements iClassRoomControls.StudentSelectionState
        Get
            Return Me.m_StudSelectionState
        End Get
        Set(ByVal Value As StudSelectionState)
            Me.m_StudSelectionState = Value
            RaiseEvent StudentSelectionStateChanged()
        End Set
    End Property


    Public Property TEMInfo As clsTEMInfo
        Get
            Return Me.m_TEMInfo
        End Get
        Set(value As clsTEMInfo)
            m_TEMInfo = value
        End Set
    End Property

    Friend Property ThumbNailView() As Boolean Implements iClassRoomControls.ThumbNailView
        Get
            Return Me.m_bThumbNailView
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bThumbNailView = Value
            RaiseEvent StudentThumbNailStateChanged(Me.m_bThumbNailView)
        End Set
    End Property

    ''' <summary>
    ''' Holds a stored count that is announced through StudentCountChanged. It is not computed from
    ''' Users here.
    ''' </summary>
    Public Property UserCount() As Integer
        Get
            Return Me.m_iStudentCount
        End Get
        Set(ByVal Value As Integer)
            Me.m_iStudentCount = Value
            RaiseEvent StudentCountChanged()
        End Set
    End Property

    Friend Property View() As clsSessionView
        Get
            Return Me.m_oSessView
        End Get
        Set(ByVal Value As clsSessionView)
            Me.m_oSessView = Value
        End Set
    End Property

#End Region

    Public Property Controller() As clsSessionController
        Get
            Return Me.m_oSessController
        End Get
        Set(ByVal Value As clsSessionController)
            Me.m_oSessController = Value
        End Set
    End Property

    ''' <summary>
    ''' The session object in shared state. The queries below cast it to IStateListOwner, and most
    ''' of them return a neutral value while it is Nothing.
    ''' </summary>
    <CLSCompliant(False)>
    Public Property STMSession() As STM.Objects.ISession
        Get
            Return Me.m_oSTMSes
        End Get
        Set(ByVal Value As STM.Objects.ISession)
            m_oSTMSes = Value
        End Set
    End Property

    Public Property IVisualPlayer As VisualPlayer.CVisualPlayer
        Get
            Return m_VisualPlayer
        End Get
        Set(ByVal value As VisualPlayer.CVisualPlayer)
            m_VisualPlayer = value
        End Set
    End Property

    Public Property IPlayer As IPlayerOperationsWrapper
        Get
            Return m_iPlayer
        End Get
        Set(ByVal value As IPlayerOperationsWrapper)
            m_iPlayer = value
        End Set
    End Property

    ''' <summary>
    ''' Assigning a new events object here also moves this class's WithEvents handlers onto it,
    ''' because the setter writes the WithEvents field.
    ''' </summary>
    Public Property IPlayerEvents As IPlayerEventsWrapper
        Get
            Return m_iPlayerEvents
        End Get
        Set(ByVal value As IPlayerEventsWrapper)
            m_iPlayerEvents = value
        End Set
    End Property

#Region "Private Subs/Functions"

    ''' <summary>
    ''' Maps ID "0" through "5" to the six session background colors A to F from BRAND. Any other
    ''' ID, including Nothing, leaves BackGroundColor unchanged.
    ''' </summary>
    Private Sub UpdateBorderColor()
        Select Case Me.ID
            Case "0"
                BackGroundColor = BRAND.SES_A_BACKGROUND_COLOR
            Case "1"
                BackGroundColor = BRAND.SES_B_BACKGROUND_COLOR
            Case "2"
                BackGroundColor = BRAND.SES_C_BACKGROUND_COLOR
            Case "3"
                BackGroundColor = BRAND.SES_D_BACKGROUND_COLOR
            Case "4"
                BackGroundColor = BRAND.SES_E_BACKGROUND_COLOR
            Case "5"
                BackGroundColor = BRAND.SES_F_BACKGROUND_COLOR
        End Select
    End Sub
#End Region

#Region "Check - functions"
    ''' <summary>
    ''' Returns True when any entry under the session's audio state has a true ActivitySource
    ''' property, and the loop stops at the first such entry. Entries without the property read as
    ''' False through CBool. With extreme logging on, the result is logged with the session ID.
    ''' </summary>
    Public Function is_activity_source() As Boolean
        If STMSession Is Nothing Then Return False

        Dim oStateList As STM.Objects.IStateList = CType(STMSession, STM.Objects.IStateListOwner).StateListInterface.GetStateListInterface(STM.Names.Audio._Path)
        Dim zReturnValue As Boolean = False

        If Not oStateList Is Nothing Then
            Dim i As Integer
            For i = 0 To oStateList.Count - 1
                zReturnValue = CBool(oStateList.GetStateListInterface(i).GetProperty("ActivitySource"))
                If zReturnValue Then Exit For
            Next i
        End If

        If APPMODEL.ExtremeLogging Then
            APPLOG.WriteLine("is_activity_source              ID: " + Me.ID.ToString + "  Value: " + zReturnValue.ToString)
        End If

        Return zReturnValue
    End Function

    ''' <summary>
    ''' Returns True when an audio entry marked MicSource has a Value equal to this workstation's
    ''' user. Entries with no Value are skipped, and a missing audio state gives False.
    ''' </summary>
    Public Function is_session_call() As Boolean
        If STMSession Is Nothing Then Return False

        Dim oStateList As STM.Objects.IStateList = CType(STMSession, STM.Objects.IStateListOwner).StateListInterface.GetStateListInterface(STM.Names.Audio._Path)
        Dim zReturnValue As Boolean = False

        If Not oStateList Is Nothing Then
            Dim i As Integer

            For i = 0 To oStateList.Count - 1
                If CBool(oStateList.GetStateListInterface(i).GetProperty("MicSource")) Then
                    If Not oStateList.GetStateListInterface(i).Value Is Nothing Then
                        If oStateList.GetStateListInterface(i).Value.Equals(MYWORKSTATION.STMUser) Then
                            zReturnValue = True
                            Exit For
                        End If
                    End If
                End If
            Next i
        End If

        If APPMODEL.ExtremeLogging Then
            APPLOG.WriteLine("is_session_call              ID: " + Me.ID.ToString + "  Value: " + zReturnValue.ToString)
        End If

        Return zReturnValue
    End Function

    ''' <summary>
    ''' Only the existence of a screen-receive state is tested, not its content.
    ''' </summary>
    Public Function is_screen_receiver() As Boolean
        If STMSession Is Nothing Then Return False

        Dim zReturnValue As Boolean = False

        zReturnValue = Not CType(STMSession, STM.Objects.IStateListOwner).StateListInterface.GetStateInterface(STM.Names.Screen.Receive._Path) Is Nothing

        Return zReturnValue
    End Function

    ''' <summary>
    ''' This overload also reports the user. Only the first entry under screen-receive is read, and
    ''' user is set only when that entry has a Value, which is then cast to IUser.
    ''' </summary>
    <CLSCompliant(False)>
    Public Function is_screen_receiver(ByRef user As STM.Objects.IUser) As Boolean
        If STMSession Is Nothing Then Return False

        Dim oStateList As STM.Objects.IStateList = CType(STMSession, STM.Objects.IStateListOwner).StateListInterface.GetStateInterface(STM.Names.Screen.Receive._Path)

        If oStateList Is Nothing Then Return False

        Dim o As Object = oStateList.GetStateListInterface(0).Value
        If Not o Is Nothing Then
            user = CType(o, STM.Objects.IUser)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Only the existence of a streamer state is tested.
    ''' </summary>
    Public Function is_video_streaming() As Boolean
        If STMSession Is Nothing Then Return False

        Dim zReturnValue As Boolean = False

        zReturnValue = Not CType(STMSession, STM.Objects.IStateListOwner).StateListInterface.GetStateInterface(STM.Names.Streamer._Path) Is Nothing

        Return zReturnValue
    End Function

    ''' <summary>
    ''' The stream name comes from the Type of the first streamer entry. When there is no streamer,
    ''' sStreamName keeps its incoming value, and that value still goes into the log line.
    ''' </summary>
    Public Function is_video_streaming(ByRef sStreamName As String) As Boolean
        If STMSession Is Nothing Then Return False

        Dim zReturnValue As Boolean = False

        Dim oStateList As STM.Objects.IStateList = CType(STMSession, STM.Objects.IStateListOwner).StateListInterface.GetStateInterface(STM.Names.Streamer._Path)

        If Not oStateList Is Nothing Then
            sStreamName = CStr(oStateList.GetStateListInterface(0).Type)            'Streamer
            zReturnValue = True
        End If

        If APPMODEL.ExtremeLogging Then
            APPLOG.WriteLine("is_video_streaming session   ID: " + Me.ID.ToString + " Value = " + zReturnValue.ToString + "  StreamName: " + sStreamName)
        End If

        Return zReturnValue
    End Function

    ''' <summary>
    ''' Collects the documents in the session's document state that carry an InitiateView entry
    ''' whose Value equals the given view as an Integer. Each match is keyed and valued by the
    ''' document path. An empty list comes back when there is no session or no document state.
    ''' </summary>
    Public Function GetLaunchedFilesByInitiateView(ByVal view As FileLaunchInitiateView) As SortedList
        Dim oReturnList As New SortedList
        If STMSession Is Nothing Then Return oReturnList

        Dim oStateList As STM.Objects.IStateList = CType(STMSession, STM.Objects.IStateListOwner).StateListInterface.GetStateInterface(STM.Names.Workstation.Documents._Path)

        If Not oStateList Is Nothing Then
            Dim zPath As String
            Dim sFile As String
            Dim iCount As Integer

            For iCount = 0 To oStateList.Count - 1
                zPath = CStr(oStateList.GetStateListInterface(iCount).Type)

                Dim oFileStateList As STM.Objects.IStateList = oStateList.GetStateListInterface(iCount)
                If oFileStateList IsNot Nothing Then
                    For i As Integer = 0 To oFileStateList.Count - 1
                        ' Value is compared with Equals against a boxed Integer, so only a boxed
                        ' Integer with the same number matches; a Long or a string holding that
                        ' number does not.
                        If oFileStateList.GetStateListInterface(i).Type.Equals("InitiateView") AndAlso oFileStateList.GetStateListInterface(i).Value.Equals(CInt(view)) Then
                            sFile = zPath
                            oReturnList.Add(sFile, sFile)
                        End If
                    Next
                End If

            Next
        End If
        Return oReturnList
    End Function

    ''' <summary>
    ''' This overload and the next one discard the extra outputs of the three-argument form.
    ''' </summary>
    Public Function is_file_launched(ByVal sFileFullname As String) As Boolean
        Dim sSourcePath As String = ""
        Dim sFileName As String = ""
        Return is_file_launched(sFileFullname, sSourcePath, sFileName)
    End Function

    Public Function is_file_launched(ByVal sFileFullname As String, ByRef sSourcePath As String) As Boolean
        Dim sFileName As String = ""
        Return is_file_launched(sFileFullname, sSourcePath, sFileName)
    End Function

    ''' <summary>
    ''' Looks for a launched document whose file name matches sFileFullname's, ignoring folders and
    ''' double quotes, and the first match wins. The wildcard *.* instead answers whether any
    ''' document is launched at all. On a match, sSourcePath receives the stored folder and
    ''' sFileName the requested name.
    ''' </summary>
    Public Function is_file_launched(ByVal sFileFullname As String, ByRef sSourcePath As String, ByRef sFileName As String) As Boolean
        If STMSession Is Nothing Then Return False
        If sFileFullname Is Nothing Then Return False

        Dim oStateList As STM.Objects.IStateList = CType(STMSession, STM.Objects.IStateListOwner).StateListInterface.GetStateInterface(STM.Names.Workstation.Documents._Path)

        If Not oStateList Is Nothing Then
            If sFileFullname.Equals("*.*") Then Return oStateList.Count > 0
            Dim zPath As String
            Dim iCount As Integer

            For iCount = 0 To oStateList.Count - 1
                ' Example: a stored entry "C:\docs\a.mp3" loses its quotes, giving sPath a.mp3 and
                ' sCurrentPath C:\docs\. A request for D:\x\a.mp3 then matches, returns True, and
                ' sets sSourcePath to C:\docs\ and sFileName to a.mp3.
                zPath = CStr(oStateList.GetStateListInterface(iCount).Type).Replace(Chr(34), "")
                Dim sPath As String = zPath.Substring(zPath.LastIndexOf(System.IO.Path.DirectorySeparatorChar) + 1)
                Dim sCurrentPath As String = zPath.Replace(sPath, "")

                Dim sCurrentFile As String = sFileFullname.Substring(sFileFullname.LastIndexOf(System.IO.Path.DirectorySeparatorChar) + 1)
                sCurrentFile = sCurrentFile.Replace(Chr(34), "")

                If sPath.Equals(sCurrentFile) Then
                    sSourcePath = sCurrentPath
                    sFileName = sFileFullname.Substring(sFileFullname.LastIndexOf(System.IO.Path.DirectorySeparatorChar) + 1)
                    Return True
                End If
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns the first launched document whose own state list, looked up by its full name, has a
    ''' true PLAYERFILE property. It reports that full name and the part after the last directory
    ''' separator.
    ''' </summary>
    Public Function is_playerfile_launched(ByRef sLaunchedFileFullName As String, ByRef sFileName As String) As Boolean
        If STMSession Is Nothing Then Return False

        Dim oStateList As STM.Objects.IStateList = CType(STMSession, STM.Objects.IStateListOwner).StateListInterface.GetStateInterface(STM.Names.Workstation.Documents._Path)

        If Not oStateList Is Nothing Then
            Dim iCount As Integer
            Dim sFileFullname As String

            For iCount = 0 To oStateList.Count - 1
                sFileFullname = CStr(oStateList.GetStateListInterface(iCount).Type)

                Dim oPLayerFileStateList As STM.Objects.IStateList = oStateList.GetStateListInterface(sFileFullname)

                If Not oPLayerFileStateList Is Nothing Then        ' if the file is a player file
                    If CBool(oPLayerFileStateList.GetProperty("PLAYERFILE")) = True Then
                        sLaunchedFileFullName = sFileFullname
                        sFileName = sLaunchedFileFullName.Substring(sLaunchedFileFullName.LastIndexOf(System.IO.Path.DirectorySeparatorChar) + 1)
                        Return True
                    End If
                End If
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' Only the presence of the thumbnail-send state is tested, and the result is logged when
    ''' extreme logging is on.
    ''' </summary>
    Public Function is_thumbnail() As Boolean
        If STMSession Is Nothing Then Return False

        Dim zReturnValue As Boolean = False

        zReturnValue = Not CType(STMSession, STM.Objects.IStateListOwner).StateListInterface.GetStateInterface(STM.Names.Screen.Thumbnail.Send._Path) Is Nothing

        If APPMODEL.ExtremeLogging Then
            APPLOG.WriteLine("is_thumbnail session         ID: " + Me.ID.ToString + "  Value = " + zReturnValue.ToString)
        End If

        Return zReturnValue
    End Function
    ''' <summary>
    ''' Only the presence of the whiteboard state is tested, and the result is logged when extreme
    ''' logging is on.
    ''' </summary>
    Public Function is_whiteboard() As Boolean
        If STMSession Is Nothing Then Return False

        Dim zReturnValue As Boolean = False

        zReturnValue = Not CType(STMSession, STM.Objects.IStateListOwner).StateListInterface.GetStateInterface(STM.Names.Whiteboard._Path) Is Nothing

        If APPMODEL.ExtremeLogging Then
            APPLOG.WriteLine("is_whiteboard session        ID: " + Me.ID.ToString + "  Value = " + zReturnValue.ToString)
        End If

        Return zReturnValue
    End Function

    ''' <summary>
    ''' Searches two levels under the external-app state for an entry whose Type, as an Integer,
    ''' equals oUtilType as an Integer. oUtilType must therefore be something CInt can convert, such
    ''' as a number or an enum value.
    ''' </summary>
    Public Function is_externalapp(ByVal oUtilType As Object) As Boolean
        If STMSession Is Nothing Then Return False

        Dim sApp As String = STM.Names.ExternalApp._Path
        Dim oStateList As STM.Objects.IStateList = CType(STMSession, STM.Objects.IStateListOwner).StateListInterface.GetStateInterface(sApp)

        If oStateList Is Nothing Then Return False

        Dim i As Integer
        Dim j As Integer

        For j = 0 To oStateList.Count - 1
            Dim oSubStates As STM.Objects.IStateList = oStateList.GetStateListInterface(j)

            If Not oSubStates Is Nothing Then
                For i = 0 To oSubStates.Count - 1
                    If CInt(oSubStates.GetStateListInterface(i).Type) = CInt(oUtilType) Then
                        Return True
                    End If
                Next
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Maps each handout's path (the entry Type) to its file (the entry Value), and a repeated path
    ''' keeps its first file. STMSession must be set before calling, because it is cast directly.
    ''' </summary>
    Public Function GetHandoutFiles() As SortedList
        Dim tmp As New SortedList


        Dim sApp As String = STM.Names.Workstation.Handouts._Path
        Dim oStateList As STM.Objects.IStateList = CType(STMSession, STM.Objects.IStateListOwner).StateListInterface.GetStateInterface(sApp)

        If Not oStateList Is Nothing Then
            Dim zPath As String
            Dim sFile As String
            Dim iCount As Integer

            For iCount = 0 To oStateList.Count - 1
                zPath = CStr(oStateList.GetStateListInterface(iCount).Type)
                sFile = CStr(oStateList.GetStateListInterface(iCount).Value)
                If Not tmp.ContainsKey(zPath) Then tmp.Add(zPath, sFile)
            Next
        End If

        Return tmp
    End Function

    ''' <summary>
    ''' Reads the deny or allow list property under the workstation programs path, chosen by denied,
    ''' and splits its text at the bar character. Names are trimmed, and empty or repeated names are
    ''' dropped. Example: " a.exe | b.exe||a.exe" gives the keys a.exe and b.exe, each mapped to
    ''' itself, in SortedList order.
    ''' </summary>
    Public Function GetBlockedApps(ByVal denied As Boolean) As System.Collections.SortedList
        Dim tmp As New System.Collections.SortedList()

        Dim appList As String
        If denied Then
            appList = STM.Names.Workstation.Programs._Path & STM.Names._Separator & CMCCommonDefs.RROBJ_WKSCTRL_PROP_DENY_APP_LIST
        Else
            appList = STM.Names.Workstation.Programs._Path & STM.Names._Separator & CMCCommonDefs.RROBJ_WKSCTRL_PROP_ALLOW_APP_LIST
        End If
        Dim state As STM.Objects.IStateList = CType(STMSession, STM.Objects.IStateListOwner).StateListInterface.GetStateInterface(appList)
        If Not state Is Nothing Then
            Dim separator As [Char] = "|"c
            Dim apps As String = CStr(state.Value)
            Dim a() As String = apps.Split(separator)
            For i As Integer = 0 To a.Length - 1
                apps = a(i).Trim()
                If apps.Length > 0 AndAlso Not tmp.ContainsKey(apps) Then
                    tmp.Add(apps, apps)
                End If
            Next i
        End If

        Return tmp
    End Function

    ''' <summary>
    ''' Reads a property straight from the session's state list. It returns Nothing for a Nothing
    ''' name or while no session is set.
    ''' </summary>
    Public Function GetSTMProperty(ByVal sPropertyName As String) As Object Implements iSTMItem.GetSTMProperty
        If sPropertyName Is Nothing Then Return Nothing
        If STMSession Is Nothing Then Return Nothing

        Return CType(Me.STMSession, STM.Objects.IStateListOwner).StateListInterface.GetProperty(sPropertyName)
    End Function

    ''' <summary>
    ''' Removes a property by sending the state manager a bag that names it with a Nothing value.
    ''' Inherit defaults to True here, unlike SetSTMProperty. It returns False without calling the
    ''' manager when the name, the session, MySTM or its state manager is missing; otherwise it
    ''' returns the manager's result.
    ''' </summary>
    Public Function RemoveSTMProperty(ByVal sPropertyName As String, Optional ByVal bUserInherit As Boolean = True) As Boolean Implements iSTMItem.RemoveSTMProperty
        If sPropertyName Is Nothing Then Return False
        If STMSession Is Nothing Then Return False
        If MySTM Is Nothing Then Return False
        If MySTM.Statemanager Is Nothing Then Return False

        Dim bag As New STM.Objects.PropertyBag

        bag.SetProperty(sPropertyName, Nothing)
        bag.Inherit = bUserInherit

        Return MySTM.Statemanager.CommonOperations.RemoveState(MySTM.Classroom, STMSession, bag)
    End Function

    ''' <summary>
    ''' Sets specified property into session
    ''' </summary>
    ''' <param name="sPropertyName">Property name</param>
    ''' <param name="Value">Property value</param>
    ''' <returns>False if failed</returns>
    ''' <remarks></remarks>
    Public Function SetSTMProperty(ByVal sPropertyName As String, ByVal Value As Object, Optional ByVal bUserInherit As Boolean = False, Optional ByVal bVisibleToAll As Boolean = False) As Boolean Implements iSTMItem.SetSTMProperty
        ' Inherit defaults to False here, and VisibleToAll is carried in the bag as given. The
        ' result is whatever SetState returns for the classroom and this session.
        If sPropertyName Is Nothing Then Return False
        If MySTM Is Nothing Then Return False
        If MySTM.Statemanager Is Nothing Then Return False

        Dim bag As New STM.Objects.PropertyBag

        bag.SetProperty(sPropertyName, Value)
        bag.Inherit = bUserInherit
        bag.VisibleToAll = bVisibleToAll

        Return MySTM.Statemanager.CommonOperations.SetState(MySTM.Classroom, STMSession, bag)
    End Function

#End Region

#Region "wrappers"
    ''' <summary>
    ''' Adapts the player object to the IPlayerOperations interface. Most calls pass straight
    ''' through, and the player's two callback delegates point at private subs that re-raise them as
    ''' events of an IPlayerEventsWrapper that this wrapper owns.
    ''' </summary>
    Public Class IPlayerOperationsWrapper
        Implements IDisposable
        Implements STM.OperationInterfaces.IPlayerOperations
        Private WithEvents m_iPlayerEvents As IPlayerEventsWrapper
        Private WithEvents m_Player As NPlayerApi.CPlayerApi

        ''' <summary>
        ''' Stores the player, creates the events object and assigns both callbacks. Because these
        ''' are assignments, any delegate the player's callback properties already held is replaced.
        ''' </summary>
        Public Sub New(ByRef plr As NPlayerApi.CPlayerApi)
            m_Player = plr

            m_iPlayerEvents = New IPlayerEventsWrapper
            m_Player.EventCallback = AddressOf Player_eventPlayerEventCallback
            m_Player.AnnotationCallback = AddressOf Player_eventPlayerAnnotationCallback
        End Sub

        Friend Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub 'Dispose

        ''' <summary>
        ''' Unhooks both callbacks with Delegate.Remove. A new delegate to the same method on this
        ''' instance compares equal to the one assigned in New, so it is removed. The player itself
        ''' is not disposed here; clsSession disposes it separately.
        ''' </summary>
        Private Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                ' Dispose of managed objects.
                m_Player.EventCallback = CType([Delegate].Remove(m_Player.EventCallback, New NCommon.eventcallbackdelegate(AddressOf Player_eventPlayerEventCallback)), NCommon.eventcallbackdelegate)
                m_Player.AnnotationCallback = CType([Delegate].Remove(m_Player.AnnotationCallback, New NCommon.annotationcallbackdelegate(AddressOf Player_eventPlayerAnnotationCallback)), NCommon.annotationcallbackdelegate)
            End If

            ' Release unmanaged resources.
            ' none
        End Sub 'Dispose

        ''' <summary>
        ''' Runs on whatever thread the player calls back on. clsSession's handler is what moves the
        ''' work to the UI thread.
        ''' </summary>
        Private Sub Player_eventPlayerEventCallback(ByVal a_PlayerEvent As TEventCallback)
            m_iPlayerEvents.OnEventCallback(a_PlayerEvent)
        End Sub

        Private Sub Player_eventPlayerAnnotationCallback(ByVal a_Type As TAnnotationCallType, ByVal a_Annotation As IPlayerAnnotation)
            m_iPlayerEvents.OnannotationCallback(a_Type, a_Annotation)
        End Sub

        Public ReadOnly Property Events() As STM.Events.IPlayerEvents Implements STM.OperationInterfaces.IPlayerOperations.Events
            Get
                Return m_iPlayerEvents
            End Get
        End Property
        Public Sub DisablePauseBookmarks() Implements STM.OperationInterfaces.IPlayerOperations.DisablePauseBookmarks
            m_Player.DisablePauseBookmarks()
        End Sub
        Public Sub EnablePauseBookmark(ByVal star As Long, ByVal [end] As Long) Implements STM.OperationInterfaces.IPlayerOperations.EnablePauseBookmark
            m_Player.EnablePauseBookmark(star, [end])
        End Sub
        ''' <summary>
        ''' a_Error is always set to ENoError before the call, so the player's own outcome is not
        ''' reported through it.
        ''' </summary>
        Public Sub EventCall(ByVal a_EventCall As NCommon.TEventCall, ByRef a_Error As NCommon.TError, ByVal a_Props As System.UInt32) Implements STM.OperationInterfaces.IPlayerOperations.EventCall
            a_Error = TError.ENoError
            m_Player.EventCall(a_EventCall, a_Props)
        End Sub
        Public Sub GetBookmarkPosition(ByVal bookmark As Integer, ByRef position As Long) Implements STM.OperationInterfaces.IPlayerOperations.GetBookmarkPosition
            m_Player.GetBookmarkPosition(bookmark, position)
        End Sub

        ''' <summary>
        ''' Program and student graph data come from the player's two waveform calls.
        ''' </summary>
        Public Sub GetGraphData(ByRef a_GraphData As TGraphData) Implements STM.OperationInterfaces.IPlayerOperations.GetGraphData
            a_GraphData = m_Player.GetProgramWaveform()
        End Sub
        ''' <summary>
        ''' Typed reads and writes use the player's generic GetProperty and SetProperty with Long,
        ''' String or the annotation type, and a_Props is passed through unchanged.
        ''' </summary>
        Public Sub GetPropertyInt(ByVal a_Type As NCommon.TProperty, ByRef a_iValue As Long, ByVal a_Props As System.UInt32) Implements STM.OperationInterfaces.IPlayerOperations.GetPropertyInt
            a_iValue = m_Player.GetProperty(Of Long)(a_Type, a_Props)
        End Sub
        Public Sub GetPropertyString(ByVal a_Type As NCommon.TProperty, ByRef a_strValue As String, ByVal a_Props As System.UInt32) Implements STM.OperationInterfaces.IPlayerOperations.GetPropertyString
            a_strValue = m_Player.GetProperty(Of String)(a_Type, a_Props)
        End Sub
        Public Sub GetStudentTrackGraphData(ByRef a_GraphData As TGraphData) Implements STM.OperationInterfaces.IPlayerOperations.GetStudentTrackGraphData
            a_GraphData = m_Player.GetStudentWaveform()
        End Sub
        Public Sub PropertyInit() Implements STM.OperationInterfaces.IPlayerOperations.PropertyInit
            m_Player.PropertyInit()
        End Sub
        Public Sub SetPropertyAnnotation(ByVal a_Type As NCommon.TProperty, ByVal a_Annotation As NCommon.IPlayerAnnotation, ByVal a_Props As System.UInt32) Implements STM.OperationInterfaces.IPlayerOperations.SetPropertyAnnotation
            m_Player.SetProperty(Of NCommon.IPlayerAnnotation)(a_Type, a_Annotation, a_Props)
        End Sub
        Public Sub SetPropertyInt(ByVal a_Type As NCommon.TProperty, ByVal a_iValue As Long, ByVal a_Props As System.UInt32) Implements STM.OperationInterfaces.IPlayerOperations.SetPropertyInt
            m_Player.SetProperty(Of Long)(a_Type, a_iValue, a_Props)
        End Sub
        Public Sub SetPropertyString(ByVal a_Type As NCommon.TProperty, ByVal a_strValue As String, ByVal a_Props As System.UInt32) Implements STM.OperationInterfaces.IPlayerOperations.SetPropertyString
            m_Player.SetProperty(Of String)(a_Type, a_strValue, a_Props)
        End Sub
        Public Function EventCall(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pDestination As STM.Objects.IItem, ByVal a_EventCall As NCommon.TEventCall) As Boolean Implements STM.OperationInterfaces.IPlayerOperations.EventCall
            Throw New System.NotImplementedException("EventCall from session player")
        End Function
        Public Function SetProperties(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pDestination As STM.Objects.IItem, ByVal a_pProperties As STM.Objects.IPropertyBag) As Boolean Implements STM.OperationInterfaces.IPlayerOperations.SetProperties
            Throw New System.NotImplementedException("SetProperties from session player")
        End Function

        Public Function GetCMCObject(ByRef cmc As IExternalAudioSource) As Boolean Implements STM.OperationInterfaces.IPlayerOperations.GetCMCObject
            Throw New System.NotImplementedException()
        End Function

        Public Function GetAnnotations() As List(Of IPlayerAnnotation) Implements STM.OperationInterfaces.IPlayerOperations.GetAnnotations
            Return m_Player.GetAnnotations()
        End Function

        Public Function GetPropertyContainer() As UInt32 Implements STM.OperationInterfaces.IPlayerOperations.GetPropertyContainer
            Return m_Player.GetPropertyContainer()
        End Function
    End Class

    ''' <summary>
    ''' Carries player callbacks as events. OnEventCallback and OnannotationCallback raise them, and
    ''' clsSession receives them through its WithEvents field.
    ''' </summary>
    Public Class IPlayerEventsWrapper
        Implements STM.Events.IPlayerEvents

        Public Event eventPlayerAboutToOpenFile As STM.Events.STMPlayerAboutToOpenFile Implements STM.Events.IPlayerEvents.eventPlayerAboutToOpenFile
        Public Event eventPlayerAnnotationCallback As STM.Events.STMPlayerAnnotationCallback Implements STM.Events.IPlayerEvents.eventPlayerAnnotationCallback
        Public Event eventPlayerEventCallback As STM.Events.STMPlayerEventCallback Implements STM.Events.IPlayerEvents.eventPlayerEventCallback
        Public Event eventPlayerTimelineInfo As STM.Events.STMPlayerTimelineInfo Implements STM.Events.IPlayerEvents.eventPlayerTimelineInfo

        Public Sub OnEventCallback(ByVal ev As TEventCallback)
            RaiseEvent eventPlayerEventCallback(ev)
        End Sub

        Public Sub OnannotationCallback(ByVal typ As TAnnotationCallType, ByRef anno As IPlayerAnnotation)
            RaiseEvent eventPlayerAnnotationCallback(typ, anno)
        End Sub

    End Class

#End Region

End Class
