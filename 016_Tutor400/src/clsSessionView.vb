' Builds and drives the session panel inside the main window's left area: a background picture box
' that holds two labels, an add-students toggle button, an activity drop-down, a collect-files
' button and a clear-session button. Initialize must run first because it parents and positions
' every control, and it ends with CultureChanged, which fills the activity list. The view follows
' its clsSession through WithEvents: state changes enable or disable the controls, selection-state
' changes move the add button, and student-count changes update the collect button. User actions
' flow back into the session: picking an activity sets Model.Activity, clearing resets state and
' selection, and the collect button opens a modal frmFileCollect.
Option Explicit On
Imports CmdButton
Imports GUICommon.Enums
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Collections
Imports GUICustomMsg
Imports GUIMsg
Imports BrandPridelio.TutorCommon

Public Class clsSessionView
    Implements IDisposable

    ''' <summary>
    ''' True only while UpdateActivityList refills the combo, so cboxActivities_SelectedIndexChanged
    ''' can ignore changes made in code instead of treating them as a user choice that rewrites
    ''' Model.Activity and sets SaveClassfile.
    ''' </summary>
    Private m_bUpdatingList As Boolean
    ''' <summary>
    ''' Declared WithEvents, so assigning a session through Model hooks the session-event handlers
    ''' below, and setting Model to Nothing unhooks them.
    ''' </summary>
    Private WithEvents m_oModel As clsSession

#Region " Constants "
    ''' <summary>
    ''' Left margin, in pixels, of both labels inside picSesBG.
    ''' </summary>
    Const m_offsetX As Integer = 20
    Const m_ControlOffsetY As Integer = 5
#End Region

#Region " Construction, destruction "
    ''' <summary>
    ''' Later controls are placed from earlier ones: lblActivity sits 10 px below btnAddStuds,
    ''' cboxActivities directly below lblActivity, and both bottom buttons take their widths and
    ''' positions from the combo and the collect button. Reordering these blocks therefore shifts
    ''' the layout. The panel starts hidden until Visible is set.
    ''' </summary>
    Public Sub Initialize()
        With picSesBG
            APPVIEW.Controls.Add(picSesBG)
            ' Setting Parent moves the panel from APPVIEW's collection into picLeft's, so its
            ' Location is relative to picLeft.
            .Parent = APPVIEW.picLeft
            .Name = "picSesBG"
            .Location = New Point(7, 12)
            .Size = New Size(220, 666)
            .BackColor = Model.BackGroundColor
            .BorderStyle = BorderStyle.None
            picSesBG.Visible = False
            AddHandler picSesBG.Paint, AddressOf PaintBorders
        End With

        With lblSelectMembers
            picSesBG.Controls.Add(lblSelectMembers)
            .Parent = picSesBG
            .Location = New Point(m_offsetX, 14)
            .AutoSize = True
            .Visible = True
            .BackColor = Color.Transparent
            .TextAlign = ContentAlignment.MiddleLeft
        End With

        With btnAddStuds
            picSesBG.Controls.Add(btnAddStuds)
            .Parent = picSesBG
            .ButtonImageList = BRAND.ilstButton150_20
            ' As a toggle, the button stays Down after a click; btnAddStuds_MouseClick reads that
            ' state to turn student selection on or off.
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.Toggle
            ' Centres the button in the 220 px panel; the division yields a Double that is rounded
            ' on conversion, e.g. a 151 px button gives (220 - 151) / 2 = 34.5, stored as 34.
            .Location = New Point((picSesBG.Width - .Width) / 2, 32)
            ' Every button and the combo start disabled; m_oModel_StateChanged enables them once
            ' the session is idle and the application is connected.
            .Enabled = False
            .Visible = True
        End With

        With lblActivity
            picSesBG.Controls.Add(lblActivity)
            .Parent = picSesBG
            .AutoSize = True
            .Location = New Point(m_offsetX, btnAddStuds.Top + btnAddStuds.Height + 10)
            .Visible = True
            .BackColor = Color.Transparent
            .TextAlign = ContentAlignment.MiddleLeft
        End With

        With cboxActivities
            picSesBG.Controls.Add(cboxActivities)
            .Parent = picSesBG
            .Width = btnAddStuds.Width + 40
            .Location = New Point(15, lblActivity.Top + lblActivity.Height)
            .Visible = True
            .DropDownStyle = ComboBoxStyle.DropDownList
            .BringToFront()
            .Enabled = False
        End With

        With btnOpenCollectWindow
            picSesBG.Controls.Add(btnOpenCollectWindow)
            .Parent = picSesBG
            .ButtonImageList = BRAND.ilstTabButton
            .ButtonAutoWidth = False
            ' Only wide enough for the icon plus 14 px, since this button shows no text, only an
            ' icon and the tooltip set in CultureChanged.
            .ButtonWidth = BRAND.ilstButtonIcons.ImageSize.Width + 14
            .ButtonBorderLeft = True
            .ButtonBorderRight = True
            .ButtonBorderBottom = True
            .ButtonBorderTop = True
            .ButtonIconList = BRAND.ilstButtonIcons
            ' Index 63 is shown while the button is disabled and 64 while enabled;
            ' SetCollectButtonIcon keeps this in step with Enabled.
            .ButtonIconIndex = 63
            ' The icon's vertical offset depends on the OS: 2 px from Vista on, 4 px on earlier
            ' systems.
            If APPMODEL.OSVersion >= BrandPridelio.TutorCommon.WinOSVersion.Vista Then
                .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            Else
                .ButtonIconLocation = New Point(.ButtonIconLocation.X, 4)
            End If
            .ButtonText = ""
            .Location = New Point(cboxActivities.Left + 4, 625)
            .Enabled = False
            .Visible = True
        End With

        With btnClearSession
            picSesBG.Controls.Add(btnClearSession)
            .Parent = picSesBG
            .ButtonImageList = BRAND.ilstTabButton
            .ButtonAutoWidth = False
            ' Fills what is left of the combo's width after the collect button and a 12 px gap,
            ' e.g. a 190 px combo and a 30 px collect button leave 148 px. No left border is set
            ' here because it sits beside the collect button; SetActivityItem adds one when that
            ' button is hidden.
            .ButtonWidth = cboxActivities.Width - btnOpenCollectWindow.Width - 12
            .ButtonBorderRight = True
            .ButtonBorderBottom = True
            .ButtonBorderTop = True
            .Location = New Point(btnOpenCollectWindow.Right + 5, btnOpenCollectWindow.Top)
            .Enabled = False
            .Visible = True
        End With

        ' Must come after the combo is created, because CultureChanged also rebuilds the activity
        ' list.
        CultureChanged()

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Disposes the child controls, then detaches and disposes the panel. Clearing Model drops the
    ''' WithEvents link, so session events no longer reach controls that are already disposed.
    ''' </summary>
    Private Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            lblSelectMembers.Dispose()
            lblActivity.Dispose()
            btnAddStuds.Dispose()
            cboxActivities.Dispose()
            btnClearSession.Dispose()
            APPVIEW.Controls.Remove(picSesBG)
            picSesBG.Dispose()
            Model = Nothing
        End If
    End Sub
#End Region

#Region " Handling of languages and Brand changes "
    ''' <summary>
    ''' Reloads each caption and tooltip through LOCAL.Text, which takes a resource key and an
    ''' English fallback, then rebuilds the activity list so translated names are used for display
    ''' and sort order.
    ''' </summary>
    Friend Sub CultureChanged()
        With lblSelectMembers
            .Text = LOCAL.Text("SES_MEMBERS_SEL", "Select members for session")
        End With
        With btnAddStuds
            .ButtonText = LOCAL.Text("SES_BTN_ADD", "Add")
        End With
        With lblActivity
            .Text = LOCAL.Text("SES_ACT_SEL", "Activity selection")
        End With
        With btnClearSession
            .ButtonText = LOCAL.Text("SES_BTN_CLEAR", "Clear session")
        End With
        With btnOpenCollectWindow
            .ButtonToolTip = LOCAL.Text("SES_TTIP_COLLECT_FILES", "Collect student audio files")
        End With
        UpdateActivityList(APPMODEL.TutorPreference.Activities)
    End Sub

#End Region

#Region " Handling of drag drop "
    ''' <summary>
    ''' Hit-tests a mouse point against the panel's bounds offset by the main window's position.
    ''' Each Point is used as a (min, max) pair, not as coordinates: with APPVIEW.Left = 100 and
    ''' picSesBG.Left = 7 the X range is 107 to 327. The ByRef result is "-1" when the point misses
    ''' the panel and the active session's ID when it falls inside.
    ''' </summary>
    Friend Sub StudentDragDrop(ByVal pntMouseLocation As Point, ByRef iSesUnderPoint As String)
        Dim iRangeX As Integer
        Dim iRangeY As Integer
        Dim oRangeXPoint As Point
        Dim oRangeYPoint As Point
        Dim bRetVal As Boolean
        iSesUnderPoint = "-1"

        iRangeX = APPVIEW.Left + picSesBG.Left
        iRangeY = APPVIEW.Top + picSesBG.Top
        oRangeXPoint = New Point(iRangeX, iRangeX + picSesBG.Width)
        oRangeYPoint = New Point(iRangeY, iRangeY + picSesBG.Height)
        bRetVal = IsInRange(pntMouseLocation.X, oRangeXPoint)
        bRetVal = bRetVal And IsInRange(pntMouseLocation.Y, oRangeYPoint)

        If bRetVal Then iSesUnderPoint = APPMODEL.ActiveSession.ID
    End Sub
#End Region

#Region " Handling of activities "

    ''' <summary>
    ''' Rebuilds the combo from a SortedList of clsActivity keyed by activity type as a string.
    ''' Visibility for each type comes from a flag bit in APPMODEL.ViewInfo. When the current
    ''' selection disappears, it falls back to the no-activity entry and writes that to
    ''' Model.Activity.
    ''' </summary>
    Friend Function UpdateActivityList(ByVal oCol As SortedList) As Boolean
        Dim oActivity As New clsActivity
        Dim oCmbItem As clsActivity
        Dim oNewList As SortedList
        Dim bVisible As Boolean
        Try
            m_bUpdatingList = True
            ' The current selection is saved before Items.Clear, which would otherwise lose it.
            oCmbItem = CType(cboxActivities.SelectedItem, clsActivity)

            cboxActivities.Items.Clear()
            oNewList = New SortedList

            ' The no-activity entry is added first so it sits at index 0, the index
            ' btnClearSession selects. The loop below hides this type so it is not listed twice.
            If oCol.ContainsKey(CStr(GUIActivityTypes.ChoiceNoActivity)) Then
                oActivity = oCol.Item(CStr(GUIActivityTypes.ChoiceNoActivity))
                oActivity.Name = LOCAL.Text(oActivity.NameKey, oActivity.Name)
                cboxActivities.Items.Add(oActivity)
            End If
            ' A copy keyed by translated name gives alphabetical order; if sorting reports
            ' failure, the list keeps its type-key order.
            If Not SortActivitiesByName(oCol, oNewList) Then
                oNewList = oCol
            End If

            For Each oActivity In oNewList.Values
                bVisible = True
                ' Each type is shown only if its flag is set, e.g. Games appears only when
                ' ViewInfo And APPVIEWINFO.GAMES is non-zero. Types not named here stay visible,
                ' and ActivityERROR is always hidden.
                Select Case oActivity.Type
                    Case GUIActivityTypes.ChoiceNoActivity
                        bVisible = False
                    Case GUIActivityTypes.ActivityAPTest
                        bVisible = ((CInt(APPMODEL.ViewInfo) And CInt(GUICommon.Enums.APPVIEWINFO.AP_TEST)) <> 0)
                    Case GUIActivityTypes.ActivityGames
                        bVisible = ((CInt(APPMODEL.ViewInfo) And CInt(GUICommon.Enums.APPVIEWINFO.GAMES)) <> 0)
                    Case GUIActivityTypes.ActivityFavorites
                        bVisible = ((CInt(APPMODEL.ViewInfo) And CInt(GUICommon.Enums.APPVIEWINFO.FAVORITE)) <> 0)
                    Case GUIActivityTypes.ActivityCompare
                        bVisible = ((CInt(APPMODEL.ViewInfo) And CInt(GUICommon.Enums.APPVIEWINFO.COMPARE)) <> 0)
                    Case GUIActivityTypes.ActivityContentExercise
                        bVisible = ((CInt(APPMODEL.ViewInfo) And CInt(GUICommon.Enums.APPVIEWINFO.CONTENT_EXERCISE)) <> 0)
                    Case GUIActivityTypes.ActivityTranslation
                        bVisible = ((CInt(APPMODEL.ViewInfo) And CInt(GUICommon.Enums.APPVIEWINFO.TRANSLATION)) <> 0)
                    Case GUIActivityTypes.ActivityListeningComprehension
                        bVisible = ((CInt(APPMODEL.ViewInfo) And CInt(GUICommon.Enums.APPVIEWINFO.LISTENING_COMPREHENSION)) <> 0)
                    Case GUIActivityTypes.ActivityModelImitation
                        bVisible = ((CInt(APPMODEL.ViewInfo) And CInt(GUICommon.Enums.APPVIEWINFO.MODELREPETITION)) <> 0)
                    Case GUIActivityTypes.ActivityPronounce
                        bVisible = ((CInt(APPMODEL.ViewInfo) And CInt(GUICommon.Enums.APPVIEWINFO.PRONOUNCE)) <> 0)
                    Case GUIActivityTypes.ActivityReadingPractice
                        bVisible = ((CInt(APPMODEL.ViewInfo) And CInt(GUICommon.Enums.APPVIEWINFO.READING_PRACTICE)) <> 0)
                    Case GUIActivityTypes.ActivityRoundTable
                        bVisible = ((CInt(APPMODEL.ViewInfo) And CInt(GUICommon.Enums.APPVIEWINFO.ROUNDTABLE)) <> 0)
                    Case GUIActivityTypes.ActivityVocabulary
                        bVisible = ((CInt(APPMODEL.ViewInfo) And CInt(GUICommon.Enums.APPVIEWINFO.VOCABULARY)) <> 0)
                    Case GUIActivityTypes.ActivityCapture
                        bVisible = ((CInt(APPMODEL.ViewInfo) And CInt(GUICommon.Enums.APPVIEWINFO.CAPTURE)) <> 0)
                    Case GUIActivityTypes.ActivityPodcast
                        bVisible = ((CInt(APPMODEL.ViewInfo) And CInt(GUICommon.Enums.APPVIEWINFO.PODCAST)) <> 0)
                    Case GUIActivityTypes.ActivityDigitalWorkX
                        bVisible = ((CInt(APPMODEL.ViewInfo) And CInt(GUICommon.Enums.APPVIEWINFO.VISUAL_EXERCISE)) <> 0)
                    Case GUIActivityTypes.ActivityVideoVocabulary
                        bVisible = ((CInt(APPMODEL.ViewInfo) And CInt(GUICommon.Enums.APPVIEWINFO.VIDEOVOCABULARY)) <> 0)
                    Case GUIActivityTypes.ActivityRoleplay
                        bVisible = ((CInt(APPMODEL.ViewInfo) And CInt(GUICommon.Enums.APPVIEWINFO.ROLEPLAY)) <> 0)
                    Case GUIActivityTypes.ActivityERROR
                        bVisible = False
                End Select

                If bVisible Then
                    If oActivity.NameTranslationPossible Then
                        oActivity.Name = LOCAL.Text(oActivity.NameKey, oActivity.Name)
                    End If
                    cboxActivities.Items.Add(oActivity)
                Else
                    ' If the hidden activity is the one that was selected, the no-activity entry
                    ' replaces it at once, both in the combo selection and in the session model.
                    If oActivity.Equals(oCmbItem) Then
                        oCmbItem = ACTIVITIES.Items(CStr(GUIActivityTypes.ChoiceNoActivity))
                        Model.Activity = oCmbItem
                    End If
                End If
            Next
            ' Also catches a previous selection that is missing from the new items entirely, not
            ' just hidden.
            If Not oCmbItem Is Nothing Then
                If cboxActivities.Items.Contains(oCmbItem) = False Then
                    oCmbItem = ACTIVITIES.Items(CStr(GUIActivityTypes.ChoiceNoActivity))
                    Model.Activity = oCmbItem
                End If
            End If
            cboxActivities.SelectedItem = oCmbItem
            ' One more than the item count, so the whole list opens without a scroll bar.
            cboxActivities.MaxDropDownItems = cboxActivities.Items.Count + 1

            If Not oCmbItem Is Nothing Then
                cboxActivities.Text = oCmbItem.Name
            End If
        Finally
            ' Resetting in Finally keeps an exception from leaving the flag set, which would make
            ' the combo ignore all later user selections.
            m_bUpdatingList = False
        End Try
    End Function

    ''' <summary>
    ''' Builds DestList keyed by each activity's translated name, so its values enumerate
    ''' alphabetically. Names are translated in place on the source objects. Duplicate names get a
    ''' suffix from one counter shared across all duplicates, e.g. two "Vocabulary" entries become
    ''' "Vocabulary" and "Vocabulary_1", and a later duplicate "Games" becomes "Games_2". DestList
    ''' must already exist.
    ''' </summary>
    Shared Function SortActivitiesByName(ByVal SourceList As SortedList, ByRef DestList As SortedList) As Boolean
        Dim oActivity As clsActivity
        Dim iKey As Integer
        For Each oActivity In SourceList.Values
            If oActivity.NameTranslationPossible Then
                oActivity.Name = LOCAL.Text(oActivity.NameKey, oActivity.Name)
            End If
            If DestList.ContainsKey(oActivity.Name) Then
                iKey = iKey + 1
                DestList.Add(oActivity.Name & "_" & iKey.ToString, oActivity)
            Else
                DestList.Add(oActivity.Name, oActivity)
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Shows the collect button only for activities that allow free collection. It is shown when
    ''' the advanced language module is enabled; otherwise the activity type's own licence flag
    ''' decides, and types not listed stay hidden. It then places and shows the clear button and
    ''' syncs the combo. Returns True if the combo selection had to change, False if it already held
    ''' this activity, and also False when the list is empty, because the function then ends with no
    ''' Return.
    ''' </summary>
    Friend Function SetActivityItem(ByVal oActivity As clsActivity) As Boolean

        'Setting the visibility of the start collecting button
        If oActivity.FreeCollectPossible Then
            btnOpenCollectWindow.Visible = APPMODEL.AdvancedLanguageModuleEnabled
            If Not btnOpenCollectWindow.Visible Then
                Select Case oActivity.Type
                    Case GUIActivityTypes.ActivityAPTest
                        btnOpenCollectWindow.Visible = APPMODEL.APTestLicenseAvailable
                    Case GUIActivityTypes.ActivityListeningComprehension
                        btnOpenCollectWindow.Visible = APPMODEL.ListeningComprehensionLicenseAvailable
                    Case GUIActivityTypes.ActivityModelImitation
                        btnOpenCollectWindow.Visible = APPMODEL.ModelImitationLicenseAvailable
                    Case GUIActivityTypes.ActivityReadingPractice
                        btnOpenCollectWindow.Visible = APPMODEL.ReadingPracticeLicenseAvailable
                    Case GUIActivityTypes.ActivityRoundTable
                        btnOpenCollectWindow.Visible = APPMODEL.RoundTableDiscussionLicenseAvailable
                    Case GUIActivityTypes.ActivityContentExercise
                        btnOpenCollectWindow.Visible = APPMODEL.ContentExerciseAvailable
                    Case GUIActivityTypes.ActivityPronounce
                        btnOpenCollectWindow.Visible = APPMODEL.PronounceAvailable
                    Case GUIActivityTypes.ActivityVideoVocabulary
                        btnOpenCollectWindow.Visible = APPMODEL.VideoPairingAvailable
                End Select
            End If
        Else
            btnOpenCollectWindow.Visible = False
        End If

        'Setting the position of the clear session and the open collectof files button
        If oActivity.ClearSessionPossible Then
            If btnOpenCollectWindow.Visible Then
                btnClearSession.Location = New Point(btnOpenCollectWindow.Left + btnOpenCollectWindow.Width + 5, btnOpenCollectWindow.Top)
            Else
                btnClearSession.ButtonBorderLeft = True
                ' With the collect button hidden, the clear button shifts left by half that
                ' button's width and gets its own left border, e.g. collect Left 19 and Width 30
                ' give X = 19 + 30 - 1 - 15 = 33.
                btnClearSession.Location = New Point(btnOpenCollectWindow.Left + btnOpenCollectWindow.Width - 1 - btnOpenCollectWindow.Width / 2, btnOpenCollectWindow.Top)
            End If
        End If

        'Setting the visibility of the clear session button 
        btnClearSession.Visible = oActivity.ClearSessionPossible

        If cboxActivities.Items.Count <> 0 Then
            ' Is compares references, so an equal but separate activity object still counts as a
            ' change.
            If Not cboxActivities.SelectedItem Is oActivity Then
                ' The session holds its own copy of the listed activity, which the Text below
                ' selects by name. Mono would clear the selection for an item not in the list.
                If cboxActivities.Items.Contains(oActivity) Then cboxActivities.SelectedItem = oActivity
                cboxActivities.Text = oActivity.Name
                Return True
            Else
                Return False
            End If
        End If
    End Function

#End Region

#Region " Public Functions "

    ''' <summary>
    ''' Raises the whole panel above its siblings in picLeft.
    ''' </summary>
    Friend Sub BringToFront()
        picSesBG.BringToFront()
    End Sub

#End Region

#Region " Private helper functions "
    ''' <summary>
    ''' Must run after every change to the collect button's Enabled so its icon matches; both
    ''' session handlers that change Enabled call it.
    ''' </summary>
    Private Sub SetCollectButtonIcon()
        If btnOpenCollectWindow.Enabled Then
            btnOpenCollectWindow.ButtonIconIndex = 64
        Else
            btnOpenCollectWindow.ButtonIconIndex = 63
        End If
    End Sub

    ''' <summary>
    ''' Closes the STM player only when the session's audio source is CD, file, DVD, video stream or
    ''' TTS. Other sources, a missing source and a missing MySTM leave the player untouched.
    ''' </summary>
    Private Sub ClosePreviousContentFromOwnPlayer()
        If Not Model.AudioSource Is Nothing Then
            Select Case Model.AudioSource.ID
                Case AUDIOSOURCES.AUDIOSOURCETYPE_CD, AUDIOSOURCES.AUDIOSOURCETYPE_FILE, _
                    AUDIOSOURCES.AUDIOSOURCETYPE_DVD, _
                    AUDIOSOURCES.AUDIOSOURCETYPE_VIDEOSTREAM, AUDIOSOURCES.AUDIOSOURCETYPE_TTS
                    If Not MySTM Is Nothing Then
                        MySTM.PlayerClose()
                    End If

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Gets the files opened at students from the given view. If there are any, it shows a modal
    ''' close-or-keep dialog that cannot be cancelled. Unless the user keeps them open, it closes
    ''' each file through MySTM with the chosen save and delete options. The dialog is disposed on
    ''' both paths.
    ''' </summary>
    Private Sub ConfirmClosingOfLaunchedDocuments(ByVal oLaunchInitiateView As BrandPridelio.TutorCommon.FileLaunchInitiateView)
        Dim oCloseDialog As frmFileCloseDialog = New frmFileCloseDialog
        Dim oFileList As SortedList = New SortedList

        oFileList = Model.GetLaunchedFilesByInitiateView(oLaunchInitiateView)

        If oFileList.Count <> 0 Then
            oCloseDialog.Caption = _
                LOCAL.Text("SESFILES_DLG_OPENFILE_Q", _
                           "There are launched files open at students. What should be done to opened files?")
            oCloseDialog.Owner = APPVIEW
            oCloseDialog.Text = LOCAL.Text("SESFILES_CLOSEDLG_TITLE", _
                                           "Close launched files")
            oCloseDialog.Type = frmFileCloseDialog.CloseType.CloseOrKeepNotCancelable
            With oCloseDialog
                .ShowDialog()
                ' The user's choices are copied to locals before the dialog is disposed.
                Dim bAllowSave As Boolean = .AllowSave
                Dim bDeleteFiles As Boolean = .DeleteFiles
                Dim bKeepOpen As Boolean = .LeaveFilesOpen

                .Dispose()
                If Not bKeepOpen Then
                    Dim sFileName As String = ""
                    For i As Integer = 0 To oFileList.Count - 1
                        ' The file names are the list's values, read by position.
                        sFileName = oFileList.GetByIndex(i)
                        MySTM.CloseFile(Model, sFileName, bAllowSave, bDeleteFiles)
                    Next
                End If
            End With
        Else
            oCloseDialog.Dispose()
        End If
    End Sub


#End Region

#Region " Event handlers of session model "
    ''' <summary>
    ''' Normal releases the toggle and, for the active session, re-enables picLeft, puts the add
    ''' button back in the panel and sets main-menu tools from the connection state. Active disables
    ''' picLeft, which would disable its child controls too. The add button is therefore reparented
    ''' to APPVIEW and placed at the same spot in APPVIEW coordinates, where it stays clickable.
    ''' StudentsChanged only releases the toggle.
    ''' </summary>
    Private Sub m_oModel_StudentSelectionStateChanged() Handles m_oModel.StudentSelectionStateChanged
        Select Case Model.StudentSelectionState
            Case StudSelectionState.Normal
                If btnAddStuds.ButtonState = CmdButton.CmdButton.ButtonStateType.Down Then btnAddStuds.ButtonState = CmdButton.CmdButton.ButtonStateType.Up
                If Model.ID.Equals(APPMODEL.ActiveSessionID) Then
                    APPVIEW.picLeft.Enabled = True
                    btnAddStuds.Location = New Point((picSesBG.Width - btnAddStuds.Width) / 2, 32)
                    btnAddStuds.Parent = picSesBG
                    APPVIEW.lblMainMenuTools.Enabled = APPMODEL.Connected
                End If
            Case StudSelectionState.StudentsChanged
                If btnAddStuds.ButtonState = CmdButton.CmdButton.ButtonStateType.Down Then _
                    btnAddStuds.ButtonState = CmdButton.CmdButton.ButtonStateType.Up
            Case StudSelectionState.Active
                If Model.ID.Equals(APPMODEL.ActiveSessionID) Then
                    APPVIEW.picLeft.Enabled = False
                    btnAddStuds.Parent = APPVIEW
                    btnAddStuds.Location = New Point(picSesBG.Left + (picSesBG.Width - btnAddStuds.Width) / 2, APPVIEW.picLeft.Top + picSesBG.Top + 32)
                    btnAddStuds.Enabled = True
                    btnAddStuds.BringToFront()
                    APPVIEW.lblMainMenuTools.Enabled = False
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Idle states (DragDrop, NotInSession) enable the controls only while connected, and the
    ''' collect button also needs at least one accepted user. Running states (InSession, Paused)
    ''' disable all four. Other states leave Enabled as it was, but the icon is still synced.
    ''' </summary>
    Private Sub m_oModel_StateChanged(ByVal iState As SessionStates) Handles m_oModel.StateChanged
        Dim bConnected As Boolean = APPMODEL.Connected

        Select Case iState
            Case SessionStates.DragDrop, SessionStates.NotInSession
                cboxActivities.Enabled = bConnected
                btnClearSession.Enabled = bConnected
                btnAddStuds.Enabled = bConnected
                ' And does not short-circuit, so the accepted-user count is queried even when
                ' disconnected.
                btnOpenCollectWindow.Enabled = ((Model.Controller.GetAcceptedUsersCount > 0) And bConnected)
            Case SessionStates.InSession, SessionStates.Paused
                cboxActivities.Enabled = False
                btnClearSession.Enabled = False
                btnAddStuds.Enabled = False
                btnOpenCollectWindow.Enabled = False
        End Select
        SetCollectButtonIcon()
    End Sub
#End Region

#Region " Properties"
    ''' <summary>
    ''' Assigning rewires the WithEvents handlers to the new session; Nothing detaches them.
    ''' </summary>
    Public Property Model() As clsSession
        Get
            Return m_oModel
        End Get
        Set(ByVal Value As clsSession)
            m_oModel = Value
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return picSesBG.Visible
        End Get
        Set(ByVal Value As Boolean)
            picSesBG.Visible = Value
        End Set
    End Property

    Friend ReadOnly Property Size() As System.Drawing.Size
        Get
            Return picSesBG.Size
        End Get
    End Property

#End Region

#Region " Event handlers on buttons and listbox "
    ''' <summary>
    ''' The toggle's state after the click decides the mode: Down starts student selection
    ''' application-wide, Up returns to normal.
    ''' </summary>
    Private Sub btnAddStuds_MouseClick(ByVal sender As Object) Handles btnAddStuds.ButtonMouseClick
        If btnAddStuds.ButtonState = CmdButton.CmdButton.ButtonStateType.Down Then
            APPMODEL.StudentSelectionState = StudSelectionState.Active
        Else
            APPMODEL.StudentSelectionState = StudSelectionState.Normal
        End If
    End Sub
#End Region

#Region "Painting"

    Private Sub PaintBorders(ByVal sender As Object, ByVal e As PaintEventArgs)
    End Sub

#End Region

#Region " Form Control Elements"
    ''' <summary>
    ''' Every control is created with the class; Initialize only parents and arranges them.
    ''' fCollectFiles is created again on each collect click.
    ''' </summary>
    Friend WithEvents picSesBG As New PictureBox
    Private lblSelectMembers As New Label
    Private lblActivity As New Label
    Private WithEvents btnAddStuds As New CmdButton.CmdButton
    Friend WithEvents cboxActivities As New ComboBoxEx
    Friend WithEvents btnClearSession As New CmdButton.CmdButton
    Private WithEvents btnOpenCollectWindow As New CmdButton.CmdButton
    Private WithEvents fCollectFiles As frmFileCollect

#End Region

#Region "Selection of activities"
    ''' <summary>
    ''' Ignored while the list is rebuilt in code. The order matters: Model.Activity still holds the
    ''' previous activity when it is tested for reading practice, so documents launched by that
    ''' activity are handled before the new one is assigned. The class file is then flagged for
    ''' saving.
    ''' </summary>
    Private Sub cboxActivities_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboxActivities.SelectedIndexChanged
        If Not m_bUpdatingList Then
            Model.StudentSelectionState = StudSelectionState.Normal
            If Model.Activity.Type.Equals(GUIActivityTypes.ActivityReadingPractice) Then
                ConfirmClosingOfLaunchedDocuments(BrandPridelio.TutorCommon.FileLaunchInitiateView.ReadingPracticeView)
            End If
            ClosePreviousContentFromOwnPlayer()
            Dim oItem As clsActivity = CType(cboxActivities.SelectedItem, clsActivity)
            Model.Activity = oItem
            APPMODEL.SaveClassfile = True
        End If
    End Sub

    ''' <summary>
    ''' Stops a running or paused session, sets the session's player_locked property to 0 and
    ''' selects index 0, the no-activity entry, which goes through the selection handler above. It
    ''' then resets every user's recording picture to Normal.
    ''' </summary>
    Private Sub btnClearSession_ButtonMouseClick(ByVal sender As Object) Handles btnClearSession.ButtonMouseClick
        If Model.State = SessionStates.InSession Or Model.State = SessionStates.Paused Then
            Model.State = SessionStates.NotInSession
        End If

        Model.SetSTMProperty("player_locked", 0, True, False)

        cboxActivities.SelectedIndex = 0
        APPVIEW.AppStatusWrite(LOCAL.Text("ACT_CLEARED", "Activity cleared"), True)

        Dim oEnum As IEnumerator(Of clsUser) = Nothing
        Try
            oEnum = Model.Users.Values.GetEnumerator
            While oEnum.MoveNext
                oEnum.Current.View.SetRecPicture(GUICommon.Enums.RecordingState.Normal)
            End While
        Finally
            ' The enumerator is disposed even if updating one user's view throws.
            If oEnum IsNot Nothing Then
                oEnum.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens a fresh modal collect dialog whose collect type depends on the activity. Capture
    ''' collects screen recordings when the activity collects other types. Video vocabulary collects
    ''' student audio when the student track is recorded or collected, and screen recordings
    ''' otherwise. Types not listed use free-recording audio. The session reference is cleared
    ''' before the dialog is disposed.
    ''' </summary>
    Private Sub btnOpenCollectWindow_ButtonMouseClick(ByVal sender As Object) Handles btnOpenCollectWindow.ButtonMouseClick
        fCollectFiles = New frmFileCollect()
        With fCollectFiles
            .Owner = APPVIEW
            .Session = Model
            Select Case Model.Activity.Type
                Case GUIActivityTypes.ActivityListeningComprehension
                    .CollectType = frmFileCollect.FileCollectType.StudentMasterAudioFile
                Case GUIActivityTypes.ActivityAPTest
                    .CollectType = frmFileCollect.FileCollectType.APTestFile
                Case GUIActivityTypes.ActivityPronounce
                    .CollectType = frmFileCollect.FileCollectType.PronounceFiles
                Case GUIActivityTypes.ActivityCapture
                    If Model.Activity.CollectOtherTypes Then
                        .CollectType = frmFileCollect.FileCollectType.ScreenRecording
                    Else
                        .CollectType = frmFileCollect.FileCollectType.StudentAudioFileFreeRecording
                    End If
                Case GUIActivityTypes.ActivityVideoVocabulary
                    If Model.Activity.RecordStudentTrack Or _
                            Model.Activity.CollectStudentTrack Then
                        .CollectType = frmFileCollect.FileCollectType.StudentAudioFileFreeRecording
                    Else
                        .CollectType = frmFileCollect.FileCollectType.ScreenRecording
                    End If
                Case Else
                    .CollectType = frmFileCollect.FileCollectType.StudentAudioFileFreeRecording
            End Select
            .AutoCollect = False
            ' These offsets place the dialog's top-left corner near the window centre, e.g.
            ' APPVIEW.Top 0 and Height 800 give Top 360.
            .Top = APPVIEW.Top + APPVIEW.Height / 2 - 40
            .Left = APPVIEW.Left + APPVIEW.Width / 2 - 30
            .ShowDialog()
            .Session = Nothing
            .Dispose()
        End With
    End Sub

#End Region

    ''' <summary>
    ''' Enables the collect button only when at least one user is accepted and the session is idle
    ''' (DragDrop or NotInSession), then syncs its icon.
    ''' </summary>
    Private Sub m_oModel_StudentCountChanged() Handles m_oModel.StudentCountChanged
        btnOpenCollectWindow.Enabled = ((Model.Controller.GetAcceptedUsersCount > 0) And _
                                        ((Model.State = SessionStates.DragDrop) Or _
                                         (Model.State = SessionStates.NotInSession)))
        SetCollectButtonIcon()
    End Sub
End Class
