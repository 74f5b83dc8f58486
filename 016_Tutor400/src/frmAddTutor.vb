' Provides a dialog for registering a new tutor by writing a tutor configuration file and making
' sure the tutor's class-file folder exists. Load lays the controls out in a chain and sets the
' default directory root. Each change to the name rebuilds the directory and file-name labels, and
' Browse can pin the directory to a chosen folder. Save reads those labels back, asks before
' overwriting, creates the folder, writes the preferences through clsTutorFileHandler and then
' closes.
Option Strict On
Option Explicit On

Imports System.IO

Public Class frmAddTutor

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

	''' <summary>
	''' These spacing values are used on both axes as they stand; xoffset also serves as a vertical
	''' gap and as the file label's height.
	''' </summary>
	Private Const xoffset As Integer = 20
	Private Const xTab As Integer = 130
	Private Const yoffset As Integer = 10

	''' <summary>
	''' Once a folder has been browsed, this stays True for the life of the dialog, so later typing
	''' no longer rewrites the directory label.
	''' </summary>
	Private m_bDirSelected As Boolean
	''' <summary>
	''' Root that the typed tutor name is appended to; it starts as TutorConfPath and is replaced by
	''' a browsed folder.
	''' </summary>
	Friend m_sClassDirRoot As String
	Private WithEvents btnClassFileBrowse As New CmdButton.CmdButton
	Private WithEvents btnSave As New CmdButton.CmdButton
	Private WithEvents btnCancel As New CmdButton.CmdButton
	''' <summary>
	''' Read once from the current brand when the form is constructed, not at Load.
	''' </summary>
	Private CAPTION_BG_COLOR As Color = BRAND.CurrentBrand.BackGroundColor


	Private Sub frmAddTutor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


		Me.BackColor = BRAND.APPBG_COLOR

		With pnlCaption
			.BackColor = CAPTION_BG_COLOR
			.Location = New Point(0, 0)
			.Size = New Size(Me.Width, 100)
		End With

		lblCaption.Location = New Point(xoffset, xoffset)

		lblCaptionInfo.Location = New Point(lblCaption.Left + yoffset, lblCaption.Top + lblCaption.Height + 5)
		lblCaptionInfo.Width = Me.Width - 50
		lblCaptionInfo.Parent = pnlCaption

		' Each control is placed from the bottom edge of the one above it, so changing one height
		' or gap shifts everything below.
		lblTutorNametxt.Location = New Point(lblCaptionInfo.Left, lblCaptionInfo.Top + lblCaptionInfo.Height + 30)
		txtTutorName.Location = New Point(lblTutorNametxt.Left, lblTutorNametxt.Top + lblTutorNametxt.Height + 5)
		txtTutorName.Text = ""
		txtTutorName.Width = Me.Width - 60

		lblTutorDirTxt.Location = New Point(txtTutorName.Left, txtTutorName.Top + txtTutorName.Height + xoffset)
		lblTutorDir.Location = New Point(lblTutorDirTxt.Left, lblTutorDirTxt.Top + lblTutorDirTxt.Height + 5)
		With btnClassFileBrowse
			Me.Controls.Add(btnClassFileBrowse)
			.Parent = Me
			.ButtonImageList = BRAND.ilstButton75_20
			' Right-aligns the Browse button with the name box's right edge, level with the
			' directory caption.
			.Location = New Point(txtTutorName.Left + txtTutorName.Width - .Width, lblTutorDirTxt.Top)
		End With

		lblTutorFile.Location = New Point(lblTutorDir.Left, lblTutorDir.Top + lblTutorDir.Height + 30)
		lblTutorFileFullname.Location = New Point(lblTutorFile.Left, lblTutorFile.Top + lblTutorFile.Height + 5)
		lblTutorFileFullname.Text = "." & BRAND.EXTENSION_TUTORFILE
		lblTutorFileFullname.Size = New Size(txtTutorName.Width, xoffset)
		lblTutorFileFullname.BackColor = SystemColors.ControlLight

		lblTutorDir.Text = APPMODEL.TutorConfPath
		m_sClassDirRoot = APPMODEL.TutorConfPath

		With pnlBottom
			.Size = New Size(Me.Width, 70)
			' Pins the bottom panel to the form height measured at Load; a later resize does not
			' move it.
			.Location = New Point(0, Me.Height - .Height)
			.BackColor = pnlCaption.BackColor
		End With

		With btnSave
			pnlBottom.Controls.Add(btnSave)
			.Parent = pnlBottom
			.ButtonImageList = BRAND.ilstButton75_20
			.Location = New Point(Me.Width - 190, 15)
		End With

		With btnCancel
			pnlBottom.Controls.Add(btnCancel)
			.Parent = pnlBottom
			.ButtonImageList = BRAND.ilstButton75_20
			.Location = New Point(btnSave.Left + btnSave.Width + 10, btnSave.Top)
		End With

		' Captions are set after positioning, so longer translated texts are not laid out again.
		CultureChanged()

		APPLOG.WriteLine()
		APPLOG.WriteLine("Add new Tutor window opened")

	End Sub

	''' <summary>
	''' The blank line written after this message separates each dialog session from the next in the
	''' log.
	''' </summary>
	Private Sub frmAddTutor_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

		APPLOG.WriteLine("Add new Tutor window closed")
		APPLOG.WriteLine()

	End Sub


	Private Sub txtTutorName_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTutorName.KeyUp

		Dim sFile As String = txtTutorName.Text.Replace("\", "$")

		sFile = ReplaceIllegalCharacters(txtTutorName.Text, "$")

		' Without a browsed folder, the directory follows the name; typing "Smith" gives
		' TutorConfPath, a separator and then "Smith".
		If Not m_bDirSelected Then
			lblTutorDir.Text = m_sClassDirRoot & Path.DirectorySeparatorChar & sFile
		End If

		' Save reads the file name back from this label, so it must be refreshed on every change.
		lblTutorFileFullname.Text = sFile & "." & BRAND.EXTENSION_TUTORFILE

	End Sub

	Private Sub txtTutorName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTutorName.TextChanged
		' KeyUp never reads its event argument, so passing Nothing works; this also catches pasted
		' text, which raises no KeyUp.
		txtTutorName_KeyUp(sender, Nothing)
	End Sub

	Private Sub btnClassFileBrowse_ButtonMouseClick(ByVal sender As Object) Handles btnClassFileBrowse.ButtonMouseClick

		APPLOG.WriteLine("Browsing new class directory")

		With dlgClassFile
			.Description = LOCAL.Text("CTF_DLG_SELECT_CLASSDIR", "Select or Make New Folder where class files will be saved")
			If .ShowDialog() = DialogResult.Cancel Then
				APPLOG.WriteLine("Browsing new class directory canceled")
				Exit Sub
			End If

			' Set before the UNC check so that both branches below freeze the directory.
			m_bDirSelected = True

			Dim sUncPath As String = ""
			' IsUNCPath returns its form of the path through sUncPath; when it reports True, that
			' value replaces SelectedPath as the root.
			If clsAppController.IsUNCPath(.SelectedPath, sUncPath) Then
				APPLOG.WriteLine("New class directory selected (UNC path)   " & sUncPath)
				m_sClassDirRoot = sUncPath
				lblTutorDir.Text = sUncPath
				Return
			End If

			APPLOG.WriteLine("New class directory selected  " & .SelectedPath)

			m_sClassDirRoot = .SelectedPath
			lblTutorDir.Text = .SelectedPath

		End With


	End Sub

	Private Sub btnSave_ButtonMouseClick(ByVal sender As Object) Handles btnSave.ButtonMouseClick

		Dim oTutorDir As DirectoryInfo
		Dim oTutorFile As FileInfo
		Dim sFile As String
		Dim eException As Exception = Nothing

		' The label always ends with "." plus the extension; a trimmed length of four or less (4 -
		' 4 = 0) is taken as no name and stops the save.
		If lblTutorFileFullname.Text.Trim.Length - 4 <= 0 Then

			MessageBox.Show(LOCAL.Text("CTF_DLG_GIVE_TUTORNAME", "Please give Tutor name to continue"), Me.Text, _
							MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
			txtTutorName.SelectAll()
			txtTutorName.Select()
			Exit Sub
		End If

		Dim eFileExceptionType As BrandPridelio.TutorCommon.FileExceptionType = Nothing

		Try

			' The configuration file always goes under TutorConfPath, whatever folder was browsed;
			' that folder only becomes the stored class directory.
			sFile = APPMODEL.TutorConfPath & Path.DirectorySeparatorChar & lblTutorFileFullname.Text.Trim()

			oTutorFile = New FileInfo(sFile)
			If oTutorFile.Exists Then
				If MessageBox.Show(LOCAL.Text("CTF_DLG_TUTOR_EXISTS", "Given Tutor is already registered!") & ControlChars.NewLine & ControlChars.NewLine & _
								 LOCAL.Text("CTF_DLG_TUTOR", "Tutor:") & ControlChars.Tab & txtTutorName.Text & ControlChars.NewLine & _
								 LOCAL.Text("CLASS_FILE", "File: ") & ControlChars.Tab & oTutorFile.FullName & ControlChars.NewLine & ControlChars.NewLine & _
								 LOCAL.Text("CTF_DLG_OVERWRITE", "Overwrite existing file?"), _
								Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) <> DialogResult.Yes Then
					' No and Cancel both leave here before the Close at the end, so the dialog
					' stays open for a new name.
					Exit Sub
				End If
			End If

			' The class folder is created before the file is written; an IOException or an
			' access-denied error from Create lands in the Catch below.
			oTutorDir = New DirectoryInfo(lblTutorDir.Text)
			If Not oTutorDir.Exists Then oTutorDir.Create()

			Dim oTutorPref As New clsTutorPreferencies()

			' The raw typed name is stored here, while the file and default folder names use the
			' character-replaced form.
			oTutorPref.Name = txtTutorName.Text
			oTutorPref.ClassDirectory = lblTutorDir.Text

			' Write reports failure by returning False and filling eException through its ByRef
			' parameter instead of throwing.
			If clsTutorFileHandler.Write(sFile, oTutorPref, eException, eFileExceptionType) Then
				APPVIEW.AppStatusWrite(LOCAL.Text("CTF_STATUS_TUTOR_ADDED", "New Tutor registered:") & " " & oTutorPref.Name, True)
				APPLOG.WriteLine("New Tutor added              " & oTutorPref.Name & "  File: " & sFile & "  Class directory: " & oTutorPref.ClassDirectory)
				' Runs only after a successful write.
				SetFullFileAccessToEveryone(sFile)
			Else
				MessageBox.Show(LOCAL.Text("CTF_DLG_TUTORFILE_CREATE_FAILED_1", "Creating Tutor's configuration file failed.") & ControlChars.NewLine & ControlChars.NewLine & _
								LOCAL.Text("CLASS_FILE", "File: ") & "  " & oTutorFile.FullName & ControlChars.NewLine & ControlChars.NewLine & _
								eException.Message & ControlChars.NewLine & ControlChars.NewLine & _
								LOCAL.Text("CTF_DLG_TUTORFILE_CREATE_FAILED_2", "Adding Tutor canceled"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
			End If

		Catch eIO As Exception When TypeOf eIO Is IO.IOException OrElse TypeOf eIO Is UnauthorizedAccessException

			' The filter above lets only IOException and UnauthorizedAccessException land here;
			' any other exception leaves the handler and skips the Close below.
			APPLOG.WriteLine(Logger.MessageLevel.Error, "Creating tutor class directory failed. Directory: " & lblTutorDir.Text)
			LogException(eIO)
			MessageBox.Show(LOCAL.Text("CTF_DLG_TUTORFILE_CREATE_FAILED_1", "Adding new Tutor failed.") & ControlChars.NewLine & ControlChars.NewLine & _
							LOCAL.Text("CTF_DLG_TUTOR", "Tutor: ") & "  " & lblTutorFileFullname.Text & ControlChars.NewLine & ControlChars.NewLine & _
							eIO.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
		End Try

		' Every other path ends here, so the dialog closes after a successful write, a failed
		' write or a caught directory error alike. Closing, not disposing, lets Mono give the windows behind
		' the dialog back to the user.
		Me.Close()

	End Sub

	''' <summary>
	''' Closes without writing anything; any folder chosen with Browse is not created.
	''' </summary>
	Private Sub btnCancel_ButtonMouseClick(ByVal sender As Object) Handles btnCancel.ButtonMouseClick
		Me.Close()
	End Sub

	''' <summary>
	''' Only sets texts, not positions, and is not Private, so it can be called again to relabel an
	''' open dialog.
	''' </summary>
	Sub CultureChanged()

		Me.Text = LOCAL.Text("CTF_TITLE_ADD_TUTOR", "Add new Tutor")

		lblCaption.Text = LOCAL.Text("CTF_CAPTION_ADD_TUTOR", "Adding new Tutor")
		lblCaptionInfo.Text = LOCAL.Text("CTF_LBL_ADD_TUTOR", "Give new Tutor name and press Save button to create new Tutor configuration file and a directory where Tutor class files will be saved.")

		lblTutorNametxt.Text = LOCAL.Text("CTF_TUTORNAME", "Tutor name")
		lblTutorDirTxt.Text = LOCAL.Text("CTF_CLASS_FILEDIR", "Class file directory")
		lblTutorFile.Text = LOCAL.Text("CTF_TUTORFILE", "Tutor configuration file")

		btnClassFileBrowse.ButtonText = LOCAL.Text("CTF_BTN_BROWSE", "Browse")
		btnSave.ButtonText = LOCAL.Text("CTF_BTN_SAVE", "Save")
		btnCancel.ButtonText = LOCAL.Text("CTF_BTN_CANCEL", "Cancel")

	End Sub


End Class
