' Builds and maintains a vertical strip of six session tabs on the application's left picture box.
' Each tab is a picture box holding a bold session label, an activity label, a play-list button
' and an elapsed-time label, all tagged with the session key "0" to "5". Initialize must run
' first: it creates the panel hidden and disabled, fills four sorted lists keyed by that string
' and applies localised text through CultureChanged. The model's ConnectionChanged enables the
' panel and starts a one-shot timer that shows it, and ActiveSessionChanged swaps tab images,
' moves the shared student badge and restacks the tabs. Clicks on any part of a tab resolve its
' tag to a session, and the Friend methods let other code push student counts, activity, duration
' and enablement changes into the strip.
Option Explicit On

Imports System.Windows.Forms

Public Class clsSesTabsView
    Implements IDisposable

#Region " Private members "
    ''' <summary>
    ''' ID of the session whose tab shows the active image. It is set only in ActiveSessionChanged
    ''' and compared with session IDs to choose active or passive styling.
    ''' </summary>
    Private m_iActiveSesID As String
    Private pnlSesTabs As Windows.Forms.Panel

    ''' <summary>
    ''' The Handles clauses below only fire once Model has been assigned. The rest of the class
    ''' reads the global APPMODEL instead.
    ''' </summary>
    Private WithEvents m_oModel As clsAppModel
    Private WithEvents picTab As PictureBox
    Private WithEvents lblLabel As Label
    ''' <summary>
    ''' picStud is a single student badge that is moved onto whichever tab is active. tmrStartUp
    ''' delays showing the panel.
    ''' </summary>
    Private WithEvents picStud As New PictureBox, tmrStartUp As New Timer
    Private lblActivityName As Label, lblActivityDuration As Label
    Private btnFiles As CmdButton.CmdButton
    ''' <summary>
    ''' All four lists use the session key "0" to "5". SortedList orders string keys, and
    ''' single-digit strings sort like their numbers, so GetByIndex(i) returns the control for
    ''' session i.
    ''' </summary>
    Private m_TabPics As New SortedList,
            m_ActivityLabels As New SortedList,
            m_FileLabels As New SortedList,
            m_DurationLabels As New SortedList
    Private ttip As New ToolTip

    ''' <summary>
    ''' Records that the startup timer has already been started, so only the first ConnectionChanged
    ''' starts it.
    ''' </summary>
    Private aw As Boolean
#End Region

#Region " Initialize & Dispose "
    ''' <summary>
    ''' Reads APPMODEL.Sessions for keys "0" to "5" while building the tabs, so those sessions must
    ''' exist before this is called.
    ''' </summary>
    Public Sub Initialize(ByVal pLocation As Point)

        pnlSesTabs = New Windows.Forms.Panel
        With pnlSesTabs
            .Location = pLocation
            APPVIEW.picLeft.Controls.Add(pnlSesTabs)
            .Parent = APPVIEW.picLeft
            .Width = BRAND.ilstSesPassiveTabs.Images(0).Width
            .Height = 500
            ' The panel stays unusable and unseen until ConnectionChanged enables it and the
            ' startup timer shows it.
            .Enabled = False
            .Visible = False
        End With

        For iSes As Integer = 0 To 5
            'Session tabs
            Dim pic As New PictureBox, lbl As Label, lblA As Label, flbl As CmdButton.CmdButton, lblD As Label, ilst As ImageList
            With pic
                pnlSesTabs.Controls.Add(pic)
                .Parent = pnlSesTabs
                .SizeMode = PictureBoxSizeMode.AutoSize
                ' Image 6 is the image used for a session with no accepted students. Images 0 to 5
                ' are the per-session variants, picked by the tab's tag elsewhere.
                .Image = BRAND.ilstSesPassiveTabs.Images(6)
                .BackColor = Color.Transparent
                ' AutoSize has already sized the box to its image, so tabs stack without gaps;
                ' with 60-pixel images, tab 2 starts at y = 120.
                .Location = New Point(0, iSes * .Height)
                ' The tag is the session key that every click handler and list lookup relies on.
                .Visible = True : .Tag = iSes.ToString
                .Refresh()
            End With
            m_TabPics.Add(iSes.ToString, pic)
            'Label
            AddHandler pic.Click, AddressOf TabClicked
            lbl = New Label
            With lbl
                pic.Controls.Add(lbl)
                .Parent = pic
                .AutoSize = True
                With APPMODEL.Sessions.Item(iSes.ToString)
                    lbl.Text = .Label
                End With
                .Font = New Font("Microsoft Sans Serif", 9, FontStyle.Bold)
                .TextAlign = ContentAlignment.MiddleCenter
                .BackColor = Color.Transparent
                ' Text is set before this line, so AutoSize has fixed the width. The label sits 5
                ' pixels from the right edge and is centred vertically; for a 150-wide tab and a
                ' 40-wide label, x = 105.
                .Location = New Point(pic.Width - .Width - 5, (pic.Height - .Height) / 2)
                .ForeColor = Color.Black
                .Visible = True : .Tag = iSes.ToString
                .BringToFront()
                .Refresh()
            End With
            AddHandler lbl.Click, AddressOf TabClicked
            'Activity label
            lblA = New Label
            With lblA
                pic.Controls.Add(lblA)
                .Parent = pic
                .AutoSize = True
                .Text = ""
                .Font = New Font("Microsoft Sans Serif", 8, FontStyle.Regular)
                .TextAlign = ContentAlignment.MiddleLeft
                .BackColor = Color.Transparent
                .Location = New Point(5, 5)
                .ForeColor = Color.LightGray
                .Visible = True : .Tag = iSes.ToString
                .BringToFront()
                .Refresh()
            End With
            m_ActivityLabels.Add(iSes.ToString, lblA)
            AddHandler lblA.Click, AddressOf TabClicked
            'Files button
            ilst = New ImageList
            With ilst
                .ImageSize = New System.Drawing.Size(110, 22)
                .TransparentColor = BRAND.ilstSesFiles.TransparentColor
                .ColorDepth = BRAND.ilstSesFiles.ColorDepth

                ' The button gets six images: the session's own files image followed by five
                ' copies of image 6.
                .Images.AddRange(New System.Drawing.Image() {BRAND.ilstSesFiles.Images(iSes), _
                    BRAND.ilstSesFiles.Images(6), _
                    BRAND.ilstSesFiles.Images(6), _
                    BRAND.ilstSesFiles.Images(6), _
                    BRAND.ilstSesFiles.Images(6), _
                    BRAND.ilstSesFiles.Images(6)})
            End With
            flbl = New CmdButton.CmdButton
            With flbl
                pic.Controls.Add(flbl)
                .Parent = pic
                .ButtonImageList = ilst
                .ButtonCornerStyle = CmdButton.CmdButton.ButtonCornersRoundingStyle.Rectangle
                .ButtonIconList = BRAND.ilstButtonIcons
                .ButtonIconIndex = 92
                ' Moves the icon 2 pixels up from its default position.
                .ButtonIconLocation = New Point(.ButtonIconLocation.X, .ButtonIconLocation.Y - 2)
                .ButtonText = ""
                ' Every files button sits at y 40. CultureChanged relies on this to place the
                ' duration labels.
                .Location = New Point(lblA.Left, 40)
                .Tag = iSes.ToString
            End With
            m_FileLabels.Add(iSes.ToString, flbl)
            AddHandler flbl.ButtonMouseClick, AddressOf FilesClicked
            'Duration label
            lblD = New Label
            With lblD
                pic.Controls.Add(lblD)
                .Parent = pic
                .AutoSize = True
                ' Only a placeholder. CultureChanged positions the label and DurationChanged
                ' updates the text.
                .Text = "00:00:00"
                .Font = New Font("Microsoft Sans Serif", 8, FontStyle.Regular)
                .TextAlign = ContentAlignment.MiddleLeft
                .BackColor = Color.Transparent
                .ForeColor = Color.White
                .Visible = True : .Tag = iSes.ToString
                .BringToFront()
                .Refresh()
            End With
            m_DurationLabels.Add(iSes.ToString, lblD)
        Next

        ' Reserves room for five passive tabs and one active tab.
        pnlSesTabs.Height = 5 * BRAND.ilstSesPassiveTabs.Images(0).Height + BRAND.ilstSesActiveTabs.Images(0).Height

        ' Has no image or tag until ActiveSessionChanged. A click before then reaches TabClicked
        ' with an empty tag and is ignored.
        With picStud
            pnlSesTabs.Controls.Add(picStud)
            .Parent = pnlSesTabs
            .SizeMode = PictureBoxSizeMode.AutoSize
            .BackColor = Color.Transparent
            .Visible = True
        End With
        AddHandler picStud.Click, AddressOf TabClicked

        ' The interval is 2000 ms. The timer is only started by the first ConnectionChanged.
        tmrStartUp.Interval = 2000
        ' Must come after the loop, because it walks the lists filled there.
        CultureChanged()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Disposing the panel also disposes the tabs and their child labels and buttons, since
    ''' WinForms disposes a control's children with it.
    ''' </summary>
    Private Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ttip.Dispose()
            If lblActivityName IsNot Nothing Then lblActivityName.Dispose()
            If lblActivityDuration IsNot Nothing Then lblActivityDuration.Dispose()
            If lblLabel IsNot Nothing Then lblLabel.Dispose()
            picStud.Dispose()
            pnlSesTabs.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Shared by every tab, session label, activity label and the badge. The control's tag selects
    ''' the session, and clicking the tab that is already active does nothing.
    ''' </summary>
    Private Sub TabClicked(ByVal sender As Object, ByVal e As EventArgs)
        Dim ctrl As Control = DirectCast(sender, Control)
        If CStr(ctrl.Tag) = "" Then Exit Sub
        Dim sSes As String = CStr(ctrl.Tag)
        If Not APPMODEL.Sessions.ContainsKey(sSes) Then Exit Sub
        If Not APPMODEL.ActiveSession Is APPMODEL.Sessions.Item(sSes) Then
            If APPMODEL.StudentSelectionState <> BrandPridelio.TutorCommon.StudSelectionState.None Then APPMODEL.StudentSelectionState = BrandPridelio.TutorCommon.StudSelectionState.None

            ' Runs on the outgoing session before the switch. Its session call is ended unless an
            ' all-call is running or that session is started.
            If Not MySTM.is_all_call() AndAlso
               APPMODEL.ActiveSession.State <> GUICommon.Enums.SessionStates.Started AndAlso
               APPMODEL.ActiveSession.is_session_call() Then
                MySTM.SessionCall(APPMODEL.ActiveSession, False)
            End If
            ' The player stays muted across the reassignment and is unmuted afterwards. Muting is
            ' skipped when the outgoing session's audio source is a loopback source.
            If APPMODEL.ActiveSession.AudioSource Is Nothing OrElse Not APPMODEL.ActiveSession.AudioSource.LoopbackSource Then
                MySTM.PlayerMute(True)
            End If
            APPMODEL.ActiveSession = APPMODEL.Sessions.Item(sSes)
            APPLOG.WriteLine("Active session changed to    ID: " & APPMODEL.ActiveSession.ID.ToString & "  Label = " & APPMODEL.ActiveSession.Label)
            MySTM.PlayerMute(False)
        End If
    End Sub

    ''' <summary>
    ''' CmdButton's ButtonMouseClick passes only the sender. The handler only records which
    ''' session's files are wanted, in SessionFilesTarget.
    ''' </summary>
    Private Sub FilesClicked(ByVal sender As Object)
        Dim ctrl As Control = DirectCast(sender, Control)
        If CStr(ctrl.Tag) = "" Then Exit Sub
        Dim sSes As String = CStr(ctrl.Tag)
        If Not APPMODEL.Sessions.ContainsKey(sSes) Then Exit Sub
        APPMODEL.SessionFilesTarget = APPMODEL.Sessions.Item(sSes)
    End Sub
#End Region

#Region " Interface "
    ''' <summary>
    ''' Assigning a model hooks its events through WithEvents. Until then the panel is never enabled
    ''' or shown.
    ''' </summary>
    Public Property Model() As clsAppModel
        Get
            Return m_oModel
        End Get
        Set(ByVal Value As clsAppModel)
            m_oModel = Value
        End Set
    End Property

    ''' <summary>
    ''' Both sessions must be non-Nothing, since their IDs are read unconditionally. The old tab
    ''' returns to image 6 when it has no accepted users, or otherwise to its own passive image
    ''' indexed by its tag ("3" becomes 3 through Val).
    ''' </summary>
    Private Sub m_oModel_ActiveSessionChanged(ByVal oldSes As clsSession, ByVal newSes As clsSession) Handles m_oModel.ActiveSessionChanged
        Dim picTab As PictureBox
        If m_TabPics.ContainsKey(oldSes.ID.ToString) Then
            picTab = DirectCast(m_TabPics.Item(oldSes.ID.ToString), PictureBox)
            If oldSes.Controller.GetAcceptedUsersCount() = 0 Then
                picTab.Image = BRAND.ilstSesPassiveTabs.Images(6)
            Else
                picTab.Image = BRAND.ilstSesPassiveTabs.Images(CInt(Val(CStr(picTab.Tag))))
            End If
            m_TabPics.Item(oldSes.ID.ToString) = picTab
        End If

        If m_TabPics.ContainsKey(newSes.ID.ToString) Then
            picTab = DirectCast(m_TabPics.Item(newSes.ID.ToString), PictureBox)
            ' The badge is reparented onto the new tab, 15 pixels from its right edge, and takes
            ' the tab's tag so clicks on it route to the same session.
            picTab.Image = BRAND.ilstSesActiveTabs.Images(CInt(Val(CStr(picTab.Tag))))
            With picStud
                .Parent = picTab
                If newSes.Controller.GetAcceptedUsersCount() = 0 Then
                    .Image = BRAND.ilstTabStuds.Images(6)
                Else
                    .Image = BRAND.ilstTabStuds.Images(CInt(Val(CStr(picTab.Tag))))
                End If
                .Location = New Point(picTab.Width - .Width - 15, (picTab.Height - .Height) / 2)
                .Tag = picTab.Tag
                .BringToFront()
            End With
            ' Set before the ActivityChanged calls below, so the new session's label is styled as
            ' active and the old one as passive.
            m_iActiveSesID = newSes.ID
        End If

        ' Restacks the tabs in key order, because the active image can change one tab's height.
        ' For example, with passive height 60, active height 80 and tab "2" active, the tops are
        ' 0, 60, 120, 200, 260, 320.
        Dim y As Integer
        For Each pic As PictureBox In m_TabPics.Values
            pic.Top = y
            y = pic.Top + pic.Height
        Next

        ActivityChanged(oldSes)
        ActivityChanged(newSes)
    End Sub

    ''' <summary>
    ''' The panel's enabled state follows the connection. The first notification also starts the
    ''' startup timer; later disconnects disable the panel but never hide it.
    ''' </summary>
    Private Sub m_oModel_ConnectionChanged(ByVal bConnected As Boolean) Handles m_oModel.ConnectionChanged
        pnlSesTabs.Enabled = bConnected
        If Not aw Then
            tmrStartUp.Enabled = True
            aw = True
        End If
    End Sub

    ''' <summary>
    ''' Builds screen-style bounds from APPVIEW's position plus the panel and tab offsets. Each
    ''' Point carries a lower bound in X and an upper bound in Y for IsInRange; with APPVIEW.Left
    ''' 100, panel left 10 and a 150-wide tab at 0, X spans 110 to 260.
    ''' </summary>
    Public Sub StudentDragOver(ByVal pntMouseLocation As Point)
        For Each pic As PictureBox In m_TabPics.Values
            Dim iApLeft As Integer = APPVIEW.Left + pnlSesTabs.Left,
                iApTop As Integer = APPVIEW.Top + pnlSesTabs.Top,
                BndXL As New Point(iApLeft + pic.Left, iApLeft + pic.Left + pic.Width),
                BndYL As New Point(iApTop + pic.Top, iApTop + pic.Top + pic.Height)

            If IsInRange(pntMouseLocation.X, BndXL) And IsInRange(pntMouseLocation.Y, BndYL) Then
                ' The tab under the pointer gets a single border, and every other tab loses it.
                If pic.BorderStyle <> System.Windows.Forms.BorderStyle.FixedSingle Then pic.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Else
                If pic.BorderStyle <> System.Windows.Forms.BorderStyle.None Then pic.BorderStyle = System.Windows.Forms.BorderStyle.None
            End If
            pic.Refresh()
        Next
    End Sub

    ''' <summary>
    ''' Returns "-1" when no tab is under the point, or otherwise the hit tab's key. If several tabs
    ''' match, the last in key order wins. Every highlight border is cleared.
    ''' </summary>
    Public Sub StudentDragDrop(ByVal pntMouseLocation As Point, ByRef lSesUnderPoint As String)
        lSesUnderPoint = "-1"
        For Each pic As PictureBox In m_TabPics.Values
            Dim iApLeft As Integer = APPVIEW.Left + pnlSesTabs.Left,
                iApTop As Integer = APPVIEW.Top + pnlSesTabs.Top,
                BndXL As New Point(iApLeft + pic.Left, iApLeft + pic.Left + pic.Width),
                BndYL As New Point(iApTop + pic.Top, iApTop + pic.Top + pic.Height)

            If IsInRange(pntMouseLocation.X, BndXL) And IsInRange(pntMouseLocation.Y, BndYL) Then lSesUnderPoint = DirectCast(pic.Tag, String)
            If pic.BorderStyle <> System.Windows.Forms.BorderStyle.None Then pic.BorderStyle = System.Windows.Forms.BorderStyle.None
            pic.Refresh()
        Next
    End Sub

    ''' <summary>
    ''' Activity text is copied from each session view's activity combo box.
    ''' </summary>
    Friend Sub CultureChanged()
        For Each lblA As Label In m_ActivityLabels.Values
            If APPMODEL.Sessions.ContainsKey(lblA.Tag.ToString) Then
                Dim oSes As clsSession = APPMODEL.Sessions.Item(CStr(lblA.Tag))
                lblA.Text = oSes.View.cboxActivities.Text
                Me.ttip.SetToolTip(lblA, LOCAL.Text("SESTAB_TTIP_ACTIVITY", "Current activity of this session"))
            End If
        Next

        ' Every button is at top 40, so iLabelY ends as 47. It stays 0 only if the list is empty.
        Dim iLabelY As Integer
        For Each btnF As CmdButton.CmdButton In m_FileLabels.Values
            Dim iX As Integer = btnF.Left + btnF.Width + 5
            iLabelY = btnF.Top + 7
            btnF.ButtonText = LOCAL.Text("SESTAB_PLAYLIST", "Play list")
            btnF.ButtonToolTip = LOCAL.Text("SESTAB_TTIP_FILES", "Open session files window")
        Next

        For Each lblD As Label In m_DurationLabels.Values
            ' Right-aligns each duration label 2 pixels inside its tab at the button's text
            ' height. For a 150-wide tab and a 50-wide label, x = 98.
            lblD.Location = New Point(lblD.Parent.Width - lblD.Width - 2, iLabelY)
            Me.ttip.SetToolTip(lblD, LOCAL.Text("SESTAB_TTIP_DURATION", "Elapsed time of started activity"))
        Next
    End Sub

    ''' <summary>
    ''' For the active session only the badge image changes; for any other session its tab image
    ''' changes. Zero accepted users selects image 6, otherwise the image is indexed by the
    ''' session's ID.
    ''' </summary>
    Friend Sub StudentCountChanged(ByVal oSes As clsSession)
        Dim picTab As PictureBox
        Dim iC As Integer = oSes.Controller.GetAcceptedUsersCount

        If m_iActiveSesID = oSes.ID Then
            If iC = 0 Then
                picStud.Image = BRAND.ilstTabStuds.Images(6)
            Else
                picStud.Image = BRAND.ilstTabStuds.Images(oSes.ID)
            End If
        Else
            If m_TabPics.ContainsKey(oSes.ID.ToString) Then
                picTab = DirectCast(m_TabPics.Item(oSes.ID.ToString), PictureBox)
                If iC = 0 Then
                    picTab.Image = BRAND.ilstSesPassiveTabs.Images(6)
                Else
                    picTab.Image = BRAND.ilstSesPassiveTabs.Images(oSes.ID)
                End If
            End If
        End If
    End Sub

    Friend Sub ActivityChanged(ByVal oSes As clsSession)
        ' A non-generic SortedList returns Nothing for an unknown key, and the ContainsKey test
        ' then skips every use of it.
        Dim lbl As Label = DirectCast(m_ActivityLabels.Item(oSes.ID.ToString), Label)

        If m_ActivityLabels.ContainsKey(oSes.ID.ToString) Then
            lbl.Text = oSes.Activity.Name
            ' The active session's label is always shown in bold black. Other sessions show grey
            ' regular text, and only while their session is Started.
            If m_iActiveSesID = oSes.ID Then
                lbl.ForeColor = Color.Black
                lbl.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
                lbl.Visible = True
            Else
                lbl.ForeColor = Color.LightGray
                lbl.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Regular)
                If oSes.State = GUICommon.Enums.SessionStates.Started Then
                    lbl.Visible = True
                Else
                    lbl.Visible = False
                End If
            End If
        End If
    End Sub

    Friend Sub DurationChanged(ByVal duration As TimeSpan, ByVal oSes As clsSession)
        If m_DurationLabels.ContainsKey(oSes.ID.ToString) Then
            ' "hh" is the hours component, not total hours, so 1 day 2:03:04 shows "02:03:04". The
            ' colons must be escaped in TimeSpan custom formats.
            DirectCast(m_DurationLabels.Item(oSes.ID.ToString), Label).Text = duration.ToString("hh\:mm\:ss")
        End If
    End Sub

    Friend Sub ModuleInfoChanged()
        ' Either every tab is enabled, or only the tab whose index equals SingleSessionID.
        For i As Integer = 0 To 5
            Dim pic As PictureBox = DirectCast(m_TabPics.GetByIndex(i), PictureBox)
            If APPMODEL.AllSessionsEnabled Then
                pic.Enabled = True
            Else
                pic.Enabled = (APPMODEL.SingleSessionID = i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' While the active session is paused by a call, the other tabs stay enabled only if it is the
    ''' activity source. The active tab itself is always enabled.
    ''' </summary>
    Friend Sub SessionActivitySourceChanged()
        Dim bAllow As Boolean = True
        If APPMODEL.ActiveSession.is_PausedByCall Then
            bAllow = APPMODEL.ActiveSession.is_activity_source()
        End If

        For i As Integer = 0 To 5
            Dim pic As PictureBox = DirectCast(m_TabPics.GetByIndex(i), PictureBox)
            If i = Convert.ToInt32(APPMODEL.ActiveSession.ID) Then
                pic.Enabled = True
            Else
                pic.Enabled = bAllow
            End If
        Next
    End Sub
#End Region

#Region " Timer(s) "
    ''' <summary>
    ''' One-shot: it turns itself off first, repaints each files button by the keys "0" to "5", then
    ''' reveals the panel.
    ''' </summary>
    Private Sub tmrStartUp_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrStartUp.Tick
        tmrStartUp.Enabled = False
        For i As Integer = 0 To m_FileLabels.Count - 1
            DirectCast(m_FileLabels.Item(i.ToString), CmdButton.CmdButton).ButtonRefresh()
        Next
        pnlSesTabs.Visible = True
    End Sub
#End Region

End Class
