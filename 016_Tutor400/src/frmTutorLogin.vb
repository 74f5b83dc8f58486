' Drives one dialog used two ways, chosen by the ShowMode passed to the constructor: in Login mode
' the user picks a tutor and a class before work starts, and in AddRemove mode tutors are added or
' deleted. UpdateTutorFiles fills the tutor list and selects a row, which raises
' lstTutors_SelectedIndexChanged; that handler reads the tutor's preferences into TutorPrefs and
' fills the class list. On OK the chosen tutor and class are written into APPMODEL and the class
' file is read, and DialogResult.OK tells the caller that login succeeded. The TutorConfFiles and
' ClassFiles lists map the Tag of each list row back to its file.
Imports BrandPridelio.TutorCommon
Imports Logger

Public Class frmTutorLogin

#Region "Global variables"
   ''' <summary>
   ''' Tutor configuration files from clsConfFiles.ConfFiles; the tutor rows' Tag values are used as
   ''' keys into this list, so it must be keyed by file name.
   ''' </summary>
   Private TutorConfFiles As New SortedList
   ''' <summary>
   ''' Class files of the currently selected tutor; file rows in lstClasses carry the file name as
   ''' Tag, and btnOK and lstClasses_SelectedIndexChanged look that Tag up here with ContainsKey.
   ''' </summary>
   Private ClassFiles As New SortedList

   Public Enum ShowMode
      Login
      AddRemove
   End Enum

   ''' <summary>
   ''' Set once in the constructor and read by Load, CultureChanged and the handlers to decide which
   ''' buttons exist and what OK does.
   ''' </summary>
   Private iShowMode As ShowMode
   Private WithEvents fAddTutor As frmAddTutor
   ''' <summary>
   ''' Preferences of the tutor currently selected; replaced by a new instance on every tutor
   ''' selection change and filled either by hand (anonymous) or by clsTutorFileHandler.Read.
   ''' </summary>
   Private TutorPrefs As New clsTutorPreferencies
   ''' <summary>
   ''' Buttons are created here but added to the form only in frmLogin_Load, and btnAdd, btnRemove
   ''' and btnCancel only in the mode that uses them.
   ''' </summary>
   Private WithEvents btnOK As New CmdButton.CmdButton
   Private WithEvents btnCancel As New CmdButton.CmdButton
   Private WithEvents btnAdd As New CmdButton.CmdButton
   Private WithEvents btnRemove As New CmdButton.CmdButton
   Private m_bAnonymousTutor As Boolean 'If Tutor is anonymous no changes can be saved for this Tutor

   Private CAPTION_BG_COLOR As Color = BRAND.CurrentBrand.BackGroundColor
#End Region


   ''' <summary>
   ''' The mode is stored before InitializeComponent so it is already set when Load runs.
   ''' </summary>
   Public Sub New(ByVal iMode As ShowMode)
      iShowMode = iMode
      InitializeComponent()
   End Sub

#Region "Form events"


   ''' <summary>
   ''' Lays the controls out top to bottom, each placed from the one above, so the order of the
   ''' steps matters; the form height is set last from the bottom panel.
   ''' </summary>
   Private Sub frmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
      Me.BackColor = BRAND.APPBG_COLOR

      APPLOG.WriteLine()
      APPLOG.WriteLine("Login window opened          Mode: " & CStr(iShowMode) & " = " & iShowMode.ToString)
      APPLOG.WriteLine()

      With pnlCaption
         .BackColor = Me.CAPTION_BG_COLOR
         .Location = New Point(0, 0)
         .Size = New Size(Me.Width, 90)
      End With
      lblCaption.Location = New Point(20, 20)

      lblSelect.Parent = pnlCaption
      lblSelect.Location = New Point(lblCaption.Left + 5, lblCaption.Top + lblCaption.Height + 5)

      lblRegTutors.Location = New Point(lstTutors.Left, pnlCaption.Top + pnlCaption.Height + 10)
      With lstTutors
         .Items.Clear()
         .Columns.Add(LOCAL.Text("CTF_TUTORNAME", "Tutor name"), lstTutors.Width - 4, HorizontalAlignment.Left)
         .Top = lblRegTutors.Top + lblRegTutors.Height
      End With

      lblClasses.Location = New Point(lstClasses.Left, lblRegTutors.Top)
      With lstClasses
         .Items.Clear()
         .Columns.Add(LOCAL.Text("CTF_CLASSNAME", "Class name"), lstClasses.Width - 4, HorizontalAlignment.Left)
         .Top = lstTutors.Top
      End With

      ' Fills the tutor list and selects a row, which in turn fills the class list before the
      ' labels below are positioned.
      UpdateTutorFiles()

      lblTutorNameCaption.Location = New Point(lstTutors.Left, lstTutors.Top + lstTutors.Height + 5)
      lblTutorName.Location = New Point(lblTutorNameCaption.Left + lblTutorNameCaption.Width + 3, lblTutorNameCaption.Top)

      lblTutorNameCaption.ForeColor = BRAND.APPTEXT_COLOR
      lblTutorName.ForeColor = BRAND.APPTEXT_COLOR
      lblClassName.ForeColor = BRAND.APPTEXT_COLOR
      lblClassNameCaption.ForeColor = BRAND.APPTEXT_COLOR


      ' Running vertical position for the bottom panel; in AddRemove mode it moves down below the
      ' Add and Remove buttons.
      Dim iBottom As Integer = lblTutorNameCaption.Top + lblTutorNameCaption.Height + 10

      If iShowMode = ShowMode.AddRemove Then
         With btnAdd
            Me.Controls.Add(btnAdd)
            .Parent = Me
            .ButtonImageList = BRAND.ilstButton75_20
            .Location = New Point(lstTutors.Left, iBottom)
            .Visible = True
         End With

         With btnRemove
            Me.Controls.Add(btnRemove)
            .Parent = Me
            .ButtonImageList = BRAND.ilstButton75_20
            .Location = New Point(btnAdd.Left + btnAdd.Width + 10, btnAdd.Top)
            .Visible = True
         End With
         iBottom = btnAdd.Top + btnAdd.Height + 10
      End If

      With pnlBottom
         .Size = New Size(Me.Width, 60)
         .Location = New Point(0, iBottom)
         .BackColor = pnlCaption.BackColor
      End With

      With btnOK
         pnlBottom.Controls.Add(btnOK)
         .Parent = pnlBottom
         .ButtonImageList = BRAND.ilstButton75_20
      End With

      ' Login mode shows OK and Cancel side by side 190 pixels from the right edge; AddRemove
      ' shows only OK, relabelled Close by CultureChanged, 100 pixels from the right.
      If iShowMode = ShowMode.Login Then
         btnOK.Location = New Point(Me.Width - 190, 8)
         With btnCancel
            pnlBottom.Controls.Add(btnCancel)
            .Parent = pnlBottom
            .ButtonImageList = BRAND.ilstButton75_20
            .Location = New Point(btnOK.Left + btnOK.Width + 10, btnOK.Top)
            .Visible = True
         End With
      Else
         btnOK.Location = New Point(Me.Width - 100, 8)
      End If


      ' Sets the localized texts and repositions the value labels, which depend on caption widths.
      CultureChanged()

      Me.Height = pnlBottom.Top + pnlBottom.Height + 20
   End Sub

   Private Sub frmLogin_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
      APPLOG.WriteLine()
      APPLOG.WriteLine("Login window closed          Retval: " & CStr(Me.DialogResult) & " = " & Me.DialogResult.ToString)
      APPLOG.WriteLine()
   End Sub

   ''' <summary>
   ''' Enter acts as OK and Escape as Cancel by calling the click handlers directly.
   ''' </summary>
   Private Sub frmLogin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
      Select Case e.KeyCode
         Case Keys.Enter
            btnOK_ButtonMouseClick(btnOK)
         Case Keys.Escape
            btnCancel_ButtonMouseClick(btnCancel)
      End Select
   End Sub

#End Region

#Region "Button events"


   ''' <summary>
   ''' In AddRemove mode OK only closes the window with no DialogResult set; in Login mode it
   ''' commits the selected tutor and class to APPMODEL and reads the class file.
   ''' </summary>
   Private Sub btnOK_ButtonMouseClick(ByVal sender As Object) Handles btnOK.ButtonMouseClick
      btnOK.Focus()

      If iShowMode = ShowMode.AddRemove Then
         Me.Close()
         Exit Sub
      End If


      ' A class row can only exist while a tutor is selected, because the class list is cleared
      ' when no tutor is selected, so this check also guards SelectedItems(0) of lstTutors below.
      If lstClasses.SelectedItems.Count = 0 Then
         MessageBox.Show(LOCAL.Text("CTF_DLG_SELECT_TUTOR", _
                                    "Select Tutor and a Class file to continue."), _
                            Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
         Exit Sub
      End If

      Dim oClass As New ListViewItem
      Dim sExceptionText As String = ""

      oClass = lstClasses.SelectedItems(0)
      APPMODEL.AnonymousTutor = m_bAnonymousTutor
      TutorPrefs.Name = lstTutors.SelectedItems(0).Text

      ' Rows for the empty class and the template carry an Integer Tag that compares above
      ' ClassFileType.File, while file rows carry the file name string, so the TypeOf test
      ' separates the two kinds.
      If TypeOf oClass.Tag Is Integer AndAlso Val(oClass.Tag) > ClassFileType.File Then
         'Empty class selected
         If Val(oClass.Tag) = ClassFileType.NewClassFromTemplate Then
            ' The empty class needs no file to read, so the dialog succeeds straight away with an
            ' empty class name.
            APPMODEL.ClassFileType = ClassFileType.OnlyEmptyClass
            APPLOG.WriteLine("Empty class selected")
            ' The model receives a clone rather than this form's TutorPrefs instance, which is
            ' replaced on the next tutor selection.
            APPMODEL.TutorPreference = CType(TutorPrefs.Clone, clsTutorPreferencies)
            APPMODEL.ClassName = ""
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
            Exit Sub

            'Template file selected
         ElseIf Val(oClass.Tag) = ClassFileType.Template Then
            APPMODEL.ClassFileType = ClassFileType.Template

            APPMODEL.ClassFileName = APPMODEL.TemplateClassFileName
            APPLOG.WriteLine("Template file selected       File: " & APPMODEL.ClassFileName)
         End If
      ElseIf ClassFiles.ContainsKey(oClass.Tag) Then
         APPMODEL.ClassFileType = ClassFileType.File
         APPMODEL.ClassFileName = TutorPrefs.ClassDirectory _
                                  & System.IO.Path.DirectorySeparatorChar & CStr(oClass.Tag)
         APPLOG.WriteLine("Class file selected          " & APPMODEL.ClassFileName)
      End If

      ' The wait message is shown over the main view only once the application reports it is
      ' ready.
      If APPMODEL.ApplicationReadyToRocknRoll Then
         modMain.ShowWaitMessage(LOCAL.Text("CTF_READING_CLASSFILES", _
                                    "Reading class file(s), please wait..."), APPVIEW)
      End If

      Dim oFailure As ClassFileFailure
      ' For both the template and a saved file, success hides the form, stores the tutor and
      ' verifies its class directory before closing with OK; failure keeps the dialog open for
      ' another choice.
      If ReadClassFile(APPMODEL.ClassFileName, sExceptionText, oFailure) Then
         Me.Visible = False
         APPVIEW.Refresh()
         APPMODEL.TutorPreference = CType(TutorPrefs.Clone, clsTutorPreferencies)
         clsAppController.VerifyTutorClassDirExistence(APPMODEL.TutorPreference.ClassDirectory, False, True)
         Me.DialogResult = Windows.Forms.DialogResult.OK
         Me.Close()
      Else
         CloseWaitMessage()
         Me.Visible = True
         APPVIEW.Refresh()
         MessageBox.Show(sExceptionText & " " & LOCAL.Text("CTF_DLG_SELECT_ANOTHER_CLASS", _
                                                         "Please select another class file to continue!") & vbCrLf & vbCrLf & LOCAL.Text("CLASS_FILE", "File: ") & " " & APPMODEL.ClassFileName, _
                         Me.Text, _
                         MessageBoxButtons.OK, _
                         MessageBoxIcon.Exclamation)
         ' After a failed read the model falls back to the empty class type, and the row that
         ' failed is greyed so the user can see which file could not be read.
         APPMODEL.ClassFileType = ClassFileType.OnlyEmptyClass
         oClass.ForeColor = Color.LightGray
      End If
   End Sub

   ''' <summary>
   ''' Cancel leaves DialogResult unset and resets the class type to the empty class, so the caller
   ''' sees no usable selection.
   ''' </summary>
   Private Sub btnCancel_ButtonMouseClick(ByVal sender As Object) Handles btnCancel.ButtonMouseClick
      Me.Visible = False
      APPVIEW.BringToFront()
      APPLOG.WriteLine("Tutor selection canceled")
      APPMODEL.ClassFileType = ClassFileType.OnlyEmptyClass
      Me.Close()
   End Sub


   ''' <summary>
   ''' Deletes the selected tutor in this order: ask the user, delete the tutor file, then
   ''' optionally the class files, then the class directory. Each later step runs only if the
   ''' earlier ones succeeded, so a failure never leaves class files deleted while the tutor file
   ''' still exists.
   ''' </summary>
   Private Sub btnRemove_ButtonMouseClick(ByVal sender As Object) Handles btnRemove.ButtonMouseClick
      Dim oTFileHandler As New clsTutorFileHandler
      Dim oTutorFileInfo As System.IO.FileInfo
      Dim oClassFileInfo As System.IO.FileInfo
      Dim sTutorDir As String = ""
      Dim sExceptionText As String = ""
      Dim hTutorClassFiles As New SortedList
      Dim oSB As New System.Text.StringBuilder
      Dim bDeleteTutorDir As Boolean
      Dim bDeleteFiles As Boolean
      Dim bDeleteDirAllowed As Boolean


      btnRemove.Focus()

      ' Nothing is removed unless a tutor is selected and the settings folder can be written.
      If lstTutors.SelectedItems.Count = 0 OrElse Not VerifySettingsFolderWritable() Then
         Exit Sub
      End If


      ' The tutor row Tag is the key into TutorConfFiles; if the file has vanished since the list
      ' was built, the list is just rebuilt.
      oTutorFileInfo = CType(TutorConfFiles.Item(lstTutors.SelectedItems(0).Tag.ToString), System.IO.FileInfo)

      If Not oTutorFileInfo.Exists Then
         UpdateTutorFiles()
         Exit Sub
      End If


      APPLOG.WriteLine()
      APPLOG.WriteLine("Removing Tutor               " & lstTutors.SelectedItems(0).Text & "  File: " & oTutorFileInfo.FullName)
      'Reading Tutor's class diectory
      If clsTutorFileHandler.ReadTutorClassDirectory(oTutorFileInfo.FullName, sTutorDir, sExceptionText) Then
         bDeleteDirAllowed = True
         bDeleteFiles = True

         'Checking files in class directory
         hTutorClassFiles = GetClassDirectoryFiles(sTutorDir)

         ' A directory with no class files still allows an attempt to delete the directory itself,
         ' but skips the file-list question.
         If hTutorClassFiles Is Nothing OrElse hTutorClassFiles.Count = 0 Then
            'No files in the class directory so there are no files to remove
            bDeleteFiles = False
         End If
      Else
         bDeleteDirAllowed = False
         bDeleteFiles = False
      End If


      'ASK TO REMOVE DIRECTORY AND FILES

      If bDeleteFiles Then
         APPLOG.WriteLine("Tutor has files in class directory -> Asking if they should be removed also...  Directory: " & sTutorDir)

         Dim sFiles As String

         For Each oClassFileInfo In hTutorClassFiles.Values
            oSB.Append(vbTab & oClassFileInfo.Name & vbCrLf)
         Next

         sFiles = oSB.ToString
         Dim dlgResult As DialogResult = _
                     MessageBox.Show( _
                                    LOCAL.Text("CTF_DLG_REMOVE_TFILES_Q", "Remove also Tutor's class directory and all files in it?") & _
                                    vbCrLf & vbCrLf & vbCrLf & _
                                    LOCAL.Text("CTF_DLG_TUTOR", "Tutor:") & vbTab & lstTutors.SelectedItems(0).Text & vbCrLf & vbCrLf & _
                                    LOCAL.Text("CTF_DLG_DIR", "Directory:") & "  " & sTutorDir & vbCrLf & vbCrLf & _
                                    LOCAL.Text("CTF_DLG_FILES", "Files:") & sFiles & vbCrLf, _
                                    LOCAL.Text("CTF_DLG_REMOVE_TUTOR", "Remove Tutor"), _
                                    MessageBoxButtons.YesNoCancel, _
                                    MessageBoxIcon.Question)

         If dlgResult = Windows.Forms.DialogResult.Cancel Then
            APPLOG.WriteLine("Removing Tutor canceled")
            Exit Sub
         End If

         If dlgResult = Windows.Forms.DialogResult.No Then
            APPLOG.WriteLine(" Files should NOT be removed from class directory ")
            bDeleteFiles = False
            bDeleteDirAllowed = False
         End If

         If dlgResult = Windows.Forms.DialogResult.Yes Then
            APPLOG.WriteLine(" Files should be removed from class directory ")
            bDeleteFiles = True
         End If
      Else
         Dim dlgResult As DialogResult = _
                     MessageBox.Show( _
                                    LOCAL.Text("CTF_DLG_TUTORFILE_REMOVE_Q", "Are you sure you want to remove Tutor?") & _
                                    vbCrLf & vbCrLf & _
                                    LOCAL.Text("CTF_DLG_TUTOR", "Tutor:") & vbTab & lstTutors.SelectedItems(0).Text, _
                                    LOCAL.Text("CTF_DLG_REMOVE_TUTOR", "Remove Tutor"), _
                                    MessageBoxButtons.YesNoCancel, _
                                    MessageBoxIcon.Question)

         ' Here only an explicit Yes continues; No and Cancel both abort.
         If dlgResult <> Windows.Forms.DialogResult.Yes Then
            APPLOG.WriteLine("Removing Tutor canceled")
            Exit Sub
         End If
      End If

      'REMOVE TUTORFILE 
      If RemoveFile(oTutorFileInfo, sExceptionText) Then
         APPLOG.WriteLine("Tutor file removed           " & oTutorFileInfo.FullName)
         APPVIEW.AppStatusWrite(LOCAL.Text("CTF_STATUS_TUTOR_REMOVED", "Tutor removed:") _
                                & "  " & lstTutors.SelectedItems(0).Text, True)
      Else
         MessageBox.Show(LOCAL.Text("CTF_DLG_TUTORFILE_REMOVE_FAILED", _
                                    "Removing Tutor configuration file failed. Class directory and files are not removed.") & vbCrLf & vbCrLf & _
                         LOCAL.Text("CLASS_FILE", "File: ") & "  " & oTutorFileInfo.FullName & vbCrLf & vbCrLf & sExceptionText, _
                         Me.Text, _
                         MessageBoxButtons.OK, _
                         MessageBoxIcon.Warning)
         Exit Sub
      End If


      'REMOVE FILES FROM CLASS DIRECTORY
      If bDeleteFiles Then
         APPLOG.WriteLine("Removing files in class directory... ")
         ' If deleting class files fails the directory step is skipped, and the list is refreshed
         ' because the tutor file is already gone.
         If Not RemoveDirectoryFiles(sTutorDir, sExceptionText) Then
            MessageBox.Show(LOCAL.Text("CTF_DLG_CLASSFILES_REMOVE_FAILED", _
                                       "Removing files from Tutor's class directory failed.") & vbCrLf & vbCrLf & _
                            LOCAL.Text("CTF_DLG_TUTOR", "Tutor:") & "  " & lstTutors.SelectedItems(0).Text & vbCrLf & vbCrLf & _
                            sExceptionText, _
                            Me.Text, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning)
            UpdateTutorFiles()
            Exit Sub
         End If
      End If


      'REMOVE DIRECTORY IF IT IS EMPTY
      If bDeleteDirAllowed Then
         ' DirectoryInfo.Delete without the recursive flag fails on a non-empty folder, so the
         ' directory is removed only when nothing else is left in it; a failure is reported but
         ' the tutor still counts as removed.
         If Not RemoveDirectory(sTutorDir, sExceptionText) Then
            MessageBox.Show(LOCAL.Text("CTF_DLG_TUTORDIR_REMOVE_FAILED", _
                                       "Removing Tutor's class directory failed.") & vbCrLf & vbCrLf & _
                            LOCAL.Text("CTF_DLG_DIR", "Directory:") & "  " & sTutorDir & vbCrLf & vbCrLf & sExceptionText, _
                            Me.Text, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning)
         End If
      End If

      APPLOG.WriteLine("Tutor removed                " & lstTutors.SelectedItems(0).Text)
      APPLOG.WriteLine()

      UpdateTutorFiles()
   End Sub


   ''' <summary>
   ''' The add dialog is shown modally over this form at the same position and size, and the tutor
   ''' list is rebuilt afterwards so a new tutor appears.
   ''' </summary>
   Private Sub btnAdd_ButtonMouseClick(ByVal sender As Object) Handles btnAdd.ButtonMouseClick
      If VerifySettingsFolderWritable() Then
         fAddTutor = New frmAddTutor
         With fAddTutor
            .Owner = Me
            .Location = Me.Location
            .Size = Me.Size
            .ShowDialog()
         End With

         UpdateTutorFiles()
         btnAdd.Focus()
      End If
   End Sub

#End Region

#Region "List events"

   ''' <summary>
   ''' Shows the file name of the selected class in lblClassName: the template's file name for the
   ''' template row, the file name for saved classes, and nothing for the empty class.
   ''' </summary>
   Private Sub lstClasses_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstClasses.SelectedIndexChanged
      Dim oClass As New ListViewItem
      Dim oInfoData As System.IO.FileInfo

      If lstClasses.SelectedItems.Count <> 0 Then
         lblClassName.Text = ""
         oClass = lstClasses.SelectedItems(0)

         If TypeOf oClass.Tag Is Integer AndAlso Val(oClass.Tag) > ClassFileType.File Then
            If Val(oClass.Tag) = ClassFileType.NewClassFromTemplate Then
               lblClassName.Text = ""
            End If

            If Val(oClass.Tag) = ClassFileType.Template Then
               Dim oFileTFile As New System.IO.FileInfo(APPMODEL.TemplateClassFileName)
               lblClassName.Text = oFileTFile.Name
               Exit Sub
            End If
         ElseIf ClassFiles.ContainsKey(oClass.Tag) Then
            oInfoData = New System.IO.FileInfo(CStr(oClass.Tag))
            lblClassName.Text = oInfoData.Name
         End If
      End If
   End Sub

   ''' <summary>
   ''' Double-click acts as OK only in Login mode and only with exactly one class selected.
   ''' </summary>
   Private Sub lstClasses_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstClasses.DoubleClick
      If iShowMode = ShowMode.Login AndAlso lstClasses.SelectedItems.Count = 1 Then
         btnOK_ButtonMouseClick(Nothing)
      End If
   End Sub

   ''' <summary>
   ''' Rebuilds TutorPrefs and the class list for the newly selected tutor. The fixed empty-class
   ''' and template rows are added first in Login mode, then the tutor's saved classes are appended;
   ''' the template row is added only when the template file and its directory exist.
   ''' </summary>
   Private Sub lstTutors_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTutors.SelectedIndexChanged
      Dim oInfoData As System.IO.FileInfo
      Dim oTutorFileHandler As New clsTutorFileHandler
      Dim clsSettings As clsConfFiles
      Dim oItem As System.Windows.Forms.ListViewItem
      Dim eFileException As FileExceptionType

      If iShowMode = ShowMode.Login Then
         oItem = New ListViewItem
         With oItem
            .Text = LOCAL.Text("LOGIN_EMPTY_CLASS", "Empty class")
            .Tag = CInt(ClassFileType.NewClassFromTemplate) 'empty class
         End With
         lstClasses.Items.Add(oItem)

         oInfoData = New System.IO.FileInfo(APPMODEL.TemplateClassFileName)
         If oInfoData.Directory.Exists AndAlso oInfoData.Exists Then
            oItem = New ListViewItem
            With oItem
               .Text = LOCAL.Text("LOGIN_TEMPLATE_CLASS", "Template class")
               .Tag = CInt(ClassFileType.Template) 'Template class
            End With
            lstClasses.Items.Add(oItem)
         End If
      End If

      TutorPrefs = New clsTutorPreferencies
      lblTutorName.Text = ""
      lblClassName.Text = ""

      ' When the selection moves from one tutor to another, the ListView raises this event once
      ' with nothing selected, and this branch clears the class list so rows from the previous
      ' tutor do not pile up.
      If lstTutors.SelectedItems.Count = 0 Then
         lstClasses.Items.Clear()
         Exit Sub
      End If

      Dim oTutor As New ListViewItem
      oTutor = lstTutors.SelectedItems(0)

      Dim sTutorFileName As String

      'Anonymous Tutor
      If oTutor.Index = 0 Then
         m_bAnonymousTutor = True

         APPLOG.WriteLine("Anonymous Tutor selected     " & CStr(oTutor.Tag))

         ' The anonymous tutor has no file of its own, so it can never be removed.
         If iShowMode = ShowMode.AddRemove Then
            btnRemove.Enabled = False
         End If

         TutorPrefs.Name = oTutor.Text
         TutorPrefs.ClassDirectory = CStr(oTutor.Tag)
         ShowWaitMessage(True)

         clsSettings = New clsConfFiles
         ' ClassFiles is replaced for each tutor, so later Tag lookups only see the current
         ' tutor's files.
         ClassFiles = clsSettings.ClassFiles(CStr(oTutor.Tag))

         'Reading class files
         For Each oInfoData In ClassFiles.Values
            Dim oItemClass As New ListViewItem
            Dim clsClass As New clsClassFileHandler
            Dim sClassName As String = ""

            ' A class file is listed only if its directory checks out and its class name can be
            ' read; unreadable files are silently left out.
            If clsAppController.VerifyTutorClassDirExistence(oInfoData.Directory.FullName, False, True) _
            AndAlso clsClassFileHandler.ReadItem(oInfoData.FullName, _
                                                 ClassFileKeys.General.ClassName, _
                                                 sClassName) Then

               If sClassName.Length = 0 Then
                  ' An empty class name falls back to the file name without extension, e.g. Name
                  ' "Group1.dat" with Extension ".dat" gives Remove(6, 4) and the text "Group1".
                  oItemClass.Text = oInfoData.Name.Remove(oInfoData.Name.Length - oInfoData.Extension.Length, oInfoData.Extension.Length)
               Else
                  oItemClass.Text = sClassName
               End If

               oItemClass.Tag = oInfoData.Name
               lstClasses.Items.Add(oItemClass)
            End If
         Next

         ShowWaitMessage(False)
         sTutorFileName = BRAND.ANONYMOUS_TUTOR_TUTORFILE
      Else
         m_bAnonymousTutor = False
         oInfoData = CType(TutorConfFiles.Item(oTutor.Tag), System.IO.FileInfo)

         If iShowMode = ShowMode.AddRemove Then
            ' The tutor whose preferences are currently loaded in the application cannot be
            ' removed.
            If APPMODEL.TutorPreference.ConfigFileName.Equals(oInfoData.FullName) Then
               btnRemove.Enabled = False
            Else
               btnRemove.Enabled = True
            End If
         End If


         ' If the tutor file cannot be read, the class list is emptied, the reason is shown, and
         ' the tutor row is greyed to mark it as unusable.
         If clsTutorFileHandler.Read(oInfoData.FullName, TutorPrefs, eFileException) Then
            APPLOG.WriteLine("Tutor file selected          " & CStr(oTutor.Tag))
            ShowWaitMessage(True)

            clsSettings = New clsConfFiles
            ClassFiles = clsSettings.ClassFiles(CStr(TutorPrefs.ClassDirectory))

            'Reading class files
            For Each oInfoData In ClassFiles.Values
               Dim oItemClass As New ListViewItem
               Dim oClsFileHandler As New clsClassFileHandler
               Dim sClassName As String = ""

               If clsAppController.VerifyTutorClassDirExistence(oInfoData.Directory.FullName, False, True) _
               AndAlso clsClassFileHandler.ReadItem(oInfoData.FullName, _
                                                    ClassFileKeys.General.ClassName, _
                                                    sClassName) Then

                  If String.IsNullOrEmpty(sClassName) Then
                     oItemClass.Text = oInfoData.Name.Remove(oInfoData.Name.Length - oInfoData.Extension.Length, oInfoData.Extension.Length)
                  Else
                     oItemClass.Text = sClassName
                  End If

                  oItemClass.Tag = oInfoData.Name
                  lstClasses.Items.Add(oItemClass)
               End If
            Next
            ShowWaitMessage(False)
         Else
            lstClasses.Items.Clear()
            Dim sMsg As String = ""
            Select Case eFileException
               Case FileExceptionType.NoFileCreated
                  sMsg = LOCAL.Text( _
                            "CTF_DLG_TUTORFILE_MISSING", _
                            "Cannot find Tutor configuration file.")

               Case FileExceptionType.FileCorrupted
                  sMsg = LOCAL.Text( _
                            "CTF_DLG_TUTORFILE_CORRUPTED", _
                            "Cannot read Tutor preferencies from selected configuration file. File may be corrupted.")

               Case FileExceptionType.FileUnacceptableAccessPrivileges
                  sMsg = LOCAL.Text( _
                            "CTF_DLG_TUTORFILE_NOPERMISSION", _
                            "Cannot read Tutor preferencies from selected configuration file. No reading privileges.")
            End Select
            MessageBox.Show(sMsg & vbCrLf & vbCrLf & _
                            CStr(oTutor.Tag) & vbCrLf & vbCrLf & _
                            LOCAL.Text("CTF_DLG_SELECT_ANOTHER", _
                                       "Please select another Tutor to continue."), _
                            BRAND.THISAPPLICATION_NAME, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Exclamation)
            oTutor.ForeColor = Color.LightGray
            lblTutorName.Text = ""
         End If
         ' The displayed file name comes from TutorPrefs, so after a failed read it reflects the
         ' fresh, unfilled preferences.
         sTutorFileName = TutorPrefs.ConfigFileNameBody & "." & _
                          BRAND.EXTENSION_TUTORFILE
      End If

      lblTutorName.Text = sTutorFileName

      ' Preselects the tutor's last used class by its display text.
      SelectLastClass(TutorPrefs.LastClass)

   End Sub

#End Region

#Region "Form appearance"

   ''' <summary>
   ''' Applies the localized texts for the current mode and repositions the value labels, because
   ''' each is placed to the right of its caption using the caption's current Width.
   ''' </summary>
   Public Sub CultureChanged()
      If iShowMode = ShowMode.Login Then
         Me.Text = LOCAL.Text("CTF_TITLE_TUTOR_CLASS", "Tutor and class selection")
         lblCaption.Text = LOCAL.Text("CTF_CAPTION_SELECT_TUTOR", "Selecting Tutor and class")
         lblSelect.Text = LOCAL.Text("CTF_LBL_SELECT_TUTOR_CLASS", "Select Tutor and Class from the lists below and then press OK button")
         btnOK.ButtonText = LOCAL.Text("CTF_BTN_OK", "OK")
         btnCancel.ButtonText = LOCAL.Text("CTF_BTN_CANCEL", "Cancel")
      Else
         Me.Text = LOCAL.Text("CTF_TITLE_ADDREMOVE_TUTORS", "Add/Remove Tutors")
         lblCaption.Text = LOCAL.Text("CTF_CAPTION_ADD_REMOVE_TUTOR", "Adding or removing Tutors")
         lblSelect.Text = LOCAL.Text("CTF_LBL_ADDNEW_TUTOR", "Add new Tutor by pressing Add new button or Remove selected Tutor by pressing Remove button")
         btnOK.ButtonText = LOCAL.Text("CTF_BTN_CLOSE", "Close")

      End If

      lblTutorNameCaption.Text = LOCAL.Text("CLASS_FILE", "File: ")
      lblTutorNameCaption.Location = New Point(lstTutors.Left, lstTutors.Top + lstTutors.Height + 5)
      lblTutorName.Location = New Point(lblTutorNameCaption.Left + lblTutorNameCaption.Width + 3, lblTutorNameCaption.Top)

      lblClassNameCaption.Text = LOCAL.Text("CLASS_FILE", "File: ")
      lblClassNameCaption.Location = New Point(lstClasses.Left, lblTutorNameCaption.Top)
      lblClassName.Location = New Point(lblClassNameCaption.Left + lblClassNameCaption.Width + 3, lblClassNameCaption.Top)

      lblRegTutors.Text = LOCAL.Text("CTF_REG_TUTORS", "Registered Tutors")
      lblClasses.Text = LOCAL.Text("CTF_SAVED_CLASSES", "Saved classes")


      lstTutors.Columns.Item(0).Text = LOCAL.Text("CTF_TUTORNAME", "Tutor name")
      lstClasses.Columns.Item(0).Text = LOCAL.Text("CTF_CLASSNAME", "Class name")

      btnAdd.ButtonText = LOCAL.Text("CTF_BTN_ADDNEW", "Add new")
      btnRemove.ButtonText = LOCAL.Text("CTF_BTN_REMOVE", "Remove")
   End Sub

#End Region

#Region "Private DELETE procedures"

   ''' <summary>
   ''' Deletes one file and reports failure through the return value and sExceptionText instead of
   ''' throwing, so the caller can decide whether to continue.
   ''' </summary>
   Private Function RemoveFile(ByVal oFile As System.IO.FileInfo, ByRef sExceptionText As String) As Boolean
      Try
         APPLOG.WriteLine("Removing tutor file          " & oFile.FullName)
         oFile.Delete()

         Return True
      Catch oEx As Exception
         APPLOG.WriteLine(MessageLevel.Exception, "Removing tutor file failed. File: " & oFile.FullName)
         LogException(oEx)
         sExceptionText = oEx.Message
         Return False
      End Try
   End Function

   ''' <summary>
   ''' Besides logging, a failure sets APPMODEL.OwnExceptionHandling before LogException, and the
   ''' message is passed back for the caller's dialog.
   ''' </summary>
   Private Function RemoveDirectory(ByVal sClassDir As String, ByRef sExceptionText As String) As Boolean
      Try

         APPLOG.WriteLine("Removing class directory     " & sClassDir)
         Call New IO.DirectoryInfo(sClassDir).Delete()
         Return True
      Catch oEx As Exception
         APPLOG.WriteLine(MessageLevel.Exception, "Removing class directory failed: " & sClassDir)
         APPMODEL.OwnExceptionHandling = True
         LogException(oEx)
         sExceptionText = oEx.Message
         Return False
      End Try
   End Function

   ''' <summary>
   ''' Deletes only the class-extension files listed by GetClassDirectoryFiles; other files stay in
   ''' the folder. A missing or unnamed directory counts as success, while a failure partway stops
   ''' the loop with earlier files already deleted.
   ''' </summary>
   Private Function RemoveDirectoryFiles(ByVal sClassDirectory As String, ByRef sExceptionText As String) As Boolean
      Dim hClassFiles As New SortedList
      Dim oFile As System.IO.FileInfo

      Try
         APPLOG.WriteLine("Removing files from folder   " & sClassDirectory)
         hClassFiles = GetClassDirectoryFiles(sClassDirectory)
         If Not hClassFiles Is Nothing Then
            For Each oFile In hClassFiles.Values

               APPLOG.WriteLine("  Removing file              " & oFile.FullName)
               oFile.Delete()
            Next
         End If
         Return True
      Catch oEx As Exception
         LogException(oEx)
         sExceptionText = oEx.Message
         Return False
      End Try
   End Function

   ''' <summary>
   ''' Returns Nothing for an empty path or a missing directory, and otherwise a list keyed by full
   ''' path that may be empty; callers must handle both.
   ''' </summary>
   Private Function GetClassDirectoryFiles(ByVal sDir As String) As SortedList
      Dim oFiles As IO.FileInfo()
      Dim oFile As System.IO.FileInfo
      Dim hFiles As New SortedList

      If sDir.Length = 0 Then Return Nothing
      Dim oDirFiles As New System.IO.DirectoryInfo(sDir)
      If Not oDirFiles.Exists Then Return Nothing

      oFiles = oDirFiles.GetFiles()

      For Each oFile In oFiles
         'Only returns class file extensions
         If oFile.Extension.ToUpperInvariant.Equals("." & BRAND.EXTENSION_CLASSFILE.ToUpperInvariant) Then
            hFiles.Add(oFile.FullName, oFile)
         End If
      Next
      Return hFiles
   End Function

#End Region

#Region "Private updating procedures"

   ''' <summary>
   ''' Rebuilds the tutor list with the anonymous row always first, then one row per readable tutor
   ''' file, and selects a row; that selection fills the class list through
   ''' lstTutors_SelectedIndexChanged.
   ''' </summary>
   Private Sub UpdateTutorFiles()
      Dim oTutorInfoData As System.IO.FileInfo
      Dim clsSettings As New clsConfFiles
      Dim oItemTutor As ListViewItem

      lstTutors.Items.Clear()

      oItemTutor = New ListViewItem
      Dim sAnanymousTutorName As String = LOCAL.Text("LOGIN_ANONYMOUS", "Anonymous")

      oItemTutor.Text = sAnanymousTutorName
      oItemTutor.Tag = APPMODEL.ClassDirectoryForAnonymousTutor

      lstTutors.Items.Add(oItemTutor)

      ' The list is rebuilt each time so later Tag lookups match the files now on disk.
      TutorConfFiles = clsSettings.ConfFiles


      'Reading tutor files
      For Each oTutorInfoData In TutorConfFiles.Values
         Dim oFileTFileHandler As New clsTutorFileHandler
         Dim sTName As String = ""
         oItemTutor = New ListViewItem

         If clsTutorFileHandler.ReadItem(oTutorInfoData.FullName, _
                                         "Name", _
                                         sTName) Then
            ' Files with a blank name or a name equal to the anonymous label, ignoring case, are
            ' left out so the anonymous row stays the only one with that name.
            If sTName.Trim.Length > 0 AndAlso Not sTName.Trim.ToUpper.Equals(sAnanymousTutorName.ToUpper) Then
               oItemTutor.Text = sTName
               oItemTutor.Tag = oTutorInfoData.Name
               lstTutors.Items.Add(oItemTutor)
            End If
         Else
            APPLOG.WriteLine(MessageLevel.Exception, "Reading tutor name failed. Item could not be added to Tutors list.   File: " & oTutorInfoData.FullName)
            APPLOG.WriteLine()
         End If
      Next

      ' Class rows of the previous selection are dropped before a new tutor is selected below.
      lstClasses.Items.Clear()


      'Selecting last Tutor
      Dim sLastTutor As String = APPSETTINGS.LastTutor
      ' The last tutor is matched by display name; if none matches, or none is stored, row 0 is
      ' selected, which always exists because the anonymous row was added.
      If sLastTutor.Length > 0 Then
         For Each oItemTutor In lstTutors.Items
            If oItemTutor.Text.Equals(sLastTutor) Then
               oItemTutor.Selected = True
               Exit Sub
            End If
         Next
         'Last config file is no longer in the folder -> Selecting first Tutor
         lstTutors.Items.Item(0).Selected = True
      Else
         lstTutors.Items.Item(0).Selected = True
      End If

   End Sub

   ''' <summary>
   ''' Selects the class row whose display text equals sClassName; otherwise row 0, which in Login
   ''' mode is the empty class and in AddRemove mode the first saved class.
   ''' </summary>
   Private Sub SelectLastClass(ByVal sClassName As String)
      Dim oItem As System.Windows.Forms.ListViewItem

      If lstClasses.Items.Count = 0 Then Exit Sub

      For Each oItem In lstClasses.Items
         'If class file name matches then select it
         If oItem.Text.Equals(sClassName) Then
            oItem.Selected = True
            Exit Sub
         End If
      Next
      'If file name doesn't match to any class file name/anymore (file has been renamed or removed) 
      'then current file can propably not be opened -> select Empty File
      lstClasses.Items.Item(0).Selected = True

   End Sub

   ''' <summary>
   ''' Centers lblWait on the form, e.g. form width 500 and label width 200 give X = 150, and forces
   ''' repaints so the message shows while the UI thread is busy reading files.
   ''' </summary>
   Private Sub ShowWaitMessage(ByVal bShow As Boolean)
      If bShow Then
         With lblWait
            .Location = New Point((Me.Width - .Width) / 2, (Me.Height - .Height) / 2)
            .BackColor = BRAND.APPTEXT_COLOR
            .Text = LOCAL.Text("CTF_READING_CLASSFILES", "Reading class file(s), please wait...")
            .BringToFront()
         End With
      End If
      lblWait.Visible = bShow
      lblWait.Refresh()
      Me.Refresh()
   End Sub

#End Region

#Region "Private verification procedures"


   ''' <summary>
   ''' Checks the settings folder before any add or remove; bNoRightReason tells a missing write
   ''' permission apart from an exception, and each case gets its own message with user and folder
   ''' shown.
   ''' </summary>
   Private Function VerifySettingsFolderWritable() As Boolean
      Dim bNoRightReason As Boolean
      Dim sException As String = ""

      If APPSETTINGS.IsSettingsFolderWritable(bNoRightReason, sException) Then
         Return True
      Else
         If bNoRightReason Then
            'no rights to write into folder
            MessageBox.Show(LOCAL.Text("CTF_DLG_APPDIR_ERR_1", _
                                       "Current user does not have writing privileges to the application settings directory.") & " " &
                            LOCAL.Text("CTF_DLG_TUTORADD_ERR", _
                                       "Tutors cannot be added/removed.") & vbCrLf & vbCrLf & _
                            LOCAL.Text("CTF_DLG_USER", "User:") & "  " & System.Environment.UserName & vbCrLf & _
                            LOCAL.Text("CTF_DLG_DIR", "Directory:") & "  " & CType(APPSETTINGS.Folder, String), _
                            BRAND.THISAPPLICATION_NAME, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Question)
         Else
            'exception occurs
            MessageBox.Show(LOCAL.Text("CTF_DLG_APPDIR_ERR_4", _
                                       "Exception when accessing the application settings directory.") & " " &
                            LOCAL.Text("CTF_DLG_TUTORADD_ERR", _
                                       "Tutors cannot be added/removed.") & vbCrLf & vbCrLf & _
                            LOCAL.Text("CTF_DLG_USER", "User:") & "  " & System.Environment.UserName & vbCrLf & _
                            LOCAL.Text("CTF_DLG_DIR", "Directory:") & "  " & CType(APPSETTINGS.Folder, String) & vbCrLf & _
                            LOCAL.Text("CTF_DLG_EXCEPTION", "Exception:") & "  " & sException, _
                            BRAND.THISAPPLICATION_NAME, _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Question)
         End If

         ' Both failure messages end here, so callers only need the Boolean result.
         Return False
      End If
   End Function

#End Region

End Class
