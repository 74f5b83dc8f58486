' Shows a dialog listing an "Empty class" entry, a template class entry when its file exists, and
' the class files found in the tutor's class directory, so the user can open one or delete one.
' Load lays out the controls top-down, records the model's current class file, fills the list
' through UpdateFiles and then sets localized texts through CultureChanged. Selecting an item
' updates the file-name label and the Remove button. OK verifies the chosen file, sets
' SelectedClassFile and SelectedClassFileType and closes with DialogResult.OK. UpdateFiles fills
' ClassFiles, and the selection and OK handlers look up item tags in it.
Imports System.IO
Imports Logger
Imports BrandPridelio.TutorCommon
Imports CmdButton.CmdButton

Public Class frmOpenClassFile

    ''' <summary>
    ''' Margins in pixels that place the caption label inside the caption panel; several later
    ''' widths also subtract them.
    ''' </summary>
    Private Const xoffset As Single = 20
    Private Const yoffset As Single = 20

    ''' <summary>
    ''' Replaced on each UpdateFiles call, and its values are FileInfo objects. The selection and OK
    ''' handlers check an item's file-name Tag against its keys, so a file shown in the list is
    ''' treated as a user class only when that lookup succeeds.
    ''' </summary>
    Private ClassFiles As New SortedList()

    Private fi As FileInfo
    Private bReadingFailed As Boolean

    ''' <summary>
    ''' Captured in Load before the list is filled. The selection handler compares it with the
    ''' selected file's full path to keep Remove disabled for the class file that was open when the
    ''' dialog was shown.
    ''' </summary>
    Private m_sOrgClassfileName As String
    Private m_oOrgClassfileType As ClassFileType

    Private WithEvents btnOK As New CmdButton.CmdButton
    Private WithEvents btnCancel As New CmdButton.CmdButton
    Private WithEvents btnRemove As New CmdButton.CmdButton

    ''' <summary>
    ''' Results read by the caller after the dialog closes with OK. Choosing "Empty class" sets only
    ''' the type; SelectedClassFile is not assigned on that path.
    ''' </summary>
    Public SelectedClassFile As String
    Friend SelectedClassFileType As ClassFileType
    Private CAPTION_BG_COLOR As Color = BRAND.CurrentBrand.BackGroundColor

    ''' <summary>
    ''' Positions are chained, with each control placed from the location and size of the one above
    ''' it, so the order of steps matters. Me.Width is set to 450 first because the caption panel,
    ''' list, path label and buttons all derive from it.
    ''' </summary>
    Private Sub frmOpenClassFile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackColor = BRAND.APPBG_COLOR
        Me.Width = 450
        APPLOG.WriteLine()
        APPLOG.WriteLine("Open/Remove classFile window opened")
        With pnlCaption
            .BackColor = CAPTION_BG_COLOR
            .Location = New Point(0, 0)
            .Size = New Size(Me.Width, 90)
        End With
        lblCaption.Location = New Point(xoffset, yoffset)
        With lblSelect
            .Parent = pnlCaption
            .Location = New Point(lblCaption.Left + 5, lblCaption.Top + lblCaption.Height + 5)
            ' With lblCaption at x 20, lblSelect starts at x 25, so its width is 450 - 25 - 20 =
            ' 405 and it ends at the same right margin.
            .Width = .Parent.Width - .Left - xoffset
        End With
        lblSelectClass.Location = New Point(lblSelect.Left, lblSelect.Top + lblSelect.Height + CInt(yoffset / 2))
        lstClasses.Location = New Point(lblSelectClass.Left, lblSelectClass.Top + lblSelectClass.Height)
        ' The list is 450 - 60 = 390 pixels wide, and its single column is 386 pixels.
        lstClasses.Width = Me.Width - 60
        lstClasses.Columns.Add("Class name", (lstClasses.Width - 4), HorizontalAlignment.Left)
        lblFileNameCaption.Location = New Point(lstClasses.Left, lstClasses.Top + lstClasses.Height + 5)
        ' Provisional position; CultureChanged places this label again after the caption gets its
        ' localized text.
        lblFileName.Location = New Point(lblFileNameCaption.Left + lblFileNameCaption.Width + 2, lstClasses.Top + lstClasses.Height + 5)
        lblTutorNameCaption.Location = New Point(lblFileNameCaption.Left, lblFileName.Top + lblFileName.Height + 20)
        lblTutorName.Text = APPMODEL.TutorPreference.Name
        lblTutorName.Location = New Point(lblTutorNameCaption.Left, lblTutorNameCaption.Top + lblTutorNameCaption.Height)
        lblPathCaption.Location = New Point(lblTutorName.Left, lblTutorName.Top + lblTutorName.Height + 10)
        lblPath.Location = New Point(lblPathCaption.Left, lblPathCaption.Top + lblPathCaption.Height)
        lblPath.Text = APPMODEL.TutorPreference.ClassDirectory
        ' Keeps the same margin on both sides: a left edge of 20 gives a width of 450 - 40 = 410.
        lblPath.Width = Me.Width - (lblPath.Left * 2)
        'initialise command buttons
        With btnRemove
            Me.Controls.Add(btnRemove)
            .Parent = Me
            .ButtonImageList = BRAND.ilstButton75_20
            ' Aligns the button's right edge with the list's right edge, on the same row as the
            ' file-name label.
            .Location = New Point(lstClasses.Left + lstClasses.Width - .Width, lblFileName.Top)
            ' Stays disabled until the selection handler finds a removable user class file.
            .Enabled = False
            .BringToFront()
        End With
        With lblFileName
            ' Stretches the file-name label to stop 50 pixels short of the Remove button.
            .Size = New Size((btnRemove.Left - 50 - .Left), 22)
            .Top = lblFileNameCaption.Top
            .BackColor = Color.FromKnownColor(KnownColor.ControlLight)
        End With
        With pnlBottom
            .Size = New Size(Me.Width, 70)
            .Location = New Point(0, lblPath.Top + lblPath.Height)
            .BackColor = pnlCaption.BackColor
        End With
        With btnOK
            pnlBottom.Controls.Add(btnOK)
            .Parent = pnlBottom
            .ButtonImageList = BRAND.ilstButton75_20
            ' OK sits at x 450 - 190 = 260, and Cancel is placed 10 pixels to its right.
            .Location = New Point(Me.Width - 190, 15)
        End With
        With btnCancel
            pnlBottom.Controls.Add(btnCancel)
            .Parent = pnlBottom
            .ButtonImageList = BRAND.ilstButton75_20
            .Location = New Point(btnOK.Left + btnOK.Width + 10, btnOK.Top)
        End With
        Me.Height = pnlBottom.Top + pnlBottom.Height
        'remember original values
        m_sOrgClassfileName = APPMODEL.ClassFileName
        m_oOrgClassfileType = APPMODEL.ClassFileType
        UpdateFiles()
        CultureChanged()
    End Sub

    Private Sub frmOpenClassFile_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        APPLOG.WriteLine("Open/Remove classFile window closed")
        APPLOG.WriteLine()
    End Sub

    ''' <summary>
    ''' Enter and Escape call the same handlers as the button clicks and pass the button as sender.
    ''' </summary>
    Private Sub frmOpenClassFile_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                btnOK_ButtonMouseClick(btnOK)
            Case Keys.Escape
                btnCancel_ButtonMouseClick(btnCancel)
        End Select
    End Sub

    Public Sub CultureChanged()
        Me.Text = LOCAL.Text("CTF_TITLE_OPENREMOVE_CLASSFILE", "Open/Remove a class file")
        ' Joins two localized sentences with a space so one label explains both opening and
        ' removing.
        lblSelect.Text = LOCAL.Text("CTF_LBL_SELECT_CLASS", "Select class from the list below and then press OK button to open selected class.") _
            & " " & LOCAL.Text("CTF_LBL_REMOVE_CLASS", "To remove a class, select it from the list and then press Remove button.")
        lblSelectClass.Text = LOCAL.Text("CTF_SAVED_CLASSES", "Saved classes")
        lblFileNameCaption.Text = LOCAL.Text("CLASS_FILE", "File: ")
        ' Repeats the placement from Load so the file-name label follows the caption label after
        ' its text changes.
        lblFileName.Location = New Point(lblFileNameCaption.Left + lblFileNameCaption.Width + 2, lstClasses.Top + lstClasses.Height + 5)
        lblCaption.Text = LOCAL.Text("CTF_CAPTION_OPEN_REMOVE_CF", "Opening or removing a class file")
        lblPathCaption.Text = LOCAL.Text("CTF_CLASSDIR", "Class directory")
        lblTutorNameCaption.Text = LOCAL.Text("CTF_TUTORNAME", "Tutor name")
        lstClasses.Columns(0).Text = LOCAL.Text("CTF_CLASSNAME", "Class name")
        btnRemove.ButtonText = LOCAL.Text("CTF_BTN_REMOVE", "Remove")
        btnOK.ButtonText = LOCAL.Text("CTF_BTN_OK", "OK")
        btnCancel.ButtonText = LOCAL.Text("CTF_BTN_CANCEL", "Cancel")

    End Sub

    ''' <summary>
    ''' Rebuilds the list in a fixed order: "Empty class" at index 0, then "Template class" if its
    ''' file exists, then the class files in ClassFiles order. Fixed entries carry an Integer enum
    ''' value as Tag and file entries carry the file name, and both handlers rely on this.
    ''' </summary>
    Private Sub UpdateFiles()

        Dim lvi As ListViewItem
        Dim lifi As FileInfo
        lstClasses.Items.Clear()
        'Add "Empty class" -choice
        lvi = New ListViewItem
        lvi.Text = LOCAL.Text("LOGIN_EMPTY_CLASS", "Empty class")
        ' CInt stores the Tag as an Integer, which is what the handlers' TypeOf test looks for.
        lvi.Tag = CInt(ClassFileType.EmptyClass)
        lstClasses.Items.Add(lvi)

        'Add "Template class" -choice
        lifi = New FileInfo(APPMODEL.TemplateClassFileName)
        ' The template entry is offered only when both its directory and the file exist.
        If lifi.Directory.Exists AndAlso lifi.Exists Then
            lvi = New ListViewItem
            lvi.Text = LOCAL.Text("LOGIN_TEMPLATE_CLASS", "Template class")
            lvi.Tag = CInt(ClassFileType.TemplateClass)
            lstClasses.Items.Add(lvi)
        End If
        ' Add class files from the list in the class file folder.
        Dim lCFiles As New clsConfFiles
        Dim lHandler As New clsClassFileHandler
        Dim lClassName As String = ""
        ClassFiles = lCFiles.ClassFiles(APPMODEL.TutorPreference.ClassDirectory)
        For Each lifi In ClassFiles.Values
            lvi = New ListViewItem()
            ' Read "ClassName" property from class file
            If lifi.Directory.Exists AndAlso clsClassFileHandler.ReadItem(lifi.FullName, "ClassName", lClassName) Then
                If lClassName Is Nothing Then   ' if classname field is empty, use filename instead
                    ' Strips the extension from the file name: "Math7.cls" has length 9 and
                    ' extension length 4, so Remove(5, 4) leaves "Math7".
                    lvi.Text = lifi.Name.Remove(lifi.Name.Length - lifi.Extension.Length, lifi.Extension.Length)
                Else
                    lvi.Text = lClassName
                End If
                lvi.Tag = lifi.Name
                lstClasses.Items.Add(lvi)
            End If
        Next
        'highlight the previous selected class
        Dim lHighlight As Boolean
        ' Matches display text against the model's class name, and only the first match is
        ' selected.
        For Each lvi In lstClasses.Items
            If lvi.Text.Equals(APPMODEL.ClassName) Then
                lvi.Selected = True
                lHighlight = True
                Exit For
            End If
        Next
        ' Index 0 always exists because the "Empty class" entry is added unconditionally.
        If Not lHighlight Then
            'if previous class is deleted,highlight the top item in the list 
            lstClasses.Items(0).Selected = True
        End If

    End Sub

    Private Sub lstClasses_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstClasses.SelectedIndexChanged
        ' Clears the label first, so a tag not found in ClassFiles leaves it blank.
        lblFileName.Text = ""
        If lstClasses.SelectedItems.Count = 0 Then
            btnRemove.Enabled = False
            Exit Sub
        End If

        Dim lvi As New ListViewItem
        Dim lifi As FileInfo
        lvi = lstClasses.SelectedItems(0)
        ' Fixed entries carry an enum value (an Integer) as Tag and saved files carry their file
        ' name, so only an Integer Tag greater than UserClass marks EmptyClass or TemplateClass,
        ' whatever number a file name begins with.
        If TypeOf lvi.Tag Is Integer AndAlso Val(lvi.Tag) > ClassFileType.UserClass Then    'EmptyClass or TemplateClass selected -> disable remove button
            If Val(lvi.Tag) = ClassFileType.EmptyClass Then
                lblFileName.Text = ""
            End If
            If Val(lvi.Tag) = ClassFileType.TemplateClass Then
                lifi = New FileInfo(APPMODEL.TemplateClassFileName)
                lblFileName.Text = lifi.Name
            End If
            ' The fixed entries are not files in the class directory, so they can never be
            ' removed.
            btnRemove.Enabled = False
        Else
            If ClassFiles.ContainsKey(lvi.Tag) Then
                ' Rebuilds the full path from the class directory and the file-name Tag, giving
                ' the form compared with the original full path below.
                lifi = New FileInfo(APPMODEL.TutorPreference.ClassDirectory & System.IO.Path.DirectorySeparatorChar & lvi.Tag)
                lblFileName.Text = lifi.Name

                ' Plain string Equals, so the path must match character for character, including
                ' case, to block removal.
                If lifi.FullName.Equals(m_sOrgClassfileName) Then
                    btnRemove.Enabled = False
                Else
                    btnRemove.Enabled = True
                End If
            End If
        End If
    End Sub

    Private Sub btnOK_ButtonMouseClick(ByVal sender As Object) Handles btnOK.ButtonMouseClick
        ' Guards against OK or Enter when nothing is selected; the dialog stays open.
        If lstClasses.SelectedItems.Count = 0 Then
            'select a class from the list to continue
            MessageBox.Show(LOCAL.Text("CTF_DLG_SELECT_CLASS", "Please select one of the classes to continue."), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim lSelectedClassFileInfo As FileInfo = Nothing  ' will hold the info for selected class file
        Dim lSelectedClassFileItem As ListViewItem = New ListViewItem
        Dim lHandler As New clsClassFileHandler

        'set SelectedClassFileType based on selected list item (Empty, Template, or user class file)
        lSelectedClassFileItem = lstClasses.SelectedItems(0)
        ' Same Tag rule as in lstClasses_SelectedIndexChanged: only the two fixed entries have an
        ' Integer Tag greater than UserClass.
        If TypeOf lSelectedClassFileItem.Tag Is Integer AndAlso Val(lSelectedClassFileItem.Tag) > ClassFileType.UserClass Then    'EmptyClass or TemplateClass selected
            ' For "Empty class", lSelectedClassFileInfo stays Nothing, so the verification below
            ' is skipped.
            If Val(lSelectedClassFileItem.Tag) = ClassFileType.EmptyClass Then
                SelectedClassFileType = ClassFileType.EmptyClass
            End If
            If Val(lSelectedClassFileItem.Tag) = ClassFileType.TemplateClass Then
                SelectedClassFileType = ClassFileType.TemplateClass
                lSelectedClassFileInfo = New FileInfo(APPMODEL.TemplateClassFileName)
            End If
        Else
            If ClassFiles.ContainsKey(lSelectedClassFileItem.Tag) Then
                SelectedClassFileType = ClassFileType.UserClass
                ' Uses the label texts, which the selection handler filled from the class
                ' directory and the selected file name.
                lSelectedClassFileInfo = New FileInfo(lblPath.Text & System.IO.Path.DirectorySeparatorChar & lblFileName.Text)
            End If
        End If


        If Not lSelectedClassFileInfo Is Nothing Then
            'read the property values from selected class file
            Dim bReadingFailed As Boolean  'flag for reading errors
            Try
                ' A False result or an exception both count as a failure. The method then exits
                ' with the dialog still open and the Selected fields unchanged from before.
                If Not clsClassFileHandler.VerifyClassFile(lSelectedClassFileInfo.FullName) Then bReadingFailed = True
            Catch ex As Exception
                bReadingFailed = True
            End Try
            If bReadingFailed Then
                'if reading class file properties failed, keep current classFile selection
                APPLOG.WriteLine("Changing class file canceled")
                APPVIEW.AppStatusWrite(LOCAL.Text("CTF_STATUS_READING_FAILED", "Reading class file failed"))
                MessageBox.Show(LOCAL.Text("CTF_DLG_CLASSFILE_ERR_1" _
                   , "Reading class file failed. Select another class file to continue!") _
                   & vbNewLine & vbNewLine & LOCAL.Text("CLASS_FILE", "File: ") & " " & lSelectedClassFileInfo.FullName, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            'new class file has been selected
            SelectedClassFile = lSelectedClassFileInfo.FullName
        End If

        ' Hides the dialog before refreshing the main view and bringing it to the front.
        Me.Visible = False

        APPVIEW.Refresh()
        APPVIEW.BringToFront()

        ' Setting DialogResult before Close lets the caller see OK as the outcome.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_ButtonMouseClick(ByVal sender As Object) Handles btnCancel.ButtonMouseClick
        ' Leaves SelectedClassFile and SelectedClassFileType as they are.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Deletes the selected class file after confirmation. The path comes from the file-name label,
    ''' which holds a name only for user class files.
    ''' </summary>
    Private Sub btnRemove_ButtonMouseClick(ByVal sender As Object) Handles btnRemove.ButtonMouseClick
        Dim lFileName As String = ""

        'Remove a class
        If lstClasses.SelectedItems.Count = 0 Then
            'select a class to be removed
            MessageBox.Show(LOCAL.Text("CTF_DLG_SELECT_CLASS", "Please select one of the classes to continue."), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' The Finally block rebuilds the list on every path inside Try, including cancelled
        ' confirmations and failures.
        Try
            lFileName = APPMODEL.TutorPreference.ClassDirectory & System.IO.Path.DirectorySeparatorChar & lblFileName.Text
            APPLOG.WriteLine("Removing class file          " & lFileName)
            Dim ifiPropFile As New FileInfo(lFileName)
            ' A missing file is only logged; no message is shown to the user.
            If ifiPropFile.Exists Then
                ' Any answer other than Yes, including Cancel, abandons the removal. The Finally
                ' block still runs after Exit Sub.
                If MessageBox.Show(LOCAL.Text("CTF_DLG_CLASSFILE_REMOVE_Q", "Are you sure you want to remove a class?") _
                    & ControlChars.NewLine & ControlChars.NewLine _
                    & LOCAL.Text("CTF_CLASSNAME", "Class name:") & ControlChars.Tab & lstClasses.SelectedItems(0).Text, _
                    LOCAL.Text("CTF_DLG_REMOVE_CLASS", "Remove class"), _
                    MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then

                    APPLOG.WriteLine("Removing class canceled")
                    Exit Sub
                End If

                ifiPropFile.Delete()
                APPLOG.WriteLine("Class file removed           " & lFileName)
                APPVIEW.AppStatusWrite(LOCAL.Text("CTF_STATUS_CLASSFILE_REMOVED", "Class file removed"), True)
            Else
                APPLOG.WriteLine("Removing class file failed. File not found.")
            End If


        Catch ex As Exception
            ' Failures are logged with the exception, shown in the status bar and reported in a
            ' message box that includes the path and the exception text.
            APPLOG.WriteLine(MessageLevel.msgError, "Removing class file failed")
            LogException(ex)
            APPVIEW.AppStatusWrite(LOCAL.Text("CTF_STATUS_CLASSFILE_REMOVE_FAILED", "Removing class file failed"))
            MessageBox.Show(LOCAL.Text("CTF_DLG_CLASSFILE_ERR_2", "Removing class file failed") _
            & ControlChars.NewLine & LOCAL.Text("CLASS_FILE", "File: ") & " " & lFileName _
            & ControlChars.NewLine & ControlChars.NewLine _
            & ex.Message, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            'update file list right away in case other class file contains class info
            UpdateFiles()
        End Try
    End Sub
End Class
