' Handles the preference dialog's actions for storing settings: it checks chosen folders, creates
' or copies directories and files, and saves the tutor config file. Most actions follow the same
' path: check the input, store it on the APPMODEL or APPSETTINGS object, call
' SaveTutorConfigFileSettings, then show the value on its link label. A link's Tag is set to the
' stored value, or to "" when the setting is empty and the link shows the localized "Not defined"
' text. Class and tutors directory changes copy files from the directory held in m_sOrgClassDir or
' in APPMODEL.TutorConfPath. Those values are updated only after the copy succeeds, so the next
' change copies from the new place.
Option Strict On
Option Explicit On
Imports Pridelio
Imports Pridelio.Brand.BrandPridelio.TutorCommon
Imports Tutor.File
Imports Pridelio.Brand.BrandPridelio.MediaPlayer.Common
Imports Pridelio.GUICommon.GUICommon
Imports Pridelio.ViewerRtab.Common

Partial Public Class frmPreferencies
  Inherits System.Windows.Forms.Form

#Region " Member variables "

#End Region

#Region " Methods "

  ''' <summary>
  ''' Shows or hides the wait panel over the form. When shown, it is centred horizontally and its
  ''' bottom edge sits at the form's vertical middle. For example, an 800x600 form and a 200x100
  ''' panel give a location of (300, 200).
  ''' </summary>
  Private Sub ShowWaitMessage(bShow As Boolean, sText As String)
    ' Once shutdown has begun, return before touching any control.
    If APPMODEL.ApplicationShuttingDown Then Return

    If bShow Then
      'Show wait panel centered to the middle.
      With pnlWait
        .Location = New Point(CInt(Me.Width / 2 - .Width / 2), CInt(Me.Height / 2 - .Height))
        .BackColor = BRAND.APPTEXT_COLOR
        .BringToFront()
      End With
      ' Two line breaks are appended so the message text sits above blank space in the label.
      lblWait.Text = sText & vbNewLine & vbNewLine
      lblWait.Refresh()
    End If

    ' Both the show and the hide path end here. Refreshing right away makes the panel appear or
    ' vanish even while the UI thread is busy with the work that follows.
    pnlWait.Visible = bShow
    pnlWait.Refresh()

  End Sub

  ''' <summary>Saves Tutor config file with global settings and shows notification</summary>
  ''' <returns>True if succeeded</returns>
  Private Function SaveTutorConfigFileSettings() As Boolean
    ' On success only the success status is shown. The red exception link set on failure is not
    ' hidden again here, so it stays visible after a later successful save.
    If WriteTutorConfigFile(APPMODEL.TutorPreference.ConfigFileName) Then
      ShowSettingSucceededStatus()
      Return True
    Else
      lnkTutorFileException.LinkColor = System.Drawing.Color.Red
      lnkTutorFileException.Visible = True
      Return False
    End If
  End Function

  ''' <summary>Tries to save a stream file to directory. If it succeeds -> user can write to Dir</summary>
  ''' <param name="sDir">Directory to check</param>
  ''' <param name="sExc">Exception message if saving file failed</param>
  ''' <returns>True if succeeded</returns>
  Private Function IsDirWritable(sDir As String, ByRef sExc As String) As Boolean

    ' An empty or Nothing directory fails without touching sExc, so the caller's message variable
    ' keeps its previous value.
    If sDir Is Nothing Then
      Return False
    ElseIf sDir.Length = 0 Then
      Return False
    End If

    ' The test file is created, written, closed and deleted. Any existing WriteTest.txt in the
    ' folder is overwritten and then removed. Any exception along the way, such as access denied
    ' or a missing directory, becomes a False result with the message passed back in sExc.
    Dim sFile As String = sDir & System.IO.Path.DirectorySeparatorChar & "WriteTest.txt"
    Dim swFile As System.IO.StreamWriter

    Try
      swFile = New System.IO.StreamWriter(sFile)
      swFile.Write(sFile)
      swFile.Close()
      System.IO.File.Delete(sFile)
      Return True
    Catch oExcept As Exception
      ' Marks the exception as handled here before logging, as the other catch blocks in this form
      ' do.
      APPMODEL.OwnExceptionHandling = True
      LogException(oExcept)
      sExc = oExcept.Message
    End Try

    Return False

  End Function


  Private Sub OpenFolderWithWinExplorer(sFolder As String)
    ' An empty path is ignored silently. Any other path is handed to the shell, which opens the
    ' folder in a window; a failure is logged and reported with the folder path.
    If sFolder.Length = 0 Then Exit Sub
    Try
      Process.Start(sFolder)
    Catch oExcept As Exception
      APPMODEL.OwnExceptionHandling = True
      LogException(oExcept)
      MessageBox.Show(LOCAL.Text("FILECOL_DLG_OPEN_FOLDER_ERR", "Opening folder failed") & vbNewLine & sFolder & vbNewLine & vbNewLine & oExcept.Message, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation _
        , MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
    End Try
  End Sub

  ''' <summary>
  ''' Pushes the new name to the workstation object, its STM property and the tutor preference, then
  ''' logs it and saves the config file. A failed save shows the red link but does not undo the
  ''' in-memory changes.
  ''' </summary>
  Private Sub ApplyTutorName(sName As String)
    MYWORKSTATION.Name = sName
    MYWORKSTATION.SetSTMProperty("name", sName,
      True, True)
    APPMODEL.TutorPreference.Name = sName
    APPLOG.WriteLine("Tutor name changed           Name: " & sName)
    SaveTutorConfigFileSettings()
  End Sub

  ''' <summary>
  ''' Stores no value itself. It saves whatever the preference object currently holds, then shows
  ''' sFolder on the link that raised the event. The sender must be a LinkLabel, or DirectCast
  ''' throws InvalidCastException.
  ''' </summary>
  Private Sub ApplyAndSaveEditedValue(sender As Object, sFolder As String)
    SaveTutorConfigFileSettings()
    Dim oLink As LinkLabel = DirectCast(sender, LinkLabel)
    If sFolder.Length = 0 Then
      oLink.Text = LOCAL.Text("PREFS_LNK_NOTDEFINED", "Not defined. Click to edit.")
      oLink.Tag = ""
    Else
      oLink.Text = sFolder
      oLink.Tag = sFolder
    End If
    oLink.Visible = True
    oLink.Refresh()
  End Sub


  ''' <summary>
  ''' Stores the path without any access check, unlike the exam and session folder methods. An empty
  ''' path clears the setting.
  ''' </summary>
  Private Sub ApplyStudentCollectionFolder(sFolder As String)
    '  if nothing is selected sFolder.Length = 0.
    APPMODEL.StudentFilesCollectionPath = sFolder
    SaveTutorConfigFileSettings()
    If sFolder.Length = 0 Then
      lnkStudCollPathEdit.Text = LOCAL.Text("PREFS_LNK_NOTDEFINED", "Not defined. Click to edit.")
      lnkStudCollPathEdit.Tag = ""
    Else
      lnkStudCollPathEdit.Text = sFolder
      lnkStudCollPathEdit.Tag = sFolder
    End If
  End Sub

  ''' <summary>
  ''' Returns False for empty input or when the directory cannot be created. It returns True when
  ''' the user declines the copy or the copy finishes. If copying fails, the inner catch reports it
  ''' and control runs past the outer block to End Function, so the result is the Boolean default,
  ''' False.
  ''' </summary>
  Private Function CreateNewClassdirectory(sDirectory As String) As Boolean
    If sDirectory Is Nothing Then Return False
    If sDirectory.Length = 0 Then Return False
    Dim oSLFiles As SortedList = New SortedList()
    Try
      APPLOG.WriteLine("Creating Tutor class directory   Path: " & sDirectory)
      Dim oDir As New System.IO.DirectoryInfo(sDirectory)
      ' Create is skipped for a folder that exists already, so reusing an existing directory is
      ' allowed.
      If Not oDir.Exists Then
        oDir.Create()
      End If
      'Collect Tutor's class file names to oSLFiles istance
      If MessageBox.Show(LOCAL.Text("PREFS_DLG_COPYCLASSFILES_Q", "Copy all existing class files to the new location?"), Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question _
        , MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) = DialogResult.No Then
        ' Answering No keeps the new directory, but no class files are moved into it.
        Return True
      End If
      Try
        ShowWaitMessage(True, LOCAL.Text("PREFS_COPYING_CLASSFILES", "Copying class files, please wait..."))
        Dim oConfFiles As clsConfFiles = New clsConfFiles()
        Dim oSBClassFiles As System.Text.StringBuilder = New System.Text.StringBuilder()
        Dim oFile As System.IO.FileInfo
        Dim sOrgClassFileName As String = ""
        ' The source is m_sOrgClassDir, the class directory in effect before this change. The
        ' caller sets it to the new directory only after this method returns True.
        oSLFiles = oConfFiles.ClassFiles(m_sOrgClassDir)
        ' This matches only when ClassFileType holds UserClass. If it does not
        ' match, sOrgClassFileName stays empty and no copied file is treated as the current class
        ' file.
        If CInt(APPMODEL.ClassFileType) = Math.Abs(ClassFileType.UserClass) Then
          oFile = New System.IO.FileInfo(APPMODEL.ClassFileName)
          If oFile.Exists Then
            sOrgClassFileName = oFile.Name
          End If
        End If

        'Copy class files to Tutor configuration directory
        If oSLFiles.Count > 0 Then
          APPLOG.WriteLine("Copying class files from     " & m_sOrgClassDir)
          For Each oFile In oSLFiles.Values
            ' Existing files of the same name in the target are overwritten.
            oFile.CopyTo(oDir.FullName & System.IO.Path.DirectorySeparatorChar & oFile.Name, True)
            APPLOG.WriteLine("  Copied class file to       " & oDir.FullName & System.IO.Path.DirectorySeparatorChar & oFile.Name)
            'If current class file is copied -> update its Name too
            If CInt(APPMODEL.ClassFileType) = Math.Abs(ClassFileType.UserClass) Then
              If oFile.Name.Equals(sOrgClassFileName) Then
                ' The current class file is pointed at its copy. The path is built from sDirectory
                ' as given, not from oDir.FullName.
                APPMODEL.ClassFileName = sDirectory & System.IO.Path.DirectorySeparatorChar & sOrgClassFileName
              End If
            End If

          Next
        End If
        ' The Finally block below still runs on this return, so the wait panel is hidden on every
        ' path out of the inner Try.
        Return True
      Catch ex As System.Exception
        APPMODEL.OwnExceptionHandling = True
        LogException(ex)
        MessageBox.Show(LOCAL.Text("PREFS_DLG_TUTORCLASSFILECOPY_ERR", "Copying Tutor class files failed") & vbNewLine & vbNewLine & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      Finally
        ShowWaitMessage(False, "")
      End Try

    Catch ex As System.Exception
      APPMODEL.OwnExceptionHandling = True
      LogException(ex)
      MessageBox.Show(LOCAL.Text("PREFS_DLG_FOLDERCREATE_FAILED", "Creating new class directory failed") & vbNewLine & vbNewLine & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation _
        , MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Returns False only when the dialog is cancelled. sSelectedFolder is assigned before that
  ''' check, so it holds the dialog's path even on cancel. When IsUNCPath succeeds, its output value
  ''' replaces the selected folder.
  ''' </summary>
  Private Function SelectFolder(sCaptionText As String, sDefaultPath As String, ByRef sSelectedFolder As String) As Boolean
    Dim dlg = New FolderBrowserDialog()
    Dim sServerName As String = ""
    Dim oRes As DialogResult

    With dlg
      .SelectedPath = sDefaultPath
      .Description = sCaptionText
      oRes = .ShowDialog()
      sSelectedFolder = .SelectedPath
    End With
    If oRes = DialogResult.Cancel Then
      Return False
    End If
    If clsAppController.IsUNCPath(sSelectedFolder, sServerName) Then
      sSelectedFolder = sServerName
    End If
    Return True
  End Function

  Private Function VerifyAndCreateTutorClassDirectory(sDirectory As String) As Boolean
    'Verify that new tutor classdirectory does not exist and create it.
    If sDirectory Is Nothing Then Return False
    If sDirectory.Length = 0 Then Return False

    ' The check ignores case, so a change in letter case only is treated as no change. The method
    ' then reaches End Function without a Return and yields False.
    If Not sDirectory.ToUpperInvariant.Equals(lnkClassDirEdit.Text.Trim.ToUpperInvariant, StringComparison.InvariantCulture) Then
      'New classdir is changed -> Check if it can be accepted
      If CreateNewClassdirectory(sDirectory) Then
        APPMODEL.TutorPreference.ClassDirectory = sDirectory
        SaveTutorConfigFileSettings()
        'Update classdirectory link
        lnkClassDirEdit.Text = sDirectory
        lnkClassDirEdit.Tag = sDirectory
        ' Becomes the copy source for the next class directory change.
        m_sOrgClassDir = sDirectory
        APPLOG.WriteLine("Tutor class dir changed      " & sDirectory)
        Return True
      End If
    End If
  End Function

  Private Sub VerifyAndSaveExamCollectionFolder(sFolder As String)
    'If a folder can be accessed -> save it
    '  if nothing is selected sFolder.Length = 0.
    Dim sServerName As String = ""
    ' A non-empty folder is accepted only when IsUNCPath returns True, and the value it returns
    ' through sServerName is stored instead of the selected path. An empty folder skips the check
    ' and clears the setting.
    If sFolder.Length > 0 Then
      If clsAppController.IsUNCPath(sFolder, sServerName) Then
        sFolder = sServerName
      Else
        APPLOG.WriteLine("Collection path was NOT accessible for students -> Info to user")
        MessageBox.Show(LOCAL.Text("SESFILES_DLG_FOLDER_ERR_1", "Selected folder cannot be accepted, because students does not have access to it.") & " " _
          & LOCAL.Text("SESFILES_DLG_SELECTFROM_SERVER", "Please select folder from shared network server.") & vbNewLine & vbNewLine & LOCAL.Text("FILECOL_DLG_FOLDER", "Folder: ") & " " & sFolder, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ' Rejected folders leave the stored setting and the link unchanged.
        Return
      End If
    End If
    APPMODEL.TutorPreference.ExamCollectionFolder = sFolder
    SaveTutorConfigFileSettings()
    If sFolder.Length = 0 Then
      lnkExamColFolderEdit.Text = LOCAL.Text("PREFS_LNK_NOTDEFINED", "Not defined. Click to edit.")
      lnkExamColFolderEdit.Tag = ""
    Else
      lnkExamColFolderEdit.Text = sFolder
      lnkExamColFolderEdit.Tag = sFolder
    End If
    lnkExamColFolderEdit.Visible = True
    APPLOG.WriteLine("Exam collection dir changed  " & sFolder)
  End Sub


  ''' <summary>
  ''' With bAcceptLocalFolder set, any path goes straight to the existence check. Otherwise the path
  ''' must pass IsUNCPath, and the value it returns is what gets checked and possibly created.
  ''' </summary>
  Private Function VerifyStudentCollectionFolder(sFolder As String, bAcceptLocalFolder As Boolean) As Boolean
    Dim sServerName As String = ""
    If bAcceptLocalFolder Then
      Return VerifyAndCreateDirectory(sFolder)
    Else
      If clsAppController.IsUNCPath(sFolder, sServerName) Then
        Return VerifyAndCreateDirectory(sServerName)
      Else
        MessageBox.Show(LOCAL.Text("SESFILES_DLG_FOLDER_ERR_1", "Selected folder cannot be accepted, because students does not have access to it.") & " " _
          & LOCAL.Text("SESFILES_DLG_SELECTFROM_SERVER", "Please select folder from shared network server.") & vbNewLine _
          & vbNewLine & LOCAL.Text("SESFILES_DLG_FOLDER", "Folder: ") & " " & sFolder, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation _
          , MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
        Return False
      End If
    End If
  End Function

  ''' <summary>
  ''' An existing folder passes at once. For a missing one the user chooses: Yes creates it and
  ''' returns whether that worked. No accepts the path without creating anything. Cancel rejects it.
  ''' </summary>
  Private Function VerifyAndCreateDirectory(path As String) As Boolean
    Dim dirInfo As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(path)
    If dirInfo.Exists Then
      Return True
    Else
      Dim res As DialogResult = MessageBox.Show(LOCAL.Text("FILECOL_DLG_NO_FOLDER_1", "Folder does not exist.") & " " _
        & LOCAL.Text("FILECOL_DLG_NO_FOLDER_2", "Would you like to create it now?") & vbNewLine & vbNewLine _
        & LOCAL.Text("SESFILES_DLG_FOLDER", "Folder: ") & " " & path, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question _
        , MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
      If res = DialogResult.Yes Then
        Return CreateDirectory(path, True)
      ElseIf res = DialogResult.No Then 'You can file the files to this folder in Pridelio Connect, user does not want to create it.
        Return True
      ElseIf res = DialogResult.Cancel Then
        Return False
      End If
    End If
    ' Reached only by a dialog result other than the three handled above; Nothing converts to
    ' False for this Boolean function.
    Return Nothing
  End Function

  Private Sub VerifyAndSaveSessionFilesFolder(sFolder As String)
    'If a folder can be accessed -> save it
    '  if nothing is selected sFolder.Length = 0.
    Dim sServerName As String = ""
    If sFolder.Length > 0 Then
      ' The UNC check applies only in LaunchFromSharedFolder mode. In other modes any non-empty
      ' folder goes straight to CreateSessionFileFolders.
      If APPMODEL.FileLaunchMode = FileLaunchType.LaunchFromSharedFolder Then
        If clsAppController.IsUNCPath(sFolder, sServerName) Then
          APPLOG.WriteLine("Session-files directory SET  " & sFolder & "  Windows share name: " & sServerName)
          sFolder = sServerName
        Else
          MessageBox.Show(LOCAL.Text("SESFILES_DLG_FOLDER_ERR_1", "Selected folder cannot be accepted, because students does not have access to it.") & " " _
            & LOCAL.Text("SESFILES_DLG_SELECTFROM_SERVER", "Please select folder from shared network server.") & vbNewLine & vbNewLine & LOCAL.Text("SESFILES_DLG_FOLDER", "Folder: ") & " " & sFolder, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation _
            , MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
          Exit Sub
        End If
      End If
      ' Failing to create the folders aborts before anything is stored. An empty folder skips this
      ' step and clears the setting below.
      If CreateSessionFileFolders(sFolder) Then
        APPLOG.WriteLine("Session-files dirs created   " & sFolder & "  \A \B \C \D \E \F \TUTOR" _
          )
      Else
        MessageBox.Show(LOCAL.Text("SESFILES_SESFOLDERS_CREATE_FAILED", "Creating session folders failed.") & vbNewLine _
          & LOCAL.Text("SESFILES_DLG_CREATE_ERR_1", "This may be because you do not have permission to create folders to selected path.") & " " & LOCAL.Text("SESFILES_DLG_CREATE_ERR_2", "Please select path where you have folder creating permissions.") & vbNewLine & vbNewLine & LOCAL.Text("SESFILES_DLG_PATH", "Path: ") & " " & sFolder, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Exit Sub
      End If
    End If

    ' The model path is assigned before the config save and the STM update are called, and both
    ' follow in that order.
    APPMODEL.SessionFilesPath = sFolder
    SaveTutorConfigFileSettings()
    clsAppController.SetSessionFilesPathsToSTM()
    If sFolder.Length = 0 Then
      lnkSessionFolderEdit.Text = LOCAL.Text("PREFS_LNK_NOTDEFINED", "Not defined. Click to edit.")
      lnkSessionFolderEdit.Tag = ""
    Else
      lnkSessionFolderEdit.Text = sFolder
      lnkSessionFolderEdit.Tag = sFolder
    End If
    ' Reads as "is not Nothing". The target is set only when a session files view exists.
    If APPMODEL.Controller.SessionFilesView Is Nothing = False Then
      'Set target to ActivePanel let SessionFilesView handle the refresh.
      ' No Noticifation messagebox will occur, since target is not directed to Restart page.
      APPMODEL.SessionFilesTarget = APPMODEL.ActiveSession
    End If
  End Sub

  ''' <summary>
  ''' Takes its result from the shared dlgClassFile dialog and ignores the dialog result. On cancel
  ''' SelectedPath keeps the value set from sDefaultDir, so the case-insensitive comparison below
  ''' treats it as no change and returns False.
  ''' </summary>
  Private Function ChangeTutorsDirectory(sDefaultDir As String) As Boolean
    Dim sNewDirectory As String = ""
    Dim sServerName As String = ""
    With dlgClassFile
      .SelectedPath = sDefaultDir
      .Description = LOCAL.Text("PREFS_DLG_TUTORSFOLDER_SELECT", "Select or Make New Folder where Tutors' configuration files will be saved")
      .ShowDialog()

      sNewDirectory = .SelectedPath
    End With
    If sNewDirectory.Length > 0 Then
      If Not sNewDirectory.ToUpperInvariant().Equals(sDefaultDir.Trim.ToUpperInvariant(), StringComparison.InvariantCulture) Then
        ' UNC substitution happens after the comparison, so the stored value may differ from the
        ' path that was compared.
        If clsAppController.IsUNCPath(sNewDirectory, sServerName) Then
          sNewDirectory = sServerName
        End If
        APPLOG.WriteLine("Changing Tutors directory...")
        ' CreateNewTutorsDirectory copies from APPMODEL.TutorConfPath, so it must run while that
        ' property still holds the old directory, before the assignments below.
        If CreateNewTutorsDirectory(sNewDirectory) Then
          ' Captured before the paths change so the preference file's own name can be moved onto
          ' the new directory.
          Dim oOldTutorPrefFile As System.IO.FileInfo = New System.IO.FileInfo(APPMODEL.TutorPreference.ConfigFileName)

          'Write new directory to master settings
          APPSETTINGS.TutorConfPath = sNewDirectory
          APPLOG.WriteLine("Tutors directory changed to  " & sNewDirectory)
          'Set new tutor preference file name to APPMODEL
          APPMODEL.TutorConfPath = sNewDirectory
          ' The template path and the anonymous tutor class path are both derived from
          ' TutorConfPath, so they are rebuilt after it changes.
          APPMODEL.TemplateClassFileName = APPMODEL.TutorConfPath & System.IO.Path.DirectorySeparatorChar & BRAND.DEFAULT_CLASSFILE_TEMPLATE
          APPMODEL.ClassDirectoryForAnonymousTutor = APPMODEL.TutorConfPath & System.IO.Path.DirectorySeparatorChar & BRAND.ANONYMOUS_TUTOR_PATH
          'The recent Tutor's pref file name is still for the 'old' directory -> change it here.
          APPMODEL.TutorPreference.ConfigFileName = APPMODEL.TutorConfPath & System.IO.Path.DirectorySeparatorChar & oOldTutorPrefFile.Name

          lblTutorsDirectory.Text = APPMODEL.TutorConfPath
          ShowSettingSucceededStatus()
          Return True
        End If
      End If
    End If
    Return False
  End Function

  ''' <summary>
  ''' Works in three stages. It creates the target directory, copies the tutor and template files
  ''' from the current tutors directory, then copies class files of the anonymous tutor into a
  ''' matching subfolder. Any failure returns False after a message, and a directory already created
  ''' is left in place.
  ''' </summary>
  Private Function CreateNewTutorsDirectory(sDirectory As String) As Boolean
    'Create new tutor preferencies and/or classdirectory for selected tutor.
    ' ex. choose a new name and classdirectory for an existing tutor.

    Dim oDir As System.IO.DirectoryInfo
    Try
      'Check if config directory for tutors is already existing
      oDir = New System.IO.DirectoryInfo(sDirectory)
      If Not oDir.Exists Then
        oDir.Create()
      End If
    Catch ex As System.Exception
      LogException(ex)
      MessageBox.Show(LOCAL.Text("PREFS_DLG_TUTORSFOLDER_CREATE_ERR", "Creating new Tutors' configuration directory failed") & vbNewLine & vbNewLine & ex.Message, [Text], MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      Return False
    End Try

    'Copy tutor files from the old directory and company.sme if exists, to the new directory
    Try
      Dim oOldTutorConfPath As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(APPMODEL.TutorConfPath)
      Dim aFiles As System.IO.FileInfo() = oOldTutorConfPath.GetFiles()
      APPLOG.WriteLine("Copying tutor files from     " & oOldTutorConfPath.FullName)
      For i = 0 To aFiles.Length - 1
        Dim aFile As System.IO.FileInfo = aFiles(i)
        ' The extension test is case-sensitive, so a file with differently cased extension letters
        ' is not copied.
        If aFile.Extension.Equals("." & BRAND.EXTENSION_TUTORFILE) _
          Or aFile.Extension.Equals("." & BRAND.EXTENSION_CLASSFILE_TEMPLATE) Then
          aFile.CopyTo(oDir.FullName & System.IO.Path.DirectorySeparatorChar & aFile.Name, True)
          APPLOG.WriteLine("  Copied Tutor file to       " & oDir.FullName & System.IO.Path.DirectorySeparatorChar & aFile.Name)
        End If
      Next
      'Check if there is a company.smi file for anonymous tutor and if exists, copy it.
      oDir = New System.IO.DirectoryInfo(APPMODEL.ClassDirectoryForAnonymousTutor)
      ' Without an anonymous tutor class directory there is nothing more to copy, and the copy so
      ' far counts as success.
      If Not oDir.Exists Then 'If not -> no need to create folder.
        Return True
      End If
      Dim oNewDir As New System.IO.DirectoryInfo(sDirectory & System.IO.Path.DirectorySeparatorChar & BRAND.ANONYMOUS_TUTOR_PATH)
      oNewDir.Create()
      If Not oNewDir.Exists Then
        Return True
      End If

      ' Only files with the class file extension are copied from the anonymous tutor directory;
      ' other files there stay behind.
      aFiles = oDir.GetFiles("*." & BRAND.EXTENSION_CLASSFILE)
      APPLOG.WriteLine("Copying anonymous tutor class files from      " & oDir.FullName)
      For i = 0 To aFiles.Length - 1
        Dim aFile As System.IO.FileInfo = aFiles(i)
        aFile.CopyTo(oNewDir.FullName & System.IO.Path.DirectorySeparatorChar & aFile.Name, True)
        APPLOG.WriteLine("  Copied class file to        " & oNewDir.FullName & System.IO.Path.DirectorySeparatorChar & aFile.Name)

      Next

      Return True
    Catch ex As System.Exception
      APPLOG.WriteLine(Logger.MessageLevel.Error, "Copying tutor files failed. Directory: " & sDirectory)
      LogException(ex)
      MessageBox.Show(LOCAL.Text("PREFS_DLG_TUTORSCONFIGFILECOPY_ERR", "Copying Tutors' configuration files failed") & vbNewLine & vbNewLine & ex.Message, [Text], MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Try

    Return False
  End Function

  ''' <summary>
  ''' Polls every 100 ms by listing all processes and searching for the stored process Id. The loop
  ''' ends when the Id is no longer found or the field is Nothing, and UpdateServerAddress runs in
  ''' both cases.
  ''' </summary>
  Private Sub WaitForSetClassroomProcessToEnd()
    While Not m_oSetClassroomProcess Is Nothing

      Dim bProcesRunning As Boolean = False
      For Each p As System.Diagnostics.Process In System.Diagnostics.Process.GetProcesses
        If p.Id = m_oSetClassroomProcess.Id Then
          bProcesRunning = True
          Exit For
        End If

      Next

      If bProcesRunning = False Then
        Exit While
      Else
        System.Threading.Thread.Sleep(100)
      End If

    End While

    UpdateServerAddress()
  End Sub

  ''' <summary>Updates server address from registry and shows notification to user if address is changed</summary>
  Private Sub UpdateServerAddress()
    ' Called from a non-UI thread, it queues itself onto the form's thread and returns without
    ' waiting.
    If Me.InvokeRequired Then
      Me.BeginInvoke(New Delegate_UpdateServerAddress(AddressOf UpdateServerAddress))
    Else
      Dim sRegServerName As String = RegLOCALMACHINE.Server
      Dim sClassroomName As String = MySTM.Statemanager.Interface.CrossroadName
      ' Without a classroom name from the state manager, the label, status and button are all left
      ' unchanged.
      If Not sClassroomName Is Nothing AndAlso Not sClassroomName Is String.Empty Then
        ' The registry value and the state manager name are compared ignoring case. Equal names
        ' clear the restart note; different names show it in red.
        If sRegServerName.ToUpperInvariant.Equals(sClassroomName.ToUpperInvariant) Then
          ' OK - classroom is changed / set back to original value 
          lblServer.Text = sRegServerName
          lblServer.ForeColor = lblServerCaption.ForeColor
          WriteStatus("", False, True) 'Remove any previous notification about classroom changing.
        Else 'Classroom changed -> give notification.
          lblServer.Text = sRegServerName & "  " & LOCAL.Text("PREFS_RESTART_NOTE", "(NOTE: Restart Tutor to apply!)")
          lblServer.ForeColor = Color.Red
          APPLOG.WriteLine("Classroom server changed            Name: " & sRegServerName)
          WriteStatus(LOCAL.Text("PREFS_STATUS_CLASSROOM_CHANGED", "Classroom changed"), False, True)
        End If
        btnServerAddress.Enabled = True
      End If
    End If
  End Sub

  ''' <summary>
  ''' Normalizes the list so that ';' is the only separator. Spaces, commas and pipes are turned
  ''' into ';', then empty segments are dropped. For example, "a, b||c" becomes "a;;b;;c" and then
  ''' "a;b;c".
  ''' </summary>
  Private Sub ApplyBrowsers(sNewBrowsers As String)
    'Check that string contains correct characters (a replace if it has other separators)
    'Do NOT allow process-name in the XML file.
    ':: SEE GUICommon.modMain.GetInternetExplorerPath  and   EnvirVarParser.GetInternetExplorerPath  :: for sanity

    Dim cSeparator As Char = ";"c
    Dim sNewBrowserString As String = sNewBrowsers
    Dim sBrowsers As String
    Dim bBrowserStringEmpty As Boolean

    sNewBrowserString = sNewBrowserString.Replace(" ", cSeparator)
    sNewBrowserString = sNewBrowserString.Replace(",", cSeparator)
    sNewBrowserString = sNewBrowserString.Replace("|", cSeparator)

    ' Only truly empty input skips the cleanup. Input made only of separators goes through it and
    ' ends up empty.
    If sNewBrowserString.Length = 0 Then
      bBrowserStringEmpty = True
    End If

    If Not bBrowserStringEmpty Then
      'Remove extra separators
      Dim sb As New System.Text.StringBuilder
      Dim aSegments() As String = sNewBrowserString.Split(cSeparator)
      Dim sVal As String
      For i As Integer = 0 To aSegments.Length - 1
        sVal = aSegments(i)
        If sVal.Length > 0 Then
          sb.Append(sVal)
          sb.Append(cSeparator)
        End If

      Next
      sNewBrowserString = sb.ToString
      ' Each kept segment was followed by a separator, so only the last trailing one is removed
      ' here.
      sNewBrowserString = sNewBrowserString.TrimEnd(cSeparator)
    End If

    ' The model always takes the new value for the running session, while persisting it to
    ' APPSETTINGS depends on WritingPossible.
    APPMODEL.InternetBrowsers = sNewBrowserString

    If APPSETTINGS.WritingPossible Then
      APPSETTINGS.InternetBrowsers = APPMODEL.InternetBrowsers
      ShowSettingSucceededStatus()
    Else
      lnkApplicationException.LinkColor = Color.Red
    End If

    If APPMODEL.InternetBrowsers.Length = 0 Then
      lnkInternetBrowserEdit.Text = LOCAL.Text("PREFS_LNK_NOTDEFINED", "Not defined. Click to edit.")
      lnkInternetBrowserEdit.Tag = ""
    Else
      lnkInternetBrowserEdit.Text = APPMODEL.InternetBrowsers
      lnkInternetBrowserEdit.Tag = APPMODEL.InternetBrowsers
    End If
    APPLOG.WriteLine("InternetBrowsers changed     Browsers: " & APPMODEL.InternetBrowsers)
  End Sub

  ''' <summary>
  ''' The enum's integer value is kept both in the form field and in the tutor preference. The label
  ''' is updated before the config file is saved.
  ''' </summary>
  Private Sub UpdateAutoscanValue(iVal As UserSortMode)
    m_iAutoScanOrder = CInt(iVal)
    APPMODEL.TutorPreference.AutoScanOrder = CInt(iVal)
    APPLOG.WriteLine("AutoScanOrder changed        Value: " & CInt(iVal) & " = " & iVal.ToString)
    UpdateAutoscanValueText(iVal)
    SaveTutorConfigFileSettings()
  End Sub

  Private Sub UpdateAutoscanValueText(iVal As UserSortMode)
    Dim sOrder As String = ""
    'Translate current setting to string and show it.
    Select Case iVal
      Case TutorCommon.UserSortMode.NameASC
        sOrder = LOCAL.Text("PREFS_ORDER_NAME_ASC", "Students' names in ascending order")
      Case TutorCommon.UserSortMode.NameDESC
        sOrder = LOCAL.Text("PREFS_ORDER_NAME_DESC", "Students' names in descending order")
      Case TutorCommon.UserSortMode.PositionASC
        sOrder = LOCAL.Text("PREFS_ORDER_POS_ASC", "Students' position numbers in ascending order")
      Case TutorCommon.UserSortMode.PositionDESC
        sOrder = LOCAL.Text("PREFS_ORDER_POS_DESC", "Students' position numbers in descending order")
      Case TutorCommon.UserSortMode.LocationLR
        sOrder = LOCAL.Text("PREFS_ORDER_LOC_FBLR", "Students' location in the classroom. Front to back (left to right)")
      Case TutorCommon.UserSortMode.LocationRL
        sOrder = LOCAL.Text("PREFS_ORDER_LOC_FBRL", "Students' location in the classroom. Front to back (right to left)")
      Case TutorCommon.UserSortMode.LocationBFLR
        sOrder = LOCAL.Text("PREFS_ORDER_LOC_BFLR", "Students' location in the classroom. Back to front (left to right)")
      Case TutorCommon.UserSortMode.LocationBFRL
        sOrder = LOCAL.Text("PREFS_ORDER_LOC_BFRL", "Students' location in the classroom. Back to front (right to left)")
    End Select

    lnkAutoscanScanOrder.Text = LOCAL.Text("PREFS_AUTOSCAN_ORDER", "Autoscanning order =") & " " & sOrder

  End Sub

#End Region

End Class
