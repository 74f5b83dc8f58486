''' <summary>
''' The main window's status line, layout, notifications and texts.
''' </summary>
Partial Public Class frmAppView

    ''' <summary>Height kept below the classroom for the classroom controls' two rows.</summary>
    Private Const CLASSROOM_CONTROLS_HEIGHT As Integer = 112

    Public Property Model As clsAppModel
        Get
            Return m_oModel
        End Get
        Set(ByVal value As clsAppModel)
            m_oModel = value
        End Set
    End Property

    ''' <summary>The session tabs on the left; Nothing until they are built.</summary>
    Friend Property SesTabView As clsSesTabsView
        Get
            Return m_oSesTabsView
        End Get
        Set(ByVal value As clsSesTabsView)
            m_oSesTabsView = value
        End Set
    End Property

#Region " Student name menu "
    Friend ReadOnly Property APPMENU_STUD_NAME_WSID As MenuItem
        Get
            Return mnuPCName
        End Get
    End Property

    Friend ReadOnly Property APPMENU_STUD_NAME_WS_USERNAME As MenuItem
        Get
            Return mnuUserName
        End Get
    End Property

    ''' <summary>PC names are numbered by the sound device where one PC seats several.</summary>
    Friend ReadOnly Property APPMENU_STUD_NAME_SOUNDDEVICE As MenuItem
        Get
            Return mnuPCName
        End Get
    End Property

    Friend ReadOnly Property APPMENU_STUD_NAME_LDAP As MenuItem
        Get
            Return mnuLDAPUserName
        End Get
    End Property

    Friend ReadOnly Property APPMENU_STUD_NAME_IPADDRESS As MenuItem
        Get
            Return mnuIPAddress
        End Get
    End Property

    Friend ReadOnly Property APPMENU_STUD_NAME_RESTORE As MenuItem
        Get
            Return mnuReadFromClassfile
        End Get
    End Property
#End Region

#Region " Status line "
    ''' <summary>
    ''' Shows sText on the status line; with bReady the line returns to "Ready" after a while.
    ''' </summary>
    Friend Sub AppStatusWrite(ByVal sText As String, Optional ByVal bReady As Boolean = False)
        AppStatusWriteColored(sText, BRAND.APPTEXT_COLOR, bReady)
    End Sub

    Friend Sub AppStatusWriteRed(ByVal sText As String, ByVal bReady As Boolean)
        AppStatusWriteColored(sText, Color.Red, bReady)
    End Sub

    Private Sub AppStatusWriteColored(ByVal sText As String, ByVal oColor As Color, ByVal bReady As Boolean)
        tmrAppStatus.Enabled = False
        lblAppStatus.ForeColor = oColor
        lblAppStatus.Text = sText
        lblAppStatus.Refresh()
        tmrAppStatus.Enabled = bReady
    End Sub

    Friend Sub AlertAboutException(ByVal bShow As Boolean)
        lblException.Visible = bShow
    End Sub
#End Region

#Region " Layout "
    Friend ReadOnly Property AppMaxSize As Size
        Get
            Return Screen.FromControl(Me).WorkingArea.Size
        End Get
    End Property

    Friend ReadOnly Property AppMinSize As Size
        Get
            Return New Size(1000, 700)
        End Get
    End Property

    ''' <summary>
    ''' Sizes the window for eState (the model's size and place when normal), then lays out the
    ''' title bar, the session column, the bottom bar and the classroom between them.
    ''' </summary>
    Friend Sub AppResize(ByVal eState As FormWindowState, ByVal bLayoutOnly As Boolean)
        If Not bLayoutOnly Then
            If eState = FormWindowState.Maximized Then
                Bounds = Screen.FromControl(Me).WorkingArea
            Else
                Size = Model.Size
                Location = Model.Location
            End If
            Model.WinState = eState
        End If
        Dim iWidth As Integer = ClientSize.Width
        Dim iHeight As Integer = ClientSize.Height
        picTitleStretch.Width = iWidth
        ' The buttons keep the designer's place in the title bar (their anchor would move them
        ' down as the window grows).
        picAppClose.Location = New Point(iWidth - picAppClose.Width - 8, 12)
        picAppMaximize.Location = New Point(picAppClose.Left - picAppMaximize.Width - 4, 12)
        picAppMinimize.Location = New Point(picAppMaximize.Left - picAppMinimize.Width - 4, 12)
        picBottom.SetBounds(0, iHeight - picBottom.Height, iWidth, picBottom.Height)
        picResizeRight.SetBounds(iWidth - picResizeRight.Width, picTitleStretch.Bottom, picResizeRight.Width, picBottom.Top - picTitleStretch.Bottom)
        lblAppStatus.Top = picBottom.Top - lblAppStatus.Height
        lnkCorridor.Top = lblAppStatus.Top
        lblClassInfo.Top = lblAppStatus.Top
        lblException.Top = lblAppStatus.Top
        picLeft.Height = lblAppStatus.Top - picLeft.Top
        Model.ClassRoomBorders = New clsRectangleArea With {.Left = picLeft.Right + 4, .Top = picLeft.Top, .Right = iWidth - 4, .Bottom = lblAppStatus.Top - CLASSROOM_CONTROLS_HEIGHT}
        AppResizeClassroomPanels(False)
    End Sub

    ''' <summary>
    ''' The classroom panel reaches the lowest student icon (it grows when bGrow); the scroll bar
    ''' shows when it is taller than its frame.
    ''' </summary>
    Friend Sub AppResizeClassroomPanels(ByVal bGrow As Boolean)
        If Model Is Nothing Then Return ' the designer sizes the panels before the view has its model
        Dim iNeeded As Integer = pnlClassroomBG.Height
        If Model.Controller IsNot Nothing Then iNeeded = Math.Max(iNeeded, Model.Controller.GetBottomMostStudLocation().Y + 100)
        If bGrow OrElse iNeeded <> pnlClassroom.Height Then
            vscrollClassroom.SetBounds(pnlClassroomBG.Width - vscrollClassroom.Width, 0, vscrollClassroom.Width, pnlClassroomBG.Height)
            vscrollClassroom.Visible = iNeeded > pnlClassroomBG.Height
            vscrollClassroom.Maximum = Math.Max(0, iNeeded - pnlClassroomBG.Height) + vscrollClassroom.LargeChange
            pnlClassroom.SetBounds(0, -vscrollClassroom.Value, pnlClassroomBG.Width - CInt(IIf(vscrollClassroom.Visible, vscrollClassroom.Width, 0)), iNeeded)
        End If
    End Sub

    Private Sub MainMenu_SetHilight(ByVal lblMenu As Label)
        lblMenu.BackColor = BRAND.CurrentBrand.BackGroundColor
    End Sub

    Private Sub MainMenu_RemoveHilight(ByVal lblMenu As Label)
        lblMenu.BackColor = Color.Transparent
    End Sub
#End Region

#Region " Notifications "
    ''' <summary>Notifications show one at a time as balloon tips of the tray icon.</summary>
    Friend Sub AddToNotifyList(ByVal sText As String)
        SyncLock m_listNotifications
            If m_listNotifications.Contains(sText) Then Return
            m_listNotifications.Add(sText)
            If m_listNotifications.Count = 1 Then ShowBalloonTip(sText, 30000)
        End SyncLock
    End Sub

    ''' <summary>The licence server holds a licence bound to no user account.</summary>
    Friend Sub AddServerUnboundNotify()
        Dim sServer As String = MySTM.ServerAddress
        If sServer.Equals(Environment.MachineName, StringComparison.OrdinalIgnoreCase) OrElse sServer.Equals("localhost", StringComparison.OrdinalIgnoreCase) OrElse sServer.StartsWith("127.") Then
            AddToNotifyList(m_strBindBalloonTipText_ServerLocal)
        Else
            AddToNotifyList(m_strBindBalloonTipText_ServerRemote)
        End If
    End Sub

    Private Sub ShowBalloonTip(ByVal sText As String, ByVal iTimeout As Integer)
        NotifyIconBind.BalloonTipText = sText
        NotifyIconBind.Visible = True
        NotifyIconBind.ShowBalloonTip(iTimeout)
    End Sub
#End Region

    ''' <summary>The basic licence was granted: the product's texts and the status follow.</summary>
    Friend Sub BasicModuleValidated()
        Model.Controller.UpdateSplashScreenLicInfo()
        lblVersionInfo.Text = Model.VersionText_Long
        AppStatusWrite(LOCAL.Text("INIT_READY", "Ready"), True)
    End Sub

    ''' <summary>The state manager did not start in time: the tutor is told and the program ends.</summary>
    Private Sub ShowSTMInitFailedDialogAndExit()
        MessageBox.Show(LOCAL.Text("APP_DLG_STM_INIT_FAILED", "Communication platform could not be initialized.") & " " & LOCAL.Text("CONNECTION_CANNOT_CONT", "Cannot continue."), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
        Model.Controller.ExitApplication(False)
    End Sub

    Friend Sub CultureChanged()
        lblMainMenuFile.Text = LOCAL.Text("APP_MNU_FILE", "File")
        lblMainMenuTools.Text = LOCAL.Text("APP_MNU_TOOLS", "Tools")
        lblMainMenuHelp.Text = LOCAL.Text("APP_MNU_HELP", "Help")
        lnkCorridor.Text = LOCAL.Text("APP_LNK_CORRIDOR", "Corridor")
        mnuLDAPUserName.Text = LOCAL.Text("APP_MNU_LDAPUSERNAME", "LDAP user name")
        m_strBindBalloonTipText_ServerLocal = LOCAL.Text("ACTIVATIONTOOL_TOOLTIP_BIND_LOCAL", "The server license is not bound to a user account. Please, bind it by clicking here.")
        m_strBindBalloonTipText_ServerRemote = LOCAL.Text("ACTIVATIONTOOL_TOOLTIP_BIND_REMOTE", "The server license is not bound to a user account. Please, bind it at the server.")
        ToolTip1.SetToolTip(lnkCorridor, LOCAL.Text("APP_TTIP_CORRIDOR", "Students waiting in the corridor"))
    End Sub

    ''' <summary>Releases what the window built itself.</summary>
    Private Sub DisposeOwnObjects()
        If m_oSesTabsView IsNot Nothing Then m_oSesTabsView.Dispose()
        NotifyIconBind.Visible = False
    End Sub

End Class
