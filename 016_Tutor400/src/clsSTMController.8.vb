' Shows the license dialogs used at startup and sends commands through the STM state manager to
' the whole classroom, one session or one user: input and screen locking, marker start and stop,
' request messages and chat. Public overloads for users, sessions and the classroom check their
' targets, log the request and pass the STM object as Object to a private overload. That overload
' builds STM property bags or sends the object, using Classroom as the context. The bOK field
' these methods share holds the result of the latest send. STM event handlers may be called off
' the UI thread, so they re-post themselves through APPVIEW.BeginInvoke before they touch forms or
' user objects. License dialogs stop tmrLicenseTimeOut first, and before exiting they dispose
' MySTM and then ask the controller to exit.
#Region " Imports "

Imports System.Threading
Imports BrandPridelio.TutorCommon
Imports GUIMessages
Imports ContentWindow2
Imports GUIStrings
Imports Tutor400.ModDeclares
Imports Pridelio.Utils.ModStr
Imports Logger

#End Region

Partial Public Class clsSTMController
    Implements IDisposable

#Region " Declarations "

#End Region

#Region " Methods and Event Handlers "

#Region " STM Start 'Startup' sequence "

#End Region

#Region " License handling "

    ''' <summary>
    ''' Shows the not-activated dialog as a single-button notice: the second button is hidden, the
    ''' activate button is relabeled OK, and the text says to activate on the server computer by
    ''' expireDate. Only an Abort result shuts the application down. Any other result returns, and
    ''' startup goes on. The timeout timer is stopped first so it cannot fire while this modal
    ''' dialog is open. The form is cached in fLicNotAct and reused on later calls.
    ''' </summary>
    Private Sub ShowLicenseActivationMessage(ByVal expireDate As String)
        APPLOG.WriteLine("Viewing license missing message")
        tmrLicenseTimeOut.Enabled = False
        If fLicNotAct Is Nothing Then
            fLicNotAct = New frmLicenseNotActivated()
        End If

        With fLicNotAct
            .Text = BRAND.THISAPPLICATION_NAME
            .lblInfo.Text = LOCAL.Text("APP_DLG_LICENSE_NOT_ACT", "Your Pridelio Study software license has not been activated with a Study token.") & " " &
                LOCAL.Text("APP_DLG_LICENSE_NOT_ACT_2", "You may use Study software without an active license for two weeks from the date of installation.") & " " &
                LOCAL.Text("APP_DLG_LICENSE_NOT_ACT_3", "Please activate your software license on the Study Server computer with a Study token by") & " " &
                expireDate & "."
            .lblTitle.Text = LOCAL.Text("APP_DLG_LICENSE_NOT_ACTIVATED_TITLE", "License has not been activated")
            .btnActivate.Text = LOCAL.Text("TEXT_OK", "OK")
            .btnUseWithoutLicense.Visible = False

            ' ShowDialog blocks until the form closes; which button yields which DialogResult is
            ' decided inside frmLicenseNotActivated.
            Dim res = .ShowDialog()

            If res = Windows.Forms.DialogResult.Abort Then
                MySTM.Dispose()
                APPMODEL.Controller.ExitApplication(False)
            End If
        End With
    End Sub

    ''' <summary>
    ''' A two-choice version of the not-activated dialog. Abort exits at once. Cancel is treated as
    ''' the request to activate: it tries to start the license manager elevated, and the application
    ''' then exits whether or not that worked. Any other result returns, and the application keeps
    ''' running without an active license.
    ''' </summary>
    Private Sub ShowLicenseNotActivatedMessage(ByVal expireDate As String)
        APPLOG.WriteLine("Viewing license missing message")
        tmrLicenseTimeOut.Enabled = False
        If fLicNotAct Is Nothing Then
            fLicNotAct = New frmLicenseNotActivated()
        End If

        Dim res As DialogResult
        Dim vista As New VistaSecurity()
        ' The elevation shield goes on the activate button because that path starts the license
        ' manager with StartProcessAsAdministrator below.
        vista.AddShieldToButton(fLicNotAct.btnActivate)

        With fLicNotAct
            .Text = BRAND.THISAPPLICATION_NAME
            .lblInfo.Text = LOCAL.Text("APP_DLG_LICENSE_NOT_ACT", "Your Pridelio Study software license has not been activated with a Study token.") & " " &
                LOCAL.Text("APP_DLG_LICENSE_NOT_ACT_2", "You may use Study software without an active license for two weeks from the date of installation.") & " " &
                LOCAL.Text("APP_DLG_LICENSE_NOT_ACT_4", "Please activate your software license with a Study token by") & " " &
                expireDate & "."
            .lblTitle.Text = LOCAL.Text("APP_DLG_LICENSE_NOT_ACTIVATED_TITLE", "License has not been activated")
            .btnActivate.Text = LOCAL.Text("APP_DLG_LICENSE_BTN_ACTIVATE", "Activate license")
            .btnUseWithoutLicense.Text = LOCAL.Text("APP_DLG_LICENSE_BTN_USE_WITHOUT", "Use Study without license")

            res = .ShowDialog()

            If res = Windows.Forms.DialogResult.Abort Then
                MySTM.Dispose()
                APPMODEL.Controller.ExitApplication(False)
                Exit Sub
            ElseIf res = Windows.Forms.DialogResult.Cancel Then
                Dim licenseManagerAppPath As String = CMCCommon.CMCCommonDefs.GetLicenseManagerAppPath()

                ' The path must be non-null and the file must exist on disk; otherwise the user
                ' gets an error box asking to install the license manager, and the exit below
                ' still follows.
                If Not licenseManagerAppPath Is Nothing And System.IO.File.Exists(licenseManagerAppPath) Then
                    Dim licfile As New IO.FileInfo(licenseManagerAppPath)
                    ' The manager is started with no arguments, and its own folder is the working
                    ' directory.
                    vista.StartProcessAsAdministrator(licfile.FullName, "", licfile.DirectoryName)
                Else
                    MessageBox.Show(APPVIEW, LOCAL.Text("LicManagerMissingText", "Please, install License Manager for activating a token."), _
                    LOCAL.Text("LicManagerMissingCaption", "License Manager missing"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

                ' Exiting after the launch attempt means activation takes place outside this
                ' process; both outcomes of the check above reach this point.
                MySTM.Dispose()
                APPMODEL.Controller.ExitApplication(False)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Shown when no license could be obtained for this instance. OK asks again through
    ''' RequestBasicLicense, which can bring this dialog back using the cached fLicErr. Ignore drops
    ''' the cached form so the next failure builds a new one. Any other result, including closing
    ''' the window, disposes STM and exits.
    ''' </summary>
    Private Sub ShowLicenseFailedMessage()
        APPLOG.WriteLine("Viewing license failed message")
        tmrLicenseTimeOut.Enabled = False
        If fLicErr Is Nothing Then fLicErr = New frmLicenseErrrorDialog()

        With fLicErr
            .Text = BRAND.THISAPPLICATION_NAME
            .lblInfoText.Text = LOCAL.Text("APP_DLG_LICENSE_ERR_NO_LIC", "Could not get license for this instance of Tutor.") & " " &
                LOCAL.Text("APP_DLG_LICENSE_ERR_10", "All Tutor licenses may be currently in use or there may not be any Tutor licenses added to the database.")
            .lblLicIDText.Text = LOCAL.Text("APP_DLG_LICENSE_REQUESTED_ID", "Requested license ID:")
            .lblTitle.Text = LOCAL.Text("APP_DLG_LICENSE_TITLE", "License not available")
            .lblLicText.Text = LOCAL.Text("APP_DLG_LICENSE_REQUESTED", "Requested license:")
            ' The all-available product ID has no single ID to show, so both ID labels are hidden.
            ' Otherwise the requested-license text and the product ID are shown.
            If APPMODEL.License.ProductID = PridelioLicenseCommon.ELicProductId.AllAvailableProductId Then
                .lblLic.Text = LOCAL.Text("APP_DLG_LICENSE_ALLAVAILABLE", "All available")
                .lblLicID.Visible = False
                .lblLicIDText.Visible = False
            Else
                .lblLic.Text = m_sRequestedBasicLicenseText
                .lblLicID.Text = APPMODEL.License.ProductID
            End If
            .btnExit.Text = LOCAL.Text("APP_DLG_LICENSE_BTN_EXIT", "Exit")
            .btnOpenLicMan.Text = LOCAL.Text("APP_DLG_LICENSE_BTN_OPEN_LICMAN", "Open License Manager")
            ' The open-manager button gets localized text but stays hidden in this dialog.
            .btnOpenLicMan.Visible = False
            .btnRequestLic.Text = LOCAL.Text("APP_DLG_LICENSE_BTN_QUERYNOW", "Query license now")
            .ToolTip1.SetToolTip(.btnExit, LOCAL.Text("APP_DLG_LICENSE_TTIP_EXIT", "Exits application"))
            .ToolTip1.SetToolTip(.btnRequestLic, LOCAL.Text("APP_DLG_LICENSE_TTIP_QUERY", "Makes new request for license for this instance of Tutor"))
            Select Case .ShowDialog()
                Case Windows.Forms.DialogResult.OK
                    RequestBasicLicense()
                Case Windows.Forms.DialogResult.Ignore
                    fLicErr = Nothing
                Case Else
                    MySTM.Dispose()
                    APPMODEL.Controller.ExitApplication(False)
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Chooses between a forced expiry warning and an optional information box. For a non-trial
    ''' license expiring in 9 days, today plus 14 is on or after expdate and today is not after it,
    ''' so the warning always shows. At 20 days out, or once expdate has passed, the else branch
    ''' runs instead. Trial licenses always take the else branch.
    ''' </summary>
    Private Sub ShowTimeLimitedLicenseMessage(ByVal expdate As Date, ByVal trial As Boolean)
        Dim dlg As New frmMessageBox()
        If (Not trial And Date.Today.AddDays(14) >= expdate And Date.Today <= expdate) Then
            'License about to expire. Notify always.
            With dlg
                .Text = BRAND.THISAPPLICATION_NAME
                .lblTitle.Text = LOCAL.Text("APP_DLG_TIMELIMIT_TITLE_2WEEKS", "Expiring license")
                .lblInfo.Text = LOCAL.Text("APP_DLG_TIMELIMIT_INFO_2WEEKS", "Your Pridelio Study software license is about to expire. If you wish to continue using Pridelio Study after the expiration date, please contact your local Pridelio representative for a new license.") &
                    vbCrLf & vbCrLf &
                    LOCAL.Text("APP_DLG_TIMELIMIT_EXPDATE_2WEEKS", "Expiration date:") & " " & expdate
                ' The suppress checkbox is hidden so the expiry warning cannot be turned off.
                .chkDontAsk.Visible = False
                .btnOK.Text = LOCAL.Text("APP_DLG_BTN_OK", "OK")
                .ShowDialog()
            End With
        Else
            ' A per-user registry setting controls the optional box; it stays True until the user
            ' turns it off below.
            If (RegCURRENTUSER.ShowLicenseLimited) Then
                With dlg
                    .Text = BRAND.THISAPPLICATION_NAME
                    If trial Then
                        .lblTitle.Text = LOCAL.Text("APP_DLG_TIMELIMIT_TRIAL_TITLE", "Trial License information")
                        .lblInfo.Text = LOCAL.Text("APP_DLG_TIMELIMIT_TRIAL_INFO", "Current Trial license will be void after expiration date.") & vbCrLf & vbCrLf &
                            LOCAL.Text("APP_DLG_TIMELIMIT_TRIAL_INFO2", "Please, activate a valid Study token to keep Study classroom functional.") & vbCrLf &
                            vbCrLf & LOCAL.Text("APP_DLG_TIMELIMIT_EXPDATE", "Expiration date:") & " " & expdate
                    Else
                        .lblTitle.Text = LOCAL.Text("APP_DLG_TIMELIMIT_TITLE", "License information")
                        .lblInfo.Text = LOCAL.Text("APP_DLG_TIMELIMIT_INFO", "Current license is a time limited version and will be void after expiration date.") &
                            vbCrLf & vbCrLf &
                            LOCAL.Text("APP_DLG_TIMELIMIT_EXPDATE", "Expiration date:") & " " &
                            expdate
                    End If

                    .chkDontAsk.Text = LOCAL.Text("APP_DLG_TIMELIMIT_DONTASK", "Don't show this at next startup")
                    .btnOK.Text = LOCAL.Text("APP_DLG_BTN_OK", "OK")
                    ' Only an Abort result clears the per-user flag. Any other result leaves it
                    ' set, so the box appears again at the next startup.
                    Select Case .ShowDialog()
                        Case Windows.Forms.DialogResult.Abort
                            RegCURRENTUSER.ShowLicenseLimited = False
                    End Select
                End With
            End If
        End If
    End Sub

#End Region

#Region " Send LockPC to stations "

    ''' <summary>
    ''' Returns False when the user or its STM user object is missing. Otherwise it logs and
    ''' forwards the STM user object as Object, so one private implementation serves users, sessions
    ''' and the classroom.
    ''' </summary>
    Public Function LockPC(ByVal oUser As clsUser, ByVal screen As Boolean, ByVal mouse As Boolean, ByVal keyboard As Boolean, ByVal voiceinsert As Boolean) As Boolean
        If oUser Is Nothing Then Return False
        If oUser.STMUser Is Nothing Then Return False
        APPLOG.WriteLine("<- LockPC user               ID: " & oUser.ID.ToString & _
                         "  Screen: " & screen.ToString.ToUpperInvariant & _
                         "  Mouse: " & mouse.ToString.ToUpperInvariant & _
                         "  Keyboard: " & keyboard.ToString.ToUpperInvariant)
        Return LockPC(CObj(oUser.STMUser), screen, mouse, keyboard, voiceinsert)
    End Function

    ''' <summary>
    ''' The session variant: it targets the session's STM object, and the state is inherited by that
    ''' session's workstations through the property bag flags below.
    ''' </summary>
    Public Function LockPC(ByVal oSes As clsSession, ByVal screen As Boolean, ByVal mouse As Boolean, ByVal keyboard As Boolean, ByVal voiceinsert As Boolean) As Boolean
        If oSes Is Nothing Then Return False
        If oSes.STMSession Is Nothing Then Return False
        APPLOG.WriteLine("<- LockPC session            ID: " & oSes.ID.ToString & _
                         "  Screen: " & screen.ToString.ToUpperInvariant & _
                         "  Mouse: " & mouse.ToString.ToUpperInvariant & _
                         "  Keyboard: " & keyboard.ToString.ToUpperInvariant)
        Return LockPC(CObj(oSes.STMSession), screen, mouse, keyboard, voiceinsert)
    End Function

    ''' <summary>
    ''' Locks or unlocks every station by using Classroom itself as the destination; it returns
    ''' False before any STM call if no classroom exists.
    ''' </summary>
    Public Function LockPC(ByVal screen As Boolean, ByVal mouse As Boolean, ByVal keyboard As Boolean, ByVal voiceinsert As Boolean) As Boolean
        If Classroom Is Nothing Then Return False
        APPLOG.WriteLine("<- LockPC all                Screen: " & screen.ToString.ToUpperInvariant & _
                         "  Mouse: " & mouse.ToString.ToUpperInvariant & _
                         "  Keyboard: " & keyboard.ToString.ToUpperInvariant)
        Return LockPC(CObj(Classroom), screen, mouse, keyboard, voiceinsert)
    End Function

    ''' <summary>
    ''' Core of locking. In Multipoint connection mode nothing is sent, and True is returned.
    ''' Otherwise the tablet input service is switched only when keyboard and mouse agree, the four
    ''' lock flags are set at machine level, and device locks from DriverDisableList.dat are set or
    ''' removed according to the mouse flag. The result is the AND of the lock-flag SetState and the
    ''' device-lock step.
    ''' </summary>
    Private Function LockPC(ByVal oDest As Object, ByVal screen As Boolean, ByVal mouse As Boolean, ByVal keyboard As Boolean, ByVal voiceinsert As Boolean) As Boolean

        If APPMODEL.ConnectionMode = ConnectionType.ctMultipoint Then
            APPLOG.WriteLine("------- LockPC functionality DISCARDED because ConnectionMode = Multipoint ")
            Return True
        End If

        Dim sd As STM.Objects.IItem
        Dim oPB As New STM.Objects.PropertyBag

        ' This implicit narrowing needs Option Strict Off; callers pass only STM user, session or
        ' classroom objects, which are assigned to IItem here.
        sd = oDest

        ' To unlock, any stored Stop command for the service is removed first, then a Start
        ' command for TABLETINPUT_SERVICENAME is set. Doing it in this order stops opposite
        ' commands from both staying in the state. With mouse and keyboard disagreeing, neither
        ' branch runs and the service state is left as it was.
        If keyboard = False And mouse = False Then 'Both set to unlocked
            oPB.SetProperty(STM.Names.Workstation.ServiceControl._Path + "/Stop", Nothing)
            oPB.SessionsInherit = True
            oPB.Inherit = True
            m_STM.CommonOperations.RemoveState(Classroom, sd, oPB)

            oPB = New STM.Objects.PropertyBag
            oPB.SetProperty(STM.Names.Workstation.ServiceControl._Path + "/Start", TABLETINPUT_SERVICENAME)
            oPB.SessionsInherit = True
            oPB.Inherit = True
            m_STM.CommonOperations.SetState(Classroom, sd, oPB)
        End If
        ' This mirrors the unlock case: any earlier Start entry is removed, then Stop is set for
        ' the tablet input service.
        If keyboard = True And mouse = True Then 'Both set to locked
            oPB = New STM.Objects.PropertyBag
            oPB.SetProperty(STM.Names.Workstation.ServiceControl._Path + "/Start", Nothing) ' clear possible ...Start legacy stating
            oPB.SessionsInherit = True
            oPB.Inherit = True
            m_STM.CommonOperations.RemoveState(Classroom, sd, oPB)

            oPB = New STM.Objects.PropertyBag
            oPB.SetProperty(STM.Names.Workstation.ServiceControl._Path + "/Stop", TABLETINPUT_SERVICENAME)
            oPB.SessionsInherit = True
            oPB.Inherit = True
            m_STM.CommonOperations.SetState(Classroom, sd, oPB)
        End If

        ' A fresh bag keeps the service-control properties out of the lock-flag state. All four
        ' flags are always written together, so a call replaces the whole lock set for the
        ' destination.
        oPB = New STM.Objects.PropertyBag

        oPB.SetProperty(STM.Names.Workstation.LockScreen._Path, screen)
        oPB.SetProperty(STM.Names.Workstation.LockKeyboard._Path, keyboard)
        oPB.SetProperty(STM.Names.Workstation.LockMouse._Path, mouse)
        oPB.SetProperty(STM.Names.Workstation.LockVoiceInsert._Path, voiceinsert)
        oPB.SessionsInherit = True
        oPB.Inherit = True
        oPB.MachineLevel = True
        bOK = m_STM.CommonOperations.SetState(Classroom, sd, oPB)

        ' A feature for disabling all other input devices while the tablet keyboard and mouse emulator 
        ' are in use. This feature can be activated from DriverDisableList.dat -file. When the file exists 
        ' and contains at least one valid line it is read and the STM states are activated. The driver 
        ' names to be disabled in DriverDisableList.dat can be found from Device Manager
        ' (Devices and Printers -> Select/Double click specific device ->
        '  On the Hardware tab, click Properties. The Device Instance Path -value shows the proper device
        '  instance path you should place in the DriverDisableList.dat)

        Dim driverLockOpb = New STM.Objects.PropertyBag With {.SessionsInherit = True, .Inherit = True, .MachineLevel = True}

        ' Each line that is not a comment must be two parts separated by one space: the first part
        ' becomes the property value, and the second part is appended to the LockDevice path. For
        ' example, the line "A B" sets LockDevice/B to A. A missing or unreadable file is only
        ' logged, and the bag is then applied with whatever it held.
        Try
            Using sr As New System.IO.StreamReader("DriverDisableList.dat")
                While (sr.EndOfStream = False)
                    ' The relative file name resolves against the process's current directory. A
                    ' line with two spaces in a row splits into three parts and is skipped.
                    Dim line As String = sr.ReadLine.Trim
                    If line.Trim.StartsWith("//") Then
                        Continue While
                    End If
                    Dim s As String() = line.Split(" "c)
                    If s.Length = 2 AndAlso Not (s(0) = "" Or s(1) = "") Then
                        driverLockOpb.SetProperty(STM.Names.Concat(STM.Names.Workstation.LockDevice._Path, s(1)), s(0))
                    End If
                End While
            End Using
        Catch ex As Exception
            APPLOG.WriteLine("Driver disable/enable list read exception: " & ex.ToString)
        End Try

        ' The set or remove below runs even when the bag is empty, for instance when the file is
        ' missing or has no valid lines.
        If mouse Then
            ' The driver lock follows only the mouse flag, not the keyboard flag. The value
            ' returned is True only if both this driver step and the SetState for screen,
            ' keyboard, mouse and voice insert above succeeded.
            bOK = MySTM.Statemanager.CommonOperations.SetState(Classroom, oDest, driverLockOpb) And bOK
        Else
            bOK = MySTM.Statemanager.CommonOperations.RemoveState(Classroom, oDest, driverLockOpb) And bOK
        End If

        Return bOK
    End Function

#End Region

#Region " STM ask if all OK on disconnection check "

    ''' <summary>
    ''' Clears every lock for one user. Through the private LockPC, this also sets the tablet input
    ''' service's Start state and removes the device locks.
    ''' </summary>
    Private Sub RemoveLockings(ByVal oUser As clsUser)
        LockPC(oUser, False, False, False, False)
    End Sub

    ''' <summary>
    ''' Only users marked Accepted are unlocked; other entries in the session are skipped.
    ''' </summary>
    Private Sub RemoveLockings(ByVal oSes As clsSession)
        For Each oUser As clsUser In oSes.Users.Values
            If oUser.Accepted Then RemoveLockings(oUser)
        Next
    End Sub

    ''' <summary>
    ''' Walks every session known to the application model and unlocks its accepted users one by
    ''' one, not with a single classroom-wide call.
    ''' </summary>
    Private Sub RemoveLockings()
        For Each oSes As clsSession In APPMODEL.Sessions.Values
            RemoveLockings(oSes)
        Next
    End Sub

#End Region

#Region " STM sends 'IsThereSomeoneHere' question to all users "

#End Region

#Region " On disconnetion (And transition, reconnection ) restore user STM locking and marker settings "

    ''' <summary>
    ''' Reapplies the session's stored lock flags to one user, for example after a reconnect. CBool
    ''' of a missing property (Nothing) gives False, so an unset flag restores as unlocked. Users
    ''' without an STM user object are skipped.
    ''' </summary>
    Private Sub RestoreUserLockings(ByVal oUser As clsUser)
        If oUser IsNot Nothing AndAlso oUser.STMUser IsNot Nothing Then
            Dim bVoiceInsert As Boolean = CBool(oUser.Session.GetSTMProperty(STM.Names.Workstation.LockVoiceInsert._Path))
            Dim bScreen As Boolean = CBool(oUser.Session.GetSTMProperty(STM.Names.Workstation.LockScreen._Path))
            Dim bKeyboard As Boolean = CBool(oUser.Session.GetSTMProperty(STM.Names.Workstation.LockKeyboard._Path))
            Dim bMouse As Boolean = CBool(oUser.Session.GetSTMProperty(STM.Names.Workstation.LockMouse._Path))
            Dim bRestore As Boolean = True
            ' While a screen transfer is running in the session, only the transfer's source user
            ' is restored; all other users keep their current state. Sessions without a transfer
            ' restore everyone.
            If oUser.Session.ScreenTransferSourceUser IsNot Nothing AndAlso Not oUser.Session.ScreenTransferSourceUser.Equals(oUser) Then
                bRestore = False
            End If
            If bRestore Then
                LockPC(oUser, bScreen, bMouse, bKeyboard, bVoiceInsert)
            End If
        End If
    End Sub

#End Region

#Region " Send Marker object to stations and handle STM callbacks "

    ''' <summary>
    ''' Starts or ends a marker between two users. False only means a required object was missing.
    ''' Once the STM call is issued it returns True, because the marker operation's outcome is not
    ''' checked here.
    ''' </summary>
    Friend Function Marker(ByVal oDest As clsUser, ByVal oSource As clsUser, ByVal bStart As Boolean) As Boolean
        If oSource Is Nothing Then Return False
        If oDest Is Nothing Then Return False
        If oDest.STMUser Is Nothing Or oSource.STMUser Is Nothing Then Return False
        APPLOG.WriteLine("<- Marker to user            ID: " & oDest.ID.ToString & _
                         "  Destination: " & oSource.ID.ToString & _
                         "  Start: " & bStart.ToString.ToUpperInvariant)
        If bStart Then
            m_STM.MarkerOperations.StartMarker(Classroom, oSource.STMUser, oDest.STMUser)
        Else
            m_STM.MarkerOperations.EndMarker(Classroom, oSource.STMUser, oDest.STMUser)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Same as the user overload, but the marker goes to every member of the session's STM object.
    ''' </summary>
    Friend Function Marker(ByVal oDest As clsSession, ByVal oSource As clsUser, ByVal bStart As Boolean) As Boolean
        If oSource Is Nothing Then Return False
        If oDest Is Nothing Then Return False
        If oDest.STMSession Is Nothing Or oSource.STMUser Is Nothing Then Return False
        APPLOG.WriteLine("<- Marker to session         ID: " & oDest.ID.ToString & _
                         "  From user: " & oSource.ID.ToString & _
                         "  Start: " & bStart.ToString.ToUpperInvariant)
        If bStart Then
            m_STM.MarkerOperations.StartMarker(Classroom, oSource.STMUser, oDest.STMSession)
        Else
            m_STM.MarkerOperations.EndMarker(Classroom, oSource.STMUser, oDest.STMSession)
        End If
        Return True
    End Function

    ''' <summary>
    ''' If the application is shutting down, the event is dropped at once. Off the UI thread, the
    ''' handler posts itself with BeginInvoke and returns; the re-posted call then takes the else
    ''' branch and tells the marker tool, if one is open, that the marker closed.
    ''' </summary>
    Private Sub Marker_eventMarkerClosed() Handles m_iMarker.eventMarkerClosed
        If APPMODEL.ApplicationShuttingDown Then Exit Sub

        If APPVIEW.InvokeRequired Then
            APPVIEW.BeginInvoke(New Marker_eventMarkerClosed_Delegate(AddressOf Marker_eventMarkerClosed))
        Else
            APPLOG.WriteLine("-> Marker_eventMarkerClosed ")
            If fMarkerTool IsNot Nothing Then
                fMarkerTool.MarkerClosed()
            End If
        End If

    End Sub

#End Region

#Region " Send RequestMessage to stations "

    ''' <summary>
    ''' Classroom is both the context and the destination, so the message goes to all stations. The
    ''' SendObject result is stored in the shared bOK and returned. Success is logged only with
    ''' extreme logging on, while failure is always logged.
    ''' </summary>
    Public Function SendRequestMessage(ByVal Msg As GUIMessages.Message) As Boolean
        If Classroom Is Nothing Then Return False
        If Msg Is Nothing Then Return False
        APPLOG.WriteLine("<- SendRequestMessage to all Type: " & Msg.Type.ToString)
        bOK = MySTM.Statemanager.CommonOperations.SendObject(Classroom, Classroom, Msg)
        If bOK Then
            If APPMODEL.ExtremeLogging Then
                APPLOG.WriteLine("SendRequestMessage/SendObject returned")
            End If
        Else
            APPLOG.WriteLine("SendRequestMessage/SendObject returned error")
        End If
        Return bOK
    End Function

    ''' <summary>
    ''' Sends to one session's STM object, with the same result and logging rules as the classroom
    ''' overload.
    ''' </summary>
    Public Function SendRequestMessage(ByVal oSes As clsSession, ByVal Msg As GUIMessages.Message) As Boolean
        If Classroom Is Nothing Then Return False
        If oSes.STMSession Is Nothing Then Return False
        If Msg Is Nothing Then Return False
        APPLOG.WriteLine("<- SendRequestMessage ses    ID: " & oSes.ID.ToString & _
                         "  Type: " & Msg.Type.ToString)
        bOK = MySTM.Statemanager.CommonOperations.SendObject(Classroom, oSes.STMSession, Msg)
        If bOK Then
            If APPMODEL.ExtremeLogging Then
                APPLOG.WriteLine("SendRequestMessage/SendObject returned")
            End If
        Else
            APPLOG.WriteLine("SendRequestMessage/SendObject returned error")
        End If
        Return bOK
    End Function

    ''' <summary>
    ''' Sends to a single user's STM object; it returns False before any send if the classroom, the
    ''' STM user or the message is missing.
    ''' </summary>
    Public Function SendRequestMessage(ByVal oUser As clsUser, ByVal Msg As GUIMessages.Message) As Boolean
        If Classroom Is Nothing Then Return False
        If oUser.STMUser Is Nothing Then Return False
        If Msg Is Nothing Then Return False
        APPLOG.WriteLine("<- SendRequestMessage user   ID: " & oUser.ID.ToString & _
                         "  Type: " & Msg.Type.ToString)
        bOK = MySTM.Statemanager.CommonOperations.SendObject(Classroom, oUser.STMUser, Msg)
        If bOK Then
            If APPMODEL.ExtremeLogging Then
                APPLOG.WriteLine("SendRequestMessage/SendObject returned")
            End If
        Else
            APPLOG.WriteLine("SendRequestMessage/SendObject returned error")
        End If
        Return bOK
    End Function

#End Region

#Region " Send ChatMessage to stations and handle STM callbacks "

    ''' <summary>
    ''' Checks the user and its STM user object, logs the chat text, then passes the STM object to
    ''' the shared private sender.
    ''' </summary>
    Public Function SendChat(ByVal oUser As clsUser, ByVal Msg As GUIMessages.ChatMessage) As Boolean
        If Classroom Is Nothing Then Return False
        If oUser Is Nothing Then Return False
        If oUser.STMUser Is Nothing Then Return False
        If Msg Is Nothing Then Return False
        APPLOG.WriteLine("<- SendChat to user               ID: " & oUser.ID.ToString & _
                         "  Message: " & Msg.Message & _
                         "  Type: " & Msg.Type.ToString)
        Return SendChat(CObj(oUser.STMUser), Msg)
    End Function

    ''' <summary>
    ''' The session overload also logs the session label so the log shows which group received the
    ''' chat.
    ''' </summary>
    Public Function SendChat(ByVal oSes As clsSession, ByVal Msg As GUIMessages.ChatMessage) As Boolean
        If Classroom Is Nothing Then Return False
        If oSes Is Nothing Then Return False
        If oSes.STMSession Is Nothing Then Return False
        If Msg Is Nothing Then Return False
        APPLOG.WriteLine("<- SendChat to session       ID: " & oSes.ID.ToString & _
                         "  Label: " & oSes.Label & _
                         "  Message: " & Msg.Message & _
                         "  Type: " & Msg.Type.ToString)
        Return SendChat(CObj(oSes.STMSession), Msg)
    End Function

    ''' <summary>
    ''' Sends the chat to the whole classroom by using Classroom as the destination.
    ''' </summary>
    Public Function SendChat(ByVal Msg As GUIMessages.ChatMessage) As Boolean
        If Classroom Is Nothing Then Return False
        If Msg Is Nothing Then Return False
        APPLOG.WriteLine("<- SendChat to all           " & _
                         "  Message: " & Msg.Message & _
                         "  Type: " & Msg.Type.ToString)
        Return SendChat(CObj(Classroom), Msg)
    End Function

    ''' <summary>
    ''' Does no null checks of its own; each public overload has already checked the classroom,
    ''' target and message. The Object-to-IItem assignment works as in LockPC.
    ''' </summary>
    Private Function SendChat(ByVal oDest As Object, ByVal Msg As GUIMessages.ChatMessage) As Boolean
        Dim sd As STM.Objects.IItem = oDest
        bOK = MySTM.Statemanager.CommonOperations.SendObject(Classroom, sd, Msg)
        If bOK Then
            If APPMODEL.ExtremeLogging Then
                APPLOG.WriteLine("SendChat/SendObject returned")
            End If
        Else
            APPLOG.WriteLine("SendChat/SendObject returned error")
        End If
        Return bOK
    End Function

#End Region

#Region " STM objects recieved handling "

    ''' <summary>
    ''' Handles objects sent by stations. Off the UI thread, the three arguments are packed in
    ''' parameter order and re-posted. On the UI thread, missing arguments are logged as critical
    ''' and dropped, objects from this workstation are ignored, and the sender is looked up as a
    ''' student by workstation ID and domain. Unknown senders are discarded before the payload is
    ''' looked at.
    ''' </summary>
    Private Sub Common_eventUserObjectReceived(ByVal a_pFrom As STM.Objects.IUser, ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pObject As Object) Handles m_iCommon.eventUserObjectReceived
        If APPMODEL.ApplicationShuttingDown Then Exit Sub
        If APPVIEW.InvokeRequired Then
            Dim args(2) As Object
            args(0) = a_pFrom
            args(1) = a_pClassRoom
            args(2) = a_pObject
            APPVIEW.BeginInvoke(New Common_eventUserObjectReceived_Delegate(AddressOf Common_eventUserObjectReceived), args)
        Else
            If a_pFrom Is Nothing Then
                APPLOG.WriteLine(MessageLevel.Cruical, "-> Common_eventUserObjectReceived but a_pFrom is NOTHING ")
                LogException("NullReferenceException", "clsSTMController")
                Exit Sub
            End If
            If a_pClassRoom Is Nothing Then
                APPLOG.WriteLine(MessageLevel.Cruical, "-> Common_eventUserObjectReceived but a_pClassRoom is NOTHING ")
                LogException("NullReferenceException", "clsSTMController")
                Exit Sub
            End If
            If a_pObject Is Nothing Then
                APPLOG.WriteLine(MessageLevel.Cruical, "-> Common_eventUserObjectReceived but a_pObject is NOTHING ")
                LogException("NullReferenceException", "clsSTMController")
                Exit Sub
            End If
            APPLOG.WriteLine("-> UserObjectReceived from   " & a_pFrom.ToString)
            Dim oUser As clsUser
            If a_pFrom.Equals(MYWORKSTATION.STMUser) Then
                'Do nothing here .. coming from self
                Exit Sub
            End If
            oUser = APPMODEL.Controller.GetStudentByWorkstationInfo(a_pFrom.WsId.ToString, a_pFrom.Domain, CType(Classroom, STM.Objects.IClassRoom))

            If oUser Is Nothing Then
                APPLOG.WriteLine(MessageLevel.Cruical, "Unidentified student !!!  ->  Message discarded      " & a_pFrom.ToString)
                Exit Sub
            End If
            ' These instances serve only for their types. The check compares exact types, so a
            ' UserMessage is stored on the user as it is, a Message is handled by its Type, and
            ' any other object, including subclasses, is ignored.
            Dim umsg As New GUIMessages.UserMessage
            Dim msg As New GUIMessages.Message
            If umsg.GetType Is a_pObject.GetType Then
                umsg = CType(a_pObject, GUIMessages.UserMessage)
                oUser.Message = umsg
            ElseIf msg.GetType Is a_pObject.GetType Then

                msg = CType(a_pObject, GUIMessages.Message)
                ' A student ID is stored only while the session's activity is a test, and the
                ' activity view, if present, is told so it can refresh.
                If msg.Type = Message.MessageTypes.mtStudentID Then
                    If Not msg.MessageString Is Nothing Then
                        If oUser.Session.Activity.Type = ActivityType.atTest Then
                            oUser.TestID = msg.MessageString
                            If oUser.Session.Controller.ActivityView IsNot Nothing Then
                                oUser.Session.Controller.ActivityView.StudentIDChanged()
                            End If
                        End If
                    End If
                ElseIf msg.Type = Message.MessageTypes.mtStudentLDAPName Then
                    If Not msg.MessageString Is Nothing Then
                        oUser.LDAPName = msg.MessageString
                        ' The LDAP name is always stored, but it replaces the shown name and is
                        ' pushed to the PN_NAME STM property only when names are chosen from LDAP
                        ' user names.
                        If APPMODEL.StudentNameSelection = StudentNameSelectionType.snstLDAPUserName Then
                            oUser.Name = oUser.LDAPName
                            oUser.SetSTMProperty(PN_NAME, oUser.Name, True, True)
                        End If
                    End If
                ElseIf msg.Type = Message.MessageTypes.mtRecPause Then
                    ' An empty string, and in VB also Nothing, clears the lesson info. Either way
                    ' the recording picture is then refreshed from the user's stored player state
                    ' property.
                    If msg.MessageString = "" Then
                        oUser.LessonInfo = Nothing
                    Else
                        oUser.LessonInfo = New LessonInfo(msg.MessageString)
                    End If
                    Dim e As NCommon.TEventCallback = CInt(oUser.GetSTMProperty(PN_PLAYER_STATE))
                    oUser.View.SetRecPicture(e)
                End If

            End If

        End If
    End Sub

#End Region

#End Region

#Region " STM SnapShot and update handling "

#End Region

End Class
