' Sets up and tears down the tutor's link to the state manager, and reacts to its connection,
' login and classroom-membership events. Initialize must run first: it builds the state manager,
' binds the event-source fields that the Handles clauses listen on, and loads the registry
' settings. Connect then starts the connection. The state manager's events arrive on other
' threads, so each handler re-posts itself to APPVIEW's UI thread. UserJoinedClassroom guards
' against a second tutor, promotes this workstation to tutor, and once the corridor is joined it
' brings in students and video streamers. Dispose releases the tutor claim and the event bindings,
' then shuts the state manager down.
Option Strict On
Option Explicit On

Imports CustomActivityLogic
Imports CommonBrand
Imports GUICommon
Imports STMCommonInterfaces
Imports STMCommon
Imports System.IO

Partial Public Class clsSTMController
    Implements IDisposable

    ''' <summary>
    ''' Returns False without throwing when component loading fails or a mandatory audio device is
    ''' missing. Exceptions other than FileLoadException from the state manager setup still
    ''' propagate to the caller.
    ''' </summary>
    Friend Function Initialize(ByRef form As Form) As Boolean
        APPLOG.WriteLine()
        APPLOG.WriteLine("Initializing Statemanager")

        'set context, server address, monitor input line and license timeout interval 
        m_sContext = RegLOCALMACHINE.Context 'Context: Classroom Id
        ' An empty registry context is replaced by the Windows user name plus the current tick
        ' count, so each start gets a distinct context, for example "<user>_638000000000000000".
        If m_sContext.Length = 0 Then
            m_sContext = System.Environment.UserName() & "_" & Now.Ticks.ToString
        End If
        m_sServer = RegLOCALMACHINE.Server
        m_iLicenseTimeOutInterval = RegLOCALMACHINE.LicenseTimeOut

        'Corridor form
        fCorridor = New frmCorridor
        ' The corridor window is created and shown at an off-screen point and kept out of the
        ' taskbar, so it exists from the start. CorridorHidden later moves it into view.
        With fCorridor
            .Controller = Me
            .Visible = False
            .SendToBack()
            .StartPosition = FormStartPosition.Manual
            .Location = New Point(-1000, -1000)
            .ShowInTaskbar = False
            .Show()
        End With

        ' Only FileLoadException is caught here; it means a required assembly could not be loaded,
        ' and the user is told the application cannot continue.
        Try
            'Declare instance of SM
            m_STM = New STM.StateManager
            'init SM
            m_STM.Initialize(form)
            ' The application type is the process's friendly name upper-cased with ".EXE" removed,
            ' e.g. "APP.EXE" becomes "APP". A failure here is logged and ignored so that
            ' initialization goes on.
            Try
                m_STM.MixerOperations.SetApplicationType(AppDomain.CurrentDomain.FriendlyName().ToUpperInvariant.Replace(".EXE", ""))
            Catch ex As Exception
                'just continue as this is not so important
                APPMODEL.OwnExceptionHandling = True
                LogException(ex)
            End Try
        Catch ex As FileLoadException
            APPMODEL.OwnExceptionHandling = True
            LogException(ex)
            MessageBox.Show(LOCAL.Text("APP_DLG_COMPONENT_EXCEPTION", "Some of the system component is missing.") & " " & LOCAL.Text("CONNECTION_CANNOT_CONT", "Cannot continue.") & vbCrLf & vbCrLf & ex.Message,
                    BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            Return False
        End Try

        ' Each field receives the event source of one state manager area. m_iSTM is the source of
        ' the Handles-based handlers in this file, so assigning it is what attaches them.
        m_iCommon = m_STM.CommonOperations.Events
        m_iScreen = m_STM.ScreenOperations.Events
        m_iSTM = m_STM.Interface.Events
        m_iAudio = m_STM.AudioOperations.Events
        m_iMixer = m_STM.MixerOperations.Events
        m_iPlayer = m_STM.PlayerOperations.Events
        m_iStreamer = m_STM.StreamerOperations.Events
        m_iMarker = m_STM.MarkerOperations.Events
        m_iFileOp = m_STM.FileOperations.Events
        m_iWorkStation = m_STM.WorkstationOperations.Events

        ' Sets the audio level reporting interval to 50.
        m_STM.AudioOperations.AudioLevelInterval = 50

        'Initialisation state
        m_bSTMInitialized = True

        ' m_bSTMInitialized is already True at this point, so STMInitialized reports True even
        ' when this check makes Initialize return False.
        If Not VerifyMandatoryAudioDevices() Then
            Return False
        End If

        STM.Helper.Client.Settings.Password = "<STM_CLIENT_PASSWORD>"
        'init media comps
        MyVisualPlayer.Open(APPVIEW)

        ' Each existing session's player is opened against the main view in the same way as the
        ' local player.
        For Each session As clsSession In APPMODEL.Sessions.Values
            session.IVisualPlayer.Open(APPVIEW)
        Next

        'Getting the current monitoring mode from registry
        m_iMonitorInputLine = RegCURRENTUSER.MonitorInputLine

        'Initializing language
        CultureChanged()

        'Getting server properties from server service.
        ApplyConnectionSettings()
        ' Builds the path of the workstation network "DISABLED" property by joining the Net path
        ' with that name.
        PN_NET_DISABLED = STM.Names.Concat(STM.Names.Workstation.Net._Path, "DISABLED")
        'Initialize reference names.
        m_oModel = APPMODEL

        'init license time out timer from registry
        tmrLicenseTimeOut.Interval = m_iLicenseTimeOutInterval

        APPLOG.WriteLine("Initialize succeeded")

        ' Returns True only after every step above has completed; the caller should not call
        ' Connect otherwise.
        m_bSomeoneHasPhoneSystem = False
        Return True
    End Function

    ''' <summary>
    ''' m_disposed makes repeated calls harmless: only the first call logs and runs the cleanup.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_disposed Then
            Dispose(True)
            GC.SuppressFinalize(Me)
            APPLOG.WriteLine("Statemanager + STMController disposed")
            APPLOG.WriteLine()
            m_disposed = True
        End If
    End Sub

    ''' <summary>
    ''' With disposing False nothing is released, because this class only cleans up managed state.
    ''' </summary>
    Private Sub Dispose(ByVal disposing As Boolean)

        ' The Finally block closes the watchdog and the wait message and clears m_STM even if any
        ' step in the Try throws.
        If disposing Then
            Try
                ' Dispose managed resources.
                APPLOG.WriteLine()
                APPLOG.WriteLine("Disposing Statemanager + STMController")
                APPLOG.WriteLine()
                ' The wait message is skipped during runtime shutdown, when no UI should be
                ' created.
                If Not Environment.HasShutdownStarted Then ShowWaitMessage(LOCAL.Text("APP_STATUS_DISCONNECTING", "Disconnecting..."))

                HookSTMProperties(False)

                ' A second-tutor instance never claimed the classroom, so it skips releasing the
                ' poll client and the tutor claim.
                If Not APPMODEL.SecondTutor Then

                    If m_PollQuery IsNot Nothing Then
                        m_PollQuery.Dispose()
                        m_PollQuery = Nothing
                    End If

                    'Cleaning up Tutors property that shows it is currently Tutor in the room.
                    If Classroom IsNot Nothing And m_STM IsNot Nothing Then
                        ' Writing Nothing to PN_TUTOR in the classroom's state removes this
                        ' workstation's claim. UserJoinedClassroom on other tutors then sees no
                        ' tutor and can confirm itself.
                        Dim oTutor As New STM.Objects.PropertyBag()
                        oTutor.SetProperty(PN_TUTOR, Nothing)
                        m_STM.CommonOperations.SetState(Me.Classroom, Me.Classroom, oTutor)

                        ' The classroom is deleted only when RemoveClassroom was set, and only
                        ' after the tutor property has been cleared.
                        If m_bRemoveClassroom Then
                            'Remove myself from the room
                            APPLOG.WriteLine("<- STM.CommonOperations.DeleteClassRoom")
                            m_STM.CommonOperations.DeleteClassRoom(Classroom)
                            APPLOG.WriteLine("STM.CommonOperations.DeleteClassRoom returned")
                        End If
                    End If

                End If

                'Closing down corridor form
                APPLOG.WriteLine("Disposing Corridor window")
                fCorridor.Dispose()
                APPLOG.WriteLine("Disposing Corridor window returned")

                'Stop and close Player
                APPLOG.WriteLine("<- MyVisualPlayer dispose")
                MyVisualPlayer.Dispose()

                If MYWORKSTATION IsNot Nothing Then
                    APPLOG.WriteLine("<- MYWORKSTATION.STMUser = Nothing")
                    MYWORKSTATION.STMUser = Nothing
                End If

                ' Setting the event-source fields to Nothing before Shutdown detaches the
                ' handlers, so no events reach this object while the state manager closes.
                APPLOG.WriteLine("<- m_iCommon = Nothing")
                m_iCommon = Nothing
                APPLOG.WriteLine("<- m_iScreen = Nothing")
                m_iScreen = Nothing
                APPLOG.WriteLine("<- m_iSTM = Nothing")
                m_iSTM = Nothing
                APPLOG.WriteLine("<- m_iAudio = Nothing")
                m_iAudio = Nothing
                APPLOG.WriteLine("<- m_iMixer = Nothing")
                m_iMixer = Nothing
                APPLOG.WriteLine("<- m_iPlayer = Nothing")
                m_iPlayer = Nothing
                APPLOG.WriteLine("<- m_iStreamer = Nothing")
                m_iStreamer = Nothing
                APPLOG.WriteLine("<- m_iMarker = Nothing")
                m_iMarker = Nothing
                APPLOG.WriteLine("<- m_iLicense = Nothing")
                m_iFileOp = Nothing

                APPLOG.WriteLine("<- m_iWorkStation = Nothing")
                m_iWorkStation = Nothing

                APPLOG.WriteLine("<- STM.Interface.Shutdown")
                ' Shutdown is the last call on the state manager; the Finally block then clears
                ' the reference.
                If m_STM IsNot Nothing Then
                    m_STM.Interface.Shutdown()
                End If
                APPLOG.WriteLine("   STM.Interface.Shutdown returned")
            Finally
                CloseProcessWatchDog()
                CloseWaitMessage()
                APPLOG.WriteLine("<- m_STM = Nothing")
                m_STM = Nothing
            End Try
        End If

    End Sub

    ''' <summary>
    ''' The classroom this tutor owns. Dispose clears its tutor property, and UserJoinedClassroom
    ''' compares against it to tell its own room from others.
    ''' </summary>
    Public Property Classroom() As STM.Objects.IClassRoom
        Get
            Return m_Classroom
        End Get
        Set(ByVal Value As STM.Objects.IClassRoom)
            m_Classroom = Value
        End Set
    End Property

    ''' <summary>
    ''' The corridor room. Joining it with this workstation's user triggers student and streamer
    ''' setup in UserJoinedClassroom.
    ''' </summary>
    Public Property Corridor() As STM.Objects.IClassRoom
        Get
            Return m_Corridor
        End Get
        Set(ByVal Value As STM.Objects.IClassRoom)
            m_Corridor = Value
        End Set
    End Property

    Public Property MixerDisabled() As Boolean
        Get
            Return m_bMixerDisabled
        End Get
        Set(ByVal Value As Boolean)
            m_bMixerDisabled = Value
        End Set
    End Property

    Public Property MonitorInputLine() As Integer
        Get
            Return m_iMonitorInputLine
        End Get
        Set(ByVal Value As Integer)
            m_iMonitorInputLine = Value
        End Set
    End Property

    <CLSCompliant(False)>
    Public ReadOnly Property Statemanager() As STM.StateManager
        Get
            Return m_STM
        End Get
    End Property

    ''' <summary>
    ''' Read only by Dispose, to decide whether the classroom is deleted on shutdown.
    ''' </summary>
    Public Property RemoveClassroom() As Boolean
        Get
            Return m_bRemoveClassroom
        End Get
        Set(ByVal Value As Boolean)
            m_bRemoveClassroom = Value
        End Set
    End Property

    ''' <summary>
    ''' The first time the corridor is shown it is centred on APPVIEW, once only. For example, with
    ''' view Left 100 and Width 800 and a corridor Width of 400, X = 100 + (800 - 400) / 2 = 300.
    ''' After that the user's position is kept.
    ''' </summary>
    Public Property CorridorHidden() As Boolean
        Get
            Return m_bCorridorHidden
        End Get
        Set(ByVal Value As Boolean)
            m_bCorridorHidden = Value
            If Not m_bCorridorLocated And Not m_bCorridorHidden Then
                fCorridor.Location = New Point(CInt(APPVIEW.Left + (APPVIEW.Width - fCorridor.Width) / 2), CInt(APPVIEW.Top + (APPVIEW.Height - fCorridor.Height) / 2))
                m_bCorridorLocated = True
            End If

            fCorridor.Visible = Not (m_bCorridorHidden)

            ' A minimized corridor is restored on every set, hidden or not, so that showing it
            ' later never leaves it minimized.
            If fCorridor.WindowState = FormWindowState.Minimized Then
                fCorridor.WindowState = FormWindowState.Normal
            End If

            If Not m_bCorridorHidden Then fCorridor.BringToFront()

            APPVIEW.UpdateCorridorLinkForeColor()
        End Set
    End Property

    Public ReadOnly Property ServerContext() As String
        Get
            Return m_sContext
        End Get
    End Property

    Public ReadOnly Property ServerAddress() As String
        Get
            Return (m_sServer)
        End Get
    End Property

    Public ReadOnly Property STMInitialized() As Boolean
        Get
            Return (m_bSTMInitialized)
        End Get
    End Property

    ''' <summary>
    ''' Zero is stored as 1, so readers never get 0 from this property, e.g. setting 0 then reading
    ''' gives 1. Negative values are stored as given.
    ''' </summary>
    Public Property NumberOfCollectingStudents() As Integer
        Get
            Return m_iNumberOfCollectingStudents
        End Get
        Set(ByVal value As Integer)
            If value = 0 Then
                m_iNumberOfCollectingStudents = 1
            Else
                m_iNumberOfCollectingStudents = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Only sends the connect request. Success sets the status to Connecting, and the login itself
    ''' continues through STM_eventConnected and STM_eventLoginStatusChanged.
    ''' </summary>
    Friend Function Connect() As Boolean
        APPLOG.WriteLine("<- Connect                   Server: " & m_sServer & "  Postfix: " & APPMODEL.AppType)

        ' With no server address configured, the user is warned and m_ConnectionStatus is left
        ' unchanged.
        If m_sServer.Length = 0 Then
            APPLOG.WriteLine(Logger.MessageLevel.Debug_0_General, "Connection command to STM failed. Missing server address.")
            APPLOG.WriteLine()
            MessageBox.Show(LOCAL.Text("CONNECTION_ERR_5", "Could not establish connection to the communication platform.") & " " &
                            LOCAL.Text("CONNECTION_ERR_6", "Server address is missing.") & " " & LOCAL.Text("CONNECTION_CANNOT_CONT", "Cannot continue."), BRAND.THISAPPLICATION_NAME,
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation,
                             MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            Return False
        Else
            ' The request identifies this client as a Tutor and passes the application type as the
            ' postfix.
            bOK = m_STM.Interface.Connect(STM.Enums.UserType.Tutor, m_sServer, APPMODEL.AppType)
            If bOK Then
                m_ConnectionStatus = ConnectionStatus.Connecting
                CloseWaitMessage()
                Return True
            Else
                APPLOG.WriteLine(Logger.MessageLevel.Debug_0_General, "Connection command to STM failed.")
                APPLOG.WriteLine()
                MessageBox.Show(LOCAL.Text("CONNECTION_ERR_5", "Could not establish connection to the communication platform.") & " " &
                              LOCAL.Text("CONNECTION_CANNOT_CONT", "Cannot continue."), BRAND.THISAPPLICATION_NAME,
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation,
                             MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)

                m_ConnectionStatus = ConnectionStatus.Disconnected
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' APPMODEL.Connected is only written when it is currently True.
    ''' </summary>
    Friend Sub Disconnect()
        APPLOG.WriteLine("<- Disconnect")
        m_STM.Interface.Disconnect()
        If APPMODEL.Connected Then APPMODEL.Connected = False
    End Sub

    ''' <summary>
    ''' Called from a state manager thread, this re-posts itself with the same arguments to the UI
    ''' thread, and the Else branch then runs there. The other handlers below follow the same
    ''' pattern.
    ''' </summary>
    Private Sub STM_eventConnected(ByVal a_pMe As STM.Objects.IUser, ByVal a_bReconnected As Boolean) Handles m_iSTM.eventConnected
        If APPVIEW.InvokeRequired Then
            Dim arguments As Object() = New Object() {a_pMe, a_bReconnected}
            APPVIEW.BeginInvoke(New STM_eventConnected_Delegate(AddressOf STM_eventConnected), arguments)
        Else
            If a_pMe IsNot Nothing Then APPLOG.WriteLine("-> Connected                 " & a_pMe.ToString)
            'Tutor may have chosen not to reconnect....
            If Not a_bReconnected Then
                m_ConnectionStatus = ConnectionStatus.LoggingIn
            Else
                APPVIEW.AppStatusWrite(LOCAL.Text("INIT_READY", "Ready"), True)
            End If
        End If
    End Sub

    Private Sub STM_eventConnectionProblem() Handles m_iSTM.eventConnectionProblem
        If APPVIEW.InvokeRequired Then
            APPVIEW.BeginInvoke(New STM_eventConnectionProblem_Delegate(AddressOf STM_eventConnectionProblem))
        Else
            APPLOG.WriteLine("-> Connection problems!")
            APPVIEW.AppStatusWriteRed(LOCAL.Text("INIT_COMM_PROB", "Connection to server lost! Reconnecting..."), False)
        End If
    End Sub

    ''' <summary>
    ''' Unless the application is shutting down, a lost connection always leads to the
    ''' reconnect-or-exit question.
    ''' </summary>
    Private Sub STM_eventDisconnected() Handles m_iSTM.eventDisconnected
        If APPVIEW.InvokeRequired Then
            APPVIEW.BeginInvoke(New STM_eventDisconnected_Delegate(AddressOf STM_eventDisconnected))
        Else
            APPLOG.WriteLine("-> Disconnected")

            If APPMODEL.Connected Then APPMODEL.Connected = False

            If Not APPMODEL.ApplicationShuttingDown Then
                APPLOG.WriteLine()
                APPLOG.WriteLine("Asking user to Reconnect or Exit")
                AskReConnection()
            End If
        End If
    End Sub

    Private Sub STM_eventConnectionTimeout() Handles m_iSTM.eventConnectionTimeout
        If APPVIEW.InvokeRequired Then
            APPVIEW.BeginInvoke(New STM_eventConnectionTimeout_Delegate(AddressOf STM_eventConnectionTimeout))
        Else
            APPLOG.WriteLine("-> STM_eventConnectionTimeout")
            If APPMODEL.Connected Then APPMODEL.Connected = False
        End If
    End Sub

    ''' <summary>
    ''' This handler has no UI-thread re-post. It logs, informs the user, disposes MySTM and exits
    ''' through ExitApplication(False).
    ''' </summary>
    Private Sub m_iSTM_eventUncombatibleVersion() Handles m_iSTM.eventUncombatibleVersion
        APPLOG.WriteLine()
        APPLOG.WriteLine("-> STM_eventUncombatibleVersion !!!!!!!!!!!!!!!!!!!!!!!!!!!! ")
        APPLOG.WriteLine("Tutor and STM service has different versions of STM ")
        APPLOG.WriteLine()
        APPVIEW.AppStatusWrite(LOCAL.Text("INIT_LOGIN_ERR", "Login failed. Cannot continue."))
        MessageBox.Show(BRAND.THISAPPLICATION_NUMBER & " " & LOCAL.Text("APP_DLG_SW_ERR_5", "Tutor and Statemanager has different software versions and they cannot communicate correctly.") & " " &
                        LOCAL.Text("APP_DLG_SW_ERR_3", "Please update Tutor and Statemanager software components and restart your system."), BRAND.THISAPPLICATION_NAME,
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation,
                 MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
        APPLOG.WriteLine("Exiting application... ")
        MySTM.Dispose()
        APPMODEL.Controller.ExitApplication(False)
    End Sub

    ''' <summary>
    ''' Events that arrive while the application is shutting down are dropped before any
    ''' marshalling.
    ''' </summary>
    Private Sub STM_eventLoginStatusChanged(ByVal a_LoginStatus As STM.Enums.LoginStatus) Handles m_iSTM.eventLoginStatusChanged
        If Not APPMODEL.ApplicationShuttingDown Then
            If APPVIEW.InvokeRequired Then
                Dim arguments As Object() = New Object() {a_LoginStatus}
                APPVIEW.BeginInvoke(New STM_eventLoginStatusChanged_Delegate(AddressOf STM_eventLoginStatusChanged), arguments)
            Else
                APPLOG.WriteLine("-> LoginStatusChanged        " & "LoginStatus: " & a_LoginStatus.ToString.ToUpper(Globalization.CultureInfo.InvariantCulture))
                Select Case a_LoginStatus
                    Case STM.Enums.LoginStatus.LOGGING_IN
                        APPVIEW.AppStatusWrite(LOCAL.Text("INIT_LOGGING_IN", "Logging in..."))
                    Case STM.Enums.LoginStatus.LOGGED_IN
                        APPVIEW.AppStatusWrite(LOCAL.Text("INIT_LOGGED_IN", "Logged in!"), True)
                    ' LOGIN_DONE fetches this client's identity into MYWORKSTATION.STMUser, joins
                    ' the classroom as tutor if the application is ready, and requests the basic
                    ' license.
                    Case STM.Enums.LoginStatus.LOGIN_DONE
                        m_STM.Interface.WhoAmI(MYWORKSTATION.STMUser)
                        If APPMODEL.ApplicationReadyToRocknRoll Then Me.JoinCurrentUserToClassroomAsTutor()
                        RequestBasicLicense()
                    Case STM.Enums.LoginStatus.LOGGING_OUT
                        If Not APPMODEL.ApplicationShuttingDown Then
                            ' Once a logout has completed, m_bDuplicateTutorDetected is set, and
                            ' later LOGGING_OUT events are no longer logged as unexpected.
                            If Not m_bDuplicateTutorDetected Then
                                APPLOG.WriteLine()
                                APPLOG.WriteLine("Unexpected LOGOUT occured")
                            End If
                        End If
                    Case STM.Enums.LoginStatus.DISCONNECTED
                        If APPMODEL.Connected Then APPMODEL.Connected = False
                    Case STM.Enums.LoginStatus.LOGOUT_DONE
                        m_bDuplicateTutorDetected = True
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' m_bAuthorizing keeps a second dialog from opening when another disconnect arrives while this
    ''' modal dialog is still pumping messages. The flag is cleared after the user has answered.
    ''' </summary>
    Private Sub AskReConnection()
        If Not m_bAuthorizing Then
            m_bAuthorizing = True
            If MessageBox.Show(APPVIEW, LOCAL.Text("CONNECTION_ERR_1", "Connection to the communication platform has been disconnected and the system is not able to communicate with the classroom server anymore.") & " " &
                           LOCAL.Text("CONNECTION_ERR_2", "This may be due to a broken network connection, or the communication services being temporarily unavailable.") & " " &
                           LOCAL.Text("CONNECTION_ERR_3", "Please check your network connection and restart your system if needed.") & vbCrLf & vbCrLf &
                           LOCAL.Text("CONNECTION_ERR_4", "Would you like to try to reconnect now?"), BRAND.THISAPPLICATION_NAME,
                        MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation,
                         MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) = DialogResult.Yes Then
                Reconnect()
            Else
                APPLOG.WriteLine("Exiting application... ")
                APPMODEL.Controller.ExitApplication(True)
            End If
            m_bAuthorizing = False
        End If
    End Sub

    ''' <summary>
    ''' If Connect fails, which shows its own error dialog, the application exits. A successful
    ''' Connect closes the wait message itself.
    ''' </summary>
    Private Sub Reconnect()
        APPLOG.WriteLine("Reconnecting... ")
        ShowWaitMessage(LOCAL.Text("CONNECTION_RECONNECTING", "Reconnecting...") & "     " & LOCAL.Text("CONNECTION_WAIT", "Please wait"), APPVIEW)
        APPVIEW.AppStatusWrite(LOCAL.Text("CONNECTION_RECONNECTING", "Reconnecting..."))
        APPVIEW.Refresh()
        If Not Me.Connect() Then
            CloseWaitMessage()
            APPLOG.WriteLine(Logger.MessageLevel.Debug_0_General, "Reconnecting failed. -> Exiting application ")
            APPMODEL.Controller.ExitApplication(True)
        End If
    End Sub

    ''' <summary>
    ''' A null classroom or user is logged and the event is dropped. Only LEFT and JOINED are acted
    ''' on here; the other operations are handled elsewhere.
    ''' </summary>
    Private Sub STM_eventClassRoomUserChanged(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pUser As STM.Objects.IUser, ByVal a_StateOperation As STM.Enums.StateOperation) Handles m_iSTM.eventClassRoomUserChanged
        If Not APPMODEL.ApplicationShuttingDown Then
            If APPVIEW.InvokeRequired Then
                Dim arguments As Object() = New Object() {a_pClassRoom, a_pUser, a_StateOperation}
                APPVIEW.BeginInvoke(New STM_eventClassRoomUserChanged_Delegate(AddressOf STM_eventClassRoomUserChanged), arguments)
            Else
                If a_pClassRoom Is Nothing Then
                    APPLOG.WriteLine(Logger.MessageLevel.Debug_0_General, "-> STM_eventClassRoomUserChanged but a_pClassRoom is NOTHING ")
                    LogException("NullReferenceException", "clsSTMController")
                    Return
                End If

                If a_pUser Is Nothing Then
                    APPLOG.WriteLine(Logger.MessageLevel.Debug_0_General, "-> STM_eventClassRoomUserChanged but a_pUser is NOTHING ")
                    LogException("NullReferenceException", "clsSTMController")
                    Return
                End If

                Select Case a_StateOperation
                    Case STM.Enums.StateOperation.state_CREATED, _
                         STM.Enums.StateOperation.state_DELETED, _
                         STM.Enums.StateOperation.state_MODIFIED
                        'Do nothing are handled by centralized event...
                    Case STM.Enums.StateOperation.state_LEFT
                        Call UserLeftClassroom(a_pClassRoom, a_pUser)
                    Case STM.Enums.StateOperation.state_JOINED
                        Call UserJoinedClassroom(a_pClassRoom, a_pUser)
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Students are handed off at once. A tutor joining this tutor's own classroom either passes
    ''' the duplicate check (when it is this workstation) or is ignored (when it is another). Tutors
    ''' joining other rooms, such as the corridor, and other user types fall through to the checks
    ''' below.
    ''' </summary>
    Private Sub UserJoinedClassroom(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pUser As STM.Objects.IUser)
        If a_pUser.Type = STM.Enums.UserType.Student Then
            StudentJoinedClassroom(a_pUser, a_pClassRoom, False)
            Return
        ElseIf a_pUser.Type = STM.Enums.UserType.Tutor AndAlso a_pClassRoom.Equals(Me.Classroom) Then
            ' When this workstation joins its own classroom, the room's user list is scanned. Any
            ' other user of type Tutor means the room is already taken, and the duplicate-tutor
            ' warning ends the handling.
            If a_pUser.Equals(MYWORKSTATION.STMUser) Then
                'Validating: This comes when we subscribe to the class
                Dim ctr As Integer
                Dim usr As STM.Objects.IUser
                Dim bTutorFound As Boolean
                For ctr = 0 To a_pClassRoom.UserListInterface.Count - 1
                    usr = a_pClassRoom.UserListInterface.GetUserInterface(ctr)
                    If usr.Type = STM.Enums.UserType.Tutor Then
                        'Is this guy that joined really the tutor?
                        If Not usr.Equals(MYWORKSTATION.STMUser) Then
                            'Other Tutor found...
                            bTutorFound = True
                            Exit For
                        End If
                    End If
                Next
                If bTutorFound Then
                    'EXIT!!!!!! giving warning
                    ShowDuplicateTutorMessage()
                    Return
                End If
            Else
                APPLOG.WriteLine("Another Tutor tried to join  " & "Classroom: " & a_pClassRoom.Name & "  " & a_pUser.ToString & " -> No operations")
                Return
            End If
        End If

        'A Tutor joined the room...
        APPLOG.WriteLine("Tutor joined classroom       " & "Classroom: " & a_pClassRoom.Name)

        Dim bConfirmed As Boolean
        ' bConfirmed can only become True for a user whose PN_USER_TYPE state is TutorCandidate.
        ' It is confirmed when the classroom has no PN_TUTOR yet or already names this
        ' workstation; any other tutor there triggers the duplicate warning.
        If CType(CType(a_pUser.StateListInterface.GetStateInterface(PN_USER_TYPE), STM.Objects.IProperty).Value, STM.Enums.UserType) = STM.Enums.UserType.TutorCandidate Then
            'Another Tutor joined...
            APPLOG.WriteLine("Tutor candidate joined       " & "Classroom: " & a_pClassRoom.Name & "  " & a_pUser.ToString)
            'Is there already a tutor here?
            Dim oTutor As STM.Objects.IUser = CType(GetClassroomProperty(PN_TUTOR), STM.Objects.IUser)
            If oTutor Is Nothing Then
                bConfirmed = True
            ElseIf oTutor.Equals(MYWORKSTATION.STMUser) Then
                'Tutor candidate confirmed!!!
                bConfirmed = True
            Else
                'EXIT!!!!!! giving warning
                ShowDuplicateTutorMessage()
                Return
            End If
        End If

        'OK: We joined!
        'Check what we are: Tutor or TutorCandidate
        If bConfirmed AndAlso a_pUser.Equals(MYWORKSTATION.STMUser) Then
            MYWORKSTATION.JoinTime = Now.Ticks
            APPLOG.WriteLine("Tutor promoted               " & "Classroom: " & a_pClassRoom.Name & "  " & a_pUser.ToString & "  Name: " & APPMODEL.TutorPreference.Name)
            MYWORKSTATION.STMUser = a_pUser
            MYWORKSTATION.SetSTMProperty(PN_USER_TYPE, STM.Enums.UserType.Tutor, True, True)
            MYWORKSTATION.SetSTMProperty(PN_NAME, APPMODEL.TutorPreference.Name, True, True)

            SetClassroomProperty(PN_TUTOR, a_pUser, False)
            SetClassroomDefaultPropertiesToSTM(a_pClassRoom)
            UpdateContentKeyList()
            ApplyConnectionSettings()
            HookSTMProperties(True)

            APPVIEW.AppStatusWrite(LOCAL.Text("INIT_ADDSES", "Adding sessions..."), True)
            MySTM.AddSessionsToSTM()
            APPMODEL.RaiseClassroomAvailable(Classroom)
            'Allow others to detect me as a master
            If m_PollQuery Is Nothing Then m_PollQuery = New PollQuery.Client(Statemanager, True, New Point(APPVIEW.Left + 200, APPVIEW.Top + 200))
            APPMODEL.Connected = True
        End If

        'OK: Watch out for corridor
        'If we discovered the Corridor: join all the science rooms.
        If a_pClassRoom.Equals(Me.Corridor) AndAlso a_pUser.Equals(MYWORKSTATION.STMUser) Then
            JoinClassroomStudents(Me.Classroom)
            JoinClassroomStudents(Me.Corridor)
            JoinPostponedStudents(a_pClassRoom)
            If APPMODEL.VideoStreamingEnabled Then
                Dim streamersHashtable As New SortedList
                Dim streamerdata As New Hashtable
                Dim folderPath As String = APPSETTINGS.Folder
                Dim iVideoStreamers As Integer
                ' A trailing directory separator is removed before the folder is passed to the
                ' streamer operations, e.g. "C:\Data\" becomes "C:\Data".
                folderPath = folderPath.TrimEnd(Path.DirectorySeparatorChar)
                m_STM.StreamerOperations.SetLocalStreamerConfigFilePath(folderPath)
                streamersHashtable = APPSETTINGS.ReadInstalledVideoStreamers()
                If Not streamersHashtable Is Nothing Then
                    ' Streamers are registered in the sorted order of the list until the licensed
                    ' count is reached. For example, with 3 installed and 2 licensed, the first
                    ' two are added and the discard message is logged.
                    For Each streamerdata In streamersHashtable.Values
                        iVideoStreamers += 1
                        APPSETTINGS.AddStreamer(CStr(streamerdata.Item(Streamer.Properties.ADDRESS.ToString)), CStr(streamerdata.Item(Streamer.HttpTexts.Properties.Username)), CStr(streamerdata.Item(Streamer.HttpTexts.Properties.Password)), False)
                        AddServerAddress(CStr(streamerdata.Item(Streamer.Properties.ADDRESS.ToString)), CStr(streamerdata.Item(Streamer.HttpTexts.Properties.Username)), CStr(streamerdata.Item(Streamer.HttpTexts.Properties.Password)))
                        If iVideoStreamers = APPMODEL.VideoStreamServerLicensedCount Then
                            Exit For
                        End If
                    Next
                    ' When no streamers are installed locally, a scan for stream servers is
                    ' started instead.
                    If streamersHashtable.Count = 0 Then
                        'Let's try to scan for streamer properites just in case there are some.
                        MySTM.GetStreamServers()
                    End If
                    If streamersHashtable.Count > APPMODEL.VideoStreamServerLicensedCount Then
                        APPLOG.WriteLine("Discarded rest of the found video streamers <- Licensed video streamers count = " & APPMODEL.VideoStreamServerLicensedCount.ToString)
                    End If
                End If
            End If
        End If
    End Sub


End Class
