' Implements the shared part of an activity view: choosing and applying a media source, driving
' the local STM player, reporting speech-generation progress, pausing and resuming the session,
' joining video streams, and checking conditions before an activity starts. A chosen file goes
' from SelectAudioFile through ShowAudioSelectionDialog, which validates it, to SetFileAsSource.
' SetFileAsSource stores it in Session.AudioSourceFile, passes it to students through
' m_oSessionAudioFile when media is not streamed, and opens it in the local player. Speech and MFF
' progress handlers re-post themselves to the UI thread through APPVIEW and share one wait
' message. The two phases split that message's percentage into 0–50 and 50–100.
Imports BrandPridelio.TutorCommon
Imports GUICommon
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports File = System.IO.File
Imports DRM.Common
Imports System.Threading
Imports System.Collections.Generic
Imports Pridelio.Speech
Imports System.Configuration
Imports HelperClient

Partial Public MustInherit Class clsActivityView
    Implements IDisposable

#Region "members being used by this class plus the derived classes"

#Region " activity/view members "

    ''' <summary>
    ''' Does nothing in this class, so a view that does not override it ignores selection changes.
    ''' </summary>
    Friend Overridable Sub SelectedStudentChanged(ByVal oStud As clsUser)
        'implemented in the derived classes
    End Sub

    Friend Overridable Sub StudentIDChanged()
        'implemented in the derived classes
    End Sub

#End Region

#Region " other members "

    ''' <summary>
    ''' Set to True when StudentSelectionStarted puts the session into the selecting state.
    ''' </summary>
    Private m_bSelectingSourceStudent As Boolean
    ''' <summary>
    ''' Set to True whenever a file open is issued to the local STM player by
    ''' PlaySessionAudioFileWithOwnPlayer or OpenSessionAudioFileToOwnPlayer. SetFileAsSource clears
    ''' it before opening its own file.
    ''' </summary>
    Friend m_bStartOpenedFile As Boolean
    ''' <summary>
    ''' Set to True by SetFileAsSource just before the file is sent to students, when media is not
    ''' streamed.
    ''' </summary>
    Friend m_bNewFileOpened As Boolean

    ''' <summary>
    ''' Caches the tutor player path. Once it is non-empty, SelectAndOpenTutorPlayerFile reuses it
    ''' and does not ask for a player again.
    ''' </summary>
    Private m_sCurrentTutorPlayerFile As String
    ''' <summary>
    ''' Enabled with a 2500 ms interval by OpenTutorPlayer just before the player process starts,
    ''' and disabled again if the launch throws.
    ''' </summary>
    Private WithEvents tmrTutorPlayerWatchDog As System.Windows.Forms.Timer

    ''' <summary>
    ''' Used as the owner window for the speech generation and encoding wait messages.
    ''' </summary>
    Private WithEvents m_frmTTSSettings As TTSSettings.frmTTSSettings
    ''' <summary>
    ''' Shows the full path of the current source on lblSelectedMedia, because the label itself
    ''' shows only the file name or a short player caption.
    ''' </summary>
    Private ttip As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Filled by SetFileAsSource with the chosen file's full name and UNC flags before the file is
    ''' closed and reopened on student machines.
    ''' </summary>
    Friend m_oSessionAudioFile As clsFileLaunchInfo

    Private m_bViewFlag As Boolean
    ''' <summary>
    ''' Set to the folder of each file picked in the audio dialog, including files that are then
    ''' rejected for their extension or folder.
    ''' </summary>
    Private m_sLastSelectedAudioSourceFolder As String
    Private m_iViewCounter As Integer
    Private m_sViewText As String

#End Region

#Region "VIEW members"
    Friend WithEvents lblSelectedMedia As System.Windows.Forms.Label
    Friend WithEvents cboxMediaSources As ComboBoxEx
    Protected WithEvents btnStartActivity As CmdButton.CmdButton
#End Region

#Region " controls "

    Private WithEvents btnSelectStudent As CmdButton.CmdButton
    Private WithEvents btnSelectFile As CmdButton.CmdButton
    Private WithEvents btnPreviewVideoStream As CmdButton.CmdButton
    Private WithEvents btnSelectVideoStream As CmdButton.CmdButton

#End Region

#End Region

#Region "text to speach members to handle TTS MFF creation"
    ''' <summary>
    ''' Sentences delivered by the speech completion event. They stay unchanged if that event comes
    ''' without arguments.
    ''' </summary>
    Private sentences As Sentence()
    ''' <summary>
    ''' Set to True on speech completion, even when no arguments came with the event.
    ''' </summary>
    Private sentencesReceived As Boolean
    ''' <summary>
    ''' Set to the output file name reported when the MFF build completes.
    ''' </summary>
    Private TTSMFFfilename As String
#End Region

    ''' <summary>
    ''' Speech generation fills the first half of the progress bar. Dividing by twice the sentence
    ''' count gives 0–50 %: sentence 5 of 10 gives 5 / 20 * 100 = 25 %.
    ''' </summary>
    Private Sub textToSpeech_Progress(ByVal args As TextToSpeech.SpeechProgressEventArgs)
        ' Progress can arrive on a worker thread, so the handler re-posts itself asynchronously to
        ' the UI thread before touching the wait message.
        If APPVIEW.InvokeRequired Then
            APPVIEW.BeginInvoke(New TextToSpeech.SpeechProgressHandler(AddressOf textToSpeech_Progress), New Object() {args})
        Else
            Dim percent As Double = CDbl(args.CurrentSentence) / CDbl(args.TotalSentences * 2) * 100
            ShowWaitMessage(String.Format(LOCAL.Text("TTS_WAIT_WHILE_GENERATING_SPEECH", "Wait while generating the speech {0} %"), Convert.ToInt16(percent)), m_frmTTSSettings, False)
        End If
    End Sub

    ''' <summary>
    ''' Only records the result. Callers learn that speech is done by polling sentencesReceived.
    ''' </summary>
    Private Sub textToSpeech_Completed(ByVal args As TextToSpeech.SpeechCompletedEventArgs)
        If args IsNot Nothing Then
            sentences = args.Sentences
        End If
        sentencesReceived = True
    End Sub

    ''' <summary>
    ''' Encoding fills the second half of the bar. The generation formula plus 50 gives 50–100 %:
    ''' sentence 5 of 10 gives 25 + 50 = 75 %.
    ''' </summary>
    Private Sub mffBuilder_Progress(ByVal sender As MffBuilder, ByVal args As MffBuilder.MffProgressEventArgs)
        If APPVIEW.InvokeRequired Then
            APPVIEW.BeginInvoke(New MffBuilder.MffProgressHandler(AddressOf mffBuilder_Progress), New Object() {sender, args})
        Else
            ' Convert.ToInt16 rounds the percentage, so 62.5 is shown as 62 under banker's
            ' rounding.
            Dim percent As Double = CDbl(args.CurrentSentence) / CDbl(args.TotalSentences * 2) * 100 + 50.0
            ShowWaitMessage(String.Format(LOCAL.Text("TTS_WAIT_WHILE_ENCODING_SPEECH", "Wait while encoding the speech {0} %"), Convert.ToInt16(percent)), m_frmTTSSettings, False)
        End If
    End Sub

    Private Sub mffBuilder_Completed(ByVal sender As MffBuilder, ByVal args As MffBuilder.MffCompletedEventArgs)
        TTSMFFfilename = args.Filename
    End Sub

#Region " activity/view methods "

    ' to override when the activity wants to restrict the available student selection states by its own control
    Friend Overridable Sub StudentSelectionStarted()
        ' Marks the session as selecting a student and changes the Change button into a pressed
        ' Cancel button so the same button can abort the selection.
        APPLOG.WriteLine("Selecting audio source to session STARTED  ID: " & Session.ID.ToString)

        Session.StudentSelectionState = StudSelectionState.SSS_Selecting

        m_bSelectingSourceStudent = True
        APPVIEW.AppStatusWrite(LOCAL.Text("SES_MEDIASOURCE_SELECTING", "Selecting student..."))
        lblSelectedMedia.Text = LOCAL.Text("SES_SELECTING_STUDENT", "Selecting student...")

        If btnSelectStudent IsNot Nothing Then
            With btnSelectStudent
                .ButtonText = LOCAL.Text("ACT_BTN_CANCEL", "Cancel")
                .ButtonState = CmdButton.CmdButton.ButtonStateType.CBS_Down
                .Visible = True
                .ButtonRefresh()
                ' Shrinks the label so that it ends where the button begins and does not run under
                ' the now visible button.
                lblSelectedMedia.Width = btnSelectStudent.Left - lblSelectedMedia.Left
            End With
        End If
    End Sub

    ''' <summary>
    ''' Restores the button to an unpressed Change state. The label width and the session selection
    ''' state are left as they are.
    ''' </summary>
    Friend Overridable Sub StudentSelectionEnded()
        If btnSelectStudent IsNot Nothing Then
            With btnSelectStudent
                .ButtonText = LOCAL.Text("ACT_BTN_CHANGE", "Change")
                .ButtonState = CmdButton.CmdButton.ButtonStateType.CBS_Normal
                .ButtonRefresh()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Blocks the calling thread for 11 sleeps of 200 ms, about 2.2 seconds in total. Calling it on
    ''' the UI thread freezes the window for that time.
    ''' </summary>
    Public Shared Sub WaitWhileStreamingToTutor()
        ' now wait for a few secoonds and let player give medianode information also to students.
        Dim ii As Integer
        For ii = 0 To 10
            Thread.Sleep(200)
        Next
    End Sub

    ''' <summary>
    ''' Compares the full path of the session file with the file the local STM player reports. A
    ''' different or missing file is opened and flagged through m_bStartOpenedFile. A matching file
    ''' is started directly and flagged as previewing. The method returns False only when the
    ''' session has no audio file.
    ''' </summary>
    Private Function PlaySessionAudioFileWithOwnPlayer() As Boolean
        Dim sAudioFile As String = Nothing
        If Session.AudioSourceFile IsNot Nothing Then sAudioFile = Session.AudioSourceFile.FullName
        If sAudioFile Is Nothing Then
            APPLOG.WriteLine(Logger.MessageLevel.Failure, "Cannot preview audio file because session file is nothing in STM !!! ")
            Return False
        End If
        Dim sOpenedFile As String = CType(MYWORKSTATION.GetSTMProperty("player/file/fileinfo"), String)
        Dim nSetAsOpen As Boolean
        If sOpenedFile Is Nothing Then
            nSetAsOpen = True
        Else
            If Not sOpenedFile.Equals(sAudioFile) Then
                nSetAsOpen = True
            End If
        End If
        If nSetAsOpen Then
            'File Is Not opened In own player-> if managemenst file to open, floags necessary variables.
            m_bStartOpenedFile = True
            MySTM.PlayerOpen(sAudioFile)
        Else
            m_bPreviewingFile = True
            ' play if available
            MySTM.PlayerStart()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Opens Session audio file to own STM player instance
    ''' </summary>
    ''' <returns>Open started or service is playing this file allready</returns>
    ''' <remarks></remarks>
    Private Function OpenSessionAudioFileToOwnPlayer() As Boolean
        Dim oAudioFile As System.IO.FileInfo = Session.AudioSourceFile
        If oAudioFile Is Nothing Then
            APPLOG.WriteLine(Logger.MessageLevel.Failure, "Cannot preview audio file because session file is nothing in STM !!! ")
            Return False
        End If
        Dim sOpenedFile As String = CType(MYWORKSTATION.GetSTMProperty("player/file/fileinfo"), String)
        Dim nSetAsOpen As Boolean
        If sOpenedFile Is Nothing Then
            nSetAsOpen = True
        Else
            ' Reduces the player's reported path to its last segment so that it can be compared
            ' with FileInfo.Name.
            sOpenedFile = sOpenedFile.Substring(sOpenedFile.LastIndexOf(Path.DirectorySeparatorChar) + 1)
            If Not sOpenedFile.Equals(oAudioFile.Name) Then
                nSetAsOpen = True
            End If
        End If
        If nSetAsOpen Then
            'File Is Not opened In own player-> if managemenst file to open, floags necessary variables.
            m_bStartOpenedFile = True
            MySTM.PlayerOpen(oAudioFile.FullName)
        End If
        Return nSetAsOpen
    End Function

    ''' <summary>
    ''' Delegates to the application model. ShowAudioSelectionDialog uses it to reject exercise MFF
    ''' files.
    ''' </summary>
    Friend Function IsExerciseMFF(ByVal sFile As String) As Boolean
        Return APPMODEL.IsExerciseMFF(sFile)
    End Function

    ''' <summary>
    ''' Loops the open dialog until a file passes the extension check and, when media is not
    ''' streamed, the folder access check. Cancel returns Nothing, and so does choosing an exercise
    ''' MFF, without showing the dialog again.
    ''' </summary>
    Friend Overridable Function ShowAudioSelectionDialog(ByVal sDefaultFile As String) As FileInfo

        Dim odlg As New OpenFileDialog

        Dim oFileInfo As System.IO.FileInfo = Nothing
        ' The incoming default is overwritten here, so the dialog always opens with an empty file
        ' name in the preferred media folder.
        sDefaultFile = ""
        Dim bValidFileSelected As Boolean

        Dim sAudioFileExtensions As New Specialized.StringCollection

        Dim filter As String = LOCAL.Text("ACT_DLG_FILETYPE_FILTERS", "Media files (all types)|*.*|Pridelio MFF|*.mff|Pridelio DIM|*.dim|Pridelio MAA|*.maa|Audio files|*.wav;*.snd;*.au;*.aif;*.aic;*.aifc;*.aiff|Windows audio|*.asf;*.asx;*.wax;*.wm;*.wma;*.wmd;*.wmp;*.wmx;*.wp1;*.wvx|MIDI files|*.mid;*.midi;*.rmi|MP3 files|*.mp3;*.m3u|MPEG files|*.m1v;*.mp2;*.mpa;*.mpe;*.mpeg;*.dat;*.mp2v;*.mpv2|Ogg files|*.ogg|QuickTime files|*.mov;*.qt;*.mp4;*.m4v|RealMedia files|*.ra;*.rm;*.ram;*.rmm;*.rmx;*.swf;*.smi;*.rmj;*.rt;*.mnd;*.pls|All|*.*")

        If APPVIEW.InvokeRequired Then
            sDefaultFile = ""
        End If

        Do Until bValidFileSelected

            With odlg
                .InitialDirectory = APPMODEL.TutorPreference.MediaFileFolder
                .FileName = sDefaultFile
                .Title = LOCAL.Text("SES_DLG_PREVIEW_SELECT", "Select media file")
                .Multiselect = False
                .CheckFileExists = True

                .Filter = filter

            End With

            With odlg
                If .ShowDialog = DialogResult.Cancel Then
                    Return Nothing
                End If
                Dim sFile As String = .FileName
                ' An exercise MFF ends the whole selection at once instead of asking for another
                ' file.
                If IsExerciseMFF(sFile) Then
                    APPLOG.WriteLine(Logger.MessageLevel.Failure, "Content Exercise files supported as source only on Content Exercise activity -> Info to user.  File: " & sFile)
                    MessageBox.Show(LOCAL.Text("SES_DLG_PREVIEW_ERR_4", "Content Exercise files are supported as a source only on Content Exercise activity.") _
                            & vbNewLine & vbNewLine & LOCAL.Text("SES_DLG_FILE", "File: ") & " " & sFile _
                          & vbNewLine & vbNewLine & LOCAL.Text("SES_DLG_PREVIEW_ERR_3", "Please select supported media file to continue."), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                    Return Nothing
                End If
            End With

            oFileInfo = New FileInfo(odlg.FileName)
            m_sLastSelectedAudioSourceFolder = oFileInfo.DirectoryName

            ' The accepted extensions are compared against the picked file's extension in either
            ' upper or lower case.
            sAudioFileExtensions.AddRange({".mff", ".dim", ".maa", ".wav", ".snd", ".au", ".aif", ".aic", ".aifc", _
                                            ".aiff", ".asf", ".asx", ".wax", ".wm", ".wma", _
                                            ".wmd", ".wmp", ".wmx", ".wp1", ".wvx", _
                                            ".mid", ".midi", ".rmi", _
                                            ".mp3", ".m3u", ".m1v", ".mp2", ".mpa", ".mpe", ".mpeg", ".dat", ".mp2v", ".mpv2", ".ogg", _
                                            ".mov", ".qt", ".mp4", ".m4v", ".ra", ".rm", ".ram", ".rmm", ".rmx", ".swf", ".smi", ".rmj", ".rt", ".mnd", ".pls", _
                                            ".wmv", ".rmid", ".3gp", ".3g2", ".flc", ".avi", ".mpg", ".mpm", ".m2a", ".sd2", ".ulw", ".gsm", ".gsd", ".dv", ".dif", ".m1s", ".m2s", ".mpg4", ".m4s", ".m4a", ".sdp"})
            If sAudioFileExtensions.Contains(oFileInfo.Extension.ToUpperInvariant) Or sAudioFileExtensions.Contains(oFileInfo.Extension.ToLowerInvariant) Then
                bValidFileSelected = True
            Else
                APPLOG.WriteLine(Logger.MessageLevel.Failure, "Not supported file selected to media source -> Info to user.  File: " & odlg.FileName)
                MessageBox.Show(LOCAL.Text("SES_DLG_PREVIEW_ERR_1", "Selected file is not supported media file!") & _
                                    vbNewLine & vbNewLine & _
                                LOCAL.Text("SES_DLG_FILE", "File: ") & " " & oFileInfo.Name & _
                                    vbNewLine & vbNewLine & _
                                LOCAL.Text("SES_DLG_PREVIEW_ERR_3", "Please select supported media file to continue. "), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                ' An unsupported extension shows the message and opens the dialog again.
                Continue Do
            End If

            'Disable this checking to allow UNC if streaming of local files is enabled
            If bValidFileSelected AndAlso APPMODEL.StreamTutorMediaFile = False Then
                Dim sUNCPathIfNetDriveInUse As String = ""
                If clsAppController.IsUNCPath(oFileInfo.Directory.FullName, sUNCPathIfNetDriveInUse) Then
                    oFileInfo = New FileInfo(sUNCPathIfNetDriveInUse & IO.Path.DirectorySeparatorChar & oFileInfo.Name)
                ElseIf APPMODEL.FileLaunchMode = FileLaunchType.LaunchFromSharedFolder Then

                    MessageBox.Show(LOCAL.Text("ACT_DLG_FOLDER_ERR", "Selected file cannot be accepted, because students does not have access to the selected file's folder.") & " " &
                                    LOCAL.Text("ACT_DLG_SELECTFROM_SERVER", "Please select file from shared network folder.") & _
                                    vbNewLine & vbNewLine & LOCAL.Text("SES_DLG_FILE", "File: ") & " " & oFileInfo.FullName, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                    ' Clearing the flag makes the loop show the dialog again for a file in a
                    ' reachable folder.
                    bValidFileSelected = False
                End If
            End If

        Loop

        ' Returns the file, possibly rewritten to its UNC path, which callers use as the session
        ' source.
        Return oFileInfo

    End Function

    ''' <summary>
    ''' Scans a file with predefined extensions (one line/extension) and constructs a file filter for a SelectFileDLG
    ''' </summary>
    ''' <param name="sSupportedExtensionsFile">Full file to file with mediafile extensions. File Structure one line, one extension. Example of legal rows: .mp3</param>
    ''' <param name="sExtensions">A sorted list to contain the supported extensions. Both on the key and values in list. This list must be causes this functions caller module level private member. </param>
    ''' <returns>Filter to SelectFileDlg Dialog</returns>
    ''' <remarks>This function is analogous with the current clsActivityView.ShowAudioSelectionDialog implementation but it have to be use in CEX because it manage the filtering of the files verious way than clsActivityView does.
    ''' For clearer impelmentation this should rewrite the clsActivityView to using it, but for security / stability reason to keep clsActivityView in present design, this function implement same functionality for other usage in clearer way.
    ''' </remarks>
    Public Shared Function GetSupportedFilesFilter(ByVal sSupportedExtensionsFile As String, ByRef sExtensions As SortedList) As String
        Dim oFileInfo As New FileInfo(sSupportedExtensionsFile)
        Dim sFilter As String = "|"
        If oFileInfo.Exists = False Then
            APPLOG.WriteLine("Supported mediafiles file not exists!  File: " & sSupportedExtensionsFile)
            Return Nothing
        Else
            Try
                Dim supportedExtensionReader As New StreamReader(sSupportedExtensionsFile)
                Dim sLine As String
                Do
                    sLine = supportedExtensionReader.ReadLine
                    If Not sLine Is Nothing Then
                        ' The list key and value are the trimmed line, but the filter below uses
                        ' the line as it was read.
                        If sExtensions.ContainsKey(sLine.Trim) = False Then
                            sExtensions.Add(sLine.Trim, sLine.Trim)
                        End If
                        sFilter &= "*" & sLine & ";"
                    End If
                Loop While Not sLine Is Nothing
                supportedExtensionReader.Close()

                ' remove the last determinator ";" marker from filter
                If sFilter.EndsWith(";") = True Then
                    sFilter = sFilter.Remove(sFilter.Length - 1, 1)
                End If

                sFilter &= "|"
                Return sFilter

            Catch oEx As OutOfMemoryException
                APPLOG.WriteLine(Logger.MessageLevel.Failure, "Supported mediafiles file reading failed. File: " & sSupportedExtensionsFile)
                LogException(oEx)
                Return Nothing
            Catch oEx As System.IO.IOException
                APPLOG.WriteLine(Logger.MessageLevel.Failure, "Supported mediafiles file reading failed. File: " & sSupportedExtensionsFile)
                LogException(oEx)
                Return Nothing
            End Try
        End If

    End Function

    ''' <summary>
    ''' An empty default opens the selection dialog. The chosen file goes only to the local STM
    ''' player and is not set as the session source.
    ''' </summary>
    Friend Sub SelectAudioFileForOwnPlayer(ByVal sDefaultFile As String)
        Dim strFile As String = sDefaultFile
        If strFile = "" Then
            Dim oFile As FileInfo = ShowAudioSelectionDialog("")
            If Not oFile Is Nothing Then strFile = oFile.FullName
        End If
        If strFile <> "" Then MySTM.PlayerOpen(strFile)
    End Sub

    ''' <summary>
    ''' Same as the two-argument form, also opening the file in the local player. The returned path
    ''' is discarded.
    ''' </summary>
    Friend Sub SelectAudioFile(ByVal sDefaultFile As String)
        SelectAudioFile(sDefaultFile, True)
    End Sub

    ''' <summary>
    ''' Returns the chosen full path, or an empty string when the dialog returns no file. When media
    ''' is not streamed, the start button stays disabled while the dialog is open.
    ''' </summary>
    Friend Function SelectAudioFile(ByVal sDefaultFile As String, ByVal bOpenWithOwnPlayer As Boolean) As String
        If Not APPMODEL.StreamTutorMediaFile Then btnStartActivity.Enabled = False

        Dim strFile As String = ""

        lblSelectedMedia.Text = LOCAL.Text("SES_SELECTING_FILE", "Selecting media file...")
        Dim oFile As FileInfo = ShowAudioSelectionDialog(sDefaultFile)

        ' With no selection, the start button follows the connection state. If the session had no
        ' file before, the source combo box goes back to index 0 and the file button is disposed.
        ' Otherwise the label and tooltip show the file that is still in use.
        If oFile Is Nothing Then
            btnStartActivity.Enabled = is_connection
            If Session.AudioSourceFile Is Nothing Then
                Me.cboxMediaSources.SelectedIndex = 0
                If Not btnSelectFile Is Nothing Then
                    btnSelectFile.Dispose()
                    btnSelectFile = Nothing
                End If
                APPLOG.WriteLine("Selecting audio source to session CANCELED")
                APPVIEW.AppStatusWrite(LOCAL.Text("SES_MEDIASOURCE_SET_CANCELED", "Setting media source canceled"), True)
            Else
                lblSelectedMedia.Text = Session.AudioSourceFile.Name
                ttip.SetToolTip(lblSelectedMedia, Session.AudioSourceFile.FullName)
            End If
        Else
            SetFileAsSource(oFile.FullName, bOpenWithOwnPlayer)
            strFile = oFile.FullName
        End If

        Return strFile
    End Function

    Private Sub SetFileAsSource(ByVal filename As String)
        SetFileAsSource(filename, True)
    End Sub

    ''' <summary>
    ''' Sets the file as the session source and updates the label. Under a wait message, it locks
    ''' the player for the regular activity and, when media is not streamed, sends the file to
    ''' students through m_oSessionAudioFile. It can also open the file in the local STM player.
    ''' </summary>
    Private Sub SetFileAsSource(ByVal filename As String, ByVal bOpenWithMyPlayer As Boolean)

        Dim file As New FileInfo(filename)

        APPLOG.WriteLine("Session audio source set     ID: " & Session.ID.ToString & "  Source = File: " & file.FullName)

        APPVIEW.AppStatusWrite(LOCAL.Text("SES_MEDIASOURCE_SETTO", "Media source set to") _
            & " " & file.Name, True)

        ' A newly set file resets the flag that marks the source as possibly changed.
        is_file_source_possibly_modified = False

#Region "IOdiag"
        Session.AudioSourceFile = file
#End Region


        lblSelectedMedia.Text = file.Name
        ttip.SetToolTip(lblSelectedMedia, Session.AudioSourceFile.FullName)

        ' lets pause view initialization while file locks...
        ShowWaitMessage(LOCAL.Text("SES_OPENING_FILE", "Opening file, please wait..."), APPVIEW, True)


        ' Locks the player through a session STM property before the file is passed on.
        Session.SetSTMProperty("player_locked", Enums.GetPlayerLockRegularActivity(), True, False)

        Dim bCloseFileForced As Boolean

        If Not APPMODEL.StreamTutorMediaFile Then
            Dim sUNCPathIfNetDriveInUse As String = ""
            ' Resolves whether the folder sits on a network drive. Students are told to launch the
            ' file right after copying only when it is not on a UNC path.
            Dim bIsUNCPath As Boolean = clsAppController.IsUNCPath(file.DirectoryName, sUNCPathIfNetDriveInUse)


            m_bNewFileOpened = True

            With m_oSessionAudioFile
                .FileWinFullName = file.FullName
                .FileInUNCPath = bIsUNCPath
                .LaunchFileWhenCopied = Not bIsUNCPath
            End With
            ' When this call fails, the user is told and the wait message is closed here.
            If CloseAndOpenCurrentAudioFileToStudents(bCloseFileForced, True) = False Then
                APPVIEW.AppStatusWrite(LOCAL.Text("SES_DLG_OPENING_FAILED", "Opening media file to students failed"))
                MessageBox.Show(LOCAL.Text("SES_DLG_OPENING_FAILED", "Opening media file to students failed!") & _
                                       vbNewLine & vbNewLine & LOCAL.Text("SES_DLG_FILE", "File: ") & " " & _
                                   m_oSessionAudioFile.FileName, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)

                CloseWaitMessage()
            End If
        End If

        m_bStartOpenedFile = False

        ' m_bStartOpenedFile was cleared just before, so this open is not treated like the opens
        ' issued by the two preview methods.
        If bOpenWithMyPlayer Then MySTM.PlayerOpen(file.FullName)

        ' The wait message is closed here only when media is streamed or bCloseFileForced ends up
        ' True. In the other cases this method leaves it open.
        If APPMODEL.StreamTutorMediaFile = True Or bCloseFileForced = True Then CloseWaitMessage()

    End Sub

    ''' <summary>
    ''' Expects m_sCurrentTutorPlayerFile to be a string, not Nothing. The player is chosen only the
    ''' first time, and later calls launch the cached path. An empty choice returns False without
    ''' changing the cache.
    ''' </summary>
    Private Function SelectAndOpenTutorPlayerFile() As Boolean
        Dim strFile As String

        If m_sCurrentTutorPlayerFile.Length = 0 Then
            strFile = clsAppController.SelectTutorPlayer(m_sCurrentTutorPlayerFile)
        Else
            strFile = m_sCurrentTutorPlayerFile
        End If

        If strFile.Length = 0 Then Return False

        m_sCurrentTutorPlayerFile = strFile

        Return OpenTutorPlayer(strFile)

    End Function

    ''' <summary>
    ''' Shows a wait message, arms the watchdog timer and launches the player process. Only the
    ''' default tutor player gets the "/UI" argument and has the current culture stored as the
    ''' student culture. A Win32Exception from the launch undoes the timer and the wait message,
    ''' reports the error and returns False.
    ''' </summary>
    Private Function OpenTutorPlayer(ByVal sFullName As String) As Boolean
        Try
            ShowWaitMessage(LOCAL.Text("ACT_OPENING_TUTORPLAYER", "Opening Tutor player, please wait..."))

            tmrTutorPlayerWatchDog.Interval = 2500
            tmrTutorPlayerWatchDog.Enabled = True

            Dim sParams As String = ""
            If sFullName.ToUpperInvariant.Equals(BRAND.DEFAULT_TUTORPLAYER.ToUpperInvariant) Then
                sParams = "/UI"
                RegCURRENTUSER.StudentCulture = LOCAL.CurrentCulture
            End If
            Process.Start(sFullName, sParams)
            APPLOG.WriteLine("Tutor player opened          " & sFullName)

            ttip.SetToolTip(lblSelectedMedia, sFullName)

            ' The label shows a caption with the path only when the launched file is not the
            ' configured tutor player, compared case-insensitively on the path's end.
            If Not APPMODEL.TutorPlayer.ToUpperInvariant.EndsWith(sFullName.ToUpperInvariant) Then
                lblSelectedMedia.Text = LOCAL.Text("MEDIASOURCE_TUTOR_PLAYER", "Tutor player") & " " & "(" & sFullName & ")"
            End If

        Catch oEx As System.ComponentModel.Win32Exception
            APPMODEL.OwnExceptionHandling = True
            LogException(oEx)
            tmrTutorPlayerWatchDog.Enabled = False
            CloseWaitMessage()

            MessageBox.Show(LOCAL.Text("ACT_DLG_TUTOR_PLAYER_ERR", "Tutor player could not be opened") & vbNewLine & _
                                sFullName & vbNewLine & vbNewLine & _
                                oEx.Message, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Session state and recording line saved at pause time and restored by PauseActivity(False).
    ''' </summary>
    Private tmpRecSessionState As Enums.SessionStates
    Private tmpRecLine As MixerControl.StudyAudioDevice
    ''' <summary>
    ''' A running session is set to paused and marked as paused by this call, so only that pause is
    ''' undone on resume. A session that is already paused gets its flag cleared, so a later resume
    ''' leaves it paused. Other states are saved but not changed.
    ''' </summary>
    Public Overridable Sub PauseActivity(ByVal bPause As Boolean)
        If bPause Then
            tmpRecLine = MySTM.MixerRecordingLine
            If Session.is_PausedByCall Then Exit Sub
            tmpRecSessionState = Session.State
            Select Case Session.State
                Case Enums.SessionStates.UP_Running
                    Session.State = Enums.SessionStates.UP_Paused
                    Session.is_PausedByCall = True
                Case Enums.SessionStates.UP_Paused
                    Session.is_PausedByCall = False
            End Select
        Else
            ' Only a pause made by this method is undone; the session returns to the state and the
            ' recording line saved at pause time.
            If Session.is_PausedByCall = False Then Exit Sub
            Session.State = tmpRecSessionState
            Session.is_PausedByCall = False
            MySTM.MixerRecordingLine = tmpRecLine
        End If
    End Sub

    ''' <summary>
    ''' Does nothing here. Overrides receive the integer player lock state.
    ''' </summary>
    Public Overridable Sub PlayerLock_Changed(ByVal iLockState As Integer)
    End Sub

    ''' <summary>
    ''' Reflects the preview stream state on the preview button. Stream selection is enabled only
    ''' while no stream runs and the local video server is not selected.
    ''' </summary>
    Public Sub VideoStreamStarted(ByVal bStarted As Boolean)
        If btnPreviewVideoStream IsNot Nothing Then
            If bStarted = True Then
                btnPreviewVideoStream.ButtonState = CmdButton.CmdButton.ButtonStateType.CBS_Down
                btnPreviewVideoStream.ButtonText = LOCAL.Text("ACT_BTN_STOP", "Stop")
            Else
                btnPreviewVideoStream.ButtonState = CmdButton.CmdButton.ButtonStateType.CBS_Normal
                btnPreviewVideoStream.ButtonText = LOCAL.Text("ACT_BTN_PREVIEW", "Preview")
            End If
            btnSelectVideoStream.Enabled = Not bStarted And Not clsAppController.IsLocalVideoServerSelected()
        End If
    End Sub

    ''' <summary>
    ''' Stops the workstation's stream when asked to stop while it streams, and does nothing more
    ''' when it already streams. Otherwise it joins the session's stream, or failing that the STM's
    ''' stream, on the port passed through is_video_streaming. Each path closes the wait message.
    ''' </summary>
    Public Sub VideoStreamStarted(ByVal oSes As clsSession, ByVal bStarted As Boolean)

        Dim sPort As String = ""
        If bStarted = False AndAlso MYWORKSTATION.is_video_streaming(sPort) Then
            MySTM.StreamStop(MYWORKSTATION)
            CloseWaitMessage()
            Exit Sub
        End If
        If MYWORKSTATION.is_video_streaming(sPort) Then
            CloseWaitMessage()
            Exit Sub
        End If

        Dim bJoinStream As Boolean

        If Session.is_video_streaming(sPort) Then
            Session.SelectedVideoStream(Streamer.Properties.SMIP_UDPPORT) = sPort
            bJoinStream = CType(Session.SelectedVideoStream(MySTM.STREAM_JOINSTREAM), Boolean)
            ' The stored join flag is forced to True only for this StreamStart and then put back,
            ' so the session's saved stream settings stay unchanged.
            Session.SelectedVideoStream(MySTM.STREAM_JOINSTREAM) = True
            MySTM.StreamStart(MYWORKSTATION, Session.SelectedVideoStream)
            Session.SelectedVideoStream(MySTM.STREAM_JOINSTREAM) = bJoinStream
        ElseIf MySTM.is_video_streaming(sPort) Then
            APPMODEL.SelectedVideoStream(Streamer.Properties.SMIP_UDPPORT) = sPort
            bJoinStream = CType(APPMODEL.SelectedVideoStream(MySTM.STREAM_JOINSTREAM), Boolean)
            ' Same temporary join override, applied to the application-wide stream settings.
            APPMODEL.SelectedVideoStream(MySTM.STREAM_JOINSTREAM) = True
            MySTM.StreamStart(MYWORKSTATION, APPMODEL.SelectedVideoStream)
            APPMODEL.SelectedVideoStream(MySTM.STREAM_JOINSTREAM) = bJoinStream
        End If
        CloseWaitMessage()
    End Sub

    ''' <summary>
    ''' When a master or student track is recorded, replay depends only on the connection. Otherwise
    ''' it needs a TTS or file source, media that is not streamed and a connection. For example, a
    ''' file source with streaming on gives False.
    ''' </summary>
    Public Function IsReplayPossible() As Boolean
        ' to meka that the replay button will show ONLY if these activity settings are met:
        If Model.RecordMasterTrack Or Model.RecordStudentTrack Then
            Return is_connection

        End If
        ' TTS or file as source ONLY when stream before must be similar as ExerciseEditor MARK
        Dim bIsReplayPossible As Boolean = (Session.AudioSource.ID.Equals(AUDIOSOURCES.AUDIOSOURCETYPE_TTS) _
                                    Or Session.AudioSource.ID.Equals(AUDIOSOURCES.AUDIOSOURCETYPE_FILE))
        bIsReplayPossible = bIsReplayPossible And Not APPMODEL.StreamTutorMediaFile
        bIsReplayPossible = bIsReplayPossible And is_connection
        Return bIsReplayPossible
    End Function

#Region "Preventing from starting activity under some conditions"
    ''' <summary>
    ''' If streaming is already on, the question is skipped because AndAlso stops early, and the
    ''' setting is still written and logged. Cancel returns False and changes nothing. OK turns
    ''' streaming on, saves it when the settings are writable, and returns True.
    ''' </summary>
    Public Function VerifyAndSetStreamMediaFilesSetting() As Boolean
        If APPMODEL.StreamTutorMediaFile = False AndAlso MessageBox.Show(LOCAL.Text("TEM_DLG_STREAM_MEDIAFILE", "Media source should be streamed to participants. Would you like to change the setting now and continue the test?"), _
                               BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OKCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) = DialogResult.Cancel Then
            Return False
        Else
            APPMODEL.StreamTutorMediaFile = True
            If APPSETTINGS.WritingPossible = True Then
                APPSETTINGS.StreamTutorMediaFile = APPMODEL.StreamTutorMediaFile
            End If
            APPLOG.WriteLine("StreamTutorMediaFile SET     " & APPMODEL.StreamTutorMediaFile.ToString)
        End If

        Return True
    End Function


    ''' <summary>
    ''' Shows a message and returns False when no student has accepted the session.
    ''' </summary>
    Public Function IsStudentsInSession() As Boolean
        If Session.Controller.GetAcceptedUsers.Count = 0 Then
            ' above function returns only those students who Have ACCEPTED into the session
            ' After downloading is ready and choose to open, the student instantly joins in into sessiin and lock screen is removed
            MessageBox.Show(LOCAL.Text("ACT_DLG_NOSTUDS", "There is not any students in current session! Please select students to this session to continue."), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Compares the ID strings with the None source type. With no source, only an OK answer lets
    ''' the activity start.
    ''' </summary>
    Public Function IsMediaSourceSelected() As Boolean
        If Session.AudioSource.ID.ToString.Equals(AUDIOSOURCES.AUDIOSOURCETYPE_NONE.ToString) Then
            Return If(MessageBox.Show(LOCAL.Text("ACT_DLG_NOSOURCE", "Current Media source selection is None! Are you sure you want to start the activity without Media source?"), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption).Equals(DialogResult.OK), True, False)
        End If
        Return True
    End Function
#End Region

    ''' <summary>
    ''' Returns True when each accepted student reports a player file whose text contains
    ''' sSourceFile. A student with no file makes it False, and it is True when no students have
    ''' accepted. The match is on substrings, so a bare file name matches any folder.
    ''' </summary>
    Private Function IsStudentFilesEqual(ByVal sSourceFile As String) As Boolean
        Dim oStudents As New SortedList(Of String, clsUser)
        ' The new list created above is replaced at once by the controller's list of accepted
        ' users.
        oStudents = Session.Controller.GetAcceptedUsers
        Dim bIsStudentsEqual As Boolean = True
        If oStudents.Count > 0 Then
            ' check all files
            For Each oStudent As clsUser In oStudents.Values
                Dim audfilprop As String = CStr(oStudent.GetSTMProperty("player/file/fileinfo"))
                If audfilprop Is Nothing Then
                    bIsStudentsEqual = False
                ElseIf Not audfilprop.Contains(sSourceFile) Then
                    bIsStudentsEqual = False
                End If
            Next
        End If
        Return bIsStudentsEqual
    End Function

    ''' <summary>
    ''' Returns True as soon as any accepted student's player state equals 7, and False for an empty
    ''' list.
    ''' </summary>
    Private Function IsStudentsRecording() As Boolean
        Dim oStudents As New SortedList(Of String, clsUser)
        oStudents = Session.Controller.GetAcceptedUsers

        For Each oStudent As clsUser In oStudents.Values
            If CInt(oStudent.GetSTMProperty("player/state")).Equals(7) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns True as soon as any accepted student's player state equals 3, and False for an empty
    ''' list.
    ''' </summary>
    Private Function IsStudentsPlayingAudioFile() As Boolean
        Dim oStudents As New SortedList(Of String, clsUser)
        oStudents = Session.Controller.GetAcceptedUsers

        For Each oStudent As clsUser In oStudents.Values
            If CInt(oStudent.GetSTMProperty("player/state")).Equals(3) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns True as soon as any accepted student reports a player file.
    ''' </summary>
    Private Function IsFilesOpenInPlayers() As Boolean
        Dim oStudents As New SortedList(Of String, clsUser)
        oStudents = Session.Controller.GetAcceptedUsers

        For Each oStudent As clsUser In oStudents.Values
            If Not CStr(oStudent.GetSTMProperty("player/file/fileinfo")) Is Nothing Then
                Return True
            End If
        Next
        Return False
    End Function

#End Region 'activity member


End Class
