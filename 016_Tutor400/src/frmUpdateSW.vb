' Shows a window listing student PCs, with name, IP address, user name, version and a status
' column, from which the tutor checks the PCs to update. On load it lays out the controls in code,
' fills the shared Students sorted list from the controller's accepted users and the corridor
' students, and builds the list view from it. StudentAdd and StudentLeft keep the sorted list and
' the list view in step by matching each row's Tag to the student ID as a string. The fifth column
' (index 4) holds a status text: the Update button writes Updating..., while the Remove link and
' Timer1 compare it against the Updated and Loading texts cached by CultureChanged.
Option Strict Off
Option Explicit On 

Imports System.Threading
Imports Pridelio.Corporate.Licensing.Lic
Imports Pridelio.STM.CMCCommon
Imports Tutor400.GuiControl

Public Class frmUpdateSW

    Private m_bDownLoadingFile As Boolean
    ''' <summary>
    ''' Keyed by the student ID as a string, the same string stored in each list row's Tag.
    ''' SortedList orders string keys as text, so ID "10" comes before "9".
    ''' </summary>
    Private Students As New SortedList

    ''' <summary>
    ''' Status texts are set by CultureChanged and matched by exact string equality against the
    ''' status column, so they must be loaded before any comparison.
    ''' </summary>
    Private m_sUpdated As String
    Private m_sUpdating As String
    Private m_sLoading As String
    Private m_sLoad_err As String
    Private m_sLoad_timeout As String
    Private m_sBackUpFile As String = ""

    ''' <summary>
    ''' These controls are created in code rather than in the designer, and Load adds them to the
    ''' form.
    ''' </summary>
    Private WithEvents lnkRemoveSelections As New Windows.Forms.LinkLabel
    Private WithEvents btnClose As New CmdButton.CmdButton
    Private WithEvents btnUpdate As New CmdButton.CmdButton

    ''' <summary>
    ''' Shared background of the caption panel and the bottom panel.
    ''' </summary>
    Private COLOR_PANEL_BG As Color = Color.FromArgb(202, 224, 244)

    Private Sub frmUpdateSW_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.BackColor = BRAND.APPBG_COLOR
        pnlCaption.Dock = DockStyle.Top
        pnlCaption.BackColor = COLOR_PANEL_BG
        lblCaption.Location = New Point(20, 10)
        ' Each position is derived from the control placed before it, so the order matters: with
        ' the caption at (20, 10) and 20 px high, lblInfo lands at (30, 40).
        lblInfo.Location = New Point(lblCaption.Left + 10, lblCaption.Top + lblCaption.Height + 10)
        pnlCaption.Height = lblInfo.Top + lblInfo.Height + 10

        lstStudents.Location = New Point(10, pnlCaption.Height + 15)

        lblUpdCaption.Location = New Point(lstStudents.Left + lstStudents.Width + 10, lstStudents.Top + 20)
        lblUpdCaption.Height = 36
        With btnUpdate
            Controls.Add(btnUpdate)
            .Parent = Me
            .ButtonImageList = BRAND.ilstButton150_20
            .Location = New Point(lblUpdCaption.Left + 35, lblUpdCaption.Top + lblUpdCaption.Height)
        End With

        lblVersions.Location = New Point(lblUpdCaption.Left, btnUpdate.Top + btnUpdate.Height + 50)

        lblTutorVer.Location = New Point(lblVersions.Left + 10, lblVersions.Top + lblVersions.Height + 5)
        lblServerVer.Location = New Point(lblTutorVer.Left, lblTutorVer.Top + lblTutorVer.Height + 5)

        With lnkRemoveSelections
            Controls.Add(lnkRemoveSelections)
            .Parent = Me
            .ActiveLinkColor = Color.RoyalBlue
            ' Only the top is aligned here; the left edge depends on the localized text width and
            ' is set in CultureChanged.
            .Top = lnkSelectAll.Top
            .AutoSize = True
            .BackColor = Color.Transparent
            .LinkColor = Color.Black
            .Text = "lnkRemoveSelections"
            .TextAlign = ContentAlignment.MiddleRight
            .Visible = True
            .BringToFront()
        End With

        ' Load replaces the Students list with the controller's accepted users; corridor students
        ' are then added, and StudentAdd skips any ID already present.
        Students = APPMODEL.Controller.GetAcceptedUsers

        AddCorridorStudents()

        ' StudentAdd has already added rows for the corridor students, so this full rebuild clears
        ' the list first to avoid showing them twice.
        UpdateList("")

        'bottom panel
        With pnlBottom
            .Location = New Point(0, lstStudents.Top + lstStudents.Height + 20)
            .BackColor = pnlCaption.BackColor
            .Height = 45
            .Dock = DockStyle.Bottom
        End With

        With btnClose
            ' The button's parent must be set before its location, because Left is computed from
            ' the parent's width: a 75 px button on a 600 px panel sits at x 505.
            Controls.Add(pnlBottom)
            .Parent = pnlBottom
            .ButtonImageList = BRAND.ilstButton75_20
            .Location = New Point(.Parent.Width - .Width - 20, 15)
        End With

        lblStatus.Location = New Point(lstStudents.Left + 10, btnClose.Top + 3)
        lblStatus.Text = ""
        lblStatus.Visible = True

        ' Bottom panel end

        CultureChanged()

        ' The laid-out size becomes the smallest allowed, so the form can grow but never shrink
        ' below its layout.
        MinimumSize = Me.Size

        ' With these anchors, the right-hand column and the bottom links follow the right and
        ' bottom edges when the form is enlarged, while the list stretches in all four directions.
        lblUpdCaption.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblTutorVer.Anchor = lblUpdCaption.Anchor
        lblServerVer.Anchor = lblUpdCaption.Anchor
        lblVersions.Anchor = lblUpdCaption.Anchor
        lnkRemove.Anchor = lblUpdCaption.Anchor
        lnkRemoveSelections.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        lnkSelectAll.Anchor = lnkRemoveSelections.Anchor
        lstStudents.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        btnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnUpdate.Anchor = AnchorStyles.Top Or AnchorStyles.Right

        APPLOG.WriteLine()
        APPLOG.WriteLine("Update student software window opened")
    End Sub

    Private Sub frmUpdateSW_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        APPLOG.WriteLine("Update student software window closed")
        APPLOG.WriteLine()
    End Sub

    ''' <summary>
    ''' Reloads every visible text and then repositions the controls whose place depends on text
    ''' width. With the list at Left 10 and Width 400 and a 60 px Select all link, that link starts
    ''' at 350; a 100 px Remove selections link then starts at 350 - 100 - 10 = 240.
    ''' </summary>
    Friend Sub CultureChanged()
        m_sUpdated = LOCAL.Text("STUD_SWUPD_UPDATED", "Updated")
        m_sUpdating = LOCAL.Text("STUD_SWUPD_UPDATING", "Updating...")
        m_sLoading = LOCAL.Text("STUD_SWUPD_LOADING", "Loading...")
        m_sLoad_err = LOCAL.Text("STUD_SWUPD_LOADING_FAILED", "Loading failed")
        m_sLoad_timeout = LOCAL.Text("STUD_SWUPD_TIMEOUT", "Load timeout")

        Text = LOCAL.Text("STUD_SWUPD_TITLE", "Update students software")
        lblUpdCaption.Text = LOCAL.Text("", "Start updating by pressing Update-button.")
        lblVersions.Text = LOCAL.Text("", "Current application versions")
        lblTutorVer.Text = LOCAL.Text("", "Tutor:") & " " & APPMODEL.VersionText
        lblServerVer.Text = LOCAL.Text("", "Server:") & " Not available"
        lnkSelectAll.Text = LOCAL.Text("STUD_SWUPD_SELALL", "Select all")
        lnkSelectAll.Left = lstStudents.Left + lstStudents.Width - lnkSelectAll.Width
        btnUpdate.ButtonText = LOCAL.Text("STUD_SWUPD_BTN_UPDATE", "Update")
        btnClose.ButtonText = LOCAL.Text("STUD_SWUPD_BTN_CLOSE", "Close")
        lnkRemove.Text = LOCAL.Text("STUD_SWUPD_REMOVE", "Remove updated from list")
        lnkRemove.Left = lblTutorVer.Left
        ' This places lnkRemove directly under the list, at the version labels' left edge.
        lnkRemove.Location = New Point(lblTutorVer.Left, lstStudents.Top + lstStudents.Height)

        lstStudents.Columns(0).Text = LOCAL.Text("CORR_LSTCOL_NAME", "PC Name")
        lstStudents.Columns(1).Text = LOCAL.Text("CORR_LSTCOL_IP", "IP address")
        lstStudents.Columns(2).Text = LOCAL.Text("CORR_LSTCOL_USERNAME", "User name")
        lstStudents.Columns(3).Text = LOCAL.Text("STUD_SWUPD_LST_VER", "Version")

        lnkRemoveSelections.Text = LOCAL.Text("STUD_SWUPD_LNK_REMOVE", "Remove selections")
        lnkRemoveSelections.Top = lnkSelectAll.Top
        lnkRemoveSelections.Left = lnkSelectAll.Left - lnkRemoveSelections.Width - 10

        lblInfo.Text = LOCAL.Text("", "Select students from the list to be updated with the new application version. Student PC's will be rebooted after the installation.")
        lblCaption.Text = LOCAL.Text("", "Updating students software")
        Refresh()
    End Sub

    Private Delegate Sub DownLoadEnded_Delegate(ByVal ex As Exception)

    ''' <summary>
    ''' Each corridor student gets a new ID from frmCorridor.GetUniqueID before being added, so it
    ''' has its own key in Students.
    ''' </summary>
    Private Sub AddCorridorStudents()
        Dim oStud As clsUser
        For Each oStud In MySTM.CorridorStudents.Values
            oStud.ID = frmCorridor.GetUniqueID()
            StudentAdd(oStud)
        Next
    End Sub

    ''' <summary>
    ''' Clears the list and adds one row per entry in key order, which puts a row for ID "10" before
    ''' one for ID "9".
    ''' </summary>
    Friend Sub UpdateList(ByVal sStatus As String)
        Dim oStud As clsUser

        lstStudents.Items.Clear()

        For Each oStud In Students.Values
            AddStudentToList(oStud, sStatus)
        Next oStud
        lstStudents.Refresh()

    End Sub


    ''' <summary>
    ''' A null student is logged and ignored, and an ID already in Students is skipped. A new
    ''' student is appended at the end of the list, not at its sorted key position.
    ''' </summary>
    Public Sub StudentAdd(ByVal oStud As clsUser)

        If oStud Is Nothing Then
            APPLOG.WriteLine(Logger.MessageLevel.EXCEPTION, "frmUpdateSW/StudentAdd FAILED  Student = nothing")
            Exit Sub
        End If

        If Students.ContainsKey(oStud.ID.ToString) Then
            Exit Sub
        End If

        Students.Add(oStud.ID.ToString, oStud)
        AddStudentToList(oStud, "")
    End Sub


    ''' <summary>
    ''' Removes the student from Students and the first list row whose Tag matches its ID. Any
    ''' exception is logged by LogException rather than raised to the caller.
    ''' </summary>
    Public Sub StudentLeft(ByVal oStud As clsUser)
        Dim lstItm As New Windows.Forms.ListViewItem

        If oStud Is Nothing Then
            APPLOG.WriteLine(Logger.MessageLevel.EXCEPTION, "frmUpdateSW/StudentLeft FAILED  Student = nothing")
            Exit Sub
        End If

        Try
            If Students.ContainsKey(oStud.ID.ToString) = True Then
                Students.Remove(oStud.ID.ToString)

                For Each lstItm In lstStudents.Items
                    ' Val turns the Tag string back into a number for comparison with the ID, so a
                    ' Tag of "12" matches ID 12.
                    If Val(lstItm.Tag) = oStud.ID Then
                        lstItm.Remove()
                        ' Leaving the loop right after the removal keeps the For Each from
                        ' continuing over a collection that has just changed.
                        Exit For
                    End If
                Next

                lstStudents.Refresh()
            End If
        Catch ex As Exception
            LogException(ex)
        End Try

    End Sub

    Public Sub StudentsChanged(ByVal oStud As clsUser, ByVal bJoined As Boolean)
    End Sub


    ''' <summary>
    ''' Every row gets exactly five columns (name, IP, user name, version and an empty status).
    ''' Other methods read and replace SubItems(4), so that column must always exist.
    ''' </summary>
    Private Sub AddStudentToList(ByVal oStud As clsUser, ByVal sStatus As String)
        Dim lstItm As New Windows.Forms.ListViewItem
        Dim lstSub As Windows.Forms.ListViewItem.ListViewSubItem

        ' A student marked as failed starts out checked.
        If oStud.Failure = True Then
            lstItm.Checked = True
        End If
        lstItm.Text = APPMODEL.Controller.GetStudentNameAddedWithSoundcardNr(oStud)
        lstItm.Tag = oStud.ID.ToString

        lstSub = New Windows.Forms.ListViewItem.ListViewSubItem
        lstSub.Text = oStud.STMUser.Info.IP
        lstItm.SubItems.Add(lstSub)

        lstSub = New Windows.Forms.ListViewItem.ListViewSubItem
        lstSub.Text = oStud.STMUser.Info.UserName
        lstItm.SubItems.Add(lstSub)

        lstSub = New Windows.Forms.ListViewItem.ListViewSubItem
        lstSub.Text = oStud.VersionText
        lstItm.SubItems.Add(lstSub)

        lstSub = New Windows.Forms.ListViewItem.ListViewSubItem
        lstSub.Text = ""
        lstItm.SubItems.Add(lstSub)

        lstStudents.Items.Add(lstItm)

    End Sub

    ''' <summary>
    ''' The timer is stopped first so that a pending clear from an earlier message cannot wipe this
    ''' one. It restarts only for a non-empty text when auto-clear is requested. Highlighted text is
    ''' red; other text uses the brand line colour.
    ''' </summary>
    Private Sub WriteStatus(ByVal sText As String, ByVal bHilight As Boolean, ByVal bClearAutomaticly As Boolean)
        tmrStatus.Enabled = False
        lblStatus.Text = sText
        If bHilight = True Then
            lblStatus.ForeColor = Color.Red
        Else
            lblStatus.ForeColor = BRAND.THISBRAND_LINECOLOR
        End If
        If lblStatus.Text.Length > 0 Then
            If bClearAutomaticly = True Then
                tmrStatus.Enabled = True
            End If
        End If
        lblStatus.Refresh()
    End Sub

    Private Sub btnClose_ButtonMouseClick(ByVal sender As System.Object) Handles btnClose.ButtonMouseClick
        Close()
    End Sub

    ''' <summary>
    ''' Both links share this handler: sender decides whether every row is checked or unchecked.
    ''' </summary>
    Private Sub lnkSelection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSelectAll.Click, lnkRemoveSelections.Click
        Dim lstItm As New Windows.Forms.ListViewItem
        For Each lstItm In lstStudents.Items
            If sender Is lnkSelectAll Then
                lstItm.Checked = True
            Else
                lstItm.Checked = False
            End If
        Next
    End Sub

    Private Sub btnUpdate_ButtonMouseClick(ByVal sender As System.Object) Handles btnUpdate.ButtonMouseClick
        Dim lstItm As New Windows.Forms.ListViewItem

        ' At least one checked row is required; otherwise a red message is shown that clears
        ' itself.
        If lstStudents.CheckedItems.Count = 0 Then
            WriteStatus(LOCAL.Text("", "No students selected. Please check some students to be updated."), True, True)
            Exit Sub
        End If

        Dim lstSub As New Windows.Forms.ListViewItem.ListViewSubItem
        Dim oStud As clsUser
        For Each lstItm In lstStudents.CheckedItems
            If Students.ContainsKey(lstItm.Tag) = True Then
                oStud = Students(lstItm.Tag)

                ' The status column is the last subitem, so removing it and adding a new one puts
                ' the new text back at index 4.
                lstItm.SubItems.Remove(lstItm.SubItems(4))
                lstSub = New Windows.Forms.ListViewItem.ListViewSubItem
                lstSub.Text = LOCAL.Text("STUD_SWUPD_UPDATING", "Updating...")
                lstItm.SubItems.Add(lstSub)
            End If
        Next
        lstStudents.Refresh()
        ' This status is written without auto-clear, so it stays until another message replaces
        ' it.
        WriteStatus(LOCAL.Text("STUD_SWUPD_UPDATING", "Updating...") & "  " & LOCAL.Text("STUD_SWUPD_SYSUPD_2", "Please wait until all requested updates are completed."), False, False)
    End Sub

    Private Sub lstStudents_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstStudents.ColumnClick
        'Sort the lstStudents items by clicked column
        lstStudents.ListViewItemSorter = New clsListViewItemComparer(e.Column, lstStudents)
    End Sub

    ''' <summary>
    ''' Only list rows are removed; their Students entries stay, so a later UpdateList would show
    ''' them again.
    ''' </summary>
    Private Sub lnkRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkRemove.Click
        Dim lstItm As New Windows.Forms.ListViewItem
        For Each lstItm In lstStudents.Items
            If lstItm.SubItems(4).Text.Equals(m_sUpdated) = True Then
                lstItm.Remove()
            End If
        Next
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' nCounter keeps its value between ticks, so the first five ticks return early and the
        ' check runs on the sixth.
        Static nCounter As Integer
        Dim lstItem As Windows.Forms.ListViewItem
        Dim lstSub As Windows.Forms.ListViewItem.ListViewSubItem
        Dim bShowMsgFailed As Boolean

        nCounter += 1
        If nCounter < 6 Then
            Exit Sub
        End If

        Timer1.Enabled = False
        For Each lstItem In lstStudents.Items
            ' Any row still showing the Loading text is switched to the timeout text, and a single
            ' message box covers all such rows.
            If lstItem.SubItems(4).Text.Equals(m_sLoading) = True Then
                lstItem.SubItems.Remove(lstItem.SubItems(4))
                lstSub = New Windows.Forms.ListViewItem.ListViewSubItem
                lstSub.Text = m_sLoad_timeout
                lstItem.SubItems.Add(lstSub)
                bShowMsgFailed = True
            End If
        Next

        If bShowMsgFailed = True Then
            MessageBox.Show(LOCAL.Text("STUD_SWUPD_DLG_UPD_TIMEOUT", "Failed to execute the update software of all selected students! Please ascertain that those student PC's has access to the selected folder and try again."), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    Private Sub lstStudents_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstStudents.Resize
        'Resize first column width to fill whole list width
        lstStudents.BeginUpdate()
        ' The first column takes the width left after the other four, less 5 px: a 600 px list
        ' with columns of 100, 90, 70 and 80 px gives 600 - 340 - 5 = 255.
        lstStudents.Columns(0).Width = lstStudents.Width - lstStudents.Columns(1).Width - lstStudents.Columns(2).Width - lstStudents.Columns(3).Width - lstStudents.Columns(4).Width - 5
        lstStudents.EndUpdate()
    End Sub

    Private Sub tmrStatus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrStatus.Tick
        ' Runs when tmrStatus fires after an auto-clearing message and blanks the status line.
        lblStatus.Text = ""
    End Sub

End Class
