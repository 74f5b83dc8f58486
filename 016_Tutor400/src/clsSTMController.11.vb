Imports STM.Names
Imports GUICommon.Enums

''' <summary>
''' The controller's commands to the workstations. Each is a state set on (or removed from) the
''' classroom, a session, a group or a user, under the names the workstations read, or a player or
''' audio operation of the state manager; the workstations answer with the events handled in the
''' other parts.
''' </summary>
Partial Public Class clsSTMController

    Private m_bAuthorizing As Boolean
    Private m_bDuplicateTutorDetected As Boolean
    Private m_disposed As Boolean
    Private m_iMixerPlaybackVolume As Integer
    Private m_oMonitoredUser As clsUser

    ''' <summary>An open browser is an external application of the browser kind, as is_externalapp reads it.</summary>
    Private Shared ReadOnly PN_BROWSER As String = Concat(ExternalApp._Path, "Browser", CInt(etUtilType.BROWSER).ToString)
    Private Const PN_BROWSER_URL As String = "Browser/URL"
    Private Const PN_INTERCOM As String = "Intercom"
    Private Const PN_MONITOR As String = "Monitor"
    Private Const PN_WEBCAM As String = "Webcam"
    Private Const PN_SHUTDOWN As String = "Workstation/Exit"
    Private Const PN_SHUTDOWN_SAVE As String = "Workstation/Exit/Save"
    Private Const PN_PLAYER_MUTE As String = "player/mute"
    Private Const PN_PLAYER_SEEK As String = "player/seek"
    Private Const PN_PLAYER_RECORD As String = "player/record"
    Private Const PN_PLAYER_RECORD_VOIP As String = "player/record/voip"
    Private Const PN_CD_TRACK As String = "cd/track"
    Private Const PN_DVD_STATE As String = "dvd/state"
    Private Const PN_CONNECTION_MODE As String = "Workstation/Net/ConnectionMode"
    Private Const PN_UNICAST As String = "Workstation/Net/Unicast"
    Private Const PN_CULTURE As String = "culture"
    Private Const PN_STUD_UPDATE As String = "StudentUpdate"

#Region " Helpers "

    ''' <summary>The state item of a classroom, session, group or user.</summary>
    Private Function ItemOf(ByVal oTarget As Object) As STM.Objects.IItem
        If TypeOf oTarget Is iSTMItem Then Return CType(oTarget, iSTMItem).STMItem
        Return TryCast(oTarget, STM.Objects.IItem)
    End Function

    Private Function SetItemState(ByVal oTarget As Object, ByVal sName As String, ByVal oValue As Object, Optional ByVal bInherit As Boolean = True) As Boolean
        Dim oItem As STM.Objects.IItem = ItemOf(oTarget)
        If oItem Is Nothing OrElse m_STM Is Nothing Then Return False
        Dim oPB As New STM.Objects.PropertyBag With {.Inherit = bInherit, .SessionsInherit = bInherit}
        oPB.SetProperty(sName, oValue)
        Return m_STM.CommonOperations.SetState(Classroom, oItem, oPB)
    End Function

    Private Function RemoveItemState(ByVal oTarget As Object, ByVal sName As String, Optional ByVal bInherit As Boolean = True) As Boolean
        Dim oItem As STM.Objects.IItem = ItemOf(oTarget)
        If oItem Is Nothing OrElse m_STM Is Nothing Then Return False
        Dim oPB As New STM.Objects.PropertyBag With {.Inherit = bInherit, .SessionsInherit = bInherit}
        oPB.SetProperty(sName, Nothing)
        Return m_STM.CommonOperations.RemoveState(Classroom, oItem, oPB)
    End Function

    Private Function SetOrRemoveItemState(ByVal oTarget As Object, ByVal sName As String, ByVal oValue As Object, ByVal bSet As Boolean) As Boolean
        If bSet Then Return SetItemState(oTarget, sName, oValue)
        Return RemoveItemState(oTarget, sName)
    End Function

    Private Function GetItemState(ByVal oTarget As Object, ByVal sName As String) As STM.Objects.IStateList
        Dim oOwner As STM.Objects.IStateListOwner = TryCast(ItemOf(oTarget), STM.Objects.IStateListOwner)
        If oOwner Is Nothing Then Return Nothing
        Return oOwner.StateListInterface.GetStateInterface(sName)
    End Function

#End Region

#Region " Start "

    ''' <summary>
    ''' A workstation without associated sound devices runs with its mixer disabled, as the hidden
    ''' menu's "disable mixer" does.
    ''' </summary>
    Private Function VerifyMandatoryAudioDevices() As Boolean
        If APPMODEL.AudioMode <> BrandPridelio.TutorCommon.AudioModeType.Remote AndAlso m_STM.MixerOperations.ExportDeviceAssociations().Length = 0 Then
            APPLOG.WriteLine("No sound devices associated -> Mixer disabled")
            m_bMixerDisabled = True
        End If
        Return True
    End Function

    ''' <summary>Tells the workstations how the classroom's network carries audio and screens.</summary>
    Friend Sub ApplyConnectionSettings()
        If Classroom Is Nothing Then Return
        APPLOG.WriteLine("<- Apply connection settings ConnectionMode: " & APPMODEL.ConnectionMode.ToString & "  Unicast: " & APPMODEL.UseUnicast.ToString)
        SetClassroomProperty(PN_CONNECTION_MODE, CInt(APPMODEL.ConnectionMode), True, True)
        SetClassroomProperty(PN_UNICAST, APPMODEL.UseUnicast, True, True)
    End Sub

    ''' <summary>The students' programs follow the tutor's language.</summary>
    Friend Sub CultureChanged()
        MYWORKSTATION.Culture = LOCAL.CurrentCulture
        SetClassroomProperty(PN_CULTURE, LOCAL.CurrentCulture, True, True)
    End Sub

    ''' <summary>The licensed modules are told to the students.</summary>
    Friend Sub ModuleInfoChanged()
        SetClassroomProperty(PN_MODULEINFO, APPMODEL.ModuleInfo, True, True)
    End Sub

    ''' <summary>
    ''' Another tutor already owns the classroom: this one tells so and leaves.
    ''' </summary>
    Private Sub ShowDuplicateTutorMessage()
        m_bDuplicateTutorDetected = True
        APPLOG.WriteLine("Another tutor owns the classroom -> Exiting application")
        APPMODEL.SecondTutor = True
        MessageBox.Show(LOCAL.Text("APP_DLG_DUPLICATE_TUTOR", "Another Tutor is already working in this classroom. Two Tutors cannot work in the same classroom at the same time."), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
        APPMODEL.Controller.ExitApplication(False)
    End Sub

    ''' <summary>
    ''' The server's version arrives after connecting; the join checks it against this client's.
    ''' </summary>
    Private Sub STM_eventServerVersion(ByVal a_pVersionInfo As STM.Events.IVersionInfo) Handles m_iSTM.eventServerVersion
        If APPVIEW.InvokeRequired Then
            APPVIEW.BeginInvoke(New STM_eventServerVersion_Delegate(AddressOf STM_eventServerVersion), New Object() {a_pVersionInfo})
            Return
        End If
        APPLOG.WriteLine("-> ServerVersion             " & a_pVersionInfo.Major.ToString & "." & a_pVersionInfo.Minor.ToString)
        STMServer_VersionInfo = a_pVersionInfo
    End Sub

#End Region

#Region " Classroom, corridor and sessions "

    Public Sub ChangeStudentClassroom(ByVal oUser As STM.Objects.IUser, ByVal oFrom As STM.Objects.IClassRoom, ByVal oTo As STM.Objects.IClassRoom)
        If oUser Is Nothing OrElse oFrom Is Nothing OrElse oTo Is Nothing Then Return
        APPLOG.WriteLine("<- ChangeClassRoom           " & oUser.ToString & "  From: " & oFrom.Name & "  To: " & oTo.Name)
        m_STM.CommonOperations.ChangeClassRoom(oUser, oFrom, oTo)
    End Sub

    ''' <summary>Sends every student of the classroom to the corridor.</summary>
    Public Sub MoveStudentsToCorridor(ByVal oCorridor As STM.Objects.IClassRoom)
        If Classroom Is Nothing OrElse oCorridor Is Nothing Then Return
        Dim oStudents As New List(Of STM.Objects.IUser)
        For i As Integer = 0 To Classroom.UserListInterface.Count - 1
            Dim oUser As STM.Objects.IUser = Classroom.UserListInterface.GetUserInterface(i)
            If oUser.Type = STM.Enums.UserType.Student Then oStudents.Add(oUser)
        Next
        For Each oUser As STM.Objects.IUser In oStudents
            ChangeStudentClassroom(oUser, Classroom, oCorridor)
        Next
    End Sub

    ''' <summary>Moves an accepted student's STM user from the old session to the new one.</summary>
    Public Sub ChangeStudentSession(ByVal oStud As clsUser, ByVal oOldSes As clsSession, ByVal oNewSes As clsSession)
        If oStud Is Nothing OrElse oStud.STMUser Is Nothing Then Return
        If oOldSes IsNot Nothing AndAlso oOldSes.STMSession IsNot Nothing Then RemoveUserFromSession(oStud.STMUser, oOldSes.STMSession)
        If oNewSes IsNot Nothing AndAlso oNewSes.STMSession IsNot Nothing Then
            APPLOG.WriteLine("<- AddUserToSession          ID: " & oStud.ID.ToString & "  Session: " & oNewSes.ID)
            AddUserToSession(oStud.STMUser, oNewSes.STMSession, True)
        End If
    End Sub

    ''' <summary>
    ''' A student that the class layout does not know waits in the corridor until the tutor
    ''' accepts it.
    ''' </summary>
    Private Sub UnknownUserJoined(ByVal oUser As clsUser)
        If Not CorridorStudents.ContainsKey(oUser.WS_ID) Then
            CorridorStudents.Add(oUser.WS_ID, oUser)
            fCorridor.AddStudentToList(oUser.WS_ID, oUser)
            APPLOG.WriteLine("Student added to corridor    " & oUser.WS_ID & "  Computer: " & oUser.ComputerName)
            APPVIEW.FlashCorridorLink(True)
        End If
        APPVIEW.UpdateCorridorLinkForeColor()
    End Sub

    Public Sub AddStudentToGroupSession(ByVal oStud As clsUser, ByVal oGroup As clsGroup)
        If oStud Is Nothing OrElse oGroup Is Nothing Then Return
        If Not oGroup.Users.ContainsKey(oStud.ID.ToString) Then oGroup.Users.Add(oStud.ID.ToString, oStud)
        oStud.Group = oGroup
        If oGroup.STMSession IsNot Nothing AndAlso oStud.STMUser IsNot Nothing Then AddUserToSession(oStud.STMUser, oGroup.STMSession, True)
    End Sub

    ''' <summary>The session's files are shared from sDir; False removes the share.</summary>
    Public Sub SessionFolder(ByVal oSes As clsSession, ByVal sDir As String, ByVal bRemove As Boolean)
        If oSes Is Nothing OrElse oSes.STMSession Is Nothing Then Return
        If bRemove Then
            m_STM.FileOperations.RemoveShare(Classroom, oSes.STMSession, SHARE_SESSION_FILES)
        Else
            APPLOG.WriteLine("<- Share session folder      ID: " & oSes.ID & "  Path: " & sDir)
            m_STM.FileOperations.Share(Classroom, oSes.STMSession, sDir, SHARE_SESSION_FILES, 23)
        End If
    End Sub

    Public Function Shutdown(ByVal oTarget As Object, ByVal sMethod As String, ByVal bSave As Boolean) As Boolean
        APPLOG.WriteLine("<- Shutdown                  Method: " & sMethod & "  Save: " & bSave.ToString)
        Return SetItemState(oTarget, PN_SHUTDOWN_SAVE, bSave) And SetItemState(oTarget, PN_SHUTDOWN, sMethod)
    End Function

    ''' <summary>Every workstation of the classroom.</summary>
    Public Function Shutdown(ByVal sMethod As String, ByVal bSave As Boolean) As Boolean
        Return Shutdown(Classroom, sMethod, bSave)
    End Function

    ''' <summary>Tells the accepted students to update their software from the update path.</summary>
    Public Sub StudentAppUpdate()
        SetClassroomProperty(PN_STUD_UPD_FULLNAME, APPSETTINGS.StudentInstallPath, True, True)
        SetClassroomProperty(PN_STUD_UPDATE, Now.Ticks, True, True)
    End Sub

#End Region

#Region " Audio "

    Public Function is_all_call() As Boolean
        Return m_bAllCallOn
    End Function

    ''' <summary>The tutor speaks to every session.</summary>
    Public Sub AllCall(ByVal bOn As Boolean)
        m_bAllCallOn = bOn
        For Each oSes As clsSession In APPMODEL.Sessions.Values
            SessionCall(oSes, bOn)
        Next
    End Sub

    ''' <summary>
    ''' The tutor speaks to one session: the tutor becomes its microphone source. The session's
    ''' activity pauses while the call lasts.
    ''' </summary>
    Public Sub SessionCall(ByVal oSes As clsSession, ByVal bOn As Boolean)
        If oSes Is Nothing OrElse oSes.STMSession Is Nothing Then Return
        APPLOG.WriteLine("<- SessionCall               ID: " & oSes.ID & "  On: " & bOn.ToString)
        If bOn Then
            oSes.Controller.PauseActivity(True)
            Dim oPB As New STM.Objects.PropertyBag With {.Inherit = True}
            ' The session's audio source is the tutor, flagged as its microphone source, as
            ' clsSession.is_session_call reads it.
            oPB.SetProperty("Tutor", MYWORKSTATION.STMUser)
            oPB.SetProperty(Concat("Tutor", PN_AUDIO_MICSOURCE), True)
            m_STM.AudioOperations.StartAudio(Classroom, oSes.STMSession, oPB)
        Else
            m_STM.AudioOperations.EndAudio(Classroom, oSes.STMSession)
            oSes.Controller.PauseActivity(False)
        End If
    End Sub

    ''' <summary>oUser's voice is the activity source of the session.</summary>
    Public Function SessionInstruct(ByVal oSes As clsSession, ByVal oUser As clsUser, ByVal bOn As Boolean, Optional ByVal bActivitySource As Boolean = False) As Boolean
        If oSes Is Nothing OrElse oSes.STMSession Is Nothing OrElse oUser Is Nothing Then Return False
        APPLOG.WriteLine("<- SessionInstruct           ID: " & oSes.ID & "  User: " & oUser.ID.ToString & "  On: " & bOn.ToString)
        If Not bOn Then Return m_STM.AudioOperations.EndAudio(Classroom, oSes.STMSession)
        Dim oPB As New STM.Objects.PropertyBag With {.Inherit = True}
        oPB.SetProperty(CStr(IIf(bActivitySource, PN_AUDIO_ACTIVITY_SOURCE, PN_AUDIO_MICSOURCE)), oUser.STMUser)
        Return m_STM.AudioOperations.StartAudio(Classroom, oSes.STMSession, oPB)
    End Function

    ''' <summary>oUser's voice and screen go to the whole classroom.</summary>
    Public Function ClassroomInstruct(ByVal oUser As clsUser, ByVal bOn As Boolean) As Boolean
        If oUser Is Nothing Then Return False
        Dim bOK As Boolean = True
        For Each oSes As clsSession In APPMODEL.Sessions.Values
            If oSes.STMSession IsNot Nothing Then bOK = SessionInstruct(oSes, oUser, bOn) And bOK
        Next
        Return bOK
    End Function

    ''' <summary>The tutor talks with one student alone.</summary>
    Public Sub Intercom(ByVal oStud As clsUser, ByVal bOn As Boolean)
        If oStud Is Nothing Then Return
        SetOrRemoveItemState(oStud, PN_INTERCOM, MYWORKSTATION.STMUser, bOn)
    End Sub

    ''' <summary>The tutor talks with a group; bJoin puts the tutor into the group's audio.</summary>
    Public Sub IntercomGroup(ByVal oGroupSession As STM.Objects.ISession, ByVal bOn As Boolean, ByVal bJoin As Boolean)
        If oGroupSession Is Nothing Then Return
        SetOrRemoveItemState(oGroupSession, PN_INTERCOM, MYWORKSTATION.STMUser, bOn)
        If bJoin Then JoinAudioGroup(oGroupSession, bOn)
    End Sub

    Public Sub JoinAudioGroup(ByVal oGroupSession As STM.Objects.ISession, ByVal bJoin As Boolean)
        If oGroupSession Is Nothing Then Return
        If bJoin Then AddMeToSession(oGroupSession) Else RemoveMeFromSession(oGroupSession)
    End Sub

    ''' <summary>
    ''' Opens or closes the audio of a discussion group: its members hear each other, the group may
    ''' be recorded (freely), and the session's media may be mixed in.
    ''' </summary>
    Public Sub GroupAudioActivate(ByVal oGroupSession As STM.Objects.ISession, ByVal bOpen As Boolean, ByVal bRecord As Boolean, ByVal bMediaMixing As Boolean, ByVal bTutorJoins As Boolean, ByVal bFreeRecord As Boolean)
        If oGroupSession Is Nothing Then Return
        APPLOG.WriteLine("<- GroupAudioActivate        ID: " & oGroupSession.SessionId & "  Open: " & bOpen.ToString & "  Record: " & bRecord.ToString)
        If Not bOpen Then
            m_STM.AudioOperations.EndAudio(Classroom, oGroupSession)
            Return
        End If
        Dim oPB As New STM.Objects.PropertyBag With {.Inherit = True}
        oPB.SetProperty("Discussion", True)
        oPB.SetProperty("Record", bRecord)
        oPB.SetProperty("FreeRecord", bFreeRecord)
        oPB.SetProperty("MediaMixing", bMediaMixing)
        m_STM.AudioOperations.StartAudio(Classroom, oGroupSession, oPB)
        If bTutorJoins Then JoinAudioGroup(oGroupSession, True)
    End Sub

    Public Property MixerRecordingLine As MixerControl.StudyAudioDevice
        Get
            Return m_oCurrentMixerRecordingLine
        End Get
        Set(ByVal value As MixerControl.StudyAudioDevice)
            m_oCurrentMixerRecordingLine = value
            If Not m_bMixerDisabled Then MYWORKSTATION.SetSTMProperty(PN_MIXER_RECORDINGLINE, CInt(value), False, False)
        End Set
    End Property

    ''' <summary>The recording line the session's students use.</summary>
    Public Sub MixerRecordingLineSession(ByVal oSes As clsSession, ByVal oLine As MixerControl.StudyAudioDevice)
        If oSes IsNot Nothing Then oSes.SetSTMProperty(PN_MIXER_RECORDINGLINE, CInt(oLine), True, False)
    End Sub

    Public WriteOnly Property MixerPlaybackVolume As Integer
        Set(ByVal value As Integer)
            m_iMixerPlaybackVolume = value
            MYWORKSTATION.SetSTMProperty(PN_MIXER_WAVEOUT_RVOLUME, value, False, False)
        End Set
    End Property

#End Region

#Region " Player "

    ''' <summary>Opens a file in the tutor's own player.</summary>
    Public Sub PlayerOpen(ByVal sFile As String)
        APPLOG.WriteLine("<- PlayerOpen                File: " & sFile)
        MYWORKSTATION.SetSTMProperty(PN_PLAYER_FILEINFO, sFile, False, False)
    End Sub

    Public Sub PlayerStart()
        PlayerCall(MYWORKSTATION.STMUser, NCommon.TEventCall.Start)
    End Sub

    Public Sub PlayerStart(ByVal oSes As clsSession)
        PlayerCall(oSes.STMSession, NCommon.TEventCall.Start)
    End Sub

    Public Sub PlayerStop(ByVal bPause As Boolean)
        PlayerCall(MYWORKSTATION.STMUser, CType(IIf(bPause, NCommon.TEventCall.Pause, NCommon.TEventCall.Stop), NCommon.TEventCall))
    End Sub

    Public Sub PlayerStop(ByVal oSes As clsSession, Optional ByVal bPause As Boolean = False)
        PlayerCall(oSes.STMSession, CType(IIf(bPause, NCommon.TEventCall.Pause, NCommon.TEventCall.Stop), NCommon.TEventCall))
    End Sub

    Private Sub PlayerCall(ByVal oItem As STM.Objects.IItem, ByVal eCall As NCommon.TEventCall)
        If oItem Is Nothing OrElse m_STM Is Nothing Then Return
        APPLOG.WriteLine("<- Player " & eCall.ToString)
        m_STM.PlayerOperations.EventCall(Classroom, oItem, eCall)
    End Sub

    ''' <summary>Closes the files of the tutor's own player.</summary>
    Public Sub PlayerClose()
        MYWORKSTATION.RemoveSTMProperty(PN_PLAYER_FILEINFO, False)
    End Sub

    Public Sub PlayerClose(ByVal oTarget As Object)
        RemoveItemState(oTarget, PN_PLAYER_FILEINFO)
    End Sub

    ''' <summary>Opens sFile in the players of the session's students.</summary>
    Public Sub OpenFileToSessionPlayers(ByVal oSes As clsSession, ByVal sFile As String, ByVal ePostCommand As NCommon.TEventCallback, ByVal bCopyAndLaunch As Boolean)
        If oSes Is Nothing Then Return
        APPLOG.WriteLine("<- PlayerOpen  session       ID: " & oSes.ID & "  File: " & sFile & "  PostCommand: " & ePostCommand.ToString)
        oSes.SetSTMProperty(PN_PLAYER_FILE_POSTCOMMAND, ePostCommand, False, False)
        If Not bCopyAndLaunch Then oSes.SetSTMProperty(PN_PLAYER_FILEINFO, sFile, False, False)
    End Sub

    Public Sub PlayerMute(ByVal bMute As Boolean)
        MYWORKSTATION.SetSTMProperty(PN_PLAYER_MUTE, bMute, False, False)
    End Sub

    Public Sub PlayerSeek(ByVal oSes As clsSession, ByVal lPosition As Long)
        oSes.SetSTMProperty(PN_PLAYER_SEEK, lPosition, True, False)
    End Sub

    ''' <summary>The session's students record their own voice, with bVoip also the voice channel.</summary>
    Public Sub PlayerRecOwnVoice(ByVal oSes As clsSession, Optional ByVal bVoip As Boolean = False)
        oSes.SetSTMProperty(PN_PLAYER_RECORD, True, True, False)
        If bVoip Then PlayerRecVoip(oSes)
    End Sub

    Public Sub PlayerRecOwnVoiceStop(ByVal oSes As clsSession, ByVal bPause As Boolean)
        If bPause Then oSes.SetSTMProperty(PN_PLAYER_RECORD, False, True, False) Else oSes.RemoveSTMProperty(PN_PLAYER_RECORD, True)
    End Sub

    ''' <summary>The voice channel of a session or a user is recorded.</summary>
    Public Sub PlayerRecVoip(ByVal oTarget As Object)
        SetItemState(oTarget, PN_PLAYER_RECORD_VOIP, True)
    End Sub

    Public Sub PlayerRecVoipStop(ByVal oTarget As Object)
        RemoveItemState(oTarget, PN_PLAYER_RECORD_VOIP)
    End Sub

    Public Sub CDPlayerSetCurrentTrack(ByVal oTrack As clsCDTrack)
        MYWORKSTATION.SetSTMProperty(PN_CD_TRACK, oTrack.Number, False, False)
    End Sub

    Public Sub DVDPlayerPlay()
        MYWORKSTATION.SetSTMProperty(PN_DVD_STATE, NCommon.TEventCall.Start.ToString, False, False)
    End Sub

    Public Sub DVDPlayerPause()
        MYWORKSTATION.SetSTMProperty(PN_DVD_STATE, NCommon.TEventCall.Pause.ToString, False, False)
    End Sub

    Public Sub DVDPlayerStop()
        MYWORKSTATION.RemoveSTMProperty(PN_DVD_STATE, False)
    End Sub

    ''' <summary>The students' player windows come to the front.</summary>
    Public Shared Sub ShowStudApplication(ByVal oSes As clsSession)
        oSes.SetSTMProperty(PN_IS_HIDDEN, False, True, False)
    End Sub

#End Region

#Region " Screens "

    ''' <summary>The source's screen goes to every student of the classroom.</summary>
    Public Function ScreenTransfer(ByVal oSource As clsUser, ByVal bOn As Boolean) As Boolean
        Return ScreenTransfer(Classroom, oSource, bOn)
    End Function

    ''' <summary>The source's screen goes to the students of the target (classroom or session).</summary>
    Public Function ScreenTransfer(ByVal oTarget As Object, ByVal oSource As clsUser, ByVal bOn As Boolean) As Boolean
        If oSource Is Nothing OrElse oSource.STMUser Is Nothing Then Return False
        APPLOG.WriteLine("<- ScreenTransfer            Source: " & oSource.ID.ToString & "  On: " & bOn.ToString)
        Return SetOrRemoveItemState(oSource, STM.Names.Screen.Transfer._Path, True, bOn) And SetOrRemoveItemState(oTarget, STM.Names.Screen.Receive._Path, oSource.STMUser, bOn)
    End Function

    ''' <summary>True while a screen is received in the classroom.</summary>
    Public Function is_screen_receiver() As Boolean
        Return GetItemState(Classroom, STM.Names.Screen.Receive._Path) IsNot Nothing
    End Function

    ''' <summary>Thumbnails of the target's students are sent to oReceiver.</summary>
    Public Sub ThumbNail(ByVal oTarget As Object, ByVal oReceiver As clsUser, ByVal bStart As Boolean, Optional ByVal bSnapShot As Boolean = False)
        APPLOG.WriteLine("<- ThumbNail                 Start: " & bStart.ToString & "  Snapshot: " & bSnapShot.ToString)
        SetOrRemoveItemState(oTarget, STM.Names.Screen.Thumbnail.Send._Path, oReceiver.STMUser, bStart)
    End Sub

    Public Function is_thumbnail() As Boolean
        Return GetItemState(Classroom, STM.Names.Screen.Thumbnail.Send._Path) IsNot Nothing
    End Function

    ''' <summary>
    ''' Shows the student's screen in the screen view, or brings the open view to the front.
    ''' </summary>
    Public Sub Monitor(ByVal oStud As clsUser, ByVal bOn As Boolean)
        If bOn Then
            If fScreenView Is Nothing OrElse fScreenView.IsDisposed Then
                fScreenView = New frmScreenView With {.Owner = APPVIEW, .StartPosition = FormStartPosition.Manual, .Location = m_ScreenViewLocation}
                If m_ScreenViewSize.Width > 0 Then fScreenView.Size = m_ScreenViewSize
            End If
            If oStud IsNot m_oMonitoredUser Then
                If m_oMonitoredUser IsNot Nothing Then RemoveItemState(m_oMonitoredUser, PN_MONITOR)
                m_oMonitoredUser = oStud
                SetItemState(oStud, PN_MONITOR, MYWORKSTATION.STMUser)
                fScreenView.Text = oStud.Name
            End If
            fScreenView.Show()
            fScreenView.BringToFront()
        ElseIf oStud Is m_oMonitoredUser Then
            RemoveItemState(oStud, PN_MONITOR)
            m_oMonitoredUser = Nothing
            If fScreenView IsNot Nothing AndAlso Not fScreenView.IsDisposed Then
                m_ScreenViewLocation = fScreenView.Location
                m_ScreenViewSize = fScreenView.Size
                fScreenView.Hide()
            End If
        End If
    End Sub

    ''' <summary>Opens or closes the web browser of a session or student.</summary>
    Public Sub Browser(ByVal oTarget As Object, ByVal bOpen As Boolean)
        SetOrRemoveItemState(oTarget, PN_BROWSER, True, bOpen)
    End Sub

    ''' <summary>The browser that leads the others; the session's browsers follow it.</summary>
    Public Sub MasterBrowser(ByVal oTarget As Object, ByVal bOpen As Boolean)
        SetOrRemoveItemState(oTarget, STM.Names.Browser.Master._Path, MYWORKSTATION.STMUser, bOpen)
    End Sub

    Public Sub BrowserGotoURL(ByVal oItem As STM.Objects.IItem, ByVal sURL As String)
        SetItemState(oItem, PN_BROWSER_URL, sURL)
    End Sub

    ''' <summary>The group's webcams record the pair's videos.</summary>
    Public Sub WebcamStart(ByVal oGroup As clsGroup)
        SetItemState(oGroup, PN_WEBCAM, True)
    End Sub

    Public Sub WebcamStop(ByVal oGroup As clsGroup, ByVal oUser As clsUser)
        If oUser Is Nothing Then RemoveItemState(oGroup, PN_WEBCAM) Else RemoveItemState(oUser, PN_WEBCAM)
    End Sub

#End Region

#Region " Video streams "

    Public ReadOnly Property StreamGUIName As String
        Get
            Return m_sStreamGUIName
        End Get
    End Property

    ''' <summary>sStreamName gets the name of the stream the tutor's workstation sends.</summary>
    Public Function is_video_streaming(ByRef sStreamName As String) As Boolean
        Return MYWORKSTATION.is_video_streaming(sStreamName)
    End Function

    ''' <summary>
    ''' A streamer server given in the settings is watched by the state manager, which reports it
    ''' with its state, sources, streams and files (Streamer_eventStreamerServersReceived).
    ''' </summary>
    Private Sub AddServerAddress(ByVal sAddress As String, ByVal sUser As String, ByVal sPassword As String)
        m_STM.StreamerOperations.AddServer(sAddress, sUser, sPassword)
    End Sub

    Public Sub RemoveServerAddress(ByVal sAddress As String)
        m_STM.StreamerOperations.RemoveServer(sAddress)
        If APPMODEL.AliveStreamServers.ContainsKey(sAddress) Then APPMODEL.AliveStreamServers.Remove(sAddress)
    End Sub

    ''' <summary>The streamers of the settings are the known servers.</summary>
    Public Sub GetStreamServers()
        Dim oStreamers As SortedList = APPSETTINGS.ReadInstalledVideoStreamers()
        If oStreamers Is Nothing Then Return
        For Each oData As Hashtable In oStreamers.Values
            AddServerAddress(CStr(oData.Item(Streamer.Properties.ADDRESS.ToString)), CStr(oData.Item(Streamer.HttpTexts.Properties.Username)), CStr(oData.Item(Streamer.HttpTexts.Properties.Password)))
        Next
    End Sub

#End Region

#Region " Workstation property changes "

    Private Sub User_Audio_changed(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pUser As STM.Objects.IUser, ByVal a_strName As String, ByVal a_pValue As STM.Objects.IStateList, ByVal a_StateOperation As STM.Enums.StateOperation)
        If APPMODEL.ExtremeLogging Then APPLOG.WriteLine("-> User audio changed        " & a_strName & "  " & a_StateOperation.ToString)
    End Sub

    Private Sub Session_Audio_changed(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pSession As STM.Objects.ISession, ByVal a_strName As String, ByVal a_pValue As STM.Objects.IStateList, ByVal a_StateOperation As STM.Enums.StateOperation)
        If APPMODEL.ExtremeLogging Then APPLOG.WriteLine("-> Session audio changed     " & a_strName & "  " & a_StateOperation.ToString)
    End Sub

    Private Sub Classroom_Audio_changed(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_strName As String, ByVal a_pValue As STM.Objects.IStateList, ByVal a_StateOperation As STM.Enums.StateOperation)
        If APPMODEL.ExtremeLogging Then APPLOG.WriteLine("-> Classroom audio changed   " & a_strName & "  " & a_StateOperation.ToString)
    End Sub

    ''' <summary>
    ''' A student's workstation changed one of the hooked properties: the student's model and
    ''' icon follow it.
    ''' </summary>
    Private Sub UserProperty_changed(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pUser As STM.Objects.IUser, ByVal a_strName As String, ByVal a_pValue As STM.Objects.IStateList, ByVal a_StateOperation As STM.Enums.StateOperation)
        If APPMODEL.ApplicationShuttingDown OrElse a_pUser Is Nothing Then Return
        If APPVIEW.InvokeRequired Then
            APPVIEW.BeginInvoke(New UserProperty_changed_Delegate(AddressOf UserProperty_changed), New Object() {a_pClassRoom, a_pUser, a_strName, a_pValue, a_StateOperation})
            Return
        End If
        Dim oUser As clsUser = APPMODEL.Controller.GetStudentByWorkstationInfo(a_pUser.WsId.ToString, a_pUser.Domain, a_pClassRoom)
        If oUser Is Nothing Then Return
        Dim oValue As Object = Nothing
        If a_pValue IsNot Nothing AndAlso a_StateOperation <> STM.Enums.StateOperation.Delete Then oValue = a_pValue.Value
        If APPMODEL.ExtremeLogging Then APPLOG.WriteLine("-> UserProperty_changed      ID: " & oUser.ID.ToString & "  " & a_strName & " = " & CStr(oValue))

        Select Case a_strName
            Case PN_HELP_STATUS
                oUser.HelpState = CBool(IIf(oValue Is Nothing, False, oValue))
            Case PN_NAME
                If oValue IsNot Nothing AndAlso Not CStr(oValue).Equals(oUser.Name) Then oUser.Name = CStr(oValue)
            Case PN_CLASSROOM_POS
                If oValue IsNot Nothing Then oUser.ClassroomPos = CStr(oValue)
            Case "STS/InterpreterLanquage"
                oUser.STSLanguage = CStr(oValue)
            Case PN_USER_FOLLOW_STATUS
                APPMODEL.ClassroomControls.View.UserFollowingStatusChanged()
            Case PN_MESSAGE_USER_TEXT
                If oValue Is Nothing Then oUser.Message = Nothing Else oUser.Message = New GUIMessages.UserMessage With {.Message = CStr(oValue)}
            Case PN_PLAYER_FILEINFO
                oUser.PlayerFileFullName = CStr(oValue)
            Case PN_PLAYER_STATE
                If oUser.View IsNot Nothing Then oUser.View.SetRecPicture(CInt(Val(oValue)))
            Case PN_ACT_APTEST_USERID, "Activities/TEM/UserID"
                If oValue IsNot Nothing Then oUser.TestID = CStr(oValue)
                ' The test activity checks the IDs, as for an ID sent as a message.
                If oUser.Session IsNot Nothing AndAlso oUser.Session.Controller.ActivityView IsNot Nothing Then oUser.Session.Controller.ActivityView.StudentIDChanged()
            Case STM.Names.License._Error
                If oValue Is Nothing Then oUser.LicenseResult = Pridelio.Licensing.ServerClientCommon.Result.UNKNOWN Else oUser.LicenseResult = CType(oValue, Pridelio.Licensing.ServerClientCommon.Result)
            Case Else
                If oUser.View IsNot Nothing Then oUser.View.SetStudPicture()
        End Select
    End Sub

#End Region

End Class
