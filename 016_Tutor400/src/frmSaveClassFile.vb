' A dialog that lets the user choose a class name and save the current class data either to a
' class file or to the shared template file. On load it lays out its controls top to bottom, each
' placed from the one above it, and prefills the name, file name and directory from APPMODEL
' according to the current class file type. Typing a name rebuilds the file name, and the template
' checkbox swaps the fields to the template location and back. The Save button writes through
' WriteClassFile, then updates APPMODEL's class name, file name and type, and closes with an OK
' result only when the write succeeds.
Partial Public Class frmSaveClassfile

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set during load from APPMODEL.ClassFileName, then replaced in the save handler by the target
    ''' path built from the path and file name labels.
    ''' </summary>
    Private fi As IO.FileInfo
    Const xoffset As Integer = 20
    Private WithEvents btnCancel As New CmdButton.CmdButton
    Private WithEvents btnSave As New CmdButton.CmdButton
    Dim CAPTION_BG_COLOR As Color = BRAND.CurrentBrand.BackGroundColor()
    Private m_bLoaded As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmSaveClassfile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Set form back color
        Me.BackColor = BRAND.APPBG_COLOR

        ' Layout is a chain in which each control's Top comes from the previous control's Top plus
        ' Height plus a gap, so resizing or moving one control shifts everything below it,
        ' including the final form height.
        With pnlCaption
            .BackColor = CAPTION_BG_COLOR
            .Location = New Point(0, 0)
            .Size = New Size(Me.Width, LogicalToDeviceUnits(80))
        End With
        lblCaption.Location = New Point(xoffset, xoffset)

        lblCaptionInfo.Parent = pnlCaption
        lblCaptionInfo.Location = New System.Drawing.Point(lblCaption.Left + 5, lblCaption.Top + lblCaption.Height + LogicalToDeviceUnits(5))
        ' The width is chosen so the label ends xoffset device units before the caption panel's
        ' right edge.
        lblCaptionInfo.Width = lblCaptionInfo.Parent.Width - lblCaptionInfo.Left - LogicalToDeviceUnits(xoffset)

        lblClassNameCaption.Location = New Point(Me.lblCaptionInfo.Left, Me.lblCaptionInfo.Top + Me.lblCaptionInfo.Height + LogicalToDeviceUnits(10))

        With txtClassName
            .Text = ""
            .Width = Width - 60
            .Location = New Point(lblClassNameCaption.Left, lblClassNameCaption.Top + lblClassNameCaption.Height)
        End With
        lblFileNameCaption.Location = New Point(Me.lblCaptionInfo.Left, txtClassName.Top + txtClassName.Height + LogicalToDeviceUnits(15))
        With lblFileName
            .Location = New Point(Me.lblCaptionInfo.Left, lblFileNameCaption.Top + lblFileNameCaption.Height)
            ' Until a name is typed the file name is only the dot and extension, which the length
            ' check in the save handler rejects.
            .Text = "." & BRAND.EXTENSION_CLASSFILE
            .BackColor = SystemColors.ControlLight
        End With
        lblPathCaption.Location = New Point(Me.lblCaptionInfo.Left, Me.lblFileName.Top + Me.lblFileName.Height + LogicalToDeviceUnits(15))
        With lblPath
            .Height = 2 * .Height
            .Location = New Point(Me.lblCaptionInfo.Left, lblPathCaption.Top + lblPathCaption.Height)
            .Width = .Parent.Width - .Left * 2
            .Text = ""
        End With
        ' For a directory or template type only the class directory is shown and the name stays
        ' empty; otherwise the existing file supplies the directory, the file name and, where
        ' possible, the class name.
        Select Case APPMODEL.ClassFileType
            Case ClassFileType.ClassDirectory, ClassFileType.TemplateFile
                lblPath.Text = APPMODEL.TutorPreference.ClassDirectory
            Case Else
                fi = New IO.FileInfo(APPMODEL.ClassFileName)
                If fi.Exists Then
                    Dim clf As New clsClassFileHandler
                    Dim str As String = ""
                    ' If the item is read but comes back Nothing, the file name without its
                    ' extension is used: for "Group1.dat" with Extension ".dat", Remove(6, 4)
                    ' gives "Group1". If ReadItem returns False the name box stays empty.
                    If clsClassFileHandler.ReadItem(fi.FullName, "ClassName", str) Then
                        If str Is Nothing Then
                            txtClassName.Text = fi.Name.Remove(fi.Name.Length - fi.Extension.Length, fi.Extension.Length)
                        Else
                            txtClassName.Text = str
                        End If
                    End If
                Else
                    txtClassName.Text = fi.Name.Remove(fi.Name.Length - fi.Extension.Length, fi.Extension.Length)
                End If
                lblPath.Text = fi.DirectoryName
                lblFileName.Text = fi.Name
        End Select

        chkTemplate.Location = New Point(Me.lblCaptionInfo.Left, lblPath.Top + lblPath.Height + LogicalToDeviceUnits(xoffset))
        chkTemplate.Checked = False

        With pnlBottom
            .Size = New Size(Me.Width, LogicalToDeviceUnits(50))
            .Location = New System.Drawing.Point(0, chkTemplate.Top + chkTemplate.Height + LogicalToDeviceUnits(10))
            .BackColor = pnlCaption.BackColor
        End With

        With Me.btnSave
            pnlBottom.Controls.Add(btnSave)
            .Parent = pnlBottom
            .ButtonImageList = BRAND.ilstButton75_20
            .Location = New Point(Me.Width - LogicalToDeviceUnits(190), LogicalToDeviceUnits(15))
        End With
        With Me.btnCancel
            pnlBottom.Controls.Add(btnSave)
            .Parent = pnlBottom
            .ButtonImageList = BRAND.ilstButton75_20
            ' Cancel sits to the right of Save with a 10-unit gap and shares its top.
            .Location = New Point(Me.btnSave.Left + btnSave.Width + LogicalToDeviceUnits(10), btnSave.Top)
        End With
        CultureChanged()
        Me.Height = pnlBottom.Top + pnlBottom.Height + LogicalToDeviceUnits(30)
        txtClassName.Focus()
        APPLOG.WriteLine()
        APPLOG.WriteLine("Class file Save as window opened")
        m_bLoaded = True
        ' The timer runs once after loading, so its Tick handler can adjust TopMost and focus once
        ' the form is already on screen.
        Timer1.Enabled = True

    End Sub

    Private Sub frmSaveClassfile_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        APPLOG.WriteLine("Class file Save as window closed")
        APPLOG.WriteLine()
    End Sub

    Private Sub frmSaveClassfile_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select e.KeyCode
            ' Enter is ignored here, while Escape is routed through the same handler as the Cancel
            ' button.
            Case Keys.Enter
            Case Keys.Escape
                btnCancel_ButtonMouseClick(btnCancel)
        End Select
    End Sub

    ''' <summary>
    ''' Friend so it can be run again when the language changes, and it is also called once during
    ''' load after layout. Each lookup pairs a key with English text.
    ''' </summary>
    Friend Sub CultureChanged()
        Text = LOCAL.Text("CTF_TITLE_SAVEAS_CLASSFILE", "Save class file as...")
        lblCaptionInfo.Text = LOCAL.Text("CTF_LBL_GIVE_CLASSNAME", "Give new class name and press Save button to save new class file")
        lblClassNameCaption.Text = LOCAL.Text("CTF_CLASSNAME", "Class name")
        lblFileNameCaption.Text = LOCAL.Text("CTF_CLASS_FILENAME", "Class file name")
        lblPathCaption.Text = LOCAL.Text("CTF_CLASS_FILEDIR", "Class file directory")
        lblCaption.Text = LOCAL.Text("CTF_CAPTION_SAVE_CF", "Saving a class file")
        btnSave.ButtonText = LOCAL.Text("CTF_BTN_SAVE", "Save")
        btnCancel.ButtonText = LOCAL.Text("CTF_BTN_CANCEL", "Cancel")
        chkTemplate.Text = LOCAL.Text("CTF_CHK_SAVE_TEMPLATE", "Save as Template Class File (common for all tutors)")
    End Sub

    ''' <summary>
    ''' Centres the label, for example X = (400 - 200) / 2 = 100 on a 400-wide form with a 200-wide
    ''' label. The Refresh calls repaint straight away, because the save runs on the UI thread and
    ''' would otherwise block painting until it finishes.
    ''' </summary>
    Private Sub ShowWaitMessage(ByVal bShow As Boolean)

        If bShow Then
            With lblWait
                .Location = New Point(CInt((Me.Width - .Width) / 2), CInt((Me.Height - .Height) / 2))
                .BackColor = BRAND.APPTEXT_COLOR
                .Text = LOCAL.Text("CLASS_FILE_SAVING", "Saving class file, please wait...")
            End With
        End If
        lblWait.Visible = bShow
        lblWait.Refresh()
        Me.Refresh()

    End Sub

    Private Sub btnSave_ButtonMouseClick(ByVal sender As Object) Handles btnSave.ButtonMouseClick
        Dim result As DialogResult = Windows.Forms.DialogResult.Yes
        Dim strPath As String

        ' The file name must be longer than four characters. For example, "a.xyz" (5) passes, but
        ' any name of four characters or fewer stops here with a message.
        If lblFileName.Text.Length - 4 <= 0 Then
            MessageBox.Show(LOCAL.Text("CTF_DLG_GIVE_CLASSNAME", "Give first name to the class to continue."), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        strPath = lblPath.Text & IO.Path.DirectorySeparatorChar & lblFileName.Text
        'make a FileInfo object
        fi = New IO.FileInfo(strPath)

        APPLOG.WriteLine("Saving Class file as         " + fi.FullName)
        ShowWaitMessage(True)
        ' Only an existing regular class file prompts for overwrite. A template is written over
        ' without asking, and result keeps its default of Yes.
        If chkTemplate.Checked = False AndAlso fi.Exists = True Then
            APPLOG.WriteLine("Class file exists -> Asking to overwrite or not...")
            'Class file already exists -> ask, if user want to overwrite the existing class file
            result = MessageBox.Show(LOCAL.Text("CTF_DLG_CLASSFILE_ERR_3", "Class file already exists. Overwrite existing file? ") & vbNewLine & vbNewLine & LOCAL.Text("CLASS_FILE", "File: ") & " " & strPath, Me.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
        End If
        ' Both No and Cancel from the prompt fall through to the cancelled branch.
        If result = Windows.Forms.DialogResult.Yes Then 'Yes -> overwrite the class file or template file
            ' The previous class name is kept so the model can be restored if the write fails.
            ' APPMODEL.ClassName is set before WriteClassFile is called.
            Dim strName = APPMODEL.ClassName
            APPMODEL.ClassName = txtClassName.Text.Trim

            If Not WriteClassFile(fi.FullName) Then 'write class file failed
                ShowWaitMessage(False)
                APPMODEL.ClassName = strName
                Exit Sub
            End If
            ShowWaitMessage(False)
            ' The model's file name and type are changed only after a successful write.
            APPMODEL.ClassFileName = fi.FullName
            If chkTemplate.Checked Then
                APPMODEL.ClassFileType = ClassFileType.TemplateFile
            Else
                APPMODEL.ClassFileType = ClassFileType.ClassFile
            End If
            APPLOG.WriteLine("Class file saved as          " + fi.FullName)
            ' The result is set before closing so the caller sees OK. Closing, not disposing, lets
            ' Mono give the windows behind the dialog back to the user.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else 'NO -> save is canceled
            ShowWaitMessage(False)
            APPLOG.WriteLine("Saving Class file canceled")
        End If

    End Sub

    Private Sub btnCancel_ButtonMouseClick(ByVal sender As Object) Handles btnCancel.ButtonMouseClick
        ' Closes without setting DialogResult, so a caller using ShowDialog sees Cancel rather
        ' than OK.
        Me.Close()
    End Sub
    ''' <summary>
    ''' These hold the path, class name and file name from before the template box was checked, so
    ''' unchecking it can restore them.
    ''' </summary>
    Private strP, strC, strF As String
    Private Sub chkTemplate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTemplate.CheckedChanged
        If chkTemplate.Checked Then
            strP = lblPath.Text
            strC = txtClassName.Text
            strF = lblFileName.Text
            lblFileName.Text = BRAND.DEFAULT_CLASSFILE_TEMPLATE
            lblPath.Text = APPMODEL.TutorConfPath
            txtClassName.Text = LOCAL.Text("LOGIN_TEMPLATE_CLASS", "Template class")
            ' The Tag gets the template file name minus its last four characters.
            txtClassName.Tag = BRAND.DEFAULT_CLASSFILE_TEMPLATE.Remove(BRAND.DEFAULT_CLASSFILE_TEMPLATE.Length - 4, 4)
            txtClassName.Enabled = False
        Else
            lblFileName.Text = strF
            lblPath.Text = strP
            txtClassName.Text = strC
            txtClassName.Enabled = True
            ' After unchecking, the Tag takes the restored class name.
            txtClassName.Tag = strC
        End If
    End Sub

    Private Sub txtClassName_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtClassName.KeyUp
        ' Runs on every key release, so the file name always follows the text box. The name passes
        ' through ReplaceIllegalCharacters with "$" before use.
        Dim strClassFile As String = ReplaceIllegalCharacters(txtClassName.Text, "$")

        'Deletes unwanted space chars
        strClassFile = strClassFile.Trim()
        ' For example, "  Group 1 " is trimmed to "Group 1" and becomes "Group 1." followed by the
        ' class file extension.
        lblFileName.Text = strClassFile & "." & BRAND.EXTENSION_CLASSFILE
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Disabling first makes this handler run only once.
        Timer1.Enabled = False

        APPVIEW.TopMost = False
        Me.TopMost = False
        Me.BringToFront()
        txtClassName.Focus()
    End Sub

End Class
