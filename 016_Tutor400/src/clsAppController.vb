' Coordinates the classroom application by turning model change events into tool windows that are
' created, shown, brought forward or closed, and by running operations over sessions and students
' through the model, APPVIEW and MySTM. Each kind of tool window has one field. Its form-closed
' handler saves where the window was, clears the field and resets the model flag, so the next
' change event builds a fresh window. CheckModuleLicenesEx fills the model's license flags and
' then sets ModuleLicensesReady, which WaitModuleLicenses polls. Opening a class first excludes
' the current students to the corridor and then starts the corridor watcher timer, which polls
' until they have arrived or it gives up. ExitApplication runs a fixed shutdown sequence and
' always ends in Application.Exit.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports System.Configuration
Imports System.Globalization


Imports Microsoft.Win32

Imports BrandPridelio
Imports BrandPridelio.TutorCommon
Imports BrandPridelio.TutorCommon.Constant
Imports GUICommon.Enums
Imports GUICustomMsg


Public Class clsAppController
        Implements IDisposable

        ''' <summary>
        ''' Lets CheckModuleLicenesEx re-invoke itself on the UI thread through APPVIEW.Invoke. The
        ''' single argument only makes the signature match and is never read.
        ''' </summary>
        Private Delegate Sub CheckModuleLicencesEx_Delegate(ByVal [invokerequired] As Object)

        ''' <summary>
        ''' Seed for GetNextGroupID, which increments before it returns, so the first ID handed out
        ''' is 101.
        ''' </summary>
        Private m_iGroupIDCounter As Integer = 100
        ''' <summary>
        ''' Created lazily by StartCorridorWatcher. Its Tick handler counts down the wait for
        ''' excluded students after a class change.
        ''' </summary>
        Private WithEvents tmrCorridorWatcher As System.Windows.Forms.Timer
        Private WithEvents fAboutView As frmAbout
        Private WithEvents fAutomonitorView As frmAutomonitorView
        Private WithEvents fChatView As frmChatView
        Private WithEvents fFilePrg As frmLaunchFilePrg
        Private WithEvents fStudMessage As frmStudMessage
        Private fOpenClassfile As frmOpenClassFile
        Private WithEvents fPreferencies As frmPreferencies
        Private fSaveClassfile As frmSaveClassfile
        Private WithEvents fSessionFiles As frmSessionFiles
        Private WithEvents fShutdown As frmShutdown
        Private fSplashScreen As frmSplashScreen
        Private WithEvents fUpdateSW As frmUpdateSW
        Private WithEvents fIconAlign As frmAlignTools
        ''' <summary>
        ''' Held as a plain Form, so the View property casts on every read. Assigning anything other
        ''' than a frmAppView makes the getter throw.
        ''' </summary>
        Private fView As Form
        Private WithEvents fHomeWorkView As frmHomeWorkView
        Private WithEvents fBlockAppView As frmBlockApp
        Private WithEvents fThumbNailWindow As frmThumbnailView

        ''' <summary>
        ''' A value of -1 in X means the window has never been closed. The open handlers then use a
        ''' default placement instead of the remembered location and size. The chat, preferences,
        ''' session files and icon-align fields below use the same rule.
        ''' </summary>
        Private m_MonitorLocation As New Point(-1, -1)
        Private m_MonitorSize As Size
        Private m_ChatLocation As New Point(-1, -1)
        Private m_ChatSize As Size
        Private m_PreferenciesLocation As New Point(-1, -1)
        Private m_SesFilesLocation As New Point(-1, -1)
        Private m_SesFilesSize As Size
        ''' <summary>
        ''' Default splitter height for a new session files window. It is replaced by the window's
        ''' own value whenever that window closes while not minimized.
        ''' </summary>
        Private m_SesFilesHeight As Integer = 250
        Private m_IconAlignLocation As New Point(-1, -1)

        ''' <summary>
        ''' Shared, so one sound-setup process is tracked per application and not per controller.
        ''' ExecuteSoundSet sets it and WaitForSDW reads it.
        ''' </summary>
        Private Shared m_SDWProc As Process = Nothing
        Private Shared m_SDWThread As Thread = Nothing
        ''' <summary>
        ''' Stopped in Dispose if it is still alive.
        ''' </summary>
        Private m_ModuleLicThread As Thread = Nothing

        ''' <summary>
        ''' WithEvents, so every method below marked Handles m_oModel is wired to whatever model is
        ''' assigned through the Model property. Replacing the model moves the handlers to the new
        ''' instance.
        ''' </summary>
        Private WithEvents m_oModel As clsAppModel

#Region "Construction and destruction"

        ''' <summary>
        ''' Standard dispose pattern. SuppressFinalize is called after the managed cleanup, although
        ''' the class declares no finalizer.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Runs cleanup only when called from Dispose(). Each tool window is disposed only if its
        ''' field is set. Some fields are already Nothing because their close handlers cleared them.
        ''' </summary>
        Private Sub Dispose(ByVal bdisposing As Boolean)

            If bdisposing Then

                ' The thread field is Shared, so this clears the reference for every controller.
                ' The background thread itself keeps running until the sound-setup process exits.
                m_SDWThread = Nothing

                'Dispose managed resources.
                If fAboutView IsNot Nothing Then
                    fAboutView.Dispose()
                End If
                If fAutomonitorView IsNot Nothing Then
                    fAutomonitorView.Dispose()
                End If
                If fChatView IsNot Nothing Then
                    fChatView.Dispose()
                End If
                If fFilePrg IsNot Nothing Then
                    fFilePrg.Dispose()
                End If
                If fStudMessage IsNot Nothing Then
                    fStudMessage.Dispose()
                End If
                If fOpenClassfile IsNot Nothing Then
                    fOpenClassfile.Dispose()
                End If
                If fPreferencies IsNot Nothing Then
                    fPreferencies.Dispose()
                End If
                If fSaveClassfile IsNot Nothing Then
                    fSaveClassfile.Dispose()
                End If
                If fSessionFiles IsNot Nothing Then
                    fSessionFiles.Dispose()
                End If
                If fShutdown IsNot Nothing Then
                    fShutdown.Dispose()
                End If
                If fUpdateSW IsNot Nothing Then
                    fUpdateSW.Dispose()
                End If
                If fIconAlign IsNot Nothing Then
                    fIconAlign.Dispose()
                End If
                If fSplashScreen IsNot Nothing Then
                    fSplashScreen.Dispose()
                End If
                If fThumbNailWindow IsNot Nothing Then
                    fThumbNailWindow.Dispose()
                End If

                ' A running license thread is aborted before the controller goes away, so it
                ' cannot write into the model afterwards.
                If m_ModuleLicThread IsNot Nothing Then
                    If m_ModuleLicThread.IsAlive Then
                        m_ModuleLicThread.Abort()
                        m_ModuleLicThread = Nothing
                    End If
                End If
            End If
        End Sub

#End Region

#Region "Properties"

        Public Property Model() As clsAppModel
            Get
                Return m_oModel
            End Get
            Set(ByVal Value As clsAppModel)
                m_oModel = Value
            End Set
        End Property

        ''' <summary>
        ''' Exposes the main form with its concrete type. Callers that need frmAppView members go
        ''' through this property rather than through the untyped fView field.
        ''' </summary>
        Public Property View() As frmAppView
            Get
                Return CType(fView, frmAppView)
            End Get
            Set(ByVal Value As frmAppView)
                fView = Value
            End Set
        End Property

        Public ReadOnly Property SessionFilesView() As frmSessionFiles
            Get
                Return fSessionFiles
            End Get
        End Property

        Public ReadOnly Property HomeWorkView() As frmHomeWorkView
            Get
                Return fHomeWorkView
            End Get
        End Property

        Public ReadOnly Property BlockAppView() As frmBlockApp
            Get
                Return fBlockAppView
            End Get
        End Property

        Public ReadOnly Property ChatView() As frmChatView
            Get
                Return fChatView
            End Get
        End Property

#End Region

#Region "Utilities"

        ''' <summary>
        ''' Convenience entry point. The True argument only satisfies the marshaling signature.
        ''' </summary>
        Public Sub CheckModuleLicenses()

            CheckModuleLicenesEx(True)

        End Sub


        ''' <summary>
        ''' Asks the licensing helper for the listed product codes and turns each returned license
        ''' into model availability flags and ModuleInfo bits. It may be called from any thread and
        ''' re-invokes itself on the UI thread first. Whatever happens, including an exception, it
        ''' ends by marking licenses ready and running product activities, so any code waiting in
        ''' WaitModuleLicenses is released.
        ''' </summary>
        Public Sub CheckModuleLicenesEx(ByVal [invokerequired] As Object)

            Try
                ' Model and view updates must happen on the UI thread. The call blocks until the
                ' marshaled run finishes and then returns, so the body below never runs twice for
                ' one call.
                If APPVIEW.InvokeRequired Then
                    Dim myargs() As Object = {[invokerequired]}
                    APPVIEW.Invoke(New CheckModuleLicencesEx_Delegate(AddressOf Me.CheckModuleLicenesEx), myargs)
                    Return
                End If


                ' GetLicenses receives the product codes as one string array. A Nothing result
                ' skips the loop below, but the baseline flags set next still apply.
                Dim sLicenses As Pridelio.Licensing.License() = DRM.LicenseHelper.GetLicenses(New String() _
                {CMCCommon.ProductCodes.AP_EXAM, CMCCommon.ProductCodes.VOCAB, CMCCommon.ProductCodes.MP3, _
                CMCCommon.ProductCodes.TTS, CMCCommon.ProductCodes.LISTENING_COMPREHENSION, CMCCommon.ProductCodes.MODEL_IMITATION, _
                CMCCommon.ProductCodes.READING_PRACTICE, CMCCommon.ProductCodes.ROUND_TABLE_DISCUSSION, _
                CMCCommon.ProductCodes.EXERCISE, CMCCommon.ProductCodes.PRONOUNCE, CMCCommon.ProductCodes.TELEPHONE,
                CMCCommon.ProductCodes.INTERPRETING, CMCCommon.ProductCodes.INTERPRETING_STS, CMCCommon.ProductCodes.VIDEOPAIRING})

                ' Becomes False as soon as any returned license has no user, which later triggers
                ' the bind reminder.
                Dim userasigned As Boolean = True
                ' MP3 availability and the 1024 ModuleInfo bit are granted before any license is
                ' looked at. Several cases below set them again, but they are never cleared here.
                Model.Mp3LicenseAvailable = True
                Model.ModuleInfo = Model.ModuleInfo Or 1024
                If sLicenses IsNot Nothing Then
                    For Each license As Pridelio.Licensing.License In sLicenses
                        ' Each license only adds flags, so the order of licenses does not matter.
                        ' A code that matches no case sets nothing, but its user is still checked
                        ' below.
                        Select Case license.ProductId
                            Case CMCCommon.ProductCodes.AP_EXAM
                                Model.APTestLicenseAvailable = True
                                Model.Mp3LicenseAvailable = True
                                Model.ViewInfo = Model.ViewInfo Or ViewFlag.AproctorView
                                Model.ModuleInfo = Model.ModuleInfo Or 1024

                            Case CMCCommon.ProductCodes.VOCAB
                                Model.VocabLicenseAvailable = True

                            Case CMCCommon.ProductCodes.INTERPRETING_STS
                                Model.InterpretingSTSLicenseAvailable = True

                            Case CMCCommon.ProductCodes.MP3
                                Model.Mp3LicenseAvailable = True
                                Model.ModuleInfo = Model.ModuleInfo Or 1024

                            Case CMCCommon.ProductCodes.STUDY_PRIMARY
                                Model.TextToSpeechLicenseAvailable = True
                                Model.ModuleInfo = Model.ModuleInfo Or 2048

                            Case CMCCommon.ProductCodes.LISTENING_COMPREHENSION
                                Model.ListeningComprehensionLicenseAvailable = True

                            Case CMCCommon.ProductCodes.MODEL_IMITATION
                                Model.ModelImitationLicenseAvailable = True

                            Case CMCCommon.ProductCodes.READING_PRACTICE
                                Model.ReadingPracticeLicenseAvailable = True

                            Case CMCCommon.ProductCodes.ROUND_TABLE_DISCUSSION
                                Model.RoundTableDiscussionLicenseAvailable = True

                            Case CMCCommon.ProductCodes.EXERCISE
                                Model.ContentExerciseAvailable = True

                            Case CMCCommon.ProductCodes.PRONOUNCE
                                Model.PronounceAvailable = True
                                ' The pronounce license also carries its client feature, its name
                                ' and its holder. These are copied onto the model for later
                                ' display and use.
                                Model.PronounceClientFeature = license.pronounceClientFeature
                                Model.PronounceLicenceName = license.LicenseName
                                Model.PronounceLicenseHolder = license.LicenseUser

                            Case CMCCommon.ProductCodes.VIDEOPAIRING
                                Model.VideoPairingAvailable = True
                                Model.Mp3LicenseAvailable = True
                                'Screen Record license is not needed for VideoPairing module
                                Model.ScreenRecordAvailable = True
                                Model.ModuleInfo = Model.ModuleInfo Or 1024

                            Case CMCCommon.ProductCodes.SCREEN_RECORD
                                Model.Mp3LicenseAvailable = True
                                Model.ScreenRecordAvailable = True
                                Model.ModuleInfo = Model.ModuleInfo Or 1024

                            Case CMCCommon.ProductCodes.TELEPHONE
                                Model.TelephoneAvailable = True

                            Case CMCCommon.ProductCodes.TTS
                                Model.TextToSpeechLicenseAvailable = True

                        End Select

                        ' A missing or empty LicenseUser counts as an unbound token. One unbound
                        ' license is enough to show the reminder once after the loop.
                        If license.LicenseUser Is Nothing OrElse license.LicenseUser.Equals("") Then
                            userasigned = False
                        End If
                    Next

                    ' Adds a single notify-list entry no matter how many unbound licenses there
                    ' are. When no license is returned at all, nothing is added.
                    If Not userasigned Then
                        APPVIEW.AddToNotifyList(LOCAL.Text("ACTIVATIONTOOL_TOOLTIP_BIND", "Unbound tokens were found. Please, bind unbound tokens to an user account by clicking here."))
                    End If
                End If

            Catch ex As Exception
                ' Errors from the licensing helper are only logged. The ready flag and the product
                ' activities below still run, with whatever flags were set before the failure.
                APPLOG.WriteLine("Exception when checking module licenses: " & ex.ToString)

            End Try

            ' Polled by WaitModuleLicenses. It is set only on the UI-thread run, because the
            ' marshaling path returns before reaching here.
            Model.ModuleLicensesReady = True
            ACTIVITIES.TakeProductActivities()
        End Sub

        ''' <summary>
        ''' Blocks the calling thread in 20 ms steps until licenses are ready or the time budget
        ''' runs out. It does not throw on timeout, so callers must check ModuleLicensesReady
        ''' themselves.
        ''' </summary>
        Public Sub WaitModuleLicenses(ByVal waitms As Integer)

            ' Converts milliseconds into a number of 20 ms sleeps, with at least one. For example,
            ' 1000 ms gives 50 sleeps. 10 ms gives 0.5, raised to 1. 30 ms gives 1.5, which CInt
            ' rounds to 2.
            Dim imax As Integer = CInt(Math.Max(waitms / 20, 1))
            Dim i As Integer = 0
            Do While Not APPMODEL.ModuleLicensesReady
                If i = imax Then
                    Exit Do
                End If
                i += 1
                Thread.Sleep(20)
            Loop

        End Sub

        ''' <summary>
        ''' Shared relay to the session tab view. It does nothing until that view exists, for
        ''' example during startup.
        ''' </summary>
        Public Shared Sub ActivityChanged(ByVal oSes As clsSession)
            If APPVIEW.SesTabView Is Nothing Then
                Return
            End If
            APPVIEW.SesTabView.ActivityChanged(oSes)
        End Sub

        ''' <summary>
        ''' Lines up all highlighted students from every session to one edge, chosen by
        ''' StudentAlignmentMode. It then nudges any icons that ended up on the same spot so that
        ''' none sit exactly on top of each other.
        ''' </summary>
        Public Sub AlignSelectedStudentIcons()
            Dim oStud As clsUser
            Dim oSortedStudList As New SortedList
            Dim oAligned As New SortedList

            Dim iAlignTop, iAlignLeft As Integer

            ' Keys are the student IDs as strings, so the later passes run in string order, where
            ' "10" comes before "9". Two highlighted users with the same ID would throw on Add.
            For Each oSes As clsSession In Model.Sessions.Values
                For Each oStud In oSes.Users.Values
                    If oStud.Hilight Then
                        oSortedStudList.Add(oStud.ID.ToString, oStud)
                    End If
                Next
            Next

            ' MoveGroup and None fall through with no alignment, but the overlap pass below still
            ' runs.
            Select Case Model.StudentAlignmentMode
                ' Bottom uses the largest Y and starts from 0. For example, icons at Y 40, 90 and
                ' 60 all move to Y 90.
                Case AlignmentMode.AlignBottom
                    For Each oStud In oSortedStudList.Values
                        If oStud.Location.Y > iAlignTop Then
                            iAlignTop = oStud.Location.Y
                        End If
                    Next
                    For Each oStud In oSortedStudList.Values
                        oStud.Location = New Point(oStud.Location.X, iAlignTop)
                    Next

                ' Top starts from 10000 so that the first real Y replaces it. Icons at Y 40, 90
                ' and 60 all move to Y 40.
                Case AlignmentMode.AlignTop
                    iAlignTop = 10000
                    For Each oStud In oSortedStudList.Values
                        If oStud.Location.Y < iAlignTop Then
                            iAlignTop = oStud.Location.Y
                        End If
                    Next
                    For Each oStud In oSortedStudList.Values
                        oStud.Location = New Point(oStud.Location.X, iAlignTop)
                    Next

                ' Left takes the smallest X, starting from 10000 in the same way as Top.
                Case AlignmentMode.AlignLeft
                    iAlignLeft = 10000
                    For Each oStud In oSortedStudList.Values
                        If oStud.Location.X < iAlignLeft Then
                            iAlignLeft = oStud.Location.X
                        End If
                    Next
                    For Each oStud In oSortedStudList.Values
                        oStud.Location = New Point(iAlignLeft, oStud.Location.Y)
                    Next

                ' Right takes the largest X, starting from 0 as Bottom does.
                Case AlignmentMode.AlignRight
                    For Each oStud In oSortedStudList.Values
                        If oStud.Location.X > iAlignLeft Then
                            iAlignLeft = oStud.Location.X
                        End If
                    Next
                    For Each oStud In oSortedStudList.Values
                        oStud.Location = New Point(iAlignLeft, oStud.Location.Y)
                    Next
            End Select

            ' Records each final position as an "X_Y" key. A student whose spot is already taken
            ' steps 10 pixels right and 10 down until it reaches a free key.
            For Each oStud In oSortedStudList.Values
                iAlignLeft = oStud.Location.X
                iAlignTop = oStud.Location.Y
                ' For example, after AlignTop three icons at (100,40) stay at (100,40), (110,50)
                ' and (120,60) in processing order. Each move also redraws the icon picture.
                Do While oAligned.ContainsKey(iAlignLeft.ToString & "_" & iAlignTop.ToString)
                    iAlignLeft += 10
                    iAlignTop += 10
                    oStud.Location = New Point(iAlignLeft, iAlignTop)
                    oStud.View.SetStudPicture()
                Loop
                oAligned.Add(iAlignLeft.ToString & "_" & iAlignTop.ToString, Nothing)
            Next

        End Sub

        ''' <summary>
        ''' Moves every highlighted student who is not already in the active session into the active
        ''' session.
        ''' </summary>
        Public Sub AssignSelectedStudentsToSession()
            Dim oStud As clsUser
            Dim oSortedStudList As New SortedList

            For Each oSes As clsSession In Model.Sessions.Values
                For Each oStud In oSes.Users.Values
                    If oStud.Hilight Then
                        ' Students already in the active session are skipped, so
                        ' MoveStudentToSession never sees a move from a session into itself.
                        If oStud.SessionID <> Model.ActiveSession.ID Then
                            oSortedStudList.Add(oStud.ID.ToString, oStud)
                        End If
                    End If
                Next
            Next
            ' The moves are made after the scan, so the session user collections being read are
            ' not changed while they are enumerated.
            For Each oStud In oSortedStudList.Values
                ChangeStudentSession(oStud, oStud.SessionID, Model.ActiveSession.ID)
            Next
        End Sub

        Public Sub AddSessionUsersToThumbnailWindow(ByVal Ses As clsSession, ByVal AddRemove As Boolean)

            If fThumbNailWindow Is Nothing Then
                Exit Sub
            End If

        End Sub

#End Region

#Region "Change methods"

        ''' <summary>
        ''' Renames accepted students from the data source chosen by sNameType, pushes each new name
        ''' to the student's STM name property, and marks the class file for saving when any name
        ''' was pushed.
        ''' </summary>
        Friend Sub ChangeStudentNamesToSpecial(ByVal sNameType As StudentNameSelectionType)
            Dim oStud As clsUser

            Dim bChanged As Boolean
            Dim oOldStudents As New SortedList
            Dim oClassHandler = New clsClassFileHandler

            ' The menu checks follow the model's current StudentNameSelectionType, not the
            ' sNameType argument. The model value must already be set if the checks are to match
            ' this call.
            APPVIEW.APPMENU_STUD_NAME_WSID.Checked = Model.StudentNameSelectionType.Equals(StudentNameSelectionType.ComputerName)
            APPVIEW.APPMENU_STUD_NAME_WS_USERNAME.Checked = Model.StudentNameSelectionType.Equals(StudentNameSelectionType.UserName)
            APPVIEW.APPMENU_STUD_NAME_SOUNDDEVICE.Checked = Model.StudentNameSelectionType.Equals(StudentNameSelectionType.SoundDevice)
            APPVIEW.APPMENU_STUD_NAME_LDAP.Checked = Model.StudentNameSelectionType.Equals(StudentNameSelectionType.Ldap)
            APPVIEW.APPMENU_STUD_NAME_IPADDRESS.Checked = Model.StudentNameSelectionType.Equals(StudentNameSelectionType.IP)
            ' Restore is offered only while the names do not come from the class file.
            APPVIEW.APPMENU_STUD_NAME_RESTORE.Enabled = Not sNameType.Equals(StudentNameSelectionType.ClassFile)

            ' For the ClassFile source, the saved students are read from the current class file
            ' and keyed by WS_ID. If they cannot be read, nothing is renamed.
            If sNameType.Equals(StudentNameSelectionType.ClassFile) Then

                If Not oClassHandler.GetStudents(APPMODEL.ClassFileName, oOldStudents) Then
                    Return
                End If
            End If

            ' All users are scanned. The first block handles accepted users with a live STM
            ' connection. The ClassFile restore after it also reaches users that are not accepted,
            ' but it only pushes names for users with an STMUser.
            For Each oStud In Model.UsersList.Values
                If oStud.Accepted Then
                    If oStud.STMUser IsNot Nothing Then
                        ' A connected user without info cannot supply a name, so it becomes
                        ' "Unknown" and is left out of the STM push.
                        If oStud.STMUser.Info Is Nothing Then
                            APPLOG.WriteLine("Student name cannot be set properly, because users STM-Info-object = nothing !!!   ID: " & oStud.WS_ID)
                            oStud.Name = "Unknown"
                        Else
                            ' At most one of these source checks matches. For ClassFile none
                            ' match, so the current name is pushed unchanged, and the restore
                            ' further down sets the real value.
                            If sNameType = StudentNameSelectionType.SoundDevice Then
                                oStud.Name = GetStudentNameAddedWithSoundcardNr(oStud)
                            End If

                            If sNameType = StudentNameSelectionType.UserName Then
                                oStud.Name = oStud.STMUser.Info.UserName
                            End If

                            If sNameType = StudentNameSelectionType.IP Then
                                oStud.Name = oStud.STMUser.Info.IP

                            End If

                            ' LDAP falls back to the workstation login name when no LDAP name is
                            ' known.
                            If sNameType = StudentNameSelectionType.Ldap Then
                                'Add LDAP
                                If String.IsNullOrEmpty(oStud.LDAPName) Then
                                    oStud.Name = oStud.STMUser.Info.UserName
                                Else
                                    oStud.Name = oStud.LDAPName
                                End If
                            End If

                            ' Sent for every accepted and connected user, even when the name did
                            ' not change, so the students' side always matches the tutor's list.
                            oStud.SetSTMProperty("name", oStud.Name, True, True)
                            bChanged = True
                        End If
                    End If
                End If

                ' Only students found in the saved file by WS_ID get their saved name back. Others
                ' keep what they had.
                If sNameType = StudentNameSelectionType.ClassFile Then
                    If oOldStudents.ContainsKey(oStud.WS_ID) Then
                        Dim oSavedStud As clsUser = CType(oOldStudents(oStud.WS_ID), clsUser)
                        oStud.Name = oSavedStud.Name
                        If oStud.STMUser IsNot Nothing Then
                            oStud.SetSTMProperty("name", oStud.Name, True, True)
                            bChanged = True
                        End If
                    End If
                End If
            Next
            ' Marks the class as changed, so the exit and open flows later offer to save it.
            If bChanged Then
                APPLOG.WriteLine("Student names changed to     Special type: " & sNameType.ToString)
                APPMODEL.SaveClassfile = True
            End If

        End Sub

        ''' <summary>
        ''' Messages that arrive while no chat window exists are logged and dropped. They are not
        ''' queued.
        ''' </summary>
        Friend Sub ChatMessageReceived(ByVal oSender As clsUser, ByVal oMsg As GUIMessages.ChatMessage)
            If fChatView IsNot Nothing Then
                fChatView.ChatMessageReceived(oSender, oMsg)
            Else
                APPLOG.WriteLine(Logger.MessageLevel.Exception, "Chat message received despite Chat-window is not open. ")
            End If
        End Sub

#End Region

#Region "Subs and Functions"

        ''' <summary>
        ''' Passes a language change to the main view, the classroom controls, each tool window that
        ''' is currently open, every session controller and MySTM. Closed windows are skipped,
        ''' because they pick up the culture when they are built.
        ''' </summary>
        Friend Sub CultureChanged()
            APPVIEW.CultureChanged()
            APPMODEL.ClassroomControls.View.CultureChanged()
            If fPreferencies IsNot Nothing Then
                fPreferencies.CultureChanged()
            End If
            If fAutomonitorView IsNot Nothing Then
                fAutomonitorView.CultureChanged()
            End If
            If fChatView IsNot Nothing Then
                fChatView.CultureChanged()
            End If
            If fFilePrg IsNot Nothing Then
                fFilePrg.CultureChanged()
            End If
            If fStudMessage IsNot Nothing Then
                fStudMessage.CultureChanged()
            End If
            If fSessionFiles IsNot Nothing Then
                fSessionFiles.CultureChanged()
            End If
            If fShutdown IsNot Nothing Then
                fShutdown.CultureChanged()
            End If
            If fUpdateSW IsNot Nothing Then
                fUpdateSW.CultureChanged()
            End If
            If fIconAlign IsNot Nothing Then
                fIconAlign.CultureChanged()
            End If
            If fHomeWorkView IsNot Nothing Then
                fHomeWorkView.CultureChanged()
            End If
            If fBlockAppView IsNot Nothing Then
                fBlockAppView.CultureChanged()
            End If
            If fThumbNailWindow IsNot Nothing Then
                fThumbNailWindow.CultureChanged()
            End If

            ' An activity with a translatable name is looked up by its key, and its current name
            ' serves as the fallback text. Untranslatable names stay as they are.
            For Each oSes As clsSession In Model.Sessions.Values
                oSes.Controller.CultureChanged()
                If oSes.Activity IsNot Nothing Then
                    If oSes.Activity.NameTranslationPossible Then
                        oSes.Activity.Name = LOCAL.Text(oSes.Activity.NameKey, oSes.Activity.Name)
                    End If
                End If
            Next

            APPVIEW.SesTabView.CultureChanged()
            MySTM.CultureChanged()

        End Sub

        ''' <summary>
        ''' Undoes remote actions aimed at students: thumbnails, whiteboard, screen transfers, poll
        ''' query, browser blocking, PC lock and the classroom path property. It does nothing before
        ''' the application is fully started.
        ''' </summary>
        Friend Sub EndRemoteFunctions()
            If APPMODEL.ApplicationReadyToRocknRoll Then
                ' The flag is cleared first, so the thumbnail stop that follows is not undone by
                ' state that still reads as on.
                If APPMODEL.ThumbNailView Then
                    APPMODEL.ThumbNailView = False
                End If
                ' Classroom thumbnails are stopped through the thumbnail window when it is in use,
                ' and otherwise directly through MySTM.
                If APPMODEL.ThumbnailWindow Then
                    APPMODEL.Controller.StartThumbnailToTarget(MySTM.Classroom, False)
                Else
                    MySTM.ThumbNail(MySTM.Classroom, MYWORKSTATION, False, False)
                End If
                MySTM.WhiteBoardStop(MySTM.Classroom)

                ' Per-session thumbnails and screen transfers are ended one by one, each for the
                ' source that started it.
                For Each oSes As clsSession In Model.Sessions.Values
                    If oSes.is_thumbnail Then
                        APPLOG.WriteLine("Removing ongoing thumbnails of session " & oSes.Label)
                        oSes.ThumbNailView = False
                        MySTM.ThumbNail(oSes, MYWORKSTATION, False, False)
                    End If
                    If oSes.is_screen_receiver Then
                        APPLOG.WriteLine("Ending ongoing screen transfer of session " & oSes.Label)
                        ' If the tutor's own workstation is transferring its screen, the stop is
                        ' sent with the tutor as source. Otherwise it is sent with the student
                        ' picked as the session's transfer source.
                        If MYWORKSTATION.is_screen_transfer Then
                            MySTM.ScreenTransfer(oSes, MYWORKSTATION, False)
                            MySTM.SessionInstruct(oSes, MYWORKSTATION, False)
                        Else
                            MySTM.ScreenTransfer(oSes, oSes.ScreenTransferSourceUser, False)
                            MySTM.SessionInstruct(oSes, oSes.ScreenTransferSourceUser, False)
                        End If
                    End If
                Next

                ' The remaining calls release classroom-wide restrictions. The False arguments
                ' turn the browser block and the PC lock off.
                MYWORKSTATION.RemoveSTMProperty("PollQuery", True)
                MySTM.DisableBrowsers(False, APPMODEL.InternetBrowsers)
                MySTM.LockPC(False, False, False, False)
                MySTM.RemoveClassroomProperty(STM.Names.Workstation._Path, True, True)
            End If

        End Sub

        ''' <summary>
        ''' Closes every Active session, and then, once the app is ready, each session's own player
        ''' activity, before closing the shared player interface.
        ''' </summary>
        Friend Sub EndActivitiesAndCloseOwnPlayer()

            For Each oSes As clsSession In Model.Sessions.Values
                'End ongoing activities
                If oSes.State = SessionStates.Active Then
                    APPLOG.WriteLine("End ongoing activity of session " & oSes.Label)
                    oSes.State = SessionStates.Closed
                End If

                ' Before startup has finished the activity views may not exist, so only the
                ' session states change.
                If APPMODEL.ApplicationReadyToRocknRoll Then
                    oSes.Controller.ActivityView.CloseOwnPlayerActivity()
                End If
            Next

            'Close session player interface
            MySTM.PlayerClose()

        End Sub

        ''' <summary>
        ''' Exit without a restart request. A Nothing sRestartTutorAs makes the full overload start
        ''' the process watchdog.
        ''' </summary>
        Public Sub ExitApplication(ByVal bCheckForChanges As Boolean)
            ExitApplication(bCheckForChanges, Nothing)
        End Sub

        ''' <summary>
        ''' Asks for confirmation where needed, then shuts down in a fixed order: log the users,
        ''' stop session files, end activities, end remote functions, remember the last tutor, send
        ''' students to the corridor, then either start the watchdog or restart. The Finally block
        ''' always closes the main view and exits, even after an exception.
        ''' </summary>
        Public Sub ExitApplication(ByVal bCheckForChanges As Boolean, ByVal sRestartTutorAs As String)
            Dim dlgres As DialogResult
            Dim oAllLaunchedStudents As SortedList
            Dim sbList As System.Text.StringBuilder
            Dim oStud As clsUser


            ' A second tutor instance leaves at once, with no prompts and no changes to the class,
            ' after starting the watchdog.
            If APPMODEL.SecondTutor Then
                StartProcessWatchDog()
                Me.Dispose()
                Application.Exit()
                Return
            End If

            ' Guards against re-entry, because closing the main view can call back into this
            ' method. Each Cancel path below sets the flag back to False so that a later exit can
            ' run.
            If Model.ApplicationShuttingDown Then
                APPLOG.WriteLine("Exiting application is already in process...")
                Return
            End If
            ' Set before any dialog opens, so a second exit request made while a prompt is showing
            ' returns at once.
            Model.ApplicationShuttingDown = True

            APPLOG.WriteLine()
            APPLOG.WriteLine("Exiting application          Check for changes: " & bCheckForChanges.ToString.ToUpper(CultureInfo.InvariantCulture))

            ' if the classroom should be removed before disconnecting
            ' otherwise it will remove the classroom layout 
            MySTM.RemoveClassroom = True

            ' Prompts appear only when the caller asks for them. System-driven exits skip straight
            ' to the shutdown sequence.
            If bCheckForChanges Then

                ' Toggling TopMost pulls the main window in front of other windows without leaving
                ' it pinned on top, so the message boxes that follow are visible.
                APPVIEW.TopMost = True
                APPVIEW.TopMost = False

                'Check if there are launched programs
                oAllLaunchedStudents = New SortedList

                ' Fills the list with students who still have launched programs or files. Only
                ' then does the tutor see a list of affected student names.
                If GetStudents_by_LaunchedPrograms(oAllLaunchedStudents) Then

                    'Exist -> Show exit dialog
                    sbList = New System.Text.StringBuilder
                    For Each oStud In oAllLaunchedStudents.Values
                        sbList.Append(oStud.Name & vbCrLf)
                    Next
                    APPLOG.WriteLine(" Launched programs or documents are still open at students -> Asking to exit or not  ")
                    dlgres = MessageBox.Show(LOCAL.Text("APP_DLG_LAUNCHED_EXISTS_1", "There are launched programs or documents still open at students below") & vbCrLf & vbCrLf & sbList.ToString & vbCrLf & vbCrLf & _
                                             LOCAL.Text("APP_DLG_LAUNCHED_EXISTS_2", "Closing Tutor application closes all launched programs from the students also.") & vbCrLf & _
                                             LOCAL.Text("APP_DLG_LAUNCHED_EXISTS_3", "Continue closing?"), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                    ' Both No and Cancel stop the exit. Only Yes continues.
                    If Not (dlgres = DialogResult.Yes) Then
                        APPLOG.WriteLine(" Canceled exiting")
                        Model.ApplicationShuttingDown = False
                        Return
                    End If
                    APPLOG.WriteLine(" Exiting application... ")
                End If

                ' Cancel aborts the exit, No exits without saving, and Yes saves. A class that has
                ' never been saved first asks for a file name through the save dialog.
                If Model.SaveClassfile Then
                    APPLOG.WriteLine(" Changes in class configuration file -> Asking to save or not  ")

                    dlgres = MessageBox.Show(LOCAL.Text("CLASS_FILE_SAVE_Q", "There has been changes in class configuration. Save before exiting?"), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                    ' The dialog offers Yes, No and Cancel. Only Cancel keeps the application
                    ' running.
                    If dlgres = DialogResult.Cancel Then
                        Model.ApplicationShuttingDown = False
                        APPLOG.WriteLine(" Canceled exiting")
                        Return
                    End If
                    If dlgres = DialogResult.Yes Then
                        ' An Unknown file type means the class has no file name yet. If the save
                        ' dialog is not confirmed with OK, for example when the directory check
                        ' fails, the exit is abandoned.
                        If Model.ClassFileType = ClassFileType.Unknown AndAlso Not (ShowSaveClassWindow() = DialogResult.OK) Then
                            Model.ApplicationShuttingDown = False
                            Return
                        End If
                        If WriteClassFile(Model.ClassFileName) Then
                            APPLOG.WriteLine(" Class configuration file saved")
                        End If
                    Else
                        APPLOG.WriteLine(" Class configuration file NOT saved")
                    End If
                End If
            End If

            ' From here on the shutdown runs without further questions. Any exception only skips
            ' the rest of the steps, because the Finally block still exits.
            Try
                LogAcceptedUsers()

                If Not fSessionFiles Is Nothing Then
                    fSessionFiles.ShuttingDownApplication()
                End If

                ShowWaitMessage(LOCAL.Text("APP_STATUS_END_ACT", "Ending ongoing activities..."), APPVIEW)
                EndActivitiesAndCloseOwnPlayer()

                ShowWaitMessage(LOCAL.Text("APP_STATUS_END_REMOTE", "Ending student remote controls..."), APPVIEW)
                EndRemoteFunctions()

                ' The last tutor name is stored only when settings are writable, TutorLoginMode
                ' equals 1 and a tutor name exists.
                If APPSETTINGS.WritingPossible AndAlso APPMODEL.TutorLoginMode = 1 Then
                    If APPMODEL.TutorPreference.Name.Length > 0 Then
                        APPSETTINGS.LastTutor = APPMODEL.TutorPreference.Name
                    End If
                End If

                ' Students are sent to the corridor only after their activities and remote
                ' functions have ended.
                ShowWaitMessage(LOCAL.Text("APP_STATUS_COMMAND", "Commanding students to corridor..."), APPVIEW)
                MySTM.MoveStudentsToCorridor(MySTM.Corridor)

                ' During a system shutdown neither the watchdog nor the disconnect message is
                ' used. Otherwise the watchdog starts only when no restart is requested, because a
                ' restart uses the wait-screen program instead.
                If Not System.Environment.HasShutdownStarted Then
                    If sRestartTutorAs Is Nothing Then
                        StartProcessWatchDog()
                    End If
                    ShowWaitMessage(LOCAL.Text("APP_STATUS_DISCONNECTING", "Disconnecting..."))
                End If

                If APPVIEW IsNot Nothing Then
                    APPVIEW.NotifyIconBind.Visible = False
                End If
                ' MySTM is disposed before the elevated installer starts, so the connection is
                ' closed when the installer begins.
                If APPMODEL.ExecuteBasicLicenseInstallerAtShutdown Then
                    MySTM.Dispose()
                    If APPVIEW IsNot Nothing Then
                        APPVIEW.Visible = False
                    End If
                    ExecuteInstaller(BRAND.BASICLICENSE_UPDATE_EXE_COMMAND_RESTART)
                End If

                ' Restart path: MySTM is disposed first, then the wait-screen program is asked to
                ' relaunch this executable.
                If Not sRestartTutorAs Is Nothing Then
                    MySTM.Dispose()
                    ExecuteRestarter(sRestartTutorAs)
                End If

            Catch lex As Exception
                APPLOG.WriteLine("Exception in ExitApplication: " & lex.Message)

            Finally
                ' Always runs. The wait message is removed, layout is suspended so the closing
                ' form is not redrawn, the main view is closed and the controller is disposed
                ' before the message loop ends.
                CloseWaitMessage()
                APPVIEW.SuspendLayout()
                APPVIEW.Close()
                Me.Dispose()
                Application.Exit()
            End Try

        End Sub

        ''' <summary>
        ''' Starts the wait-screen program with a single argument string. That program shows the
        ''' restart text, waits the brand's configured delays and launches this executable again.
        ''' </summary>
        Public Shared Sub ExecuteRestarter(ByVal sTutorName As String)

            Try
                ' No restart is attempted when the main view reports a Vista system shutdown.
                If APPVIEW IsNot Nothing And APPVIEW.m_bVistaSystemShutdown Then
                    Return
                End If

                ' The wait-screen program must sit next to this executable. If it is missing, the
                ' failure is only logged.
                Dim sWaitScrExeName As String = System.Windows.Forms.Application.StartupPath & Path.DirectorySeparatorChar & BRAND.WAITSCREEN_EXENAME
                ' Passed through unchanged as the Mode value of the wait-screen program.
                Dim iMode As Integer = 4
                Dim fiWaitScreenEXE As New FileInfo(sWaitScrExeName)

                If fiWaitScreenEXE.Exists Then
                    Dim sbList As New System.Text.StringBuilder
                    sbList = sbList.Append("/")
                    sbList = sbList.Append("Mode=")
                    sbList = sbList.Append(iMode.ToString)
                    sbList = sbList.Append("/")
                    sbList = sbList.Append("RestartAppFullName=")
                    sbList = sbList.Append(System.Windows.Forms.Application.ExecutablePath)
                    sbList = sbList.Append("/")
                    sbList = sbList.Append("RestartArguments=")
                    ' Only whether sTutorName is non-empty matters here. It adds the select-tutor
                    ' switch and a space in front of the application number, and the name text
                    ' itself is not appended.
                    If sTutorName.Length > 0 Then
                        sbList = sbList.Append(BRAND.CMDLINE_ARG_SELECT_TUTOR)
                        sbList = sbList.Append(" ")
                    End If
                    sbList = sbList.Append(BRAND.CurrentBrand.THISAPPLICATION_NUMBER)
                    sbList = sbList.Append("/")
                    sbList = sbList.Append("RestartDelayBefore=")
                    sbList = sbList.Append(BRAND.WAITSCREEN_RESTART_DELAY_BEFORE)
                    sbList = sbList.Append("/")
                    sbList = sbList.Append("RestartDelayAfter=")
                    sbList = sbList.Append(BRAND.WAITSCREEN_RESTART_DELAY_AFTER)
                    sbList = sbList.Append("/")
                    sbList = sbList.Append("RestartText=")
                    sbList = sbList.Append(LOCAL.Text("APP_STATUS_RESTARTING", "Restarting..."))
                    sbList = sbList.Append("/")
                    ' The arguments read as a "/"-separated list of Name=Value pairs, for example
                    ' /Mode=4/RestartAppFullName=<exe path>/RestartArguments=…/. A Win32Exception
                    ' from the start is logged and the restart is dropped.
                    Process.Start(sWaitScrExeName, sbList.ToString)
                Else
                    APPLOG.WriteLine("WSreen.exe NOT found -> Application cannot be restarted")
                End If

            Catch winex As Win32Exception
                APPMODEL.OwnExceptionHandling = True
                LogException(winex)
            End Try

        End Sub

        ''' <summary>
        ''' Runs the brand's license update program with administrator rights through VistaSecurity,
        ''' passing sCommand unchanged. A start failure, such as a declined elevation prompt, is
        ''' logged.
        ''' </summary>
        Public Shared Sub ExecuteInstaller(ByVal sCommand As String)

            Try

                APPLOG.WriteLine("Updating license ->          Executing: " & BRAND.BASICLICENSE_UPDATE_EXE)

                Dim vsecurity = New VistaSecurity()
                vsecurity.StartProcessAsAdministrator(BRAND.BASICLICENSE_UPDATE_EXE, sCommand)
            Catch winex As Win32Exception
                LogException(winex)
            End Try

        End Sub

        ''' <summary>
        ''' Opens the configuration tool from the startup folder at a given tab and item, with
        ''' elevated rights. Nothing happens if the program is missing.
        ''' </summary>
        Public Shared Sub ExecuteStudyConfig(ByVal iTabIndex As StudyConfigTab, ByVal iItemIndex As StudyConfigItem)
            Dim fiStudyConfigEXE As New FileInfo(System.Windows.Forms.Application.StartupPath & Path.DirectorySeparatorChar & "StudyConfig.exe")

            If fiStudyConfigEXE.Exists Then
                Dim sCultureCmd As String = ""
                ' The culture is passed only after startup, when LOCAL holds the tutor's chosen
                ' culture.
                If APPMODEL.ApplicationReadyToRocknRoll Then
                    sCultureCmd = " /CULTURE=" & LOCAL.CurrentCulture
                End If

                Try
                    Dim vsecurity = New VistaSecurity()
                    ' The enum values are joined into the text as numbers, for example "/TAB=2
                    ' /ITEM=0 /CULTURE=…".
                    vsecurity.StartProcessAsAdministrator(fiStudyConfigEXE.FullName, "/TAB=" & iTabIndex & " /ITEM=" & iItemIndex & sCultureCmd)
                Catch winex As Win32Exception
                    APPMODEL.OwnExceptionHandling = True
                    LogException(winex)
                End Try
            End If

        End Sub

        ''' <summary>
        ''' Starts the classroom setup tool with elevated rights and returns its process so the
        ''' caller can wait for it. It returns Nothing when the program is missing or the start
        ''' fails.
        ''' </summary>
        Public Shared Function ExecuteSetClassroom() As Process
            Dim fiStudyConfigEXE As New FileInfo(Application.StartupPath & Path.DirectorySeparatorChar & "SetClassroom.exe")
            If Not fiStudyConfigEXE.Exists Then
                Return Nothing
            End If

            Try
                Dim vsecurity = New VistaSecurity()
                Return vsecurity.StartProcessAsAdministrator(fiStudyConfigEXE.FullName)

            Catch winex As Win32Exception
                APPMODEL.OwnExceptionHandling = True
                LogException(winex)
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' Unlike the other launchers there is no existence check. A missing program surfaces as a
        ''' Win32Exception, which is logged.
        ''' </summary>
        Public Shared Sub ExecuteRippingTool(ByVal sArguments As String)
            Dim fi As New FileInfo(System.Windows.Forms.Application.StartupPath & Path.DirectorySeparatorChar & "ExtractionTool.exe")
            Try
                Process.Start(fi.FullName, sArguments)
            Catch winex As Win32Exception
                LogException(winex)
            End Try
        End Sub

        ''' <summary>
        ''' Starts the sound device wizard and a background thread that waits for it to exit. Being
        ''' a background thread, it does not keep the application alive on exit.
        ''' </summary>
        Public Shared Sub ExecuteSoundSet(ByVal sArguments As String)
            Dim fi As New FileInfo(System.Windows.Forms.Application.StartupPath & Path.DirectorySeparatorChar & "SoundDeviceWizard.exe")
            Try
                m_SDWProc = Process.Start(fi.FullName, sArguments)
                m_SDWThread = New Thread(New ThreadStart(AddressOf clsAppController.WaitForSDW))
                m_SDWThread.IsBackground = True
                m_SDWThread.Start()
            Catch winex As Win32Exception
                LogException(winex)
            End Try
        End Sub

        ''' <summary>
        ''' Runs on the watcher thread. Once the wizard has exited, the mixer's application type is
        ''' set again, because the wizard may have changed the mixer setup.
        ''' </summary>
        Public Shared Sub WaitForSDW()
            If m_SDWProc Is Nothing Then
                Return
            End If

            ' If the wizard has already exited by the time this runs, the mixer is not touched.
            If Not m_SDWProc.HasExited Then
                m_SDWProc.WaitForExit()
                ' The domain's friendly name is normally the executable name. For example
                ' "Tutor.exe" becomes "TUTOR".
                MySTM.Statemanager.MixerOperations.SetApplicationType(AppDomain.CurrentDomain.FriendlyName.ToUpperInvariant.Replace(".EXE", ""))
            End If
        End Sub

        ''' <summary>
        ''' Reports whether the stream server lists a file whose name, without its extension and
        ''' compared trimmed and case-insensitively, equals sFileName. With no server it returns
        ''' False.
        ''' </summary>
        Public Shared Function FileExistsInStreamServer(ByVal oServer As CMCCommon.StreamerServer, ByVal sFileName As String) As Boolean
            Dim iCnt As Integer
            Dim htExistingFiles As New Hashtable
            Dim sCurFile As String

            If oServer Is Nothing Then
                Return False
            End If

            ' Each entry of Files is indexed by the filename property, giving the name stored on
            ' the server.
            For iCnt = 0 To (oServer.Files.Length - 1)
                sCurFile = CStr(oServer.Files(iCnt)(Streamer.Properties.filename))
                sCurFile = sCurFile.Trim
                ' Cuts from the last dot to the end. For example "Lesson1.mp4 " is trimmed to
                ' "Lesson1.mp4" and then becomes "Lesson1", which matches an sFileName of "
                ' lesson1".
                sCurFile = sCurFile.Remove(sCurFile.LastIndexOf("."), sCurFile.Length - sCurFile.LastIndexOf("."))
                If sCurFile.ToUpper(CultureInfo.InvariantCulture).Equals(sFileName.Trim.ToUpper(CultureInfo.InvariantCulture)) Then
                    Return True
                End If
            Next

            Return False

        End Function

        ''' <summary>
        ''' Returns a new list keyed by user ID string, so callers can loop over it while UsersList
        ''' changes.
        ''' </summary>
        Friend Function GetAcceptedUsers() As SortedList
            Dim oAccUsers As New SortedList
            Dim user As clsUser
            For Each user In Model.UsersList.Values
                If user.Accepted Then
                    oAccUsers.Add(user.ID.ToString, user)
                End If
            Next
            Return oAccUsers
        End Function

        ''' <summary>
        ''' The counters are added to, not reset, so the caller must pass zeros to get a fresh
        ''' count. Only accepted users are counted.
        ''' </summary>
        Friend Sub GetFollowingStatusCounts(ByRef iIdle As Integer, ByRef iConfused As Integer, ByRef iLost As Integer)
            For Each user As clsUser In Model.UsersList.Values
                If user.Accepted Then
                    ' Val turns a missing or non-numeric follow_status into 0. Status 1 counts as
                    ' confused, 2 as lost, and any other value as idle.
                    Select Case CInt(Val(user.GetSTMProperty("follow_status")))
                        Case 1
                            iConfused += 1
                        Case 2
                            iLost += 1
                        Case Else
                            iIdle += 1
                    End Select
                End If
            Next
        End Sub

        ''' <summary>
        ''' Hands back the monitor window's remote view after calling PassingHandle on it. It
        ''' returns Nothing when no monitor window is open.
        ''' </summary>
        Friend Function GetAutomonitorView_ScreenView() As ScreenTransfer.ScreenView
            If fAutomonitorView Is Nothing Then
                Return Nothing
            End If
            fAutomonitorView.PassingHandle()
            Return fAutomonitorView.RemoteView
        End Function

        Friend Sub UserScreenSizeInfo(oUser As clsUser)
            If fAutomonitorView IsNot Nothing Then
                fAutomonitorView.UserScreenSizeInfo(oUser)
            End If
        End Sub

        ''' <summary>
        ''' Finds the first grid spot, row by row from the top, where a classroom-sized thumbnail
        ''' would not touch any student icon. The grid step is half the minimum thumbnail size.
        ''' </summary>
        Friend Function GetFreeClassroomPoint() As Point
            Dim iX, iY As Integer
            Dim iRow As Integer
            Dim oFreeArea As New clsRectangleArea
            Dim bFree As Boolean
            ' Step sizes of the grid. For example, a minimum thumbnail of 80×60 gives steps of 40
            ' across and 30 down.
            Dim iHeight As Integer = CInt(ThumbNailSizeMin.Height / 2)
            Dim iWidth As Integer = CInt(ThumbNailSizeMin.Width / 2)

            ' The last column index that fits the classroom width. A width of 800 with a 40 step
            ' gives 19, so columns 0 to 19 are tried on every row.
            iX = (Model.ClassRoomBorders.Right - Model.ClassRoomBorders.Left) \ iWidth - 1
            iY = (Model.ClassRoomBorders.Bottom - Model.ClassRoomBorders.Top) \ iHeight - 1

            ' Rows keep growing until a free spot is found, so the search can run below the
            ' visible classroom height.
            Do While Not bFree
                For iCol As Integer = 0 To iX
                    With oFreeArea
                        .Top = iRow * iHeight
                        .Left = iCol * iWidth + BRAND.CLASSROOM_BORDERLINE_WIDTH
                        ' The candidate uses the full classroom thumbnail size, not the step size,
                        ' so a spot counts as free only when a whole icon fits there.
                        .Bottom = .Top + APPMODEL.TutorPreference.ThumbNailSizeClassroom.Height
                        .Right = .Left + APPMODEL.TutorPreference.ThumbNailSizeClassroom.Width
                    End With
                    If Not IsStudentInArea(oFreeArea) Then
                        Return New Point(oFreeArea.Left, oFreeArea.Top)
                    End If
                Next

                iRow += 1
            Loop

        End Function

        ''' <summary>
        ''' Reads the content extension subkeys from the local machine registry and returns those
        ''' whose type matches Content. It returns Nothing when there are no subkeys, and an empty
        ''' list when none match.
        ''' </summary>
        Public Shared Function GetInstalledContents(ByVal Content As ContentType) As SortedList
            Dim oExt As New clsContent
            Dim sKeys() As String
            Dim oContents As New SortedList
            Dim oCur As clsContent

            ' Each subkey name is handed to GetContent, which builds a content object from that
            ' key.
            sKeys = clsRegLocalMachine.GetSubKeyNames(BRAND.REGKEY_CONTENTEXTENSIONS)

            If sKeys Is Nothing Then
                Return Nothing
            End If
            If sKeys.Length = 0 Then
                Return Nothing
            End If
            For iCnt As Integer = 0 To (sKeys.Length - 1)
                oExt = clsRegLocalMachine.GetContent(sKeys(iCnt))
                If oExt IsNot Nothing Then
                    If oExt.Type.Equals(CInt(Content)) Then
                        oCur = oExt
                        ' The key is the subkey's position as a string, so the list sorts as text.
                        ' Position "10" comes before "2".
                        oContents.Add(iCnt.ToString, oCur)
                    End If

                End If
            Next
            Return oContents
        End Function

        ''' <summary>
        ''' Returns the location of the user with the largest Y. On a tie the first one found wins,
        ''' and an empty list gives (0,0).
        ''' </summary>
        Friend Function GetBottomMostStudLocation() As Point
            Dim oLast As New Point(0, 0)
            Dim oStud As clsUser

            For Each oStud In Model.UsersList.Values
                If oStud.Location.Y > oLast.Y Then
                    oLast = oStud.Location
                End If
            Next

            Return oLast

        End Function

        ''' <summary>
        ''' Not thread-safe and never reset, so IDs only grow during the controller's lifetime.
        ''' </summary>
        Friend Function GetNextGroupID() As Integer
            m_iGroupIDCounter += 1
            Return m_iGroupIDCounter
        End Function

        ''' <summary>
        ''' Builds a name from the computer name plus the sound device number taken from the STM
        ''' postfix property. For example, a postfix "STUDY_STUDENT2" on computer "PC05" gives
        ''' "PC05_2".
        ''' </summary>
        Public Function GetStudentNameAddedWithSoundcardNr(ByVal oStud As clsUser) As String

            Dim sNumber As String
            sNumber = CStr(oStud.GetSTMProperty(STM.Names.STM._Postfix))

            ' When there is no postfix, or it is exactly "STUDY_STUDENT", only the computer name
            ' is used.
            If sNumber Is Nothing Then
                sNumber = ""
            Else
                ' Only the fixed "STUDY_STUDENT" text is stripped. Whatever remains is appended
                ' after an underscore.
                sNumber = sNumber.Replace("STUDY_STUDENT", "")
                If sNumber.Length > 0 Then
                    sNumber = "_" & sNumber
                Else
                    sNumber = ""
                End If

            End If

            Return oStud.STMUser.Info.ComputerName & sNumber

        End Function

        'get students by LaunchedPrg distributes
        Private Function GetStudents_by_LaunchedPrograms(ByRef sNames As SortedList) As Boolean
            ' Students without an STM connection cannot report launched items and are skipped. The
            ' "*.*" pattern asks about any launched file or program.
            For Each oStud As clsUser In Model.UsersList.Values
                If oStud.STMUser Is Nothing Then
                    Continue For
                End If
                ' Or evaluates both checks, so both queries are made for every connected student.
                If (oStud.is_file_launched("*.*") Or oStud.is_program_launched("*.*")) Then
                    sNames.Add(oStud.ID.ToString, oStud)
                End If
            Next
            ' Returns True when at least one student was found. Otherwise the function ends
            ' without a Return and gives the Boolean default, False.
            If sNames.Count > 0 Then
                Return True
            End If
        End Function

        ''' <summary>
        ''' Finds a student by the "domain:wsid" key, either among the corridor students or in the
        ''' classroom user list, depending on which room oClassRoom is. Any other room gives
        ''' Nothing.
        ''' </summary>
        Friend Function GetStudentByWorkstationInfo(ByVal sWsId As String, ByVal sDomain As String, ByVal oClassRoom As STM.Objects.IClassRoom) As clsUser

            Dim sUserId As String

            If oClassRoom Is Nothing Then
                Return Nothing
            End If
            ' For example, domain "LAB" and ID "12" give "LAB:12", the same form
            ' RemoveLayoutStudents uses for excluded students.
            sUserId = sDomain & ":" & sWsId

            ' Corridor students are looked up directly in MySTM's keyed collection.
            If oClassRoom.Equals(MySTM.Corridor) Then
                If MySTM.CorridorStudents.ContainsKey(sUserId) Then
                    Return CType(MySTM.CorridorStudents.Item(sUserId), clsUser)
                Else
                    Return Nothing
                End If
            End If

            ' Classroom students are scanned linearly by WS_ID.
            If oClassRoom.Equals(MySTM.Classroom) Then
                For Each oStud As clsUser In Model.UsersList.Values
                    If oStud.WS_ID.Equals(sUserId) Then
                        Return oStud
                    End If
                Next
            End If

            Return Nothing

        End Function

        ''' <summary>
        ''' Matches a connecting STM user to a known class student, first by the configured
        ''' identification mode and then through a looser fallback. On a match, the student's stored
        ''' domain and workstation number are updated from the connection.
        ''' </summary>
        Friend Function GetStudentByUserInfo(ByVal user As STM.Objects.IUser) As clsUser
            Dim bFound As Boolean
            Dim oStud As clsUser

            If user Is Nothing Then
                Return Nothing
            End If
            oStud = Nothing


            ' A student whose WSNumber equals this fixed string is matched on name alone. Every
            ' other student must also match on domain.
            Dim iwsnumber As String = "2147483646"
            ' Only the ComputerName and UserName modes search here. Any other mode goes straight
            ' to the fallback.
            Select Case APPMODEL.StudentIdentificationSelection
                Case StudentIdentificationSelectionType.ComputerName
                    For Each oStud In Model.UsersList.Values
                        ' The comparison is exact, after upper-casing.
                        If oStud.WSNumber.ToUpperInvariant.Equals(iwsnumber) Then
                            If oStud.ComputerName.ToUpperInvariant.Equals(user.Info.ComputerName.ToUpperInvariant) Then
                                bFound = True
                                Exit For
                            End If
                        Else
                            ' Both the name and the domain must match, compared
                            ' case-insensitively.
                            If (oStud.ComputerName.ToUpperInvariant.Equals(user.Info.ComputerName.ToUpperInvariant) _
                            And oStud.WSDomain.ToUpperInvariant.Equals(user.Domain.ToUpperInvariant)) Then
                                bFound = True
                                Exit For
                            End If
                        End If
                    Next
                Case StudentIdentificationSelectionType.UserName
                    For Each oStud In Model.UsersList.Values
                        If oStud.WSNumber.ToUpperInvariant.Equals(iwsnumber) Then

                            If oStud.LoginName.ToUpperInvariant.Equals(user.Info.UserName.ToUpperInvariant) Then
                                bFound = True
                                Exit For
                            End If
                        Else

                            If (oStud.LoginName.ToUpperInvariant.Equals(user.Info.UserName.ToUpperInvariant) _
                            And oStud.WSDomain.ToUpperInvariant.Equals(user.Domain.ToUpperInvariant)) Then
                                bFound = True
                                Exit For
                            End If
                        End If
                    Next
            End Select

            ' The fallback only considers students whose WSDomain equals their own ID string. For
            ' those, a match on computer name, login name or MAC address is enough.
            If Not bFound Then
                For Each oStud In Model.UsersList.Values
                    ' The order of the checks matters: computer name wins over login name, which
                    ' wins over MAC.
                    If oStud.WSDomain.Equals(oStud.ID.ToString) Then
                        If oStud.ComputerName.ToUpperInvariant.Equals(user.Info.ComputerName.ToUpperInvariant) Then
                            bFound = True
                            Exit For
                        End If
                        If oStud.LoginName.ToUpperInvariant.Equals(user.Info.UserName.ToUpperInvariant) Then
                            bFound = True
                            Exit For
                        End If
                        If oStud.MACAddress.ToUpperInvariant.Equals(user.Info.MAC.ToUpperInvariant) Then
                            bFound = True
                            Exit For
                        End If

                    End If
                Next
            End If

            ' The domain and workstation number are rewritten from the live connection, so a later
            ' lookup by domain can succeed directly.
            If bFound AndAlso oStud IsNot Nothing Then
                oStud.WSDomain = user.Domain
                oStud.WSNumber = user.WsId.ToString
                Return oStud
            Else
                Return Nothing
            End If

        End Function

        ''' <summary>
        ''' Parses text of the form "{Width=80, Height=60}" into a Size. It returns False and leaves
        ''' output untouched when the text is empty, shorter than that sample, or missing either
        ''' label.
        ''' </summary>
        Public Function GetSizeFromSpecificString(ByVal input As String, ByRef output As Size) As Boolean
            If input = vbNullString Then
                Return False
            End If
            If input.Length < "{Width=80, Height=60}".Length Then
                Return False
            End If
            If Not input.Contains("{Width=") Then
                Return False
            End If
            If Not input.Contains("Height=") Then
                Return False
            End If
            ' Removing the labels leaves "80, 60}". Splitting on the comma gives "80" and " 60}",
            ' and Val skips the leading space and stops at "}", giving 80 and 60.
            input = input.Replace("{Width=", "")
            input = input.Replace("Height=", "")
            input = input.Trim
            Dim v() As String = input.Split(",".ToCharArray)
            If v.Length = 2 Then
                ' Any text with a different number of commas is rejected. Non-numeric parts become
                ' 0 through Val instead of failing.
                output = New Size(CInt(Val(v(0))), CInt(Val(v(1))))
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Parses text of the form "{X=10,Y=20}" into a Point in the same way as
        ''' GetSizeFromSpecificString. The shortest accepted input is as long as "{X=0,Y=0}".
        ''' </summary>
        Public Function GetLocationFromSpecificString(ByVal input As String, ByRef output As Point) As Boolean
            If input = vbNullString Then
                Return False
            End If
            If input.Length < "{X=0,Y=0}".Length Then
                Return False
            End If
            If Not input.Contains("{X=") Then
                Return False
            End If
            If Not input.Contains("Y=") Then
                Return False
            End If
            ' "{X=10,Y=20}" becomes "10,20}", which splits into "10" and "20}". Val then gives 10
            ' and 20.
            input = input.Replace("{X=", "")
            input = input.Replace("Y=", "")
            input = input.Trim
            Dim v() As String = input.Split(",".ToCharArray)
            If v.Length = 2 Then
                output = New Point(CInt(Val(v(0))), CInt(Val(v(1))))
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Discussion is blocked while any Active session uses a VoIP audio source. Paused sessions
        ''' do not block it.
        ''' </summary>
        Friend Function IsDiscussPossible() As Boolean
            For Each oSes As clsSession In Model.Sessions.Values
                If oSes.State = SessionStates.Active Then
                    If oSes.AudioSource.VoipSource Then
                        Return False
                    End If
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Monitoring needs every session to pass the check for a single session, and is also
        ''' refused on a demo installation.
        ''' </summary>
        Friend Function IsMonitoringPossible() As Boolean
            For Each oSes As clsSession In Model.Sessions.Values
                If Not IsMonitoringPossible(oSes) Then
                    Return False
                End If
            Next

            ' Checked after the session loop, so a demo installation returns False even when all
            ' sessions pass.
            If APPMODEL.IsDemoInstallation Then
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Only an Active session that uses a loopback audio source blocks monitoring.
        ''' </summary>
        Friend Function IsMonitoringPossible(ByVal oSes As clsSession) As Boolean
            If oSes.State = SessionStates.Active AndAlso _
            oSes.AudioSource.LoopbackSource Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Same as the full overload, but shares on the local PC are rejected.
        ''' </summary>
        Public Shared Function IsUNCPath(ByVal sPath As String, ByRef sRetUNCPath As String) As Boolean
            Return IsUNCPath(sPath, False, sRetUNCPath)
        End Function

        ''' <summary>
        ''' Tries to express sPath as a UNC path that students can reach. Paths that already start
        ''' with "\\" pass through unchanged. A mapped drive is resolved to its network root.
        ''' Otherwise a Windows share on this PC whose path equals sPath is used.
        ''' </summary>
        Public Shared Function IsUNCPath(ByVal sPath As String, ByVal bAcceptLocalShare As Boolean, ByRef sRetUNCPath As String) As Boolean

            Dim oDI As DirectoryInfo
            Dim shareUNC, sRootPath, sShareName As String

            If sPath Is Nothing Then
                Return False
            ElseIf sPath.Length = 0 Then
                Return False
            End If
            ' Double quotes are removed so that quoted paths from command lines or dialogs can be
            ' parsed.
            sPath = sPath.Replace(Chr(34), "")
            ' With AlwaysShare set, every path is reported as not UNC, so callers take their own
            ' sharing route.
            If APPMODEL.AlwaysShare Then
                Return False
            End If

            ' DirectoryInfo is used only to validate the path and find its root. A malformed path
            ' returns False.
            Try
                oDI = New DirectoryInfo(sPath)
            Catch ex As Exception
                Return False
            End Try


            ' A UNC path is returned as it is, with no check that the share exists.
            If sPath.StartsWith("\\") Then
                sRetUNCPath = sPath
                Return True
            Else
                sRootPath = oDI.Root.ToString
            End If

            ' The separator is dropped from the root, so "D:\" becomes "D:", the form GetUNCpath
            ' is given.
            sRootPath = sRootPath.Replace(Path.DirectorySeparatorChar, "")

            ' A mapped drive yields its network root. For example, "D:" mapped to "\\srv\data"
            ' turns "D:\Course\x" into "\\srv\data\Course\x".
            shareUNC = Interaction.GetUNCpath(sRootPath)
            If shareUNC Is Nothing Then

                'Get WMI share name
                sShareName = GetShareName(sPath)

                ' The WMI lookup matches only a share whose path is exactly sPath, not a parent
                ' folder of it.
                If sShareName.Length > 0 Then
                    shareUNC = sShareName
                    If Len(shareUNC) > 0 Then
                        Dim bProceed As Boolean = True
                        ' Shares on this PC start with "\\" plus the machine name. They are
                        ' refused unless bAcceptLocalShare is set.
                        If bAcceptLocalShare = False Then
                            If shareUNC.StartsWith("\\" & System.Environment.MachineName) Then
                                bProceed = False
                            End If

                        End If
                        If bProceed Then
                            APPLOG.WriteLine("Windows share found          Share: " & shareUNC & "  Directory: " & sPath)
                            sRetUNCPath = shareUNC
                            Return True
                        Else
                            APPLOG.WriteLine("Windows share NOT accepted   Share: " & shareUNC & "  Directory: " & sPath & "  -- Share is in local PC --")
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                ' The drive part is replaced by the network root and the rest of the path is kept.
                sRetUNCPath = shareUNC & sPath.Remove(0, sRootPath.Length)
                Return True
            End If

            Return False

        End Function

        ''' <summary>
        ''' Reports whether any session is Active, or also Paused when bAcceptPausedState is set. It
        ''' returns on the first match.
        ''' </summary>
        Friend Function IsOngoingActivities(ByVal bAcceptPausedState As Boolean) As Boolean
            For Each oSes As clsSession In Model.Sessions.Values
                If bAcceptPausedState Then
                    If oSes.State = SessionStates.Paused Or _
                    oSes.State = SessionStates.Active Then
                        Return True
                    End If
                Else
                    If oSes.State = SessionStates.Active Then
                        Return True
                    End If
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' A call is refused while any running or paused session has an audio source that reserves
        ''' the mixer.
        ''' </summary>
        Friend Function IsSessionCallPossible() As Boolean
            For Each oSes As clsSession In Model.Sessions.Values
                If (oSes.State = SessionStates.Paused Or _
                 oSes.State = SessionStates.Active) AndAlso _
                 oSes.AudioSource IsNot Nothing Then
                    If oSes.AudioSource.ReserveMixer Then
                        Return False
                    End If
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' True as soon as any session has its whiteboard open.
        ''' </summary>
        Friend Function IsAnySessionWhiteBoard() As Boolean
            For Each oSes As clsSession In Model.Sessions.Values
                If oSes.is_whiteboard Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Asks each session whether it runs the external application oUtilType, and stops at the
        ''' first one that does.
        ''' </summary>
        Friend Function IsAnySessionExternalApp(ByVal oUtilType As Object) As Boolean
            For Each oSes As clsSession In Model.Sessions.Values
                If oSes.is_externalapp(oUtilType) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' True as soon as any session shows thumbnails.
        ''' </summary>
        Friend Function IsAnySessionThumbnail() As Boolean
            For Each oSes As clsSession In Model.Sessions.Values
                If oSes.is_thumbnail Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Sends a whiteboard stop for every session that has one open. It always returns True,
        ''' because the result of each stop is not checked.
        ''' </summary>
        Friend Function CloseAnySessionWhiteBoard() As Boolean
            Dim oSes As clsSession
            For Each oSes In Model.Sessions.Values
                If oSes.is_whiteboard Then
                    MySTM.WhiteBoardStop(oSes)
                End If
            Next

            Return True
        End Function
        ''' <summary>
        ''' Counts accepted students with unread message text. It shows the message icon with the
        ''' count in its tooltip, or hides the icon when the count is zero.
        ''' </summary>
        Public Sub VerifyHiddenMessages()
            Dim oAccUsers As New SortedList
            Dim oStud As clsUser
            Dim iCnt As Integer
            oAccUsers = GetAcceptedUsers()
            For Each oStud In oAccUsers.Values
                If oStud.MessageText IsNot Nothing AndAlso oStud.MessageText.Length > 0 Then
                    iCnt += 1
                End If
            Next
            If iCnt > 0 Then
                APPVIEW.ToolTip1.SetToolTip(APPVIEW.picMessageInfo, LOCAL.Text("APP_TTIP_MSG_INFO", "You have unread student messages!") & vbCrLf & LOCAL.Text("APP_TTIP_MSG_COUNT", "Message count:") & " " & iCnt)
            End If
            ' The tooltip is only set while there are messages, so a hidden icon keeps its last
            ' tooltip text.
            APPVIEW.picMessageInfo.Visible = Not iCnt.Equals(0)
            APPVIEW.Refresh()
        End Sub

        ''' <summary>
        ''' Tests whether any student icon from any session has a corner inside oArea. The icon size
        ''' used for the corners depends on whether thumbnail spacing is on.
        ''' </summary>
        Private Function IsStudentInArea(ByVal oArea As clsRectangleArea) As Boolean

            Dim oSes As clsSession
            Dim oStud As clsUser
            Dim oCorner As New Point
            Dim iX, iY As Integer

            iX = APPMODEL.TutorPreference.ThumbNailSizeClassroom.Width
            iY = APPMODEL.TutorPreference.ThumbNailSizeClassroom.Height

            ' With spacing on, the icon is taken at full classroom thumbnail size. Without it, at
            ' half the minimum thumbnail size, which lets icons be packed more closely.
            If APPMODEL.UseThumbnailSpacing Then
                iX = APPMODEL.TutorPreference.ThumbNailSizeClassroom.Width
                iY = APPMODEL.TutorPreference.ThumbNailSizeClassroom.Height
            Else
                iX = CInt(ThumbNailSizeMin.Width / 2)
                iY = CInt(ThumbNailSizeMin.Height / 2)
            End If

            ' The four corners are tested in turn. An icon that covers the area completely without
            ' any corner inside it is not detected.
            For Each oSes In Model.Sessions.Values
                For Each oStud In oSes.Users.Values
                    With oCorner
                        ' Check Left-Top corner
                        .X = oStud.Location.X
                        .Y = oStud.Location.Y
                        If IsInRange(oCorner, oArea) Then
                            Return True
                        End If
                        ' Check Right-Top corner
                        .X = oStud.Location.X + iX
                        If IsInRange(oCorner, oArea) Then
                            Return True
                        End If
                        ' Check Left-Bottom corner
                        .X = oStud.Location.X
                        .Y = oStud.Location.Y + iY
                        If IsInRange(oCorner, oArea) Then
                            Return True
                        End If
                        ' Check Right-Bottom corner
                        .X = oStud.Location.X + iX
                        If IsInRange(oCorner, oArea) Then
                            Return True
                        End If
                    End With
                Next
            Next

            Return False

        End Function

        ''' <summary>
        ''' Accepts only IDs that are defined values of the ProductID enum.
        ''' </summary>
        Public Shared Function IsSupportedProduct(ByVal iProductID As Integer) As Boolean
            For Each iTestID As Integer In [Enum].GetValues(GetType(ProductID))
                If iProductID = iTestID Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Checks that a stream server is known, alive and connected. At each failure it shows a
        ''' message, offering the preferences stream tab where that makes sense, and returns False.
        ''' </summary>
        Friend Function IsVideoServerReady(ByVal oServer As CMCCommon.StreamerServer) As Boolean

            ' A missing server means either that no address has been set yet, in which case the
            ' tutor is offered the settings, or that the server's answer has not arrived, in which
            ' case the tutor is asked to wait.
            If oServer Is Nothing Then
                If APPSETTINGS.SelectedStreamerAddress.Length = 0 Then
                    If MessageBox.Show(LOCAL.Text("APP_DLG_STREAMSERVER_NOTSET", "Video stream server is not set. Please add server information first.") & vbCrLf & vbCrLf & _
                    LOCAL.Text("APP_DLG_STREAMSERVER_SET_NOW", "Would you like to set video stream server settings now?"), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, _
                     MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) = DialogResult.Yes Then
                        OpenPreferencesView(frmPreferencies.TabID.LiveStream)
                    End If
                Else
                    MessageBox.Show(LOCAL.Text("APP_DLG_STREAMSERVER_NOTRECEIVED", "Video stream servers information has not received yet. Please wait few seconds and try again."), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, _
                     MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                End If
                Return False
            End If

            ' The alive and connected states come from the properties the server last reported.
            If CBool(oServer.Server(Streamer.Properties.IsAlive)) = False Then
                If MessageBox.Show(LOCAL.Text("APP_DLG_STREAMSERVER_NORESPONSE", "No response from selected video stream server. Please check that server address is correct and the server is running.") & vbCrLf & _
                LOCAL.Text("APP_DLG_STREAMSERVER_ADDRESS", "Server address:") & " " & CStr(oServer.Server(Streamer.Properties.IP)) & vbCrLf & vbCrLf & _
                 LOCAL.Text("APP_DLG_STREAMSERVER_SET_NOW", "Would you like to set video stream server settings now?"), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, _
                 MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) = DialogResult.Yes Then
                    OpenPreferencesView(frmPreferencies.TabID.LiveStream)
                End If
                Return False
            End If

            ' Reached only when the server is alive. A connection failure points the tutor at the
            ' credentials.
            If CBool(oServer.Server(Streamer.Properties.IsConnected)) = False Then
                If MessageBox.Show(LOCAL.Text("APP_DLG_STREAMSERVER_NOCONN", "Selected video stream server is not connected. Please check that user name and passwords are correct.") & vbCrLf & _
                LOCAL.Text("APP_DLG_STREAMSERVER_ADDRESS", "Server address:") & " " & CStr(oServer.Server(Streamer.Properties.IP)) & vbCrLf & vbCrLf & _
                 LOCAL.Text("APP_DLG_STREAMSERVER_SET_NOW", "Would you like to set video stream server settings now?"), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, _
                 MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) = DialogResult.Yes Then
                    OpenPreferencesView(frmPreferencies.TabID.LiveStream)
                End If
                Return False
            End If

            Return True

        End Function

        ''' <summary>
        ''' Setting PreferenciesView raises the model event, whose handler below creates and shows
        ''' the window. The tab can then be selected on the new window. Without a window, nothing
        ''' more happens.
        ''' </summary>
        Public Sub OpenPreferencesView(ByVal tabIndex As frmPreferencies.TabID)
            APPMODEL.PreferenciesView = True
            If fPreferencies Is Nothing Then
                Exit Sub
            End If
            fPreferencies.OpenPreferenceTab(tabIndex)
        End Sub

        ''' <summary>
        ''' The local server is recognised by having an AppPath property.
        ''' </summary>
        Public Shared Function IsLocalVideoServerSelected() As Boolean
            If APPMODEL.VideoStreamServer Is Nothing Then
                Return False
            Else
                Return APPMODEL.VideoStreamServer.Server(Streamer.Properties.AppPath) IsNot Nothing
            End If
        End Function

        ''' <summary>
        ''' When a local video server is selected, no local player check is needed. Otherwise the
        ''' installed player's major version from the registry must reach the brand's minimum, and a
        ''' message is shown on request when it does not.
        ''' </summary>
        Public Shared Function IsQuickTimeInstalled(ByVal bShowMsg As Boolean) As Boolean

            If IsLocalVideoServerSelected() Then
                Return True
            End If

            If RegLOCALMACHINE.QuickTimeMajorVersion < BRAND.QUICKTIME_VERSION_MIN Then
                If bShowMsg Then
                    MessageBox.Show(LOCAL.Text("APP_DLG_STREAM_NOCOMP_1", "Playing video stream cannot be done, because some of the required components are missing (or too old version). Please install mentioned components first.") & vbCrLf & vbCrLf & _
                                     LOCAL.Text("APP_DLG_STREAM_NOCOMP_2", "Install components:") & vbCrLf & "QuickTime Player V7.0 (or later)", BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, _
                                     MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                End If
                Return False
            End If
            Return True

        End Function

        ''' <summary>
        ''' Reports whether a file or extension is listed in the supported media file list next to
        ''' the executable. The list holds one extension per line.
        ''' </summary>
        Public Shared Function IsPlayerFile(ByVal sFullnameOrExt As String) As Boolean
            Dim sExt As String

            ' Input without a directory separator is compared as it is, so ".mp3" works, but a
            ' bare "clip.mp3" only matches a line reading exactly that.
            If sFullnameOrExt.LastIndexOf(Path.DirectorySeparatorChar) < 0 Then
                sExt = sFullnameOrExt
            Else
                sFullnameOrExt = sFullnameOrExt.Replace(Chr(34), "")
                sExt = Path.GetExtension(sFullnameOrExt)
            End If

            Dim sListFilePath As String = System.Windows.Forms.Application.StartupPath & Path.DirectorySeparatorChar & BRAND.SUPPORTED_MEDIAFILES_FILE
            Dim sr As StreamReader
            Dim sLine As String
            Dim fi As New FileInfo(sListFilePath)

            If Not fi.Exists Then
                APPLOG.WriteLine("IsPlayerFile/Supported mediafiles file not exists!  File: " & sListFilePath)
                Return False
            End If

            ' Opened before the Try, so a failure while opening is not caught by the handler
            ' below.
            sr = New StreamReader(sListFilePath)

            Try

                Do
                    sLine = sr.ReadLine
                    If sLine IsNot Nothing Then
                        ' The comparison is trimmed and case-insensitive, so a line " .MP3 "
                        ' matches ".mp3".
                        If sLine.ToUpper(CultureInfo.InvariantCulture).Trim.Equals(sExt.ToUpper(CultureInfo.InvariantCulture).Trim) Then
                            Return True
                        End If
                    End If
                Loop Until sLine Is Nothing
                Return False

            Catch ex As Exception
                APPLOG.WriteLine(Logger.MessageLevel.Exception, "Supported mediafiles file reading failed. File: " & sListFilePath)
                LogException(ex)
                Return False

            Finally
                If Not sr.Equals(Nothing) Then
                    sr.Close()
                End If
            End Try

        End Function

        ''' <summary>
        ''' Only the ".exe" suffix counts, in any letter case. Nothing and empty names are rejected.
        ''' </summary>
        Public Shared Function IsProgramName(ByVal sPrgName As String) As Boolean
            If sPrgName Is Nothing Then
                Return False
            ElseIf sPrgName.Length = 0 Then
                Return False
            End If
            If sPrgName.EndsWith(".exe", True, CultureInfo.InvariantCulture) Then
                Return True
            End If

            Return False
        End Function

        ''' <summary>
        ''' Refreshes the launched programs list only when that window is open.
        ''' </summary>
        Friend Sub LaunchedProgramsChanged()
            If fFilePrg Is Nothing Then
                Return
            End If
            fFilePrg.UpdateLaunchedProgramslist()
        End Sub

        ''' <summary>
        ''' Opens the address through the shell, which uses whatever handler is registered for it,
        ''' usually the default browser. On failure it returns False and puts the exception message
        ''' in sExcText.
        ''' </summary>
        Public Shared Function LaunchWWWSite(ByVal sWebAddress As String, ByRef sExcText As String) As Boolean
            Try
                APPLOG.WriteLine("Opening web site: " & sWebAddress)

                APPVIEW.AppStatusWrite(LOCAL.Text("TEXT_WEBSITE_OPENING", "Opening web site:") & " " & sWebAddress, True)
                ' A Win32Exception from the shell, for example when no handler is registered, is
                ' logged and reported through sExcText. Other exceptions are not caught here.
                Process.Start(sWebAddress)
                Return True

            Catch winex As Win32Exception
                APPLOG.WriteLine(Logger.MessageLevel.Exception, "Opening web site failed. Address: " & sWebAddress)
                LogException(winex)
                sExcText = winex.Message
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Writes the tutor workstation and every accepted student, each with how long its join
        ''' took, to the log before closing.
        ''' </summary>
        Friend Sub LogAcceptedUsers()
            Dim oStud As clsUser
            Dim ts As TimeSpan
            Dim sJointime As String
            Dim iCnt As Integer
            If MYWORKSTATION Is Nothing Then
                Return
            End If

            APPLOG.WriteLine()
            APPLOG.WriteLine("### Connected users before closing ###")

            ' Join and join-request times are tick values. Their difference, made positive by
            ' Duration, becomes the time span.
            ts = New TimeSpan(MYWORKSTATION.JoinTime - MYWORKSTATION.JoinRequestTime)
            ' Formatted as hh:mm:ss.ms with at least two digits for milliseconds. For example, 1 s
            ' and 5 ms gives "00:00:01.05", and 123 ms stays "123".
            sJointime = ts.Duration.Hours.ToString.PadLeft(2, "0"c) & ":" & _
                ts.Duration.Minutes.ToString.PadLeft(2, "0"c) & ":" & _
                ts.Duration.Seconds.ToString.PadLeft(2, "0"c) & _
                "." & ts.Duration.Milliseconds.ToString.PadLeft(2, "0"c)

            APPLOG.WriteLine("ID: " & MYWORKSTATION.ID.ToString & _
                      "  Name: " & MYWORKSTATION.Name & _
                      "  Join duration: " & sJointime)

            For Each oStud In Model.UsersList.Values
                If oStud.Accepted Then
                    ' A zero or negative difference, such as a join that was never timed, is
                    ' logged as "Cannot be defined".
                    If oStud.JoinTime - oStud.JoinRequestTime > 0 Then
                        ts = New TimeSpan(oStud.JoinTime - oStud.JoinRequestTime)
                        sJointime = ts.Duration.Hours.ToString.PadLeft(2, "0"c) & ":" & _
                            ts.Duration.Minutes.ToString.PadLeft(2, "0"c) & ":" & _
                            ts.Duration.Seconds.ToString.PadLeft(2, "0"c) & _
                            "." & ts.Duration.Milliseconds.ToString.PadLeft(2, "0"c)
                    Else
                        sJointime = "Cannot be defined"
                    End If
                    APPLOG.WriteLine("ID: " & oStud.ID.ToString & _
                                     "  Name: " & oStud.Name & _
                                     "  Join duration: " & sJointime)
                    iCnt += 1
                End If
            Next

            ' The logged count adds one for the tutor workstation line written above the students.
            APPLOG.WriteLine("### Connected users before closing   Count: " & CStr(iCnt + 1) & " ###")
            APPLOG.WriteLine()

        End Sub

        ''' <summary>
        ''' Dumps a student's model and STM properties to the log for diagnosis. Session and
        ''' Activity are read directly, so the student must already belong to a session that has an
        ''' activity.
        ''' </summary>
        Public Shared Sub LogUserInfo(ByVal oStud As clsUser)
            Dim tsTestSpan As TimeSpan
            Dim sTestResult As String

            APPLOG.WriteLine()
            APPLOG.WriteLine("----- USER-INFO -----")
            APPLOG.WriteLine("GUI properties")
            APPLOG.WriteLine("  ID:                 " & oStud.ID.ToString)
            APPLOG.WriteLine("  Name:               " & oStud.Name)
            APPLOG.WriteLine("  Position:           " & oStud.ClassroomPos)
            APPLOG.WriteLine("  WS_ID:              " & oStud.WS_ID)
            ' Position, WS_ID and session details come from the local model and are logged even
            ' for students that are not accepted.
            APPLOG.WriteLine("  Session:            " & oStud.Session.ID.ToString & _
                                                "  Label: " & oStud.Session.Label)
            APPLOG.WriteLine("  Activity:           " & oStud.Session.Activity.Type.ToString & _
                                                "  Name:  " & oStud.Session.Activity.Name)
            APPLOG.WriteLine()
            APPLOG.WriteLine("STM properties")
            If oStud.Accepted Then
                If oStud.STMUser Is Nothing Then
                    APPLOG.WriteLine("  Not available")
                Else
                    APPLOG.WriteLine("  Domain:             " & oStud.STMUser.Domain)
                    APPLOG.WriteLine("  WsId:               " & CStr(oStud.STMUser.WsId))
                    APPLOG.WriteLine("  version:            " & CStr(oStud.GetSTMProperty("version/major")) & "." & CStr(oStud.GetSTMProperty("version/minor")) & "." & CStr(oStud.GetSTMProperty("version/build")))
                    APPLOG.WriteLine("  name:               " & CStr(oStud.GetSTMProperty("name")))
                    APPLOG.WriteLine("  classroom_position: " & CStr(oStud.GetSTMProperty("classroom_position")))
                    APPLOG.WriteLine("  activity_id:        " & CStr(oStud.GetSTMProperty("activity_id")))
                    APPLOG.WriteLine("  chat_enabled:       " & CStr(oStud.GetSTMProperty("chat_enabled")))
                    APPLOG.WriteLine("  is_hidden:          " & CStr(oStud.GetSTMProperty("is_hidden")))
                    APPLOG.WriteLine("  tutor:              " & oStud.GetSTMProperty("tutor").ToString)
                    APPLOG.WriteLine()
                    APPLOG.WriteLine("Test results")
                    ' The join duration is formatted as in LogAcceptedUsers.
                    If oStud.JoinTime - oStud.JoinRequestTime > 0 Then
                        tsTestSpan = New TimeSpan(oStud.JoinTime - oStud.JoinRequestTime)
                        sTestResult = tsTestSpan.Duration.Hours.ToString.PadLeft(2, "0"c) & ":" & _
                            tsTestSpan.Duration.Minutes.ToString.PadLeft(2, "0"c) & ":" & _
                            tsTestSpan.Duration.Seconds.ToString.PadLeft(2, "0"c) & _
                            "." & tsTestSpan.Duration.Milliseconds.ToString.PadLeft(2, "0"c)
                    Else
                        sTestResult = "Cannot be defined"
                    End If
                    APPLOG.WriteLine("  Join duration:      " & sTestResult)
                End If
            Else
                APPLOG.WriteLine("  Not available")
            End If
            APPLOG.WriteLine("----- END OF USER-INFO -----")
            APPLOG.WriteLine()

        End Sub

        ''' <summary>
        ''' Moves all highlighted students by pOffset as one rigid group. The offset is first shrunk
        ''' so that no member leaves the classroom panel.
        ''' </summary>
        Friend Sub MoveSelectedStudentIcons(ByVal pOffset As Point)
            Dim oSes As clsSession
            Dim oStud As clsUser
            Dim oSortedStudList As New SortedList
            Dim pNewPosition As Point

            For Each oSes In Model.Sessions.Values
                For Each oStud In oSes.Users.Values
                    If oStud.Hilight Then
                        oSortedStudList.Add(oStud.ID.ToString, oStud)
                    End If
                Next
            Next

            ' pOffset is a copy and is changed in place. Each student that would cross an edge
            ' reduces it, so the final offset fits every member.
            For Each oStud In oSortedStudList.Values
                pNewPosition.X = oStud.Location.X + pOffset.X
                pNewPosition.Y = oStud.Location.Y + pOffset.Y

                ' Example: an offset of -30 for a student at X 20, with a border width of 5, is
                ' cut to -15, which puts that student on the border.
                If pNewPosition.X < BRAND.CLASSROOM_BORDERLINE_WIDTH Then
                    pOffset.X = BRAND.CLASSROOM_BORDERLINE_WIDTH - oStud.Location.X
                End If

                If pNewPosition.X > (APPVIEW.pnlClassroom.Width - oStud.View.StudentWidth) Then
                    pOffset.X = (APPVIEW.pnlClassroom.Width - oStud.View.StudentWidth) - oStud.Location.X
                End If

                If pNewPosition.Y < 0 Then
                    pOffset.Y = 0 - oStud.Location.Y
                End If

                If pNewPosition.Y > (APPVIEW.pnlClassroom.Height - oStud.View.StudentHeight - 3) Then
                    pOffset.Y = (APPVIEW.pnlClassroom.Height - oStud.View.StudentHeight - 3) - oStud.Location.Y
                End If
            Next

            ' One shared offset keeps the group's layout. When clamping has reduced it to zero,
            ' nothing moves.
            For Each oStud In oSortedStudList.Values
                If Not (pOffset.X = 0 And pOffset.Y = 0) Then
                    oStud.Location = New Point(oStud.Location.X + pOffset.X, oStud.Location.Y + pOffset.Y)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Runs when the model reports changed module info. It refreshes every session controller
        ''' and student view, then MySTM, the exam wizard menu, the classroom controls and the
        ''' session tabs.
        ''' </summary>
        Friend Sub ModuleInfoChanged() Handles m_oModel.ModuleInfoChanged
            Dim oSes As clsSession
            Dim oUser As clsUser
            For Each oSes In Model.Sessions.Values
                If Not oSes.Controller Is Nothing Then
                    oSes.Controller.ModuleInfoChanged()
                End If
                For Each oUser In oSes.Users.Values
                    If Not oUser.View Is Nothing Then
                        oUser.View.ModuleInfoChanged()
                    End If
                Next
            Next

            MySTM.ModuleInfoChanged()
            APPVIEW.mnuExamWizard.Enabled = clsRegLocalMachine.ExamWizardInstalled
            APPMODEL.ClassroomControls.View.ModuleInfoChanged()
            APPVIEW.SesTabView.ModuleInfoChanged()

        End Sub

        ''' <summary>
        ''' Gives every session its own copy of its activity and, on request, refreshes each
        ''' session's activity list first.
        ''' </summary>
        Friend Sub PopulateActivities(ByVal oCol As SortedList, ByVal bPopulateViews As Boolean)

            For Each oSes As clsSession In Model.Sessions.Values
                If bPopulateViews Then
                    oSes.View.UpdateActivityList(oCol)
                End If
                Dim oAct As New clsActivity

                ' An ActivityTypeID that Val reads as 0 means a built-in activity, found by type
                ' name in the preferences. Anything else is a custom activity ID.
                If Val(oSes.ActivityTypeID) = 0 Then
                    oAct = CType(APPMODEL.TutorPreference.Activities(oSes.ActivityType.ToString), clsActivity)
                Else
                    oAct = GetCustomActivityByID(oSes.ActivityTypeID)
                End If
                ' When no activity was found, the entry keyed "1" in oCol is used.
                If oAct Is Nothing Then
                    oAct = CType(oCol(CStr(1)), clsActivity)
                End If
                ' Cloning keeps one session's changes to its activity out of the preference list
                ' and out of other sessions.
                oSes.Activity = CType(oAct.Clone(), clsActivity)
            Next

        End Sub

        ''' <summary>
        ''' Scans the preference activities for a custom one with this ID. If there is none, it
        ''' returns the brand's default activity, so PopulateActivities falls back further only when
        ''' that lookup also fails.
        ''' </summary>
        Private Function GetCustomActivityByID(ByVal sid As String) As clsActivity
            Dim iCnt As Integer
            Dim oAct As clsActivity

            For iCnt = 0 To APPMODEL.TutorPreference.Activities.Count - 1
                oAct = CType(APPMODEL.TutorPreference.Activities.GetByIndex(iCnt), clsActivity)
                If Not oAct.CustomActivity Is Nothing Then
                    If oAct.CustomActivity.Id.Equals(sid) Then
                        Return oAct
                    End If
                End If
            Next

            Return CType(ACTIVITIES.Items(BRAND.DEFAULT_ACTIVITY_TYPE.ToString), clsActivity)
        End Function

        ''' <summary>
        ''' Resets every class student to not accepted, links each to its session and initializes
        ''' it. Students with blank names get numbered placeholder names.
        ''' </summary>
        Public Shared Sub PopulateStudents()

            Dim iStud As Integer = 1

            For Each oSes As clsSession In APPMODEL.Sessions.Values

                For Each oStud As clsUser In oSes.Users.Values
                    oStud.Accepted = False
                    oStud.Session = oSes
                    ' The counter runs across all sessions. For example, three unnamed students
                    ' become Unknown_1, Unknown_2 and Unknown_3 in session order.
                    If oStud.Name.Trim.Length = 0 Then
                        oStud.Name = LOCAL.Text("STUD_NAME_UNKNOWN", "Unknown") & "_" & CStr(iStud)
                        iStud += 1
                    End If
                    oStud.Initialize()

                Next

            Next

        End Sub

        ''' <summary>
        ''' Initializes each session in the model in dictionary order.
        ''' </summary>
        Friend Sub PopulateSessions()
            Dim oSes As clsSession
            For Each oSes In Model.Sessions.Values
                oSes.Initialize()
            Next
        End Sub

        ''' <summary>
        ''' Records a stream server that answered. It makes that server the current one when its IP
        ''' equals the selected address, then refreshes the windows that list servers.
        ''' </summary>
        Friend Sub StreamServerFound(ByVal oServer As CMCCommon.StreamerServer)


            ' Any older entry for the same IP is removed first, so the table always holds the
            ' latest server object and Add cannot meet a duplicate key.
            If APPMODEL.AliveStreamServers.ContainsKey(oServer.Server(Streamer.Properties.IP)) Then
                APPMODEL.AliveStreamServers.Remove(oServer.Server(Streamer.Properties.IP))
            End If
            APPMODEL.AliveStreamServers.Add(oServer.Server(Streamer.Properties.IP), oServer)

            Dim sServer As String = oServer.Server(Streamer.Properties.IP).ToString
            Dim sSelectedIP As String = APPSETTINGS.SelectedStreamerAddress

            ' Without a selected address the current server stays as it is. With one, only a
            ' matching IP replaces it, which also swaps in the newer object for the same server.
            If APPMODEL.VideoStreamServer Is Nothing Then

                If sSelectedIP.Length = 0 Then

                Else
                    If sSelectedIP.Equals(sServer) Then
                        APPMODEL.VideoStreamServer = oServer
                    End If
                End If

            Else

                If sSelectedIP.Length = 0 Then
                    If APPMODEL.VideoStreamServer.Server(Streamer.Properties.IP).Equals(oServer.Server(Streamer.Properties.IP)) Then

                    End If
                Else
                    If sSelectedIP.Equals(sServer) Then
                        APPMODEL.VideoStreamServer = oServer
                    End If
                End If
            End If

            ' The preferences list and the video selection view are refreshed after every
            ' announcement.
            If Not fPreferencies Is Nothing Then
                fPreferencies.UpdateStreamServersList()
            End If
            If APPMODEL.VideoStreamSelectView IsNot Nothing Then
                APPMODEL.VideoStreamSelectView.ServerInfoChanged()
            End If

        End Sub

        ''' <summary>
        ''' Passes a remote control start to the monitor window. Without that window the call is
        ''' ignored.
        ''' </summary>
        Friend Sub RemoteControlStart(ByVal oUser As clsUser)
            If fAutomonitorView Is Nothing Then
                Return
            End If
            fAutomonitorView.RemoteControlStart(oUser)
        End Sub

        ''' <summary>
        ''' Restores the monitor window if it is minimized before raising it, because BringToFront
        ''' does not restore a minimized window.
        ''' </summary>
        Friend Sub AutomonitorView_BringToFront()
            If fAutomonitorView IsNot Nothing Then
                If fAutomonitorView.WindowState = FormWindowState.Minimized Then
                    fAutomonitorView.WindowState = FormWindowState.Normal
                End If
                fAutomonitorView.BringToFront()
            End If
        End Sub

        ''' <summary>
        ''' Looks up a Windows file share on this PC whose path equals sPath exactly and
        ''' case-sensitively. It returns "\\&lt;machine&gt;\&lt;share name&gt;", or "" when there is
        ''' none.
        ''' </summary>
        Public Shared Function GetShareName(ByVal sPath As String) As String

            Dim arrShareNames As New List(Of String)()

            ' The WMI query lists every share on the local machine. The first share whose path
            ' matches wins.
            Dim searcher As New System.Management.ManagementObjectSearcher("select * from win32_share")
            Dim mc As New System.Management.ManagementClass("Win32_Share")

            For Each shares As System.Management.ManagementObject In searcher.Get
                ' Type is compared as text, so only the plain value "0" passes.
                If CStr(shares("Type")) = "0" Then
                    'type 0 indicates a file share (Type 2147483648 IPC$ showing cause not sure what that is.)
                    If CStr(shares("Path")).Equals(sPath) Then
                        Return "\\" & System.Environment.MachineName & "\" & CStr(shares("Name"))
                    End If
                End If
            Next

            Return ""

        End Function

        ''' <summary>
        ''' Lets the tutor pick a class to open. Before the dialog it checks the class directory and
        ''' asks to end running activities and to save a changed class. After OK it excludes the
        ''' current students, loads the chosen class and starts the corridor watcher.
        ''' </summary>
        Friend Sub ShowOpenClassWindow()

            Dim oDlgResult As DialogResult

            ' The directory check may show its own warning. The wait message is closed either way,
            ' and the flow continues even when the directory is not usable.
            ShowWaitMessage(LOCAL.Text("CTF_READING_CLASSFILES", "Reading class file(s), please wait..."), APPVIEW)

            'Verify class directory existence and permissions
            If Not VerifyTutorClassDirExistence(APPMODEL.TutorPreference.ClassDirectory, True, True) Then
                CloseWaitMessage()
            End If
            CloseWaitMessage()


            ' Paused sessions also count as ongoing. Anything but Yes stops the open.
            If IsOngoingActivities(True) Then
                oDlgResult = MessageBox.Show(LOCAL.Text("CTF_DLG_END_ACT_1", "Ongoing activities should be ended before opening new class.") & vbCrLf & vbCrLf & _
                                                LOCAL.Text("CTF_DLG_END_ACT_2", "Would you like to end them now?"), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel,
                                                MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                If oDlgResult = DialogResult.Yes Then
                    EndActivitiesAndCloseOwnPlayer()
                Else
                    Exit Sub
                End If
            End If

            ' Cancel stops the open and No discards the changes. Yes saves directly when the class
            ' has a default file, otherwise through the save dialog, and any failure stops the
            ' open.
            If APPMODEL.SaveClassfile Then
                oDlgResult = MessageBox.Show(LOCAL.Text("CLASS_FILE_CHANGE_Q", "There has been changes in class configuration. Save current class contents before opening new one?"), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                If oDlgResult = DialogResult.Cancel Then
                    Exit Sub
                ElseIf oDlgResult = DialogResult.Yes Then
                    If Model.ClassFileType = ClassFileType.Default Then
                        If WriteClassFile(Model.ClassFileName) Then
                            APPMODEL.SaveClassfile = False
                        Else
                            Exit Sub
                        End If
                    Else
                        If Not (ShowSaveClassWindow() = DialogResult.OK) Then
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' A new dialog is made for each open and disposed at the end, so the field only holds
            ' a value while the dialog is up.
            fOpenClassfile = New frmOpenClassFile
            With fOpenClassfile
                .Owner = APPVIEW
                .Location = New Point(APPVIEW.Left + APPMODEL.ClassRoomBorders.Left + 20, APPVIEW.Top + APPMODEL.ClassRoomBorders.Top + 100)
            End With

            oDlgResult = fOpenClassfile.ShowDialog()
            APPVIEW.BringToFront()
            APPVIEW.Refresh()

            ' Everything below runs only after OK. Cancel just disposes the dialog.
            If oDlgResult = DialogResult.OK Then
                Dim sClassFile As String
                Dim eFileType As ClassFileType
                Dim sInfo As String
                Dim eError As ClassFileFailure

                APPLOG.WriteLine()
                APPLOG.WriteLine("Changing class file... ")
                APPLOG.WriteLine("----------------------")
                ShowWaitMessage(LOCAL.Text("APP_CHANGING_CLASS", "Changing class. Please wait..."), APPVIEW)
                sClassFile = fOpenClassfile.SelectedClassFile
                eFileType = fOpenClassfile.SelectedClassFileType
                ' The model's file type is set before RemoveLayoutStudents and EndRemoteFunctions
                ' run.
                APPMODEL.ClassFileType = eFileType

                'Remove current layout students from classroom
                RemoveLayoutStudents()
                EndRemoteFunctions()

                ' Template and user classes keep the chosen path as the class file.
                Select Case eFileType

                    ' The empty class has no file: the file name is cleared, so no file is read
                    ' and students are not repopulated, and a later save asks for a name.
                    Case ClassFileType.EmptyClass
                        APPMODEL.ClassFileType = ClassFileType.Unknown
                        APPMODEL.ClassFileName = ""
                        APPMODEL.ClassName = ""

                    Case ClassFileType.TemplateClass
                        APPMODEL.ClassFileName = sClassFile

                    Case ClassFileType.UserClass
                        APPMODEL.ClassFileName = sClassFile

                End Select

                ' Only an empty class has no file name, so only an empty class skips reading and
                ' repopulating students.
                If APPMODEL.ClassFileName.Length > 0 Then
                    sInfo = ""
                    If ReadClassFile(APPMODEL.ClassFileName, sInfo, eError) Then
                        APPMODEL.TutorPreference.LastClass = APPMODEL.ClassName
                        WriteTutorConfigFile(APPMODEL.TutorPreference.ConfigFileName)
                    Else
                        APPMODEL.ClassFileType = ClassFileType.Unknown
                        If eError = ClassFileFailure.Incomplete Then
                            MessageBox.Show(sInfo & " " & LOCAL.Text("CLASS_FILE_SETNGS_NOTSET", "Some or all class settings may not be set.") & vbCrLf & vbCrLf & _
                                            LOCAL.Text("CLASS_FILE", "File: ") & " " & Model.ClassFileName, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                        End If
                    End If
                    ' Students are populated even when reading failed, so whatever part of the
                    ' file was read still gets initialized.
                    PopulateStudents()
                End If
                ' Activities are assigned after the class is loaded, without refreshing the views.
                Model.Controller.PopulateActivities(Model.TutorPreference.Activities, False)
                ' The active session comes from the ID the class file set. An ID missing from
                ' Sessions leaves the active session as Nothing.
                APPMODEL.ActiveSession = CType(Model.Sessions(Model.ActiveSessionID.ToString), clsSession)

                ' A freshly opened class starts out unchanged.
                APPMODEL.SaveClassfile = False
                ' Session folders are sent to MySTM for the new sessions. The watcher then waits
                ' for the excluded students to reach the corridor.
                SetSessionFilesPathsToSTM()
                StartCorridorWatcher()
            End If

            ' Disposed on both the OK and the cancel path.
            fOpenClassfile.Dispose()
            fOpenClassfile = Nothing
            APPVIEW.BringToFront()

        End Sub

        ''' <summary>
        ''' Checks that the class directory exists and, on request, that it is writable, showing
        ''' warnings when bShowException is set. A missing directory leaves the function without a
        ''' Return, which gives False.
        ''' </summary>
        Public Shared Function VerifyTutorClassDirExistence(ByVal sDir As String, ByVal bVerifyWriteAccess As Boolean, ByVal bShowException As Boolean) As Boolean
            If (New DirectoryInfo(sDir)).Exists Then

                If bVerifyWriteAccess Then
                    Return IsDirWritable(sDir, bShowException)
                Else
                    Return True
                End If
            Else
                ' The warning says the application still works but class changes will not be
                ' saved.
                If bShowException Then
                    MessageBox.Show(LOCAL.Text("CTF_DLG_CLASSDIR_ERR_6", "Tutor's class directory does not exist.") & " " & LOCAL.Text("CTF_DLG_CLASSDIR_ERR_4", "Application can be used, but changes to class will not be saved!") & " " & LOCAL.Text("CTF_DLG_CLASSDIR_ERR_2", "Tutor's class directory can be changed from Tools/Preferences/Tutor") & vbCrLf & vbCrLf & _
                                            LOCAL.Text("CTF_DLG_DIR", "Directory:") & " " & sDir, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                End If
            End If
        End Function

        ''' <summary>
        ''' Proves write access by creating, writing and deleting a probe file. It returns False for
        ''' Nothing, an empty path or any failure, after logging and optionally showing a message.
        ''' </summary>
        Public Shared Function IsDirWritable(ByVal sDir As String, ByVal bShowException As Boolean) As Boolean

            Dim sTestFile As String
            Dim sw As StreamWriter

            If sDir Is Nothing Then
                Return False
            ElseIf sDir.Length = 0 Then
                Return False
            End If

            ' A file named WriteTest.txt already in the directory is overwritten and then deleted
            ' by this check.
            sTestFile = sDir & Path.DirectorySeparatorChar & "WriteTest.txt"

            Try
                sw = New StreamWriter(sTestFile)
                sw.Write(sTestFile)
                sw.Close()
                IO.File.Delete(sTestFile)

                Return True

            Catch ex As System.UnauthorizedAccessException
                ' OwnExceptionHandling is set before logging. A missing-permission error gets a
                ' dedicated message, and every other failure gets a generic one that includes the
                ' exception text.
                APPMODEL.OwnExceptionHandling = True
                LogException(ex)
                If bShowException Then
                    MessageBox.Show(LOCAL.Text("CTF_DLG_CLASSDIR_ERR_1", "Current user does not have writing privileges to the Tutor's class directory.") & " " & LOCAL.Text("CTF_DLG_CLASSDIR_ERR_4", "Application can be used, but changes to class will not be saved!") & " " & LOCAL.Text("CTF_DLG_CLASSDIR_ERR_2", "Tutor's class directory can be changed from Tools/Preferences/Tutor") & vbCrLf & vbCrLf & _
                                            LOCAL.Text("CTF_DLG_USER", "User:") & "  " & Environment.UserName & vbCrLf & _
                                            LOCAL.Text("CTF_DLG_DIR", "Directory:") & "  " & sDir, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                End If
                Return False

            Catch ex As Exception
                APPMODEL.OwnExceptionHandling = True
                LogException(ex)
                If bShowException Then
                    MessageBox.Show(LOCAL.Text("CTF_DLG_CLASSDIR_ERR_5", "Exception when reading Tutor's class directory.") & " " & LOCAL.Text("CTF_DLG_CLASSDIR_ERR_4", "Application can be used, but changes to class will not be saved!") & " " & LOCAL.Text("CTF_DLG_CLASSDIR_ERR_2", "Tutor's class directory can be changed from Tools/Preferences/Tutor") & vbCrLf & vbCrLf & _
                                            LOCAL.Text("CTF_DLG_EXCEPTION", "Exception:") & "  " & ex.Message & vbCrLf & _
                                            LOCAL.Text("CTF_DLG_USER", "User:") & "  " & Environment.UserName & vbCrLf & _
                                            LOCAL.Text("CTF_DLG_DIR", "Directory:") & "  " & sDir, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                End If
                Return False
            End Try

        End Function

        ''' <summary>
        ''' The timer is created once and reused. Each call only enables it again, and its Tick
        ''' handler switches it off.
        ''' </summary>
        Private Sub StartCorridorWatcher()
            If Me.tmrCorridorWatcher Is Nothing Then
                tmrCorridorWatcher = New System.Windows.Forms.Timer
                ' Ticks every 2 s. With the five-tick limit in the handler, the wait gives up
                ' after about 10 s.
                tmrCorridorWatcher.Interval = 2000
            End If
            tmrCorridorWatcher.Enabled = True
        End Sub

        ''' <summary>
        ''' Sends each session's file folder to MySTM. When an alternative root is set, the folder
        ''' is the root plus the upper-cased session label, otherwise "". It always returns True.
        ''' </summary>
        Public Shared Function SetSessionFilesPathsToSTM() As Boolean
            Dim oSes As clsSession
            Dim bUseAlternative As Boolean
            Dim sAlternative As String = ""

            If APPMODEL.SessionFilesPath.Length > 0 Then
                bUseAlternative = True
            End If

            For Each oSes In APPMODEL.Sessions.Values
                If bUseAlternative Then
                    ' For example, root "D:\Files" and label "a" give "D:\Files\A".
                    sAlternative = APPMODEL.SessionFilesPath & Path.DirectorySeparatorChar & oSes.Label.ToUpper(CultureInfo.InvariantCulture)
                End If
                MySTM.SessionFolder(oSes, sAlternative, False)
            Next
            Return True
        End Function

        ''' <summary>
        ''' Empties every session of its students. Each connected student is recorded as excluded
        ''' under "domain:wsid" so the corridor watcher can wait for it. Each student is disposed
        ''' and removed from the user list, which moves it to the corridor.
        ''' </summary>
        Friend Sub RemoveLayoutStudents()
            Dim oSes As clsSession
            Dim oStud As clsUser
            APPLOG.WriteLine("Excluding current class students...")

            For Each oSes In APPMODEL.Sessions.Values

                For Each oStud In oSes.Users.Values
                    If oStud.STMUser IsNot Nothing Then
                        ' The key matches the one GetStudentByWorkstationInfo builds. A duplicate
                        ' key is skipped, so a workstation appearing twice is recorded once.
                        If Not APPMODEL.ExcludedStudents.ContainsKey(oStud.STMUser.Domain & ":" & CStr(oStud.STMUser.WsId)) Then
                            APPMODEL.ExcludedStudents.Add(oStud.STMUser.Domain & ":" & CStr(oStud.STMUser.WsId), oStud.ID)
                        End If
                    End If
                    ' The student is disposed before UserRemove, which still reads its ID and
                    ' STMUser.
                    oStud.Dispose()
                    UserRemove(oStud)
                Next

                ' Cleared after the loop, because removing items while enumerating the collection
                ' is not allowed.
                oSes.Users.Clear()
                oSes.ActivityType = BRAND.DEFAULT_ACTIVITY_TYPE

            Next
        End Sub

        ''' <summary>
        ''' Checks the class directory, then shows the save dialog. On OK it stores this class as
        ''' the last class and writes the tutor config. If the directory check fails, the function
        ''' ends without a Return and gives DialogResult.None, which callers treat as not saved.
        ''' </summary>
        Friend Function ShowSaveClassWindow() As DialogResult

            Dim oDlgRes As DialogResult

            ShowWaitMessage(LOCAL.Text("CTF_VERIFYING_CLASSDIR", "Verifying class directory permissions, please wait..."), APPVIEW)
            ' A failed check returns before any dialog, and the class stays marked as changed.
            If Not VerifyTutorClassDirExistence(APPMODEL.TutorPreference.ClassDirectory, True, True) Then
                CloseWaitMessage()
                Exit Function
            End If
            CloseWaitMessage()

            ' Any earlier dialog is disposed so that only one instance exists.
            If fSaveClassfile IsNot Nothing Then
                fSaveClassfile.Dispose()
            End If
            fSaveClassfile = New frmSaveClassfile

            With fSaveClassfile
                .Owner = APPVIEW
            End With
            ' Both windows are made topmost so the save dialog appears above everything during
            ' exit.
            APPVIEW.TopMost = True
            fSaveClassfile.TopMost = True
            fSaveClassfile.Location = New Point(APPVIEW.Left + APPMODEL.ClassRoomBorders.Left + 20, APPVIEW.Top + APPMODEL.ClassRoomBorders.Top + 100)

            oDlgRes = fSaveClassfile.ShowDialog()
            APPVIEW.BringToFront()

            ' Saving is done by the dialog itself. Here only the status, the changed flag and the
            ' last-class preference are updated.
            If oDlgRes = DialogResult.OK Then
                APPVIEW.AppStatusWrite(LOCAL.Text("CTF_STATUS_CLASS_SAVED", "Class file saved"), True)
                APPMODEL.SaveClassfile = False
                APPMODEL.TutorPreference.LastClass = APPMODEL.ClassName
                WriteTutorConfigFile(APPMODEL.TutorPreference.ConfigFileName)
            Else
                APPVIEW.AppStatusWrite(LOCAL.Text("CTF_STATUS_CLASS_SAVE_CANCELED", "Class file saving canceled"), True)
            End If

            Return oDlgRes

        End Function


        ''' <summary>
        ''' Switches the brand product names for ProdID and rebuilds the long version text from the
        ''' new application name.
        ''' </summary>
        Public Shared Sub UpdateProductNameTexts(ByVal ProdID As ProductID)

            BRAND.CurrentBrand.UpdateProductNames(ProdID)
            BRAND.THISAPPLICATION_NAME = BRAND.CurrentBrand.THISAPPLICATION_NAME
            BRAND.THISAPPLICATION_NUMBER = BRAND.CurrentBrand.THISAPPLICATION_NUMBER

            ' Company name, application name and version, for example "<company> <app>  Ver
            ' <version>".
            APPMODEL.VersionText_Long = BRAND.THISCOMPANY_NAME & " " & BRAND.THISAPPLICATION_NAME & "  Ver " & APPMODEL.VersionText
        End Sub

        ''' <summary>
        ''' Applies a student's join or leave. It informs the update, monitor, thumbnail and
        ''' system-test windows before changing Accepted, so they still see the old state while they
        ''' react.
        ''' </summary>
        Public Sub ChangeStudentAcceptStatus(ByVal oStud As clsUser, ByVal bAccepted As Boolean)
            If Not oStud Is Nothing Then

                ' CHANGE UPDATE SW WINDOW
                If Not Me.fUpdateSW Is Nothing Then
                    ' A student in the middle of an update is reported as changed. Otherwise a
                    ' join adds it to the list and a leave removes it.
                    If oStud.UpdatingSW Then
                        Me.fUpdateSW.StudentsChanged(oStud, bAccepted)
                    Else
                        If bAccepted Then
                            Me.fUpdateSW.StudentAdd(oStud)
                        Else
                            Me.fUpdateSW.StudentLeft(oStud)
                        End If
                    End If
                End If

                ' CHANGE AUTOMONITOR WINDOW IS SHOWING SO DIRCETLY NOTIFY IT AS WELL
                If Not Me.fAutomonitorView Is Nothing Then
                    ' The student is removed from monitoring and thumbnails on every status
                    ' change, a join included.
                    Me.fAutomonitorView.MonitoredUserRemove(oStud)
                End If

                ' TUTOR-464
                If Not Me.fThumbNailWindow Is Nothing Then
                    ' False stops any thumbnail the window shows for this student.
                    Me.fThumbNailWindow.ThumbnailToTarget(oStud, False)
                End If

                If APPMODEL.SystemTestActive Then
                    APPVIEW.SystemTestWindow.StudentLeft(oStud)
                End If

                ' Set only after the windows above have been notified.
                oStud.Accepted = bAccepted

                ' On leave, the session's user count is refreshed from its user collection and the
                ' following-status display is redrawn.
                If Not bAccepted Then
                    oStud.Session.UserCount = oStud.Session.Users.Count
                    APPMODEL.ClassroomControls.View.UserFollowingStatusChanged()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Moves a student to another session. In multi-student mode every accepted user sharing
        ''' the student's MAC address moves with it, all from the same old session ID.
        ''' </summary>
        Public Sub ChangeStudentSession(ByVal oStud As clsUser, ByVal iOldSesID As String, ByVal iNewSesID As String)
            Dim oUser As clsUser
            Dim oAccUsers As SortedList
            ' Several users on one PC share a MAC address, so moving one of them moves all of
            ' them.
            If APPMODEL.MultiStudent Then
                oAccUsers = New SortedList
                oAccUsers = APPMODEL.Controller.GetAcceptedUsers
                For Each oUser In oAccUsers.Values
                    If oUser.MACAddress.Equals(oStud.MACAddress) Then
                        Me.MoveStudentToSession(oUser, iOldSesID, iNewSesID)
                    End If
                Next
            Else
                Me.MoveStudentToSession(oStud, iOldSesID, iNewSesID)
            End If
        End Sub

        ''' <summary>
        ''' Moves one student between two sessions by ID and logs the reason whenever the move
        ''' cannot be made. Connected students are also moved in MySTM, and the class is marked as
        ''' changed.
        ''' </summary>
        Public Sub MoveStudentToSession(ByVal oStud As clsUser, ByVal iOldSesID As String, ByVal iNewSesID As String)
            Dim oOldSes, oNewSes As clsSession
            If Not oStud Is Nothing Then
                oOldSes = CType(Model.Sessions(iOldSesID.ToString), clsSession)
                If oOldSes.Users.ContainsKey(oStud.ID.ToString) Then
                    If Model.Sessions.ContainsKey(iNewSesID.ToString) Then
                        oNewSes = CType(Model.Sessions(iNewSesID.ToString), clsSession)
                    Else
                        APPLOG.WriteLine("Cannot change student's session. Student is not in session : " & iOldSesID.ToString & _
                                        "  Student: " & oStud.Name & _
                                        "  ID: " & oStud.ID.ToString & _
                                        " SessionID: " & oStud.SessionID.ToString)
                        Exit Sub
                    End If
                    ' A student already in the target session is left as it is.
                    If Not oNewSes.Users.ContainsKey(oStud.ID.ToString) Then
                        oStud.Session = oNewSes
                        oNewSes.Controller.StudentAdd(oStud)
                        ' The student is added to the new session before it is removed from the
                        ' old one, so it always belongs to at least one session during the move.
                        oOldSes.Controller.StudentRemove(oStud, False)
                        ' Students that are not accepted have no live session in MySTM, so only
                        ' the model is updated for them.
                        If oStud.Accepted Then
                            MySTM.ChangeStudentSession(oStud, oOldSes, oNewSes)
                        End If
                        ' Any successful move marks the class file as changed.
                        APPMODEL.SaveClassfile = True
                    Else
                        APPLOG.WriteLine("Cannot change student's session. Student already in session : " & iNewSesID.ToString & _
                                         "  Student: " & oStud.Name & _
                                         "  ID: " & oStud.ID.ToString)
                    End If
                Else
                    APPLOG.WriteLine("Cannot change student's session. Student is not in session: " & iOldSesID.ToString & _
                                        "  Student: " & oStud.Name & _
                                        "  ID: " & oStud.ID.ToString & _
                                        " SessionID: " & oStud.SessionID.ToString)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Pauses or resumes each session's activity through its controller.
        ''' </summary>
        Friend Sub PauseActivity(ByVal bPause As Boolean)
            For Each oSes As clsSession In Model.Sessions.Values
                oSes.Controller.PauseActivity(bPause)
            Next
        End Sub

        ''' <summary>
        ''' Recomputes each session's student bounds and stores their union as the model's area,
        ''' starting from the active session's bounds.
        ''' </summary>
        Friend Sub UpdateStudentLocationArea()
            Dim oSes As clsSession

            Model.ActiveSession.Controller.UpdateStudentLocationArea()
            ' A new rectangle is filled from the values of the active session's area, so widening
            ' it below does not change that session's own area.
            Dim oArea As New clsRectangleArea
            With oArea
                .Left = Model.ActiveSession.StudentsLocationArea.Left
                .Top = Model.ActiveSession.StudentsLocationArea.Top
                .Right = Model.ActiveSession.StudentsLocationArea.Right
                .Bottom = Model.ActiveSession.StudentsLocationArea.Bottom
            End With
            Model.StudentsLocationArea = oArea

            ' Each other session only widens the union. For example, areas from 10 to 200 and from
            ' 50 to 300 across give 10 to 300.
            For Each oSes In Model.Sessions.Values
                If oSes.ID <> Model.ActiveSession.ID Then
                    oSes.Controller.UpdateStudentLocationArea()
                    If oSes.StudentsLocationArea.Left < Model.StudentsLocationArea.Left Then
                        Model.StudentsLocationArea.Left = oSes.StudentsLocationArea.Left
                    End If
                    If oSes.StudentsLocationArea.Right > Model.StudentsLocationArea.Right Then
                        Model.StudentsLocationArea.Right = oSes.StudentsLocationArea.Right
                    End If
                    If oSes.StudentsLocationArea.Top < Model.StudentsLocationArea.Top Then
                        Model.StudentsLocationArea.Top = oSes.StudentsLocationArea.Top
                    End If
                    If oSes.StudentsLocationArea.Bottom > Model.StudentsLocationArea.Bottom Then
                        Model.StudentsLocationArea.Bottom = oSes.StudentsLocationArea.Bottom
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Refreshes the license user shown on the splash screen if it is open.
        ''' </summary>
        Friend Sub UpdateSplashScreenLicInfo()
            If Not fSplashScreen Is Nothing Then
                fSplashScreen.LicUser = APPMODEL.License.LicInfo.LicenseUser
            End If
        End Sub

        ''' <summary>
        ''' Dims the splash screen to 60% opacity when bHide is set, for example while another
        ''' window needs attention, and restores full opacity otherwise.
        ''' </summary>
        Friend Sub HideSplashScreen(ByVal bHide As Boolean)
            If Not fSplashScreen Is Nothing Then

                If bHide Then
                    fSplashScreen.Opacity = 0.6
                Else
                    fSplashScreen.Opacity = 1
                End If
            End If
        End Sub

        ''' <summary>
        ''' Adds a user once per ID. The classroom panels are resized, and grown when the new user
        ''' lies below the current panel height.
        ''' </summary>
        Friend Sub UserAdd(ByVal oUser As clsUser)
            If Not Model.UsersList.ContainsKey(oUser.ID.ToString) Then
                Model.UsersList.Add(oUser.ID.ToString, oUser)
                ' The argument is True when the user's Y lies beyond the panel height.
                APPVIEW.AppResizeClassroomPanels(APPVIEW.pnlClassroom.Height < oUser.Location.Y)
            End If
        End Sub

        ''' <summary>
        ''' Removes a user from the list and, while a classroom exists, moves its STM user to the
        ''' corridor. Unknown IDs are ignored.
        ''' </summary>
        Friend Sub UserRemove(ByVal oUser As clsUser)
            If Not Model.UsersList.ContainsKey(oUser.ID.ToString) Then

            Else
                Model.UsersList.Remove(oUser.ID.ToString)
                If MySTM.Classroom IsNot Nothing Then
                    ' This corridor move is what the corridor watcher waits for after
                    ' RemoveLayoutStudents.
                    MySTM.ChangeStudentClassroom(oUser.STMUser, MySTM.Classroom, MySTM.Corridor)
                    APPLOG.WriteLine("Student excluded             ID: " & oUser.ID.ToString)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Only clears the list, without moving anyone to the corridor.
        ''' </summary>
        Friend Sub UserRemoveAll()
            Model.UsersList.Clear()
        End Sub

        ''' <summary>
        ''' Always True, so no client limit applies.
        ''' </summary>
        Public Shared Function VerifyClientCount() As Boolean

            Return True

        End Function

        ''' <summary>
        ''' Always True and reports Integer.MaxValue as the number of clients that may be added.
        ''' </summary>
        Public Shared Function VerifyClientCount(ByRef iCountToAdd As Integer) As Boolean

            iCountToAdd = Integer.MaxValue
            Return True

        End Function


        ''' <summary>
        ''' Asks before monitoring while the tutor's screen is being transferred. Only Yes returns
        ''' True, and No and Cancel both refuse.
        ''' </summary>
        Public Shared Function ConfirmMonitoringDuringScreenTransfer() As Boolean
            If MYWORKSTATION.is_screen_transfer Then
                Return MessageBox.Show(LOCAL.Text("APP_DLG_CONFIRM_1", "Monitoring or remote controlling student during Tutor screen transfer is not recommended, because it causes heavy net traffic.") & vbCrLf & vbCrLf & _
                                       LOCAL.Text("APP_DLG_CONFIRM_3", "Are you sure you want to continue?"), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, _
                         MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) = DialogResult.Yes
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Asks before a screen transfer while monitoring is on, either globally or in the active
        ''' session. Only Yes returns True.
        ''' </summary>
        Public Shared Function ConfirmScreenTransferDuringMonitoring() As Boolean
            If APPMODEL.AutomonitorView Or APPMODEL.ActiveSession.AutomonitorView Then
                Return MessageBox.Show(LOCAL.Text("APP_DLG_CONFIRM_2", "Tutor screen transfer during Student monitor or remote control is not recommended, because it causes heavy net traffic.") & vbCrLf & vbCrLf & _
                                       LOCAL.Text("APP_DLG_CONFIRM_3", "Are you sure you want to continue?"), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, _
                         MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) = DialogResult.Yes
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Lets the tutor choose an executable as the player and returns its path, or "" when
        ''' cancelled. Its only use of sDefaultFile is to preselect it when that file exists.
        ''' </summary>
        Public Shared Function SelectTutorPlayer(ByVal sDefaultFile As String) As String

            Dim fd As OpenFileDialog
            Dim sInitDir As String = ""

            ' With no default, the dialog starts in Program Files.
            If sDefaultFile.Length = 0 Then

                sInitDir = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
                sDefaultFile = ""

            Else

                ' A default that no longer exists is dropped, so the dialog does not preselect a
                ' missing file.
                If Not IO.File.Exists(sDefaultFile) Then
                    sDefaultFile = ""
                End If

            End If

            fd = New OpenFileDialog
            With fd
                If sInitDir.Length > 0 Then
                    .InitialDirectory = sInitDir
                End If
                .RestoreDirectory = True
                .FileName = sDefaultFile
                .Title = LOCAL.Text("ACT_DLG_SELECT_TUTOR_PLAYER", "Select Tutor player")
                .Multiselect = False
                .CheckFileExists = True
                .Filter = "Exe (*.EXE)|*.EXE"
                If fd.ShowDialog.Equals(DialogResult.Cancel) Then
                    Return ""
                End If
                Return fd.FileName
            End With

        End Function

        ''' <summary>
        ''' Runs suggestions that should happen once per installation. For now that is only the
        ''' sound setup prompt.
        ''' </summary>
        Friend Sub CheckRunOnceExecutions()
            Dim oRunOnce As clsRunOnceFileHandler

            oRunOnce = New clsRunOnceFileHandler

            'Check SoundSet execution suggestion   -> Once
            If Not oRunOnce.SoundSetSuggested Then
                If MessageBox.Show(LOCAL.Text("APP_DLG_SOUNDSET_1", "Windows sound device playback and recording lines need to be associated so that Study Tutor is able to select correct playback and recording devices. This should be done before using Study Tutor software, however, you can also do it later in the Study Tutor 'Tools' menu under 'Sound settings'. Please note that editing the sound device settings requires that you are logged in with administrator rights.") & vbCrLf & vbCrLf & _
                                   LOCAL.Text("APP_DLG_SOUNDSET_2", "Would you like to set the Windows sound device playback and recording lines now?"), BRAND.THISAPPLICATION_NAME, _
                                   MessageBoxButtons.YesNo, _
                                   MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) = DialogResult.Yes Then

                    ExecuteSoundSet(String.Empty)
                End If
                ' The flag is set whatever the tutor answers, so the question is never asked
                ' again.
                oRunOnce.SoundSetSuggested = True
            End If

        End Sub


        ''' <summary>
        ''' Shows the About window when the model flag turns on, or disposes it when the flag turns
        ''' off. The Disposed handler clears the field.
        ''' </summary>
        Private Sub m_oModel_AboutViewChanged() Handles m_oModel.AboutViewChanged

            ' The early exits leave an already closed window alone. Only an open window is
            ' disposed.
            If Not Model.AboutView Then
                If fAboutView IsNot Nothing Then
                    fAboutView.Dispose()
                    APPVIEW.BringToFront()
                    Exit Sub
                End If
                Exit Sub
            End If

            ' One About window is reused. A repeated request only brings it to the front.
            If fAboutView Is Nothing Then
                fAboutView = New frmAbout
                With fAboutView
                    .Owner = APPVIEW
                    .Show()
                End With
            End If

            fAboutView.BringToFront()

        End Sub

        ''' <summary>
        ''' Passes the active session change to the new session's activity view. It is ignored until
        ''' the application is fully started.
        ''' </summary>
        Private Sub m_oModel_ActiveSessionChanged(ByVal oldSes As clsSession, ByVal newSes As clsSession) Handles m_oModel.ActiveSessionChanged
            If Not Model.ApplicationReadyToRocknRoll Then
                Exit Sub
            End If

            If newSes.Controller.ActivityView IsNot Nothing Then
                newSes.Controller.ActivityView.ActiveSessionChanged()
            End If

        End Sub

        ''' <summary>
        ''' Any monitored student is cleared first, then every session takes on the model's monitor
        ''' view state.
        ''' </summary>
        Private Sub m_oModel_AutomonitorStateChanged() Handles m_oModel.AutomonitorStateChanged

            If APPMODEL.MonitoredStudent IsNot Nothing Then
                APPMODEL.MonitoredStudent = Nothing
            End If

            ' Copying the value into each session lets the session views react on their own.
            For Each oSes As clsSession In Model.Sessions.Values
                oSes.AutomonitorView = Model.AutomonitorView
            Next
        End Sub

        ''' <summary>
        ''' Opens or refreshes the chat window for the model's chat group, and closes it when there
        ''' is no group. Closing triggers the handler that remembers the window's position.
        ''' </summary>
        Private Sub m_oModel_ChatGroupChanged() Handles m_oModel.ChatGroupChanged

            ' Close does not clear the field at once. fChatView_FormClosed does that.
            If Model.ChatGroup Is Nothing Then
                If Not fChatView Is Nothing Then
                    fChatView.Close()
                End If
            Else

                If Not fChatView Is Nothing Then

                Else
                    fChatView = New frmChatView
                    With fChatView
                        .Owner = APPVIEW
                        .Model = Me.Model
                        ' A first-time chat window is centred at 70% of the model's width and 90%
                        ' of its height. Afterwards the size and position saved at the last close
                        ' are used.
                        If m_ChatLocation.X = -1 Then
                            .StartPosition = FormStartPosition.CenterScreen
                            .Size = New Size(CInt(Model.Size.Width * 0.7), CInt(Model.Size.Height * 0.9))
                        Else
                            .StartPosition = FormStartPosition.Manual
                            .Location = m_ChatLocation
                            .Size = m_ChatSize
                        End If
                        .Show()
                    End With
                End If

                ' Runs for new and existing windows alike, so a minimized chat is restored before
                ' the group is refreshed.
                If fChatView.WindowState = FormWindowState.Minimized Then
                    fChatView.WindowState = FormWindowState.Normal
                End If
                fChatView.UpdateGroup()
                fChatView.BringToFront()

            End If
        End Sub

        ''' <summary>
        ''' Shows the homework window for the new target and disposes it when there is no target.
        ''' </summary>
        Private Sub m_oModel_HomeWorkTargetChanged(ByVal oNewTarget As Object) Handles m_oModel.HomeWorkTargetChanged

            ' The field is cleared here directly as well, in case the dispose did not go through
            ' the Closed handler.
            If Model.HomeWorkTarget Is Nothing Then

                If Not fHomeWorkView Is Nothing Then
                    fHomeWorkView.Dispose()
                End If
                fHomeWorkView = Nothing
                APPVIEW.BringToFront()
                Return
            End If

            ' An existing window is reused. Only a missing one is created.
            If Not fHomeWorkView Is Nothing Then

            Else
                fHomeWorkView = New frmHomeWorkView
                With fHomeWorkView
                    .Owner = APPVIEW
                    .Show()
                End With
            End If

            fHomeWorkView.UpdateTarget(oNewTarget)

            If fHomeWorkView.WindowState = FormWindowState.Minimized Then
                fHomeWorkView.WindowState = FormWindowState.Normal
            End If
            fHomeWorkView.BringToFront()

        End Sub

        ''' <summary>
        ''' Shows the block-application window for a target and closes it when the target is
        ''' cleared, following the same pattern as the homework window.
        ''' </summary>
        Private Sub m_oModel_BlockAppTargetChanged(ByVal oNewTarget As Object) Handles m_oModel.BlockAppTargetChanged

            If Model.BlockAppTarget Is Nothing Then

                If Not fBlockAppView Is Nothing Then
                    fBlockAppView.Dispose()
                End If
                fBlockAppView = Nothing
                APPVIEW.BringToFront()
                Return
            End If

            If fBlockAppView Is Nothing Then
                fBlockAppView = New frmBlockApp
                With fBlockAppView
                    .Owner = APPVIEW
                    .Show()
                End With
            End If

            fBlockAppView.UpdateTarget(oNewTarget)

            If fBlockAppView.WindowState = FormWindowState.Minimized Then
                fBlockAppView.WindowState = FormWindowState.Normal
            End If
            fBlockAppView.BringToFront()

        End Sub

        ''' <summary>
        ''' Passes a connection change to the classroom controls, each session controller and the
        ''' system test window. Every session is set to InActive first, whatever the new state.
        ''' </summary>
        Private Sub m_oModel_ConnectionChanged(ByVal bConnected As Boolean) Handles m_oModel.ConnectionChanged

            APPMODEL.ClassroomControls.View.ConnectionChanged(bConnected)
            For Each oses As clsSession In APPMODEL.Sessions.Values
                ' Each session's state is reset before its controller is told, so the controller
                ' rebuilds from a known state.
                oses.State = SessionStates.InActive
                oses.Controller.ConnectionChanged(bConnected)
            Next
            If APPMODEL.SystemTestActive Then
                APPVIEW.SystemTestWindow.ConnectionChanged(bConnected)
            End If
        End Sub

        ''' <summary>
        ''' Resets the follow_status of every accepted student to 0, which GetFollowingStatusCounts
        ''' counts as idle. The display is redrawn only when feedback was turned on.
        ''' </summary>
        Private Sub m_oModel_FeedbackEnabledChanged(ByVal bEnabled As Boolean) Handles m_oModel.FeedbackEnabledChanged

            Dim oStud As clsUser
            For Each oStud In Model.UsersList.Values
                If oStud.Accepted Then
                    ' The two boolean arguments differ from the name updates (True, False instead
                    ' of True, True).
                    oStud.SetSTMProperty("follow_status", 0, True, False)
                End If
            Next
            If bEnabled Then
                APPMODEL.ClassroomControls.View.UserFollowingStatusChanged()
            End If
        End Sub

        ''' <summary>
        ''' Opens the icon alignment window, or raises it if it is already open, and stops any
        ''' student monitoring while aligning. A False value does nothing here, because closing is
        ''' handled by the window's own close event.
        ''' </summary>
        Private Sub m_oModel_IconAlignViewChanged(ByVal bVisible As Boolean) Handles m_oModel.IconAlignViewChanged

            If bVisible Then
                If fIconAlign Is Nothing Then
                    fIconAlign = New frmAlignTools
                    With fIconAlign
                        .Owner = APPVIEW
                        If m_IconAlignLocation.X = -1 Then
                            .Location = New Point(APPVIEW.Left + APPMODEL.ClassRoomBorders.Left + 10, APPVIEW.Top)
                        Else
                            .Location = m_IconAlignLocation
                        End If
                        .Show()
                    End With
                End If
                fIconAlign.BringToFront()
                ' Monitoring is switched off so that clicks on icons are used for alignment.
                If Model.MonitoredStudent IsNot Nothing Then
                    Model.MonitoredStudent = Nothing
                End If

            End If
        End Sub

        ''' <summary>
        ''' Opens or updates the student message window when a new student message arrives, and
        ''' closes it when the receiver is cleared. Nothing happens unless NewStudentMessage is set.
        ''' </summary>
        Private Sub m_oModel_MessageReceiverChanged() Handles m_oModel.MessageReceiverChanged

            Dim oStud As clsUser

            If Model.MessageReceiver Is Nothing Then

                ' Closing leads to fStudMessage_Closed, which clears the receiver and the field.
                If APPMODEL.NewStudentMessage Then

                    If Not fStudMessage Is Nothing Then
                        fStudMessage.Close()
                    End If
                End If

            Else
                If APPMODEL.NewStudentMessage Then

                    If fStudMessage Is Nothing Then
                        fStudMessage = New frmStudMessage
                        With fStudMessage
                            .Owner = APPVIEW
                            .Model = Me.Model
                            .Show()
                        End With
                    End If

                    ' Only a student receiver brings along existing text, which is shown with a
                    ' ">>" prefix.
                    If TypeOf Model.MessageReceiver Is clsUser Then
                        oStud = CType(Model.MessageReceiver, clsUser)
                        fStudMessage.SetMessageText(">> " & oStud.MessageText & vbCrLf & vbCrLf)
                    End If

                    With fStudMessage
                        If .WindowState = FormWindowState.Minimized Then
                            .WindowState = FormWindowState.Normal
                        End If
                        .UpdateReceiver()
                        .BringToFront()
                    End With
                End If

            End If
        End Sub

        ''' <summary>
        ''' Clears the monitor flag on all users, undoes the multi-student highlight if any
        ''' monitored user existed in that mode, then flags the newly monitored student if it is
        ''' still in the list.
        ''' </summary>
        Private Sub m_oModel_MonitoredStudentChanged() Handles m_oModel.MonitoredStudentChanged

            Dim oStud As clsUser
            Dim bMultiStudent As Boolean

            ' bMultiStudent is only set when at least one user was being monitored, so the
            ' highlight is undone only in that case.
            For Each oStud In Model.UsersList.Values
                If oStud.MonitorView Then
                    oStud.MonitorView = False
                    bMultiStudent = APPMODEL.MultiStudent
                End If
            Next

            ' Every user's multi-student highlight is cleared, not only the one that was
            ' monitored.
            If bMultiStudent Then
                For Each oStud In Model.UsersList.Values
                    oStud.View.HighlightMultiStudent(False)
                Next
            End If

            ' The new student is flagged only while it is still in the user list.
            If APPMODEL.MonitoredStudent IsNot Nothing Then
                oStud = CType(Model.MonitoredStudent, clsUser)
                If Model.UsersList.ContainsKey(oStud.ID.ToString) Then
                    oStud.MonitorView = True
                End If
            End If

        End Sub

        ''' <summary>
        ''' Opens the monitor window with the model's monitored users and starts monitoring, or
        ''' closes the window and clears the session flags when the set is Nothing.
        ''' </summary>
        Private Sub m_oModel_MonitoredUsersChanged() Handles m_oModel.MonitoredUsersChanged
            Dim iStretchMode As Integer
            ' Close leads to fAutomonitorView_FormClosed, which saves the window bounds and resets
            ' the model flags.
            If m_oModel.MonitoredUsers Is Nothing Then
                If Not fAutomonitorView Is Nothing Then
                    fAutomonitorView.Close()
                End If
                'TUTOR-1149
                For Each oSes As clsSession In Model.Sessions.Values
                    oSes.AutomonitorView = False
                Next
                Return
            End If

            iStretchMode = APPMODEL.TutorPreference.RemoteStretchMode

            ' The first window uses its own first-run placement. Later ones reuse the bounds saved
            ' at the last close.
            If fAutomonitorView Is Nothing Then
                fAutomonitorView = New frmAutomonitorView
                With fAutomonitorView
                    .Model = Me.m_oModel
                    .StartPosition = FormStartPosition.Manual
                    If m_MonitorLocation.X = -1 Then
                        .FirstExecution = True
                    Else
                        .FirstExecution = False
                        .StartPosition = FormStartPosition.Manual
                        .Location = m_MonitorLocation
                        .Size = m_MonitorSize
                    End If
                    .StretchMode = CType(iStretchMode, RemoteStretchMode)
                    .Show()
                End With
                If fAutomonitorView.WindowState = FormWindowState.Minimized Then
                    fAutomonitorView.WindowState = FormWindowState.Normal
                End If
                fAutomonitorView.BringToFront()
            End If

            ' The monitored list is rebuilt from scratch each time, adding only accepted users, so
            ' users that have left are dropped.
            fAutomonitorView.MonitoredUsersRemoveAll()
            Dim oStud As clsUser
            For Each oStud In m_oModel.MonitoredUsers.Values
                If oStud.Accepted Then
                    fAutomonitorView.MonitoredUserAdd(oStud)
                End If
            Next
            fAutomonitorView.StretchMode = CType(iStretchMode, RemoteStretchMode)
            fAutomonitorView.MonitoringStart()
        End Sub

        ''' <summary>
        ''' Creates the preferences window the first time it is requested, then brings it forward. A
        ''' False value is handled by the close handler.
        ''' </summary>
        Private Sub m_oModel_PreferenciesViewChanged() Handles m_oModel.PreferenciesViewChanged

            If Model.PreferenciesView Then
                If fPreferencies Is Nothing Then
                    fPreferencies = New frmPreferencies()
                    With fPreferencies
                        .Owner = APPVIEW
                        If m_PreferenciesLocation.X = -1 Then
                            ' The first placement sits just to the right of the active session's
                            ' background panel.
                            .Location = New Point(APPVIEW.Left + APPMODEL.ActiveSession.View.picSesBG.Width + 10, APPVIEW.Top + APPMODEL.ActiveSession.View.picSesBG.Top)
                        Else
                            .Location = m_PreferenciesLocation
                        End If
                        .Show()
                    End With
                End If
                fPreferencies.BringToFront()
            End If

        End Sub

        ''' <summary>
        ''' Uses the selected student either to move that student into the active session or as the
        ''' screen transfer source, depending on the selection state.
        ''' </summary>
        Private Sub m_oModel_SelectedStudentChanged() Handles m_oModel.SelectedStudentChanged

            Dim oSes As clsSession
            ' The session move reads the active session's own selection state. The screen-source
            ' branch below reads the model's state.
            If Model.ActiveSession.StudentSelectionState = StudSelectionState.StudentSelection Then
                ChangeStudentSession(Model.SelectedStudent, Model.SelectedStudent.Session.ID, Model.ActiveSession.ID)
                APPVIEW.AppStatusWrite(LOCAL.Text("SES_STUD_ADDED", "Student added to session") & " " & Model.ActiveSession.Label & "    " & Model.SelectedStudent.Name, True)

            ElseIf Model.StudentSelectionState = StudSelectionState.ScreenTransferSource Then
                ' The source is copied to every session, and selection mode ends before the
                ' transfer requests are sent.
                Model.ScreenTransferSourceUser = Model.SelectedStudent
                For Each oSes In Model.Sessions.Values
                    oSes.ScreenTransferSourceUser = Model.SelectedStudent
                Next
                Model.StudentSelectionState = StudSelectionState.None

                ' And, not AndAlso, so both the transfer and the instruct request are sent even if
                ' the first fails. Success is reported only when both succeed.
                If MySTM.ScreenTransfer(Model.ScreenTransferSourceUser, True) And MySTM.ClassroomInstruct(Model.ScreenTransferSourceUser, True) Then
                    APPVIEW.AppStatusWrite(LOCAL.Text("SES_SCREENSOURCE_SETTO", "Screen transfer source set to") & " " & Model.ScreenTransferSourceUser.Name, True)
                Else
                    APPVIEW.AppStatusWrite(LOCAL.Text("SES_SCREENSOURCE_SET_FAILED", "Screen transfer source selection failed"))
                End If
            End If

        End Sub


        ''' <summary>
        ''' Appends the tutor folder name to a non-empty path and writes it to the current user's
        ''' registry for students. It then asks the player to reload its settings.
        ''' </summary>
        Private Sub m_oModel_SessionFilesPathChanged(ByVal sPath As String) Handles m_oModel.SessionFilesPathChanged

            If Not sPath Is Nothing Then
                If sPath.Length > 0 Then
                    ' For example, "D:\Share\" and "D:\Share" both become "D:\Share\" plus the
                    ' folder name. An empty path is written as it is.
                    If sPath.EndsWith(Path.DirectorySeparatorChar.ToString) Then
                        sPath &= TEXT_TUTOR_FOLDER
                    Else
                        sPath &= Path.DirectorySeparatorChar & TEXT_TUTOR_FOLDER
                    End If
                End If
                ' Skipped only when the path is Nothing. An empty string is still written.
                RegCURRENTUSER.TutorFilesPathToStudentBranch = sPath
                SendUpdateRequestToTutorPlayer()
            End If
            If Not Model.ApplicationReadyToRocknRoll Then
                Return
            End If
        End Sub

        ''' <summary>
        ''' Shows the session files window for a new target. When the window cannot load the target,
        ''' it is closed and the cursor reset.
        ''' </summary>
        Private Sub m_oModel_SessionFilesTargetChanged() Handles m_oModel.SessionFilesTargetChanged

            If Not Model.SessionFilesTarget Is Nothing Then
                If fSessionFiles Is Nothing Then
                    fSessionFiles = New frmSessionFiles
                    With fSessionFiles
                        If m_SesFilesLocation.X = -1 Then
                            .StartPosition = FormStartPosition.CenterScreen
                            .Height = APPVIEW.Height - 170
                        Else
                            .StartPosition = FormStartPosition.Manual
                            .Size = m_SesFilesSize
                            .Location = m_SesFilesLocation
                        End If
                        .SessionFilesHeight = m_SesFilesHeight
                        .Owner = APPVIEW
                        .Model = Me.Model
                        .Show()
                    End With
                End If

                If fSessionFiles.WindowState = FormWindowState.Minimized Then
                    fSessionFiles.WindowState = FormWindowState.Normal
                End If

                ' UpdateTarget decides whether the window stays open.
                If fSessionFiles.UpdateTarget Then
                    fSessionFiles.BringToFront()
                Else
                    fSessionFiles.Close()
                    APPVIEW.Cursor = Cursors.Default
                End If
            End If
        End Sub

        ''' <summary>
        ''' Shows the splash screen or removes it. Removal disposes the splash and makes the main
        ''' window visible.
        ''' </summary>
        Private Sub m_oModel_SplashScreenViewChanged() Handles m_oModel.SplashScreenViewChanged

            ' The main view is shown only when a splash screen was actually open.
            If Not Model.SplashScreenView Then
                If fSplashScreen IsNot Nothing Then
                    fSplashScreen.Dispose()
                    APPVIEW.Visible = True
                    APPVIEW.BringToFront()
                    Exit Sub
                End If
                Exit Sub
            End If

            ' The splash shows the licensed user and is owned by the main view, so it stays above
            ' it.
            If fSplashScreen Is Nothing Then
                fSplashScreen = New frmSplashScreen
                With fSplashScreen
                    .LicUser = APPMODEL.License.LicInfo.LicenseUser
                    .Owner = APPVIEW
                    .Show()
                End With
            End If
            fSplashScreen.BringToFront()
            ' Any earlier wait screen is closed once the splash is visible.
            CloseWaitScreen()
        End Sub

        ''' <summary>
        ''' Shows the cursor for the current alignment mode over the classroom panel. It reads the
        ''' mode from the model, not from the event argument.
        ''' </summary>
        Private Sub m_oModel_StudentAlignmentModeChanged(ByVal Mode As AlignmentMode) Handles m_oModel.StudentAlignmentModeChanged

            Select Case APPMODEL.StudentAlignmentMode
                Case AlignmentMode.MoveGroup
                    ' Cursors are loaded from embedded resources named relative to this class's
                    ' namespace, so a renamed resource or namespace makes the load throw.
                    APPVIEW.pnlClassroom.Cursor = New Cursor(Me.GetType, "MoveGroup.CUR")
                Case AlignmentMode.AlignBottom
                    APPVIEW.pnlClassroom.Cursor = New Cursor(Me.GetType, "AlignBottom.CUR")
                Case AlignmentMode.AlignLeft
                    APPVIEW.pnlClassroom.Cursor = New Cursor(Me.GetType, "AlignLeft.CUR")
                Case AlignmentMode.AlignRight
                    APPVIEW.pnlClassroom.Cursor = New Cursor(Me.GetType, "AlignRight.CUR")
                Case AlignmentMode.AlignTop
                    APPVIEW.pnlClassroom.Cursor = New Cursor(Me.GetType, "AlignTop.CUR")
                Case AlignmentMode.None
                    APPVIEW.pnlClassroom.Cursor = APPVIEW.Cursor
            End Select

        End Sub

        ''' <summary>
        ''' Copies the model's selection area into every session.
        ''' </summary>
        Private Sub m_oModel_StudentSelectionAreaChanged() Handles m_oModel.StudentSelectionAreaChanged
            Dim oSes As clsSession
            For Each oSes In Model.Sessions.Values
                oSes.StudentSelectionArea = Model.StudentSelectionArea
            Next
        End Sub

        ''' <summary>
        ''' Sets the cursor and status text for the new selection state and copies the state into
        ''' every session.
        ''' </summary>
        Private Sub m_oModel_StudentSelectionStateChanged() Handles m_oModel.StudentSelectionStateChanged
            Dim oSes As clsSession

            If Model.StudentSelectionState = StudSelectionState.None Then
                APPVIEW.Cursor = Cursors.Default
                APPVIEW.AppStatusWrite(LOCAL.Text("SES_STUD_SELECTION_ENDED", "Student selection ended"), True)
            ElseIf Model.StudentSelectionState = StudSelectionState.Talking Then
                APPVIEW.Cursor = New Cursor(Me.GetType, "Mic3.cur")
            ElseIf Model.StudentSelectionState = StudSelectionState.HiLight Then
                APPVIEW.Cursor = New Cursor(Me.GetType, "SelectNorm.cur")
            Else
                APPVIEW.Cursor = New Cursor(Me.GetType, "Selecting.cur")
                If Model.StudentSelectionState = StudSelectionState.StudentSelection Then
                    APPVIEW.AppStatusWrite(LOCAL.Text("SES_STUD_SELECTING", "Student selection to session started..."))
                End If
            End If
            APPVIEW.pnlClassroom.Cursor = APPVIEW.Cursor

            ' Sessions take on the state last, after the cursor and status have changed.
            For Each oSes In Model.Sessions.Values
                oSes.StudentSelectionState = Model.StudentSelectionState
            Next
        End Sub

        ''' <summary>
        ''' Clears any monitored student and sets every session's thumbnail view to the new
        ''' visibility.
        ''' </summary>
        Private Sub m_oModel_StudentThumbNailStateChanged(ByVal bVisible As Boolean) Handles m_oModel.StudentThumbNailStateChanged

            If APPMODEL.MonitoredStudent IsNot Nothing Then
                APPMODEL.MonitoredStudent = Nothing
            End If

            For Each oSes As clsSession In Model.Sessions.Values
                oSes.ThumbNailView = bVisible
            Next
        End Sub

        ''' <summary>
        ''' Opens the shutdown window for a new target at the model's location, or moves and
        ''' refreshes an existing one. A cleared target is handled by the close handler.
        ''' </summary>
        Private Sub m_oModel_ShutdownTargetChanged() Handles m_oModel.ShutdownTargetChanged

            If Model.ShutDownTarget Is Nothing Then
                Exit Sub
            End If

            If fShutdown Is Nothing Then
                fShutdown = New frmShutdown
                With fShutdown
                    .Location = Model.ShutDownTargetViewLocation
                    .Owner = APPVIEW
                    .Model = Model
                    .Show()
                End With
            End If

            ' The location is applied again for a reused window, so it follows the latest request.
            fShutdown.Location = Model.ShutDownTargetViewLocation

            If fShutdown.WindowState = FormWindowState.Minimized Then
                fShutdown.WindowState = FormWindowState.Normal
            End If
            fShutdown.UpdateTargetText()
            fShutdown.BringToFront()
        End Sub

        ''' <summary>
        ''' Opens or raises the software update window. A False value is handled when the window
        ''' closes.
        ''' </summary>
        Private Sub m_oModel_UpdateSWStateChanged(ByVal bVisible As Boolean) Handles m_oModel.UpdateSWStateChanged

            If bVisible Then
                If fUpdateSW Is Nothing Then
                    fUpdateSW = New frmUpdateSW
                    With fUpdateSW
                        .Owner = APPVIEW
                        .Show()
                    End With
                End If
                fUpdateSW.BringToFront()
            End If
        End Sub

        ''' <summary>
        ''' Opens or refreshes the launch window for a new target. Its default position and size are
        ''' filled in the first time.
        ''' </summary>
        Private Sub m_oModel_FilePrgTargetChanged() Handles m_oModel.FilePrgTargetChanged

            If Model.FilePrgTarget Is Nothing Then
                Exit Sub
            End If

            ' An X of -100 means the location was never set. The default is placed 120 pixels
            ' below the classroom's top-left corner.
            If APPMODEL.FilePrgTargetViewLocation.X = -100 Then
                APPMODEL.FilePrgTargetViewLocation = New Point(APPVIEW.Left + APPMODEL.ClassRoomBorders.Left, APPVIEW.Top + APPMODEL.ClassRoomBorders.Top + 120)
            End If
            ' A width of 0 means the size was never set, so the size defaults to 700×400.
            If APPMODEL.FilePrgTargetViewSize.Width = 0 Then
                APPMODEL.FilePrgTargetViewSize = New Size(700, 400)
            End If

            ' The stored size is not applied here, only the location.
            If fFilePrg Is Nothing Then
                fFilePrg = New frmLaunchFilePrg
                With fFilePrg
                    .Location = Model.FilePrgTargetViewLocation
                    .Owner = APPVIEW
                    .Model = Model
                    .Show()
                End With
            End If

            'TUTOR-888
            fFilePrg.UpdateTarget()

            ' Tutor-657
            fFilePrg.BringToFront()
        End Sub

        ''' <summary>
        ''' Shows the thumbnail window at its saved place and state. The size is set only when the
        ''' saved state is Normal.
        ''' </summary>
        Private Sub m_oModel_ThumbnailWindowChanged(ByVal Value As Boolean) Handles m_oModel.ThumbnailWindowChanged
            If Model.ThumbnailWindow Then
                If fThumbNailWindow Is Nothing Then
                    fThumbNailWindow = New frmThumbnailView
                    ' An X of -100 means the location was never saved. The default is 300 pixels
                    ' right of and 100 below the main window.
                    If APPMODEL.ThumbnailWindowState = FormWindowState.Normal Then
                        If APPMODEL.ThumbnailWindowLocation.X = -100 Then
                            APPMODEL.ThumbnailWindowLocation = New Point(APPVIEW.Left + 300, APPVIEW.Top + 100)
                        End If
                        fThumbNailWindow.Size = Model.ThumbnailWindowSize
                    End If

                    fThumbNailWindow.Owner = APPVIEW
                End If
                ' A location beyond the right edge of the first screen, with only one screen
                ' present, is reset to (0,0), so a window saved on a monitor that has since gone
                ' stays reachable.
                If APPMODEL.ThumbnailWindowLocation.X >= Screen.AllScreens(0).WorkingArea.Right Then
                    If System.Windows.Forms.Screen.AllScreens.Length = 1 Then
                        APPMODEL.ThumbnailWindowLocation = New Point(0, 0)
                    End If
                End If
                fThumbNailWindow.Location = APPMODEL.ThumbnailWindowLocation
                fThumbNailWindow.WindowState = APPMODEL.ThumbnailWindowState
                fThumbNailWindow.Show()
                If fThumbNailWindow.WindowState = FormWindowState.Minimized Then
                    fThumbNailWindow.WindowState = FormWindowState.Normal
                End If
                fThumbNailWindow.BringToFront()
            End If
        End Sub

        ''' <summary>
        ''' Passes the request to the thumbnail window only when thumbnails run in a window and that
        ''' window exists.
        ''' </summary>
        Public Sub StartThumbnailToTarget(ByVal target As Object, ByVal start As Boolean)
            If Model.ThumbnailWindow Then
                If fThumbNailWindow IsNot Nothing Then
                    'Tutor-665
                    fThumbNailWindow.ThumbnailToTarget(target, start)
                End If
            End If
        End Sub
        ''' <summary>
        ''' True only when thumbnails run in a window and the window lists this session's ID among
        ''' those it shows.
        ''' </summary>
        Public Function IsSessionInThumbnailWindow(ByVal ses As clsSession) As Boolean
            If ses Is Nothing Then
                Return False
            End If

            If Not Model.ThumbnailWindow Then
                Return False
            End If

            If fThumbNailWindow Is Nothing Then
                Return False
            End If

            Return fThumbNailWindow.ViewedSessions.ContainsKey(ses.ID.ToString)
        End Function

        ''' <summary>
        ''' Sends the student's latest image to the thumbnail window when it is open.
        ''' </summary>
        Public Sub UpdateStudentThumbnail(ByVal oStud As clsUser)
            If fThumbNailWindow Is Nothing Then
                Return
            End If

            fThumbNailWindow.SetImageToView(oStud)

        End Sub

#End Region

#Region "Handles"

        ''' <summary>
        ''' Clears the field once the About window is gone, so the next request creates a new one.
        ''' </summary>
        Private Sub fAboutView_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles fAboutView.Disposed
            fAboutView = Nothing
            APPVIEW.BringToFront()
        End Sub

        ''' <summary>
        ''' Saves the monitor window's bounds unless it is minimized, then clears the field and the
        ''' model's monitor state. Resetting MonitoredUsers raises the users-changed event, which
        ''' finds no window to close.
        ''' </summary>
        Private Sub fAutomonitorView_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles fAutomonitorView.FormClosed

            ' A minimized window reports a placeholder location and size, so those are not saved.
            If fAutomonitorView.WindowState <> FormWindowState.Minimized Then
                m_MonitorLocation = fAutomonitorView.Location
                m_MonitorSize = fAutomonitorView.Size
            End If
            fAutomonitorView = Nothing
            Model.AutomonitorView = False
            Model.MonitoredUsers = Nothing
            APPVIEW.BringToFront()
        End Sub

        ''' <summary>
        ''' Saves the chat window's bounds unless it is minimized, then clears the field so the next
        ''' group change creates a new window.
        ''' </summary>
        Private Sub fChatView_FormClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles fChatView.FormClosed

            If fChatView.WindowState <> FormWindowState.Minimized Then
                m_ChatLocation = fChatView.Location
                m_ChatSize = fChatView.Size
            End If
            fChatView = Nothing
            APPVIEW.BringToFront()
        End Sub

        ''' <summary>
        ''' Clearing the receiver raises the receiver-changed event. The field is still set at that
        ''' moment, so a second close may be requested on the window being closed.
        ''' </summary>
        Private Sub fStudMessage_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles fStudMessage.Closed

            If APPMODEL.MessageReceiver IsNot Nothing Then
                APPMODEL.MessageReceiver = Nothing
            End If
            fStudMessage = Nothing
            APPVIEW.BringToFront()
        End Sub

        ''' <summary>
        ''' Saves the location, clears the model flag and clears the field, so OpenPreferencesView
        ''' can create the window again.
        ''' </summary>
        Private Sub fPreferencies_FormClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles fPreferencies.FormClosed

            If fPreferencies.WindowState <> FormWindowState.Minimized Then
                m_PreferenciesLocation = fPreferencies.Location
            End If
            APPMODEL.PreferenciesView = False
            fPreferencies = Nothing
            APPVIEW.BringToFront()
        End Sub

        ''' <summary>
        ''' Clearing the target lets the next request create a new window.
        ''' </summary>
        Private Sub fShutdown_FormClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles fShutdown.FormClosed
            APPMODEL.ShutDownTarget = Nothing
            fShutdown = Nothing
            APPVIEW.BringToFront()
        End Sub


        ''' <summary>
        ''' Clearing the target lets the next request create a new window.
        ''' </summary>
        Private Sub fFilePrg_FormClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles fFilePrg.FormClosed
            APPMODEL.FilePrgTarget = Nothing
            fFilePrg = Nothing
            APPVIEW.BringToFront()
        End Sub

        ''' <summary>
        ''' Saves the bounds and splitter height unless minimized, and resets the busy cursor.
        ''' </summary>
        Private Sub fSessionFiles_FormClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles fSessionFiles.FormClosed

            If fSessionFiles.WindowState <> FormWindowState.Minimized Then
                m_SesFilesLocation = fSessionFiles.Location
                m_SesFilesSize = fSessionFiles.Size
                m_SesFilesHeight = fSessionFiles.SessionFilesHeight
            End If
            fSessionFiles = Nothing
            APPVIEW.Cursor = Cursors.Default
            APPVIEW.BringToFront()
        End Sub

        ''' <summary>
        ''' The model flag is reset so the next request opens a new window.
        ''' </summary>
        Private Sub fUpdateSW_FormClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles fUpdateSW.FormClosed
            APPMODEL.UpdateSWView = False
            fUpdateSW = Nothing
            APPVIEW.BringToFront()
        End Sub

        ''' <summary>
        ''' Saves the location even when minimized, closes alignment mode so the classroom cursor
        ''' returns to normal, and clears the field.
        ''' </summary>
        Private Sub fIconAlign_FormClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles fIconAlign.FormClosed

            m_IconAlignLocation = fIconAlign.Location
            APPMODEL.IconAlignView = False
            APPMODEL.StudentAlignmentMode = AlignmentMode.None
            fIconAlign = Nothing
            APPVIEW.BringToFront()
        End Sub

        ''' <summary>
        ''' Disposes the closed window and clears the field, so the next target creates a new one.
        ''' </summary>
        Private Sub fHomeWorkView_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles fHomeWorkView.Closed
            If Not fHomeWorkView Is Nothing Then
                fHomeWorkView.Dispose()
            End If
            fHomeWorkView = Nothing
        End Sub

        ''' <summary>
        ''' Same cleanup as the homework window, run on FormClosed.
        ''' </summary>
        Private Sub fBlockAppView_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles fBlockAppView.FormClosed
            If Not fBlockAppView Is Nothing Then
                fBlockAppView.Dispose()
            End If
            fBlockAppView = Nothing
        End Sub

        ''' <summary>
        ''' Saves the window's place, size and state to the model and the tutor config file unless
        ''' it is minimized. It then switches thumbnail window mode off.
        ''' </summary>
        Private Sub fThumbNailWindow_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles fThumbNailWindow.FormClosed

            Dim fThumbnail As frmThumbnailView
            fThumbnail = CType(sender, frmThumbnailView)

            If fThumbnail.WindowState <> FormWindowState.Minimized Then
                APPMODEL.ThumbnailWindowLocation = fThumbnail.Location
                APPMODEL.ThumbnailWindowSize = fThumbnail.Size
                APPMODEL.ThumbnailWindowState = fThumbnail.WindowState
                ' Written at once, so the layout survives even if the application ends abnormally.
                WriteTutorConfigFile(APPMODEL.TutorPreference.ConfigFileName)
            End If
            APPMODEL.ThumbnailWindow = False
            fThumbNailWindow = Nothing
            APPVIEW.BringToFront()
        End Sub

#End Region

        ''' <summary>
        ''' Counts watcher ticks while excluded students are still missing. It is reset to 0 when
        ''' the wait ends either way.
        ''' </summary>
        Private z As Integer
        ''' <summary>
        ''' Every 2 s, it checks whether all students excluded by the class change have reached the
        ''' corridor. It stops at once when they have, or after five ticks, logging and forgetting
        ''' those still missing.
        ''' </summary>
        Private Sub tmrCorridorWatcher_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrCorridorWatcher.Tick


            ' ExcludedStudents is emptied elsewhere as students arrive. An empty list means the
            ' class change is complete.
            If APPMODEL.ExcludedStudents.Count = 0 Then
                tmrCorridorWatcher.Enabled = False
                z = 0
                CloseWaitMessage()
                APPLOG.WriteLine("Changing class file done ")
                APPLOG.WriteLine("----------------------")
                APPLOG.WriteLine()
            Else
                z += 1
                ' Five ticks of 2 s give about 10 s before the wait gives up.
                If z = 5 Then
                    tmrCorridorWatcher.Enabled = False
                    CloseWaitMessage()
                    APPLOG.WriteLine("CorridorWatcher timeout occured. Excluded students missing from corridor: " & APPMODEL.ExcludedStudents.Count)
                    For i As Integer = 0 To APPMODEL.ExcludedStudents.Count - 1
                        APPLOG.WriteLine("  Student                    ID: " & CStr(APPMODEL.ExcludedStudents.GetByIndex(i)))
                    Next
                    ' The list is cleared on timeout, so the next class change starts with no
                    ' leftover students.
                    APPMODEL.ExcludedStudents.Clear()
                    z = 0
                End If
            End If

            ' Runs on every tick, including the one that stops the timer, to pull corridor
            ' students into the classroom.
            MySTM.JoinClassroomStudents(MySTM.Corridor)

        End Sub

    End Class
