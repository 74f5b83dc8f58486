' Builds and drives the tutor's panel for a paired guiding activity, with grouping buttons, a
' route list read from an XML file, recording options and start/end buttons placed on the
' inherited activity background. Students are put into two-person groups by fixed order, random
' draw or manual selection. The first member of each group is marked as host and labelled Guide;
' the second is labelled Tourist. Each group is registered with the state manager as its own
' session. When the session starts, a worker thread opens each member's browser and sends hosts
' and tourists a URL that carries a per-group GUID, the role and the selected route id. Pause and
' end wait for that thread, close group audio and reset the player lock and recording properties.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Windows.Forms
Imports System.Drawing
Imports CustomActivityLogic
Imports System.ServiceProcess
Imports Tutor400.STM
Imports Tutor400.BrandPridelio.TutorCommon
Imports GUICommon
Imports System.IO
Imports System.Xml
Imports Tutor400.GUICommon.Enums

Public Class clsGuidingActivityView
    Inherits clsActivityView

    ''' <summary>
    ''' Lock/free and replay buttons; this class sets only their enabled state, text and selection,
    ''' and disposes them.
    ''' </summary>
    Dim WithEvents btnFreeLock As New CmdButton.CmdButton
    Dim WithEvents btnReplay As New CmdButton.CmdButton

    Private lblRoute As New Label
    Dim WithEvents lstRoute As New ComboBoxEx

    Private lblGrouping As New Label

    Private pnlFixedGroupSize As New Panel
    Dim WithEvents btnFixed As New CmdButton.CmdButton
    Dim WithEvents btnSelect As New CmdButton.CmdButton
    Dim WithEvents btnRandom As New CmdButton.CmdButton

    ''' <summary>
    ''' Group being filled during manual selection. It is replaced by a fresh empty group each time
    ''' it reaches two members. MakeGroups also sets it when it forms exactly one group.
    ''' </summary>
    Private m_oCurrentGroup As clsGroup
    ''' <summary>
    ''' Every group created by this view, keyed by its invariant-culture ID string, so that start,
    ''' pause, end and cleanup can walk all of them.
    ''' </summary>
    Private myGroups As New SortedList
    ''' <summary>
    ''' Number appended to the Guide/Tourist labels. It is incremented once per group, when the host
    ''' is labelled, and reset to 0 in Initialize and RemoveAllSTMGroups, so the first group of a
    ''' grouping run gets 1.
    ''' </summary>
    Private m_iGroupLabelCounter As Integer

    Private pnlActivityOptions As New Panel
    Private pnlOptionControls As Panel
    Private WithEvents chkRecordDiscussion As New CheckBox
    Private WithEvents chkFreeRecording As New CheckBox
    Private WithEvents chkRecordScreen As New CheckBox
    Private WithEvents lnkActivityOptions As New Label
    ''' <summary>
    ''' Worker thread that opens browsers and sends URLs at session start; pause and end join it
    ''' before changing state further.
    ''' </summary>
    Private WithEvents threadStartActivity As Threading.Thread = Nothing

    Public Overloads Overrides Sub Initialize()

        MyBase.Initialize()

        m_iGroupLabelCounter = 0

        ' group panel
        With btnFixed
            ' size of button defined with IconIndex
            pnlFixedGroupSize.Controls.Add(btnFixed)
            .Parent = pnlFixedGroupSize
            .ButtonImageList = BRAND.ilstButton30_20
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = IconIndex.ICON_SMALL_GROUP_FIXED
            ' Keeps the icon's horizontal position and pins it 2 px from the top of the button.
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            .ButtonBorderLeft = True
            .ButtonText = ""
            .Location = New Point(LabelLeft, 5)
            .Left = LabelLeft
            .Cursor = Cursors.Default
        End With


        With btnRandom
            ' size of button defined with IconIndex
            pnlFixedGroupSize.Controls.Add(btnRandom)
            .Parent = pnlFixedGroupSize
            .ButtonImageList = BRAND.ilstButton30_20
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = IconIndex.ICON_SMALL_GROUP_RANDOM
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            .ButtonBorderLeft = True
            .ButtonText = ""
            ' Each grouping button starts 1 px inside the right edge of the previous one, so
            ' adjacent borders overlap and the three read as one strip.
            .Location = New Point(btnFixed.Left + btnFixed.Width - 1, btnFixed.Top)
            .Cursor = Cursors.Default
        End With

        With btnSelect
            pnlFixedGroupSize.Controls.Add(btnSelect)
            .Parent = pnlFixedGroupSize
            .ButtonImageList = BRAND.ilstButton75_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.OneClick
            .Location = New Point(btnRandom.Left + btnRandom.Width - 1, btnRandom.Top)
            .Cursor = Cursors.Default
        End With

        With lblGrouping
            picActBG.Controls.Add(lblGrouping)
            .Parent = picActBG
            .Location = New Point(0, 30)
            .Width = .Parent.Width - .Left
            .Visible = True
            .Cursor = Cursors.Default
            .Height = 15
        End With

        With pnlFixedGroupSize
            picActBG.Controls.Add(pnlFixedGroupSize)
            .Parent = picActBG
            .Location = New Point(0, lblGrouping.Bottom)
            .BackColor = BRAND.APPBG_COLOR
            .Width = .Parent.Width - .Left
            .BorderStyle = BorderStyle.Fixed3D
            .Visible = True
            .Cursor = Cursors.Default
            ' Fixed height of 35 px for the grouping strip.
            .Height = 7 * 5
        End With


        With lblRoute
            picActBG.Controls.Add(lblRoute)
            ' The route label sits 10 px below the grouping panel, and the route combo sits
            ' directly under the label.
            .Location = New Point(0, pnlFixedGroupSize.Bottom + 10)
            .Visible = True
            .Enabled = True
            .Height = 15
        End With

        With lstRoute
            picActBG.Controls.Add(lstRoute)
            ' DropDownList allows only entries loaded by LoadRoutes, so a selected item always has
            ' an id Value.
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Location = New Point(lblRoute.Left, lblRoute.Bottom)
            .Visible = True
            .Enabled = True
            .Width = 150
        End With

        ' Yleiset painikkeet
        With btnStartActivity
            picActBG.Controls.Add(btnStartActivity)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton75_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.Toggle
            ' Placed 21 px from the left and 30 px above the bottom of the background; it starts
            ' enabled only when the model reports a connection.
            .Location = New Point(21, picActBG.Height - .Height - 30)
            .Visible = True
            .Enabled = APPMODEL.Connected
        End With
        With btnEndActivity
            picActBG.Controls.Add(btnEndActivity)
            .Parent = picActBG
            .ButtonImageList = BRAND.ilstButton75_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.Toggle
            .Location = New Point(btnStartActivity.Left + btnStartActivity.Width - 1, btnStartActivity.Top)
            .Visible = True
            ' End starts disabled; SessionStateChanged enables it once the session is Started or
            ' Paused.
            .Enabled = False
        End With

        'Activity options

        With pnlActivityOptions
            picActBG.Controls.Add(pnlActivityOptions)
            .Parent = picActBG
            ' Options link panel placed 70 px below the bottom of the grouping panel;
            ' CreateOptionControls anchors its checkbox panel 15 px under it.
            .Location = New Point(pnlFixedGroupSize.Left, pnlFixedGroupSize.Top + pnlFixedGroupSize.Height + 70)
            .BackColor = Color.Transparent
            .Size = New Size(4 * 100, 20)
            .Enabled = True
            .Cursor = Cursors.Default
        End With


        With lnkActivityOptions
            pnlActivityOptions.Controls.Add(lnkActivityOptions)
            .Parent = pnlActivityOptions
            .Location = New Point(0, 0)
            .Width = .Parent.Width - .Left
        End With

        chkRecordDiscussion.Checked = False

        ' Order matters: the option checkboxes must exist before CultureChanged assigns their
        ' texts, and the route list is filled last. Start stays gated by StartButtonEnable until a
        ' group and a route exist.
        CreateOptionControls(True)
        CultureChanged()
        LoadRoutes()

        cboxMediaSources.Focus()

    End Sub

    Public Overloads Overrides Sub Dispose()
        'Do not add your code to this method. Place it in Dispose(disposing as Boolean).
        Dispose(True)
        MyBase.Dispose()
        GC.SuppressFinalize(Me)
    End Sub

    Private Overloads Sub Dispose(ByVal disposing As Boolean)

        If disposing Then
            Dim oUser As clsUser
            ' Groups are removed first, while students are still linked to them, so each student
            ' is taken out of its state-manager session before that session is deleted.
            RemoveAllSTMGroups()

            btnEndActivity.Dispose()
            btnStartActivity.Dispose()
            btnFreeLock.Dispose()
            btnReplay.Dispose()
            btnFixed.Dispose()
            btnSelect.Dispose()
            btnRandom.Dispose()
            lblRoute.Dispose()
            lstRoute.Dispose()

            pnlFixedGroupSize.Dispose()

            chkRecordDiscussion.Dispose()
            chkFreeRecording.Dispose()
            chkRecordScreen.Dispose()
            If pnlOptionControls IsNot Nothing Then pnlOptionControls.Dispose()
            lnkActivityOptions.Dispose()
            pnlActivityOptions.Dispose()

            ' Clears the screen-recording properties that session start and end put on accepted
            ' users, so they do not outlive this view.
            If Session IsNot Nothing Then
                For Each oUser In Session.Users.Values
                    If oUser.Accepted Then
                        If oUser.GetSTMProperty("RecordScreen") IsNot Nothing Then oUser.RemoveSTMProperty("RecordScreen")
                        If oUser.GetSTMProperty("player/collect/screenrec") IsNot Nothing Then oUser.RemoveSTMProperty("player/collect/screenrec")
                    End If
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' Load the names of routes available for CityCompass activities
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadRoutes()
        ' File is Routes.xml in a fixed subfolder under the brand's company folder in the common
        ' application-data directory. It is expected to hold a Routes element with Route children;
        ' each Route's id attribute becomes the item Value and its text the display Text.
        Dim strPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\" + BRAND.THISCOMPANY_NAME + "\CityCompass\Routes.xml"

        If IO.File.Exists(strPath) Then
            Dim xmlRead As XmlReader
            Try
                xmlRead = XmlReader.Create(strPath)
            Catch ex As Exception
                ' If the reader cannot be created, the list stays empty, and StartButtonEnable
                ' then never enables Start because no route can be selected.
                Return
            End Try
            Try
                ' A file without a Routes element, or with Routes but no Route, leaves the list
                ' empty without error.
                If Not xmlRead.ReadToDescendant("Routes") Then
                    xmlRead.Close()
                    Return
                End If
                If Not xmlRead.ReadToDescendant("Route") Then
                    xmlRead.Close()
                    Return
                End If
                Do
                    Dim oItem As New ComboboxItem
                    oItem.Value = xmlRead.GetAttribute("id")
                    ' ReadString consumes the Route's text, leaving the reader within that
                    ' element, so ReadToNextSibling moves on to the following Route.
                    oItem.Text = xmlRead.ReadString
                    lstRoute.Items.Add(oItem)
                Loop While xmlRead.ReadToNextSibling("Route")
            Catch ex As Exception

            End Try
            xmlRead.Close()
        End If
    End Sub

    Friend Overloads Overrides Sub CultureChanged()
        ' Reapplies every localized caption and tooltip when the language changes; the start
        ' button's caption depends on the current session state.
        MyBase.CultureChanged()

        ' Uudet versiot
        UpdateStateButtonTexts(Session.State)
        btnEndActivity.ButtonText = LOCAL.Text("ACT_BTN_END", "End")
        lblRoute.Text = LOCAL.Text("ACT_LBL_ROUTE", "Select route")
        lblGrouping.Text = LOCAL.Text("ACT_LBL_GROUPING", "Grouping options")
        ' Fixed and Random are icon-only, so their meaning is carried by two-line localized
        ' tooltips.
        btnFixed.ButtonText = ""
        btnFixed.ButtonToolTip = LOCAL.Text("ACT_DISC_TTIP_FIXED_1", "Grouping method fixed") & _
            ControlChars.NewLine & LOCAL.Text("ACT_DISC_TTIP_FIXED_2", "Selects students to groups by students position numbers")

        btnRandom.ButtonText = ""
        btnRandom.ButtonToolTip = LOCAL.Text("ACT_DISC_TTIP_RANDOM_1", "Grouping method random") & _
            ControlChars.NewLine & LOCAL.Text("ACT_DISC_TTIP_RANDOM_2", "Selects students to groups randomly")

        btnSelect.ButtonText = LOCAL.Text("ACT_DISC_BTN_SELECT", "Select")
        btnSelect.ButtonToolTip = LOCAL.Text("ACT_DISC_TTIP_FREE_1", "Grouping method free selection") & _
            ControlChars.NewLine & LOCAL.Text("ACT_DISC_TTIP_FREE_2", "Students will be selected to groups by Tutor")

        chkRecordDiscussion.Text = LOCAL.Text("ACT_DISC_RECDISCUSSION", "Record discussions")
        chkFreeRecording.Text = LOCAL.Text("ACT_FREEMODE", "Free mode student recording")
        chkRecordScreen.Text = LOCAL.Text("ACT_RECORD_TOURIST_SCREEN", "Record tourists' screen")
        lnkActivityOptions.Text = LOCAL.Text("ACT_RTABLE_LNK_ACTOPTIONS", "Activity options")
    End Sub
    Private Sub UpdateStateButtonTexts(ByVal iState As SessionStates)
        ' Maps state to the start button caption: Start with no session or after end, Pause while
        ' running, Continue while paused.
        Select Case iState
            Case SessionStates.NoSession
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
            Case SessionStates.Started
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_PAUSE", "Pause")
            Case SessionStates.Paused
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_CONTINUE", "Continue")
            Case SessionStates.Ended
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
        End Select
    End Sub
    Friend Overrides Sub ConnectionChanged(ByVal bConnected As Boolean)
        ' Disconnecting disables the whole background, then the state handler reruns so each
        ' button's enabled state reflects is_connection.
        picActBG.Enabled = bConnected
        SessionStateChanged(Session.State)
    End Sub
    ''' <summary>
    ''' Set True only on Paused and False in every other state. The Started branch launches the
    ''' browser thread, and marks the audio as a fresh start, only when it is False, so continuing
    ''' after a pause does not resend URLs.
    ''' </summary>
    Dim al As Boolean
    Friend Overrides Sub SessionStateChanged(ByVal iState As SessionStates)
        ' For Ended, the base handler is called only after this class has stopped players and
        ' reset properties.
        If iState <> SessionStates.Ended Then MyBase.SessionStateChanged(iState)

        ' Any monitored student is cleared on every state change.
        If APPMODEL.MonitoredStudent IsNot Nothing Then
            APPMODEL.MonitoredStudent = Nothing
        End If

        Select Case iState
            Case SessionStates.NoSession
                btnFreeLock.Enabled = False
                btnReplay.Enabled = False
                btnStartActivity.Enabled = False
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
                btnEndActivity.Enabled = False
                EnableActivityControls(is_connection)
                al = False

            Case SessionStates.Started

                btnFreeLock.Enabled = False
                btnReplay.Enabled = False
                btnEndActivity.Enabled = True
                ' The Pause caption is enabled only while connected and when pausing is not
                ' denied.
                btnStartActivity.Enabled = is_connection And (Not PauseDenied)
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_PAUSE", "Pause")
                btnEndActivity.Enabled = is_connection

                If is_connection Then
                    ' Free recording sets the free-record player lock and record mode 2. Otherwise
                    ' the record mode is removed and the regular-activity lock applied.
                    If chkFreeRecording.Checked Then
                        Session.SetSTMProperty("player_locked", GUICommon.Enums.GetPlayerLockFreeRecord, True)
                        Session.SetSTMProperty("activity_record_mode", 2, True)
                    Else
                        Session.RemoveSTMProperty("activity_record_mode")
                        Session.SetSTMProperty("player_locked", GUICommon.Enums.GetPlayerLockRegularActivity, True)

                    End If
                    If chkRecordScreen.Checked Then
                        Session.Activity.CollectOtherTypes = True
                    Else
                        Session.Activity.CollectOtherTypes = False
                    End If

                    'Set student track option for activity. Also when free recording is on, student track is collected
                    If chkRecordDiscussion.Checked Or chkFreeRecording.Checked Then
                        Session.Activity.CollectStudentTrack = True

                    Else
                        Session.Activity.CollectStudentTrack = False
                    End If

                    ' Hosts go in slot 0 and tourists in slot 1; LaunchCityCompassActivity reads
                    ' the list by these indexes.
                    Dim myHosts As New Dictionary(Of clsUser, String)
                    Dim myTourists As New Dictionary(Of clsUser, String)
                    Dim allParam As New List(Of Dictionary(Of clsUser, String))
                    allParam.Add(myHosts)
                    allParam.Add(myTourists)

                    If al = False Then
                        Try

                            ' Start is enabled only with a route selected, so the item is expected
                            ' to be present. Any exception while building URLs is swallowed, and
                            ' then no thread is started.
                            Dim oItem As ComboboxItem = lstRoute.SelectedItem
                            For Each oGroup As clsGroup In myGroups.Values
                                ' One GUID per group, shared by its host and tourist, so the
                                ' pair's URLs carry the same session value and differ from every
                                ' other group's.
                                Dim oGuid As Guid = Guid.NewGuid
                                Dim strGuid As String = oGuid.ToString
                                For Each oStud As clsUser In oGroup.Users.Values
                                    If oStud.IsHost Then
                                        ' Dictionary.Add throws on a repeated user, which relies
                                        ' on each student belonging to a single group.
                                        myHosts.Add(oStud, "http://guiding.example/?session=" + strGuid + "&role=Host&route=" + oItem.Value)
                                    Else
                                        myTourists.Add(oStud, "http://guiding.example/?session=" + strGuid + "&role=Player&route=" + oItem.Value)
                                    End If
                                Next
                            Next

                            ' The launch waits at least 15 seconds, so it runs on its own thread
                            ' instead of blocking the UI.
                            threadStartActivity = New Threading.Thread(AddressOf LaunchCityCompassActivity)
                            threadStartActivity.Start(allParam)

                        Catch ex As Exception

                        End Try
                    End If
                    ' The second argument is True only on a fresh start, which lets
                    ' OpenGroupAudios choose media mixing.
                    OpenGroupAudios(True, (Not al))
                End If
                EnableActivityControls(False)
                al = False
            Case SessionStates.Paused
                ' Join blocks the UI thread until the launch thread finishes its sleeps and URL
                ' calls, so pausing right after start can stall for about 15 seconds.
                If threadStartActivity IsNot Nothing Then

                    If threadStartActivity.IsAlive Then
                        threadStartActivity.Join()
                    End If

                End If
                btnFreeLock.Enabled = False
                btnReplay.Enabled = False
                btnStartActivity.Enabled = is_connection
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_CONTINUE", "Continue")
                btnEndActivity.Enabled = is_connection
                If is_connection Then
                    ' Group audio is closed while paused and reopened through the Started branch
                    ' on continue.
                    OpenGroupAudios(False, False)
                End If
                EnableActivityControls(False)
                al = True
            Case SessionStates.Ended
                If threadStartActivity IsNot Nothing Then

                    If threadStartActivity.IsAlive Then
                        threadStartActivity.Join()
                    End If

                End If
                ' After end, Lock/Free is usable when connected. Replay is enabled when either
                ' recording option was chosen; otherwise it depends on IsReplayPossible.
                btnFreeLock.Enabled = is_connection
                If chkRecordDiscussion.Checked Then
                    btnReplay.Enabled = is_connection
                ElseIf chkFreeRecording.Checked Then
                    btnReplay.Enabled = is_connection
                Else
                    btnReplay.Enabled = IsReplayPossible()
                End If

                btnStartActivity.Enabled = is_connection
                btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
                btnEndActivity.Enabled = False
                If is_connection Then
                    OpenGroupAudios(False, False)
                    For Each gr As clsGroup In myGroups.Values
                        For Each st As clsUser In gr.Users.Values
                            ' Closes the browser of every grouped student.
                            MySTM.Browser(st, False)
                        Next
                    Next
                End If

                EnableActivityControls(is_connection)
                al = False

                ' When recording was on, the session player is stopped and the regular-activity
                ' lock restored.
                If chkRecordDiscussion.Checked = True Or chkFreeRecording.Checked = True Then
                    MySTM.PlayerStop(Session, False)
                    'Open up player if enabled 
                    Session.SetSTMProperty("player_locked", GUICommon.Enums.GetPlayerLockRegularActivity, True)

                End If

                For Each gr As clsGroup In myGroups.Values
                    For Each oTourist As clsUser In gr.Users.Values
                        If oTourist.IsHost = False Then
                            If chkRecordScreen.Checked Then
                                ' At end, non-host members get RecordScreen value 2, whereas the
                                ' launch thread gives them 1 during the activity.
                                oTourist.SetSTMProperty("RecordScreen", 2, True)
                            End If
                        End If
                    Next
                Next

                ' The base handler for Ended runs here, after this class's own cleanup.
                MyBase.SessionStateChanged(iState)

                If is_connection Then
                    If chkFreeRecording.Checked Then
                        Session.RemoveSTMProperty("activity_record_mode")

                    End If
                    ' The player lock is cleared last, after any free-record mode has been
                    ' removed.
                    Session.SetSTMProperty("player_locked", 0, True)

                End If

        End Select
    End Sub


    ''' <summary>
    ''' Runs on the worker thread and expects a list of [hosts, tourists]. It opens every browser,
    ''' waits 10 s, sends the hosts their URLs, waits 5 s more and then sends the tourists theirs,
    ''' so hosts always get their URLs 5 s ahead of tourists. It then sets the screen-recording flag
    ''' on tourists.
    ''' </summary>
    Private Sub LaunchCityCompassActivity(ByVal o As Object)
        Dim allParam As List(Of Dictionary(Of clsUser, String)) = o
        For Each KeyPair As KeyValuePair(Of clsUser, String) In allParam(0)
            MySTM.Browser(KeyPair.Key, True)
        Next
        For Each KeyPair As KeyValuePair(Of clsUser, String) In allParam(1)
            MySTM.Browser(KeyPair.Key, True)
        Next
        Threading.Thread.Sleep(10000)
        For Each KeyPair As KeyValuePair(Of clsUser, String) In allParam(0)
            MySTM.BrowserGotoURL(KeyPair.Key.STMItem, KeyPair.Value)
        Next
        Threading.Thread.Sleep(5000)
        For Each KeyPair As KeyValuePair(Of clsUser, String) In allParam(1)
            MySTM.BrowserGotoURL(KeyPair.Key.STMItem, KeyPair.Value)
        Next
        For Each oGroup As clsGroup In myGroups.Values
            For Each oStud As clsUser In oGroup.Users.Values
                ' Any earlier RecordScreen value is removed first; it is then set to 1 only for
                ' non-hosts, and only when screen recording is checked.
                If oStud.GetSTMProperty("RecordScreen") IsNot Nothing Then oStud.RemoveSTMProperty("RecordScreen")
                If chkRecordScreen.Checked And oStud.IsHost = False Then
                    oStud.SetSTMProperty("RecordScreen", 1, True)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Create controls under the activity options link. These are shown when activity options link is clicked.
    ''' </summary>
    ''' <param name="bCreate"></param>
    ''' <remarks></remarks>
    Private Sub CreateOptionControls(ByVal bCreate As Boolean)

        ' Left margin of 5 px shared by all three checkboxes.
        Dim iLeft = 5

        If bCreate Then

            ' True while the session is Started or Paused; the recording options cannot change
            ' during a running activity.
            Dim bInSession = (Session.State = [GUICommon].Enums.SessionStates.Started Or
                    Session.State = [GUICommon].Enums.SessionStates.Paused)

            ' The panel is created only once, so repeated calls reuse and re-anchor the same
            ' panel.
            If pnlOptionControls Is Nothing Then pnlOptionControls = New Panel

            With pnlOptionControls
                picActBG.Controls.Add(pnlOptionControls)
                .Parent = picActBG
                .Location = New Point(pnlActivityOptions.Left, pnlActivityOptions.Top + 15)
                .BackColor = picMediaControlsBG.BackColor
                ' Width follows the media-source combo plus 50 px; the height of 70 px fits the
                ' three stacked checkboxes.
                .Size = New Size(cboxMediaSources.Width + 50, 70)
                .BorderStyle = BorderStyle.Fixed3D
                .BringToFront()
            End With
            With chkRecordDiscussion
                pnlOptionControls.Controls.Add(chkRecordDiscussion)
                .Parent = pnlOptionControls
                .Location = New Point(iLeft, 5)
                .AutoSize = True
                ' Recording options need recording enabled in the model and no running session;
                ' screen recording also needs ScreenRecordAvailable.
                .Enabled = APPMODEL.RecordingEnabled And Not bInSession
            End With
            With chkFreeRecording
                pnlOptionControls.Controls.Add(chkFreeRecording)
                .Parent = pnlOptionControls
                ' Each checkbox starts at the bottom edge of the previous one, because AutoSize
                ' sets each height from its text.
                .Location = New Point(iLeft, chkRecordDiscussion.Top + chkRecordDiscussion.Height)
                .AutoSize = True
                .Enabled = APPMODEL.RecordingEnabled And Not bInSession
            End With

            With chkRecordScreen
                pnlOptionControls.Controls.Add(chkFreeRecording)
                .Parent = pnlOptionControls
                .Location = New Point(iLeft, chkFreeRecording.Top + chkFreeRecording.Height)
                .AutoSize = True
                .Enabled = APPMODEL.RecordingEnabled And Not bInSession And APPMODEL.ScreenRecordAvailable
            End With


        End If

        ' Passing False only hides the existing panel and does not dispose it.
        pnlOptionControls.Visible = bCreate

    End Sub

    Private Sub EnablePanels(ByVal bEnable As Boolean)

        Dim bInSession = (Session.State = [GUICommon].Enums.SessionStates.Started Or
                    Session.State = [GUICommon].Enums.SessionStates.Paused)

        ' Both panels are locked while a session is Started or Paused. The grouping panel also
        ' needs at least one accepted user.
        pnlActivityOptions.Enabled = bEnable And (Not bInSession)
        pnlFixedGroupSize.Enabled = bEnable And Session.Controller.GetAcceptedUsersCount > 0 And (Not bInSession)

    End Sub

    Friend Overloads Overrides Sub StudentJoinedSession(ByVal oStud As clsUser)
        ' Each joining student re-evaluates the panels and grouping buttons, so grouping becomes
        ' possible once the first user is accepted.
        MyBase.StudentJoinedSession(oStud)

        EnablePanels(True)
        EnableActivityControls(True)
    End Sub


    Private Sub OpenGroupAudios(ByVal bOpen As Boolean, ByVal bSesStart As Boolean)

        Dim oGroup As clsGroup
        Dim bMediaMixing = False
        ' Media mixing is considered only on a fresh start. With a file source it follows
        ' StreamTutorMediaFile; otherwise it is on when either recording option is checked.
        If bSesStart Then
            If is_file_source Then
                bMediaMixing = APPMODEL.StreamTutorMediaFile
            Else
                bMediaMixing = chkRecordDiscussion.Checked Or chkFreeRecording.Checked
            End If
        End If
        For Each oGroup In myGroups.Values

            ' Every group's own session is opened or closed with the current recording flags.
            MySTM.GroupAudioActivate(oGroup.STMSession, bOpen, chkRecordDiscussion.Checked, bMediaMixing, False, chkFreeRecording.Checked)
        Next

    End Sub

    Public Overloads Overrides Sub PauseActivity(ByVal bPause As Boolean)

        MyBase.PauseActivity(bPause)

        If Session.State = SessionStates.Paused Then
            ' While the session is paused by a call, Start and End are both disabled.
            If Session.is_PausedByCall Then
                btnStartActivity.Enabled = False
                btnEndActivity.Enabled = False
            End If
        End If

    End Sub

    Public Overloads Overrides Sub PlayerLock_Changed(ByVal iLockState As Integer)

        ' A lock state of 0 shows the button unselected with the Lock caption; any other value
        ' shows it selected with Free.
        If iLockState = 0 Then
            btnFreeLock.ButtonState = CmdButton.CmdButton.ButtonStateType.NotSelected
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_LOCK", "Lock")
        Else
            btnFreeLock.ButtonState = CmdButton.CmdButton.ButtonStateType.Selected
            btnFreeLock.ButtonText = LOCAL.Text("ACT_BTN_FREE", "Free")
        End If
        btnFreeLock.ButtonRefresh()
        MyBase.PlayerLock_Changed(iLockState)
    End Sub

    Friend Overrides Sub StudentSelectionStarted()
        MyBase.StudentSelectionStarted()
        ' Start stays disabled during manual selection; StudentSelectionEnded restores it through
        ' StartButtonEnable.
        btnStartActivity.Enabled = False
    End Sub

    Friend Overrides Sub StudentSelectionEnded()
        MyBase.StudentSelectionEnded()
        StartButtonEnable()
    End Sub

    Private Function IsGroupsFormed() As Boolean
        ' Having no groups is accepted only when paused; otherwise a message is shown and False
        ' returned.
        If myGroups.Count = 0 And (Not Session.State = SessionStates.Paused) Then

            MessageBox.Show(LOCAL.Text("ACT_DISC_CREATE_GROUPS", "There are not any groups formed, please create at least one group to continue!"), _
            BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, _
                LOCAL.MessageBoxOption)

            Return False

        End If
        Return True
    End Function

    Private Sub btnStartActivity_ButtonMouseClick(ByVal sender As Object) Handles btnStartActivity.ButtonMouseClick

        ' The start button toggles: Started goes to Paused, Paused ends active calls and goes back
        ' to Started, and Ended or NoSession start a new run once the checks pass.
        Select Case Session.State
            Case SessionStates.Started
                Session.State = SessionStates.Paused

            Case SessionStates.Paused
                EndActiveCalls()
                Session.State = SessionStates.Started

            Case SessionStates.Ended, SessionStates.NoSession
                ' AndAlso stops at the first failed check, so the no-groups message appears only
                ' when students and audio are ready.
                If IsStudentsInSession() AndAlso IsAudioSourceReady() AndAlso IsGroupsFormed() Then

                    Session.State = SessionStates.Started
                    Session.SetSTMProperty("player_locked", 0, True)
                    ' Right after starting, the player lock is cleared, and the button is disabled
                    ' and its caption set back to Start.
                    btnStartActivity.Enabled = False
                    btnStartActivity.ButtonText = LOCAL.Text("ACT_BTN_START", "Start")
                End If
        End Select

    End Sub


    Private Sub btnEndActivity_ButtonMouseClick(ByVal sender As System.Object) Handles btnEndActivity.ButtonMouseClick
        Session.State = SessionStates.Ended
    End Sub

    Private Sub btnRandom_ButtonMouseClick(ByVal sender As System.Object) Handles btnRandom.ButtonMouseClick
        Dim sesStuds As New SortedList(Of String, clsUser)
        ' Randomize reseeds Rnd from the system timer so each random grouping differs.
        Randomize()
        ' Existing groups are removed before regrouping, which also restarts the label counter at
        ' 1.
        RemoveAllSTMGroups()

        sesStuds = Session.Controller.GetAcceptedUsers

        MakeGroups(True, sesStuds)
        EnablePanels(True)

        btnRandom.Focus()
        StartButtonEnable()
    End Sub

    Private Sub btnFixed_ButtonMouseClick(ByVal sender As Object) Handles btnFixed.ButtonMouseClick
        Dim sesStuds As New SortedList(Of String, clsUser)
        RemoveAllSTMGroups()
        ' Organize students in fixed groups, in the same order that they come in to the room 

        sesStuds = Session.Controller.GetConnectedUsersInFixedOrder

        MakeGroups(False, sesStuds)
        EnablePanels(True)

        btnFixed.Focus()

        StartButtonEnable()
    End Sub

    Private Sub btnSelect_ButtonMouseClick(ByVal sender As Object) Handles btnSelect.ButtonMouseClick

        ' The button toggles manual selection. Starting locks the other grouping buttons and Start
        ' and opens an empty current group with the next group ID. Clicks on students then go to
        ' SelectedStudentChanged.
        If btnSelect.ButtonState = CmdButton.CmdButton.ButtonStateType.NotSelected Then

            'if Selection started ->
            btnFixed.Enabled = False
            btnFixed.ButtonState = CmdButton.CmdButton.ButtonStateType.NotSelected
            btnSelect.Enabled = True
            btnSelect.ButtonState = CmdButton.CmdButton.ButtonStateType.Selected
            btnRandom.Enabled = False
            btnRandom.ButtonState = CmdButton.CmdButton.ButtonStateType.NotSelected
            btnStartActivity.Enabled = False

            btnSelect.ButtonText = LOCAL.Text("ACT_DISC_BTN_DONE", "Done")
            Session.StudentSelectionState = StudSelectionState.Started

            m_oCurrentGroup = New clsGroup()
            m_oCurrentGroup.ID = APPMODEL.Controller.GetNextGroupID.ToString
            m_oCurrentGroup.Labels = New SortedList

        Else
            ' if Selection ended ->

            EnableActivityControls(True)
            EnablePanels(True)

            StartButtonEnable()
            btnSelect.ButtonText = LOCAL.Text("ACT_DISC_BTN_SELECT", "Select")
            Session.StudentSelectionState = StudSelectionState.Ended

            APPVIEW.Cursor = Cursors.Default

            Dim oStud As clsUser
            ' A group left half-filled when selection ends (one student) is dropped. It never went
            ' through CreateGroup, so it has no session; its member is only unlinked.
            For Each oStud In m_oCurrentGroup.Users.Values
                oStud.Group = Nothing
            Next

            m_oCurrentGroup = Nothing

        End If

        HilightGroup(m_oCurrentGroup, False)
        btnSelect.Focus()

    End Sub

    Private Sub StartButtonEnable()
        ' Start needs at least one group, a connection and a selected route.
        If myGroups.Count > 0 Then
            btnStartActivity.Enabled = is_connection And (lstRoute.SelectedItem IsNot Nothing)
        Else
            btnStartActivity.Enabled = False
        End If
    End Sub

    Private Sub MakeGroups(ByVal bRandom As Boolean, ByVal sesStuds As SortedList(Of String, clsUser))

        Dim stud As clsUser = Nothing
        Dim aGroup As clsGroup = Nothing

        Dim i, j As Integer
        ' Groups always have two members. For example, 5 students give 5 \ 2 = 2 groups, and the
        ' fifth student stays ungrouped.
        Dim iGroupSize As Integer = 2

        Dim nGroups As Integer = sesStuds.Count \ iGroupSize

        ' jos ei riittävästi oppilaita, poistu
        If nGroups = 0 And sesStuds.Count > 0 Then Exit Sub

        Dim Index As Integer

        For i = 1 To nGroups

            aGroup = New clsGroup
            aGroup.ID = APPMODEL.Controller.GetNextGroupID.ToString
            aGroup.Labels = New SortedList

            For j = 1 To iGroupSize

                If sesStuds.Count = 0 Then Exit For
                stud = Nothing

                If bRandom Then

                    ' CInt rounds to the nearest integer, so the index stays within 0 to Count-1.
                    ' For example, Count 5 and Rnd 0.9 give CInt(3.6) = 4, the last student.
                    Index = CInt((sesStuds.Count - 1) * Rnd())
                    stud = sesStuds.Values(Index)

                    ' The first student placed in a group becomes host and advances the label
                    ' counter; the second reuses that number. So with session label A, group 1
                    ' yields Guide A1 and Tourist A1.
                    If aGroup.Labels.Count = 0 Then
                        aGroup.Labels.Add(stud.ID, LOCAL.Text("ACT_GUIDING_GROUPHOST", "Guide") & " " & Session.Label & GetNextGroupLabel)
                        stud.IsHost = True
                    Else
                        aGroup.Labels.Add(stud.ID, LOCAL.Text("ACT_GUIDING_GROUPTOURIST", "Tourist") & " " & Session.Label & GetCurrentGroupLabel)
                        stud.IsHost = False
                    End If

                    aGroup.Users.Add(stud.ID.ToString(System.Globalization.CultureInfo.InvariantCulture), stud)

                    ' Removal by the invariant ID string assumes sesStuds is keyed that way, as
                    ' the group's Users are.
                    sesStuds.Remove(stud.ID.ToString(System.Globalization.CultureInfo.InvariantCulture))
                Else
                    ' Fixed grouping always takes the first remaining student, so pairs follow the
                    ' list's key order.
                    stud = sesStuds.Values(0)

                    If aGroup.Labels.Count = 0 Then
                        aGroup.Labels.Add(stud.ID, LOCAL.Text("ACT_GUIDING_GROUPHOST", "Guide") & " " & Session.Label & GetNextGroupLabel)
                        stud.IsHost = True
                    Else
                        aGroup.Labels.Add(stud.ID, LOCAL.Text("ACT_GUIDING_GROUPTOURIST", "Tourist") & " " & Session.Label & GetCurrentGroupLabel)
                        stud.IsHost = False
                    End If

                    aGroup.Users.Add(stud.ID.ToString(System.Globalization.CultureInfo.InvariantCulture), stud)

                    sesStuds.Remove(sesStuds.Keys(0))
                End If

            Next

            ' Registers the group and its session, then shows its members in the normal colour.
            CreateGroup(aGroup)
            HilightGroup(aGroup, False)

        Next

        ' When exactly one group was formed, it also becomes the current group.
        If nGroups = 1 AndAlso Not aGroup Is Nothing Then
            m_oCurrentGroup = aGroup
        End If
    End Sub

    Private Function GetNextGroupLabel() As String
        ' Increments first, so the first call after a reset returns 1.
        m_iGroupLabelCounter += 1
        Return GetCurrentGroupLabel()
    End Function

    Private Function GetCurrentGroupLabel() As String
        Return m_iGroupLabelCounter.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Sub EnableActivityControls(ByVal bEnable As Boolean)
        Dim bInSession = (Session.State = [GUICommon].Enums.SessionStates.Started Or
                    Session.State = [GUICommon].Enums.SessionStates.Paused)

        ' Grouping is possible only with at least one accepted user, whatever the caller passes.
        bEnable = bEnable And Session.Controller.GetAcceptedUsersCount > 0

        btnFixed.Enabled = bEnable
        btnSelect.Enabled = bEnable
        btnRandom.Enabled = bEnable

        ' The Random and Fixed icons are swapped for their disabled versions so their look matches
        ' their state; Select has no icon to swap.
        If bEnable Then
            btnRandom.ButtonIconIndex = IconIndex.ICON_SMALL_GROUP_RANDOM
            btnFixed.ButtonIconIndex = IconIndex.ICON_SMALL_GROUP_FIXED
        Else
            btnRandom.ButtonIconIndex = IconIndex.ICON_SMALL_GROUP_RANDOM_DISABLED
            btnFixed.ButtonIconIndex = IconIndex.ICON_SMALL_GROUP_FIXED_DISABLED
        End If

        btnRandom.ButtonRefresh()
        btnFixed.ButtonRefresh()

        ' The recording checkboxes additionally need recording enabled and no running session;
        ' screen recording also needs ScreenRecordAvailable.
        chkRecordDiscussion.Enabled = bEnable And APPMODEL.RecordingEnabled And Not bInSession
        chkFreeRecording.Enabled = bEnable And APPMODEL.RecordingEnabled And Not bInSession
        chkRecordScreen.Enabled = bEnable And APPMODEL.RecordingEnabled And Not bInSession And APPMODEL.ScreenRecordAvailable

    End Sub

    ' muuttuiko oppilaan tila
    Friend Overrides Sub SelectedStudentChanged(ByVal oStud As clsUser)

        ' Runs during manual selection and expects m_oCurrentGroup to be set. Clicking a member of
        ' the group being built takes that student back out; clicking a member of a finished group
        ' removes that whole group.
        If Not oStud.Group Is Nothing Then
            If (oStud.Group.ID = m_oCurrentGroup.ID) Then

                ' Poista parin luonnista valittu oppilas
                If m_oCurrentGroup.Users.ContainsKey(oStud.ID.ToString(System.Globalization.CultureInfo.InvariantCulture)) Then

                    m_oCurrentGroup.Users.Remove(oStud.ID.ToString(System.Globalization.CultureInfo.InvariantCulture))
                    m_oCurrentGroup.Labels.Remove(oStud.ID)
                    oStud.Group = Nothing
                End If
            Else
                RemoveSTMGroup(oStud.Group)
            End If
            Exit Sub
        End If

        ' A student not yet in the current group is added as host if the group is empty, otherwise
        ' as tourist with the same label number.
        If (Not m_oCurrentGroup.Users.ContainsKey(oStud.ID.ToString(System.Globalization.CultureInfo.InvariantCulture))) Then
            If m_oCurrentGroup.Labels.Count = 0 Then
                m_oCurrentGroup.Labels.Add(oStud.ID, LOCAL.Text("ACT_GUIDING_GROUPHOST", "Guide") & " " & Session.Label & GetNextGroupLabel())
                oStud.IsHost = True
            Else
                m_oCurrentGroup.Labels.Add(oStud.ID, LOCAL.Text("ACT_GUIDING_GROUPTOURIST", "Tourist") & " " & Session.Label & GetCurrentGroupLabel())
                oStud.IsHost = False
            End If
            m_oCurrentGroup.Users.Add(oStud.ID.ToString(System.Globalization.CultureInfo.InvariantCulture), oStud)
        End If

        oStud.Group = m_oCurrentGroup

        Dim iGroupSize As Integer = 2
        ' At two members the group is registered and a new empty current group is opened for the
        ' next pair; until then its members are shown in red.
        If m_oCurrentGroup.Users.Count = iGroupSize Then
            CreateGroup(m_oCurrentGroup)
            HilightGroup(m_oCurrentGroup, False)

            m_oCurrentGroup = New clsGroup
            m_oCurrentGroup.ID = APPMODEL.Controller.GetNextGroupID.ToString
            m_oCurrentGroup.Labels = New SortedList
            btnSelect.Focus()

        Else
            HilightGroup(m_oCurrentGroup, True)
        End If

    End Sub

    Private Sub CreateGroup(ByVal oGroup As clsGroup)
        ' Both registries ignore an ID already present; the state-manager session is requested
        ' each time the method is called. A group whose STMSession is still Nothing is treated as
        ' not yet created by the removal methods.
        APPLOG.WriteLine("<- CreateGroup               ID: " & oGroup.ID.ToString(System.Globalization.CultureInfo.InvariantCulture))

        If Not APPMODEL.Groups.ContainsKey(oGroup.ID.ToString(System.Globalization.CultureInfo.InvariantCulture)) Then
            APPMODEL.Groups.Add(oGroup.ID.ToString(System.Globalization.CultureInfo.InvariantCulture), oGroup)
        End If

        If Not myGroups.ContainsKey(oGroup.ID.ToString(System.Globalization.CultureInfo.InvariantCulture)) Then
            myGroups.Add(oGroup.ID.ToString(System.Globalization.CultureInfo.InvariantCulture), oGroup)
        End If

        MySTM.Statemanager.CommonOperations.CreateSession(MySTM.Classroom, oGroup.ID.ToString(System.Globalization.CultureInfo.InvariantCulture), STM.Enums.SessionType.MasteringSession)
    End Sub

    Private Sub RemoveSTMGroup(ByVal oGroup As clsGroup)
        ' Students are taken out of the session before it is deleted. If the session does not
        ' exist yet, the group is flagged to be deleted once it is created.
        RemoveAllStudentsFromSTMGroup(oGroup)
        oGroup.Users.Clear()

        If Not oGroup.STMSession Is Nothing Then
            APPLOG.WriteLine("<- Remove group              ID: " & oGroup.ID.ToString(System.Globalization.CultureInfo.InvariantCulture))
            MySTM.Statemanager.CommonOperations.DeleteSession(MySTM.Classroom, oGroup.STMSession)
        Else
            APPLOG.WriteLine("Remove group failed              ID: " & oGroup.ID.ToString(System.Globalization.CultureInfo.InvariantCulture) & "  Group is not created yet -> Remove when created")
            oGroup.DeleteWhenCreated = True
        End If

        myGroups.Remove(oGroup.ID.ToString(System.Globalization.CultureInfo.InvariantCulture))
    End Sub

    Private Sub RemoveAllSTMGroups()

        Dim oGroup As clsGroup

        ' Two passes: all students are removed from every session first, then the sessions are
        ' deleted. Deletion is skipped when the state manager is gone.
        For Each oGroup In myGroups.Values
            RemoveAllStudentsFromSTMGroup(oGroup)
        Next

        For Each oGroup In myGroups.Values
            If Not oGroup.STMSession Is Nothing Then
                If Not MySTM.Statemanager Is Nothing Then
                    APPLOG.WriteLine("<- Remove group              ID: " & oGroup.ID.ToString(System.Globalization.CultureInfo.InvariantCulture))
                    MySTM.Statemanager.CommonOperations.DeleteSession(MySTM.Classroom, oGroup.STMSession)
                End If
            Else
                APPLOG.WriteLine("Remove group failed              ID: " & oGroup.ID.ToString(System.Globalization.CultureInfo.InvariantCulture) & "  Group is not created yet -> Remove when created")
                oGroup.DeleteWhenCreated = True
            End If
        Next

        myGroups.Clear()
        ' Resetting the counter makes the next grouping run label from 1 again.
        m_iGroupLabelCounter = 0
    End Sub

    ''' <summary>
    ''' Shared helper: red marks a group still being built, black a finished one; Nothing is
    ''' ignored.
    ''' </summary>
    Public Shared Sub HilightGroup(ByVal oGroup As clsGroup, ByVal bHilight As Boolean)

        Dim oStud As clsUser
        If Not oGroup Is Nothing Then

            For Each oStud In oGroup.Users.Values

                If bHilight Then
                    oStud.View.lblPairPos.ForeColor = Color.Red
                    oStud.View.lblPairName.ForeColor = Color.Red
                Else
                    oStud.View.lblPairPos.ForeColor = Color.Black
                    oStud.View.lblPairName.ForeColor = Color.Black
                End If

            Next

        End If
    End Sub

    Private Shared Sub RemoveAllStudentsFromSTMGroup(ByVal oGroup As clsGroup)
        Dim oStud As clsUser
        For Each oStud In oGroup.Users.Values

            ' A monitored student leaving its group stops being monitored.
            If APPMODEL.MonitoredStudent Is oStud Then
                APPMODEL.MonitoredStudent = Nothing
            End If

            RemoveStudentFromSTMGroup(oStud, oGroup)
            oStud.Group = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Returns the state manager's result, or False (the Boolean default) when the group has no
    ''' session, the user has no state-manager user, or the state manager is absent.
    ''' </summary>
    Private Shared Function RemoveStudentFromSTMGroup(ByVal oUser As clsUser, ByVal oGroup As clsGroup) As Boolean
        If Not oGroup.STMSession Is Nothing AndAlso Not oUser.STMUser Is Nothing Then

            If Not MySTM.Statemanager Is Nothing Then
                APPLOG.WriteLine("<- RemoveStudentFromSTMGroup ID: " & oUser.ID.ToString(System.Globalization.CultureInfo.InvariantCulture) & "  Group: " & oGroup.ID.ToString(System.Globalization.CultureInfo.InvariantCulture))
                Return MySTM.Statemanager.CommonOperations.RemoveUserFromSession(MySTM.Classroom, oGroup.STMSession, oUser.STMUser)
            End If

        End If
    End Function


    Private Sub chkFreeRecording_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFreeRecording.CheckedChanged
        ' Free recording and discussion recording exclude each other: checking one unchecks the
        ' other, while unchecking leaves the other as it is.
        If chkFreeRecording.Checked Then
            chkRecordDiscussion.Checked = False
        End If
    End Sub

    Private Sub chkRecordDiscussion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRecordDiscussion.CheckedChanged
        If chkRecordDiscussion.Checked Then
            chkFreeRecording.Checked = False
        End If
    End Sub


    Private Sub oRoute_SelectedItemChanged(sender As Object, e As EventArgs) Handles lstRoute.SelectedIndexChanged
        ' Changing the route re-evaluates whether Start can be enabled.
        StartButtonEnable()
    End Sub
End Class
