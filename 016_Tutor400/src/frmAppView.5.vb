' Handlers behind the main window's File, Tools and Help label menus, a hidden logo menu and some
' classroom panel mouse events. The Tools and Help label handlers first enable or hide items from
' the model's state (accepted users, connection, update support, licence), then open the label's
' context menu and highlight the label. A one-shot timer later clears that highlight using the
' shared m_RestoreMenuLabel field. The item handlers mostly pass work to the model, its
' controller, MySTM or an external process. On failure they log the error and show a localized
' message box.
Imports System.IO
Imports System.Threading
Imports System.Globalization
Imports System.ComponentModel

Imports BrandPridelio.TutorCommon

Partial Public Class frmAppView
    Inherits System.Windows.Forms.Form

#Region " Menu 'File' event handlers and logic "
    ''' <summary>
    ''' Writes a UTF-8 text attendance report to a file the user chooses. For each session it writes
    ''' a heading and the names of its accepted users. It then lists every user that any session
    ''' reports as not accepted, once each.
    ''' </summary>
    Private Sub mnuCreateAttendanceReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCreateAttendanceReport.Click
        ' The dialog adds the .TXT extension, allows a new file name and asks before overwriting
        ' an existing file. It starts in the user's Personal folder.
        Dim sfOutput As New System.Windows.Forms.SaveFileDialog
        sfOutput.Filter = LOCAL.Text("PRIDELIO_STUDY_ATTENDANCE_REPORT", "Study Attendance Report") + " (*.TXT)|*.TXT"
        sfOutput.AddExtension = True
        sfOutput.CheckFileExists = False
        sfOutput.DefaultExt = ".TXT"
        sfOutput.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        sfOutput.OverwritePrompt = True
        sfOutput.SupportMultiDottedExtensions = True

        ' Any dialog result other than Cancel continues to writing the report.
        If sfOutput.ShowDialog() <> DialogResult.Cancel Then
            Dim stwrOutputFile As TextWriter = Nothing
            Try
                ' The second argument False makes the writer truncate an existing file instead of
                ' appending to it.
                stwrOutputFile = New StreamWriter(sfOutput.FileName, False, System.Text.Encoding.UTF8)

                stwrOutputFile.WriteLine(LOCAL.Text("PRIDELIO_STUDY_ATTENDANCE_REPORT", "Pridelio Study Attendance Report") + " " & DateTime.Now)
                If APPMODEL.ClassName <> "" Then
                    stwrOutputFile.WriteLine(LOCAL.Text("CTF_CLASSNAME", "Class name") + ": " + APPMODEL.ClassName)
                End If

                ' Keyed by the user ID as a string, so it holds each missing user once however
                ' many sessions report them. The values are listed in key order.
                Dim sortUsrMissing As New SortedList(Of String, clsUser)

                ' loop sessions
                For Each oSession As clsSession In APPMODEL.Sessions.Values
                    Dim sorList01 As New SortedList(Of String, clsUser)
                    sorList01 = oSession.Controller.GetNotAcceptedUsers()
                    For Each oUser As clsUser In sorList01.Values
                        ' A user ID that is not accepted in more than one session is listed once.
                        If Not sortUsrMissing.ContainsKey(oUser.ID.ToString) Then sortUsrMissing.Add(oUser.ID.ToString, oUser)
                    Next

                    ' A session with zero accepted users gets no section at all. Its not-accepted
                    ' users above still count toward the Absent list.
                    Dim intAcceptedCount As Integer = oSession.Controller.GetAcceptedUsersCount

                    If intAcceptedCount <> 0 Then
                        stwrOutputFile.WriteLine()
                        ' Example: session "A" with 3 accepted users is written as "Session A (3
                        ' students)", followed by one name per line. With exactly 1 accepted user
                        ' the singular word is used instead.
                        stwrOutputFile.Write(LOCAL.Text("MSGS_CBO_SES", "Session") + " " + oSession.Label + " (" & intAcceptedCount & " ")
                        If intAcceptedCount > 1 Then
                            stwrOutputFile.Write(LOCAL.Text("TEM_BTN_STUDID", "students").ToLower)
                        Else
                            stwrOutputFile.Write(LOCAL.Text("MEDIASOURCE_STUDENT", "student").ToLower)
                        End If
                        stwrOutputFile.WriteLine(")")
                        sorList01 = oSession.Controller.GetAcceptedUsers
                        For Each oUser As clsUser In sorList01.Values
                            stwrOutputFile.WriteLine(oUser.Name)
                        Next
                    End If
                Next
                ' Written only when at least one user was collected. For instance, if user 7 is
                ' missing from two sessions, the heading shows "(1 student)" and the name appears
                ' once.
                If sortUsrMissing.Count > 0 Then
                    stwrOutputFile.WriteLine()
                    stwrOutputFile.Write(LOCAL.Text("PRIDELIO_STUDY_ATTENDANCE_REPORT_ABSENT", "Absent") + " (" + sortUsrMissing.Count.ToString + " ")
                    If sortUsrMissing.Count > 1 Then
                        stwrOutputFile.Write(LOCAL.Text("TEM_BTN_STUDID", "students").ToLower)
                    Else
                        stwrOutputFile.Write(LOCAL.Text("MEDIASOURCE_STUDENT", "student").ToLower)
                    End If
                    stwrOutputFile.WriteLine(")")
                    For Each oUser As clsUser In sortUsrMissing.Values
                        stwrOutputFile.WriteLine(oUser.Name)
                    Next
                End If

                ' Closing on the normal path releases the file. The variable is then cleared so it
                ' holds no closed writer.
                stwrOutputFile.Flush()
                stwrOutputFile.Close()
                stwrOutputFile.Dispose()
                stwrOutputFile = Nothing
            Catch ex As Exception
                ' Any exception while creating or writing the file is reported in a message box.
                ' The writer is closed if it was opened, and the partly written file is left as it
                ' is.
                MessageBox.Show(ex.Message, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                If stwrOutputFile IsNot Nothing Then
                    stwrOutputFile.Close()
                    stwrOutputFile.Dispose()
                End If
            End Try
        End If
    End Sub

#End Region


#Region " Menu 'Tools' event handlers and logic "

    ''' <summary>
    ''' Before the Tools menu opens, items are enabled from the current state. Name-source and
    ''' remote-query items need at least one accepted user. Icon alignment and name changes need any
    ''' user in the list.
    ''' </summary>
    Private Sub lblMainMenuTools_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblMainMenuTools.MouseDown
        ' The menu position is given relative to the label itself: x is -1 and y is the label's
        ' Top minus 2.
        Dim oPoint As New Point(-1, lblMainMenuTools.Top - 2)
        Dim intCount As Integer
        Dim sortAccepted As SortedList

        sortAccepted = APPMODEL.Controller.GetAcceptedUsers
        intCount = sortAccepted.Count
        mnuIconAlignment.Enabled = APPMODEL.UsersList.Count > 0
        mnuChangeStudNames.Enabled = APPMODEL.UsersList.Count > 0
        mnuCheckStudSW.Enabled = intCount > 0
        ' The check and update items for student software are hidden entirely when updates are
        ' disabled in the model. They are not merely greyed out.
        mnuCheckStudSW.Visible = APPMODEL.UpdateEnabled

        mnuAskFromStudent.Enabled = intCount > 0
        mnuIPAddress.Enabled = intCount > 0
        mnuPCName.Enabled = intCount > 0
        mnuUserName.Enabled = intCount > 0
        mnuLDAPUserName.Enabled = intCount > 0
        mnuStudSettings.Enabled = True
        ' Reading names from a class file is possible only when the class file type is known.
        mnuReadFromClassfile.Enabled = (APPMODEL.ClassFileType <> ClassFileType.Unknown)
        mnuUpdateStudSW.Enabled = (APPSETTINGS.StudentInstallPath.Length > 0)
        mnuUpdateStudSW.Visible = APPMODEL.UpdateEnabled
        ' Both conditions are evaluated with Or. Adding tutors is offered when tutor login is
        ' forced or a tutor is chosen at startup.
        mnuTutorAdd.Visible = (Model.TutorLoginMode = TutorLoginModeType.Forced Or APPMODEL.SelectTutorAtStartup)
        mnuLine.Visible = (Model.TutorLoginMode = TutorLoginModeType.Forced Or APPMODEL.SelectTutorAtStartup)

        ' Highlight, show, then remember the label and start the timer. The timer tick uses
        ' m_RestoreMenuLabel to know which highlight to remove.
        MainMenu_SetHilight(lblMainMenuTools)
        lblMainMenuTools.ContextMenu.Show(lblMainMenuTools, oPoint)
        m_RestoreMenuLabel = lblMainMenuTools
        tmrMenuRestore.Enabled = True
    End Sub

    ''' <summary>
    ''' Keeps a single student settings window. It is created and shown only when the field is
    ''' Nothing. Later clicks restore it from minimized and bring it forward.
    ''' </summary>
    Private Sub mnuStudSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuStudSettings.Click
        If fStudSettings Is Nothing Then
            fStudSettings = New frmStudSettings
            fStudSettings.Owner = Me
            fStudSettings.Show()
        End If
        fStudSettings.WindowState = FormWindowState.Normal
        fStudSettings.BringToFront()
    End Sub

    Private Sub mnuPreferencies_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPreferencies.Click
        Model.PreferenciesView = True
    End Sub

    Private Sub mnuAskStudNames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAskStudNames.Click
        ' Passing mnuAskName as the sender makes AskStud send the ask-name request.
        AskStud(mnuAskName, e)
    End Sub

    Private Sub mnuRippingTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRippingTool.Click
        clsAppController.ExecuteRippingTool("Tutor " + Thread.CurrentThread.CurrentUICulture.Name + " MP3")
    End Sub

    ''' <summary>
    ''' Shows the ripping tool item only when the licence product ID equals 92. Any other ID hides
    ''' it.
    ''' </summary>
    Public Sub SetRippingtoolMenuItemVisibility()
        Dim iProductID As Integer = APPMODEL.License.ProductID
        If iProductID = 92 Then
            mnuRippingTool.Visible = True
        Else
            mnuRippingTool.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Starts the sound hardware test wizard from the Windows system directory with the test
    ''' argument. A missing file is logged as a warning and reported without attempting the start.
    ''' </summary>
    Private Sub mnuAudiowizard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAudiowizard.Click
        Dim strFile As String = Environment.SystemDirectory & Path.DirectorySeparatorChar & BRAND.DEFAULT_AUDIOWIZ_EXE
        Dim fiTest As New System.IO.FileInfo(strFile)

        Try
            If fiTest.Exists Then
                APPLOG.WriteLine("Executing Sound Hardware Test Wizard: " + strFile + " " + BRAND.DEFAULT_AUDIOWIZ_ARG_TEST)
                Dim prcProgram As Process = Diagnostics.Process.Start(strFile, BRAND.DEFAULT_AUDIOWIZ_ARG_TEST)
                ' Disposing the Process object only releases its handle; the started program keeps
                ' running. Process.Start may return Nothing, hence the check.
                If prcProgram IsNot Nothing Then prcProgram.Dispose()
            Else
                APPLOG.WriteLine(Logger.MessageLevel.Warning, "Executing Sound Hardware Test Wizard failed. Wizard not found.")
                MessageBox.Show(LOCAL.Text("SOUNDWIZ_DLG_EXEC_FAILED_1", "Executing Sound Hardware Test Wizard failed.") + LOCAL.Text("SOUNDWIZ_DLG_EXEC_FAILED_2", "Wizard application not found.") + vbNewLine + vbNewLine + LOCAL.Text("SOUNDWIZ_DLG_EXEC_FAILED_3", "Application:") + " " + strFile, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            End If
        Catch Win32Ex As Win32Exception
            ' Setting OwnExceptionHandling before LogException marks this Win32Exception as
            ' handled here. It is shown in a warning box rather than left to other handling.
            APPMODEL.OwnExceptionHandling = True
            LogException(Win32Ex)
            MessageBox.Show(LOCAL.Text("SOUNDWIZ_DLG_EXEC_FAILED_1", "Executing Sound Hardware Test Wizard failed.") + vbNewLine + vbNewLine + Win32Ex.Message.ToString, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a single add/remove tutor login window. It is placed 20 pixels right of and 100 pixels
    ''' below the classroom area's top-left corner on screen.
    ''' </summary>
    Private Sub mnuTutorAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTutorAdd.Click
        If m_fLogin Is Nothing Then
            m_fLogin = New frmTutorLogin(frmTutorLogin.ShowMode.AddRemove)
            m_fLogin.Location = New Point(Me.Left + APPMODEL.ClassRoomBorders.Left + 20, Me.Top + APPMODEL.ClassRoomBorders.Top + 100)
            m_fLogin.Owner = Me
            m_fLogin.Show()
        Else
            ' Switching TopMost on and then off raises the existing window above others without
            ' leaving it permanently on top.
            m_fLogin.TopMost = True
            m_fLogin.TopMost = False
        End If
        APPVIEW.TopMost = False
        m_fLogin.BringToFront()
    End Sub

    Private Sub mnuUpdateStudSW_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUpdateStudSW.Click
        MySTM.StudentAppUpdate()
    End Sub

    Private Sub mnuIconAlignment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuIconAlignment.Click
        ' The flag is only written when it is False, so a repeated click does not set it again.
        If APPMODEL.IconAlignView = False Then APPMODEL.IconAlignView = True
    End Sub

    Private Sub mnuUserName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUserName.Click
        ' These five handlers differ only in the StudentNameSelectionType they pass. The
        ' controller chooses which source replaces the shown student names.
        Model.Controller.ChangeStudentNamesToSpecial(StudentNameSelectionType.UserName)
    End Sub

    Private Sub mnuIPAddress_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuIPAddress.Click
        Model.Controller.ChangeStudentNamesToSpecial(StudentNameSelectionType.IPAddress)
    End Sub

    Private Sub mnuPCName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPCName.Click
        Model.Controller.ChangeStudentNamesToSpecial(StudentNameSelectionType.PCName)
    End Sub

    Private Sub mnuLDAPUsername_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLDAPUserName.Click
        Model.Controller.ChangeStudentNamesToSpecial(StudentNameSelectionType.LDAPUsername)
    End Sub

    Private Sub mnuReadFromClassfile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuReadFromClassfile.Click
        Model.Controller.ChangeStudentNamesToSpecial(StudentNameSelectionType.LoadFromClassFile)
    End Sub

    ''' <summary>
    ''' Also handles the three ask menu items directly. The sender decides the request type; if it
    ''' matches none, the message keeps its default type. The message is always sent through MySTM.
    ''' </summary>
    Private Sub AskStud(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAskName.Click, mnuAskPosition.Click, mnuAskNameAndPos.Click
        Dim oMessage As New GUIMessages.Message

        If sender Is mnuAskName Then oMessage.Type = GUIMessages.Message.MessageTypes.AskName
        If sender Is mnuAskPosition Then oMessage.Type = GUIMessages.Message.MessageTypes.AskPosition
        If sender Is mnuAskNameAndPos Then oMessage.Type = GUIMessages.Message.MessageTypes.AskNameAndPos
        MySTM.SendRequestMessage(oMessage)
    End Sub

    Private Sub mnuCheckStudSW_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCheckStudSW.Click
        If APPMODEL.UpdateSWView = False Then APPMODEL.UpdateSWView = True
    End Sub

    Private Sub mnuExamWizard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExamWizard.Click
        Dim strFile As String = BRAND.DEFAULT_EXAM_WIZARD

        Try
            ' Only a Win32Exception from starting the exam wizard is caught and reported. The log
            ' line is written only after a successful start.
            Dim prcExe As Process = Diagnostics.Process.Start(strFile)
            If prcExe IsNot Nothing Then prcExe.Dispose()
            APPLOG.WriteLine("Exam wizard opened.  File: " + strFile)

        Catch ExecuteEx As Win32Exception
            APPMODEL.OwnExceptionHandling = True
            LogException(ExecuteEx)
            MessageBox.Show(LOCAL.Text("APP_DLG_EXAMWIZARD_NOTFOUND", "Exam Wizard could not be opened. ") + vbNewLine + vbNewLine + ExecuteEx.Message, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
        End Try
    End Sub

    Private Sub mnuIconAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuIconAdd.Click
        ' Each click creates a new icon creator window and replaces the previous reference. It is
        ' placed 12 pixels right of the main window's left edge, level with the classroom area's
        ' top.
        m_fIconAdd = New frmIconCreator
        With m_fIconAdd
            .Location = New Point(APPVIEW.Left + 12, APPVIEW.Top + APPMODEL.ClassRoomBorders.Top)
            .Owner = Me
            .Show()
        End With
    End Sub

#End Region


#Region " Menu 'Help' event handlers and logic "

    ''' <summary>
    ''' The update check item is shown only when updates are enabled. It is enabled only when the
    ''' update program exists in the application folder and the model is connected.
    ''' </summary>
    Private Sub lblMainMenuHelp_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblMainMenuHelp.MouseDown
        Dim oPoint As New Point(-1, lblMainMenuHelp.Top - 2)

        ' When updates are disabled, the item's visibility and enabled state are left as they
        ' already are.
        If APPMODEL.UpdateEnabled Then
            mnuCheckForUpdates.Visible = True
            Dim fi As New System.IO.FileInfo(APPMODEL.Path & IO.Path.DirectorySeparatorChar & BRAND.DEFAULT_UPDATE_EXE)
            mnuCheckForUpdates.Enabled = (fi.Exists And APPMODEL.Connected)
        End If

        MainMenu_SetHilight(lblMainMenuHelp)
        lblMainMenuHelp.ContextMenu.Show(lblMainMenuHelp, oPoint)
        m_RestoreMenuLabel = lblMainMenuHelp
        tmrMenuRestore.Enabled = True
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Model.AboutView = True
    End Sub

    Private Sub mnuVideos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuVideos.Click
        ' The three web link handlers share one pattern. On failure they show the error text from
        ' LaunchWWWSite and write a status line. On success they write a status line, passing True
        ' as the second argument.
        Dim errorMsg As String = ""
        Dim launchOk As Boolean = clsAppController.LaunchWWWSite("http://download.example/study-videos/", errorMsg)
        If Not launchOk Then
            MessageBox.Show(LOCAL.Text("TEXT_SANAKOSITE_NOTFOUND", "Internet home page could not be opened.") + vbNewLine + vbNewLine + errorMsg, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            AppStatusWrite(LOCAL.Text("TEXT_SANAKOSITE_NOTFOUND", "Internet home page could not be opened."))
        Else
            AppStatusWrite(LOCAL.Text("TEXT_WEBSITE_OPENED", "Web site opened"), True)
        End If
    End Sub

    Private Sub mnuWebSite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuWebSite.Click
        Dim errorMsg As String = ""
        If Not clsAppController.LaunchWWWSite(RegLOCALMACHINE.WebCompany, errorMsg) Then
            MessageBox.Show(LOCAL.Text("TEXT_SANAKOSITE_NOTFOUND", "Internet home page could not be opened.") + vbNewLine + vbNewLine + errorMsg, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            AppStatusWrite(LOCAL.Text("TEXT_SANAKOSITE_NOTFOUND", "Internet home page could not be opened."))
        Else
            AppStatusWrite(LOCAL.Text("TEXT_WEBSITE_OPENED", "Web site opened"), True)
        End If
    End Sub

    Private Sub mnuUserClub_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUserClub.Click
        Dim errorMsg As String = ""
        If Not clsAppController.LaunchWWWSite(RegLOCALMACHINE.WebUserClub, errorMsg) Then
            MessageBox.Show(LOCAL.Text("TEXT_SANAKOUSERCLUB_NOTFOUND", "Internet home page for User Club could not be opened.") + vbNewLine + vbNewLine + errorMsg, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            AppStatusWrite(LOCAL.Text("TEXT_SANAKOUSERCLUB_NOTFOUND", "Internet home page for User Club could not be opened."))
        Else
            AppStatusWrite(LOCAL.Text("TEXT_WEBSITE_OPENED", "Web site opened"), True)
        End If
    End Sub

    Private Sub mnuCheckForUpdates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCheckForUpdates.Click
        Try
            APPLOG.WriteLine("Executing: " + BRAND.DEFAULT_UPDATE_EXE)
            ' The update program is started by its bare name, not by the full application-folder
            ' path that the Help menu checks.
            Dim prcCheck As Process = Diagnostics.Process.Start(BRAND.DEFAULT_UPDATE_EXE)
            If prcCheck IsNot Nothing Then prcCheck.Dispose()

        Catch ExecuteEx As Win32Exception
            APPMODEL.OwnExceptionHandling = True
            LogException(ExecuteEx)
            MessageBox.Show(LOCAL.Text("TEXT_CHECKINUPD_FAILED", "Checking for updates failed.") + vbNewLine + vbNewLine + ExecuteEx.Message.ToString, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
        End Try
    End Sub

    Private Sub mnuHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelp.Click
        ' The help file name comes from the localization object, so the opened file follows the
        ' current language. Opening it through Process.Start leaves the choice of viewer to the
        ' shell.
        Dim strFile As String = LOCAL.GetHelpFileName

        Try
            Dim prcExe As Process = Diagnostics.Process.Start(strFile)
            If prcExe IsNot Nothing Then prcExe.Dispose()
            APPLOG.WriteLine("Help file opened.  File: " + strFile)

        Catch ExecuteEx As Win32Exception
            APPMODEL.OwnExceptionHandling = True
            LogException(ExecuteEx)
            MessageBox.Show(LOCAL.Text("HELP_FILE_ERR", "Help file could not be opened. ") + vbNewLine + LOCAL.Text("HELP_FILE", "File: ") + " " + strFile + vbNewLine + vbNewLine + ExecuteEx.Message, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
        End Try
    End Sub

    Private Sub mnuContactSupport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuContactSupport.Click
        Dim errorMsg As String = ""
        If Not clsAppController.LaunchWWWSite(BRAND.DEFAULT_WEBSUPPORT, errorMsg) Then
            MessageBox.Show(LOCAL.Text("TEXT_SANAKOSUPPORT_NOTFOUND", "Internet home page for Pridelio Support could not be opened.") + vbNewLine + vbNewLine + errorMsg, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            AppStatusWrite(LOCAL.Text("TEXT_SANAKOSUPPORT_NOTFOUND", "Internet home page for Pridelio Support could not be opened."))
        Else
            AppStatusWrite(LOCAL.Text("TEXT_WEBSITE_OPENED", "Web site opened"), True)
        End If
    End Sub

    ''' <summary>
    ''' After launching the sound set tool, it sets the SoundSetSuggested flag on a new run-once
    ''' handler. The flag is only written when it is still False.
    ''' </summary>
    Private Sub mnuSoundSet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSoundSet.Click
        clsAppController.ExecuteSoundSet(String.Empty)

        Dim controller As New clsRunOnceFileHandler()
        If controller.SoundSetSuggested = False Then
            controller.SoundSetSuggested = True
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The hidden menu opens only on a left click with both Ctrl and Alt held. Its check marks are
    ''' synced from MySTM and the model just before it is shown.
    ''' </summary>
    Private Sub picLogo_MouseClick_OpenHiddenMenu(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picLogo.MouseClick
        If e.Button = MouseButtons.Left AndAlso (ModifierKeys And Keys.Control) = Keys.Control AndAlso (ModifierKeys And Keys.Alt) = Keys.Alt Then
            mnuSendAndRun.Checked = MySTM.HelperSendAndRun
            mnuDisableAudio.Checked = (APPMODEL.AudioMode = AudioModeType.InputOnly)
            mnuStreamCD.Checked = APPMODEL.StreamCD
            ' Assigning the context menu also lets a later right-click on the logo open the same
            ' hidden menu, under the ContextMenu property's standard behaviour.
            picLogo.ContextMenu = cmnuHiddenItems
            ' Disabling audio is not offered when the application mode equals the skinny mode
            ' constant.
            mnuDisableAudio.Enabled = Not APPMODEL.ApplicationMode.Equals(BRAND.APPMODE_SKINNY)
            cmnuHiddenItems.Show(picLogo, e.Location, LeftRightAlignment.Right)
        End If
    End Sub

    ''' <summary>
    ''' Reuses one system test window. A stored size and location are applied only when the stored
    ''' width is greater than zero; otherwise the window opens with its own default bounds.
    ''' </summary>
    Private Sub mnuSystemTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSystemTest.Click
        If SystemTestWindow Is Nothing Then
            SystemTestWindow = New frmSystemTest
            SystemTestWindow.Owner = Me
        End If

        If m_sizeSystemTestWindow.Width > 0 Then
            SystemTestWindow.Size = m_sizeSystemTestWindow
            SystemTestWindow.Location = m_pSystemTestWindow
        End If

        SystemTestWindow.Show()
    End Sub

    Private Sub mnuOpenLogFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpenLogFile.Click
        APPLOG.OpenCurrentLogfile()
    End Sub

    Private Sub mnuDisableAudio_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDisableAudio.Click
        ' The menu check is toggled first and the audio mode is derived from it. Checked means
        ' input-only, unchecked means full audio, and the classroom controls are told the matching
        ' disable state.
        mnuDisableAudio.Checked = Not mnuDisableAudio.Checked
        APPMODEL.AudioMode = IIf(mnuDisableAudio.Checked, AudioModeType.InputOnly, AudioModeType.Full)
        APPMODEL.ClassroomControls.View.DisableAudio(IIf(APPMODEL.AudioMode.Equals(AudioModeType.InputOnly), True, False))
        APPLOG.WriteLine("AudioMode changed           Mode: " + APPMODEL.AudioMode.ToString)
    End Sub

    Private Sub mnuDisableMixer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDisableMixer.Click
        ' The mixer state lives in MySTM. The classroom view is updated from that value after it
        ' is set, not from the menu.
        mnuDisableMixer.Checked = Not mnuDisableMixer.Checked
        MySTM.MixerDisabled = mnuDisableMixer.Checked
        APPMODEL.ClassroomControls.View.DisableMixer(MySTM.MixerDisabled)
        APPLOG.WriteLine("Mixer disabled changed      Disabled: " + MySTM.MixerDisabled.ToString)
    End Sub

#Region " Menu 'Others' event handler "
    Private Sub mnuStreamCD_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuStreamCD.Click
        ' The new value comes from the model's current StreamCD rather than the menu's check, so
        ' the model stays the source of truth. The menu simply mirrors it.
        mnuStreamCD.Checked = Not APPMODEL.StreamCD
        APPMODEL.StreamCD = mnuStreamCD.Checked
        APPLOG.WriteLine("Streaming CD changed        StreamCD: " + APPMODEL.StreamCD.ToString.ToUpperInvariant)
    End Sub

#End Region

#Region " Menu restore "
    ''' <summary>
    ''' Runs once per menu opening: the first tick disables the timer. It then removes the highlight
    ''' from whichever main menu label opened last. During shutdown it returns early and leaves the
    ''' timer enabled.
    ''' </summary>
    Private Sub tmrMenuRestore_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrMenuRestore.Tick
        If APPMODEL.ApplicationShuttingDown = True Then
            Exit Sub
        End If

        tmrMenuRestore.Enabled = False

        If m_RestoreMenuLabel Is lblMainMenuFile Then
            MainMenu_RemoveHilight(lblMainMenuFile)
        End If
        If m_RestoreMenuLabel Is lblMainMenuTools Then
            MainMenu_RemoveHilight(lblMainMenuTools)
        End If
        If m_RestoreMenuLabel Is lblMainMenuHelp Then
            MainMenu_RemoveHilight(lblMainMenuHelp)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Toggles the STM status window. If the window exists it is disposed and the field cleared;
    ''' otherwise a new one is created and shown. The menu check mark follows whether the field is
    ''' set.
    ''' </summary>
    Private Sub mnuSTMStatus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSTMStatus.Click
        If m_fSTM Is Nothing Then
            m_fSTM = New frmSTM
            With m_fSTM
                .Owner = Me
                .Show()
            End With
        Else
            m_fSTM.Dispose()
            m_fSTM = Nothing
        End If
        mnuSTMStatus.Checked = (Not m_fSTM Is Nothing)
    End Sub

    Private Sub mnuTestEnglishCulture_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTestEnCulture.Click
        Try
            ' Switches the UI thread and the localization object to the "en-test" culture. The
            ' student culture is stored for the current user only when the player is installed.
            ' The player and the controller are then told about the change. Any exception is
            ' caught and no message is shown.
            Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-test")
            LOCAL.SetCurrentCulture("en-test")

            If APPMODEL.TutorPlayerInstalled Then
                RegCURRENTUSER.StudentCulture = LOCAL.CurrentCulture
            End If

            SendUpdateRequestToTutorPlayer()
            APPMODEL.Controller.CultureChanged()

        Catch MsgEx As Exception

        End Try
    End Sub

#Region " STM event handlers and logic "
    ''' <summary>
    ''' Clears the field when the STM window closes by other means, so the next menu click creates a
    ''' new window and the check mark turns off.
    ''' </summary>
    Private Sub m_fSTM_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_fSTM.Closed
        m_fSTM = Nothing
        mnuSTMStatus.Checked = (Not m_fSTM Is Nothing)
    End Sub
#End Region

    Private Sub mnuSendAndRun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSendAndRun.Click
        MySTM.HelperSendAndRun = Not MySTM.HelperSendAndRun
    End Sub

    Private Sub mnuApplyConnectionSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuApplyConnectionSettings.Click
        MySTM.ApplyConnectionSettings()
    End Sub

#Region " Model event handlers and logic "

    ''' <summary>
    ''' Fits the classroom background panel to the model's borders. Example: Left 10, Top 40, Right
    ''' 810, Bottom 640 gives an 800 by 600 panel placed at (10, 40).
    ''' </summary>
    Private Sub m_oModel_ClassRoomBordersChanged() Handles m_oModel.ClassRoomBordersChanged
        With pnlClassroomBG
            .Size = New Size(Model.ClassRoomBorders.Right - Model.ClassRoomBorders.Left, Model.ClassRoomBorders.Bottom - Model.ClassRoomBorders.Top)
            .Location = New Point(Model.ClassRoomBorders.Left, Model.ClassRoomBorders.Top)
        End With
    End Sub

    ''' <summary>
    ''' Shows the new class name, gives it a tooltip and passes the name to MySTM as the
    ''' class_layoutname classroom property.
    ''' </summary>
    Private Sub m_oModel_ClassNameChanged() Handles m_oModel.ClassNameChanged
        lblClassInfo.Text = Model.ClassName
        lblClassInfo.Cursor = Cursors.Default
        ToolTip1.SetToolTip(lblClassInfo, LOCAL.Text("APP_TTIP_CURRENT_CLASS", "Current class"))
        MySTM.SetClassroomProperty("class_layoutname", Model.ClassName)
    End Sub

    Private Sub m_oModel_ConnectionChanged(ByVal bConnected As Boolean) Handles m_oModel.ConnectionChanged
        'Help menu - Check for updates
        Dim fi As New System.IO.FileInfo(APPMODEL.Path & IO.Path.DirectorySeparatorChar & BRAND.DEFAULT_UPDATE_EXE)
        ' This uses the model's Connected property rather than the bConnected argument. The
        ' argument drives the Tools label, class opening and the corridor link.
        mnuCheckForUpdates.Enabled = (fi.Exists And APPMODEL.Connected)

        lblMainMenuTools.Enabled = bConnected

        'File menu - Classroom
        mnuClassOpen.Enabled = bConnected
        lnkCorridor.Enabled = bConnected
    End Sub

#End Region

    ''' <summary>
    ''' When no student is monitored and multi-student mode is on, entering the classroom panel
    ''' removes the multi-student highlight from every accepted user.
    ''' </summary>
    Private Sub pnlClassroom_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlClassroom.MouseEnter
        If APPMODEL.MonitoredStudent Is Nothing AndAlso APPMODEL.MultiStudent Then
            Dim listAllActiveUsers As New SortedList

            listAllActiveUsers = APPMODEL.Controller.GetAcceptedUsers
            For Each user As clsUser In listAllActiveUsers.Values
                user.View.HighlightMultiStudent(False)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Any mouse button clears the monitored student and focuses the panel. A left press starts a
    ''' zero-sized rubber band at the screen cursor position, but only in icon alignment view or
    ''' when the active session is in multi selection state.
    ''' </summary>
    Private Sub pnlClassroom_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlClassroom.MouseDown
        Model.MonitoredStudent = Nothing
        pnlClassroom.Focus()
        If e.Button = MouseButtons.Left Then
            If APPMODEL.IconAlignView = True Then
                m_bRectResizing = True
                m_rectRubberBand.Location = New Point(MousePosition.X, MousePosition.Y)
                m_rectRubberBand.Size = New Size(0, 0)
            Else
                If APPMODEL.ActiveSession.StudentSelectionState = StudSelectionState.Multi Then
                    m_bRectResizing = True
                    m_rectRubberBand.Location = New Point(MousePosition.X, MousePosition.Y)
                    m_rectRubberBand.Size = New Size(0, 0)
                End If
            End If
        End If
    End Sub

End Class
