Imports System.IO
Imports BrandPridelio.TutorCommon

''' <summary>
''' Collects the students' files of a session into a folder. The folder is shared to the session,
''' and each student's player is told through its state to save its file there; the players
''' report their progress in their collect status, shown here per student. For an exam the dialog
''' only chooses the folder the exam is handed out to and collected from.
''' </summary>
Public Class frmFileCollect

    Public Enum FileCollectType
        StudentAudioFile
        StudentAudioFileFreeRecording
        StudentMasterAudioFile
        GroupAudioFile
        GroupAudioFileFreeRecording
        APTestFile
        TEMTestFile
        ContentExerciseReport
        PronounceFiles
        ScreenRecording
        ExamFile
    End Enum

    Public Property Session As clsSession
    Public Property CollectType As FileCollectType = FileCollectType.StudentAudioFile
    Public Property CollectPathLocked As Boolean
    Public Property AutoCollect As Boolean
    ''' <summary>
    ''' The one student per group whose file holds the group's recording; when empty, every
    ''' accepted student of the session is collected.
    ''' </summary>
    Public Property GroupAudioStudents As SortedList
    Public Property SelectedCollectionPath As String = ""

    Private m_bCollecting As Boolean
    Private m_oStudents As New List(Of clsUser)

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmFileCollect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = APPVIEW.Icon
        Me.BackColor = BRAND.APPBG_COLOR
        Me.Text = BRAND.THISAPPLICATION_NAME
        lblCollectPath.Text = LOCAL.Text("FILECOL_LBL_FOLDER", "Folder where the files are collected to")
        btnBrowse.Text = LOCAL.Text("FILECOL_BTN_BROWSE", "Browse...")
        btnClose.Text = LOCAL.Text("FILECOL_BTN_CLOSE", "Close")
        colName.Text = LOCAL.Text("FILECOL_COL_NAME", "Student")
        colStatus.Text = LOCAL.Text("FILECOL_COL_STATUS", "Status")
        txtCollectPath.ReadOnly = CollectPathLocked
        btnBrowse.Enabled = Not CollectPathLocked

        If CollectType = FileCollectType.ExamFile Then
            lblCaption.Text = LOCAL.Text("FILECOL_CAPTION_EXAM", "Select the folder for the exam and the students' answers")
            btnCollect.Text = LOCAL.Text("FILECOL_BTN_OK", "OK")
            btnClose.Text = LOCAL.Text("FILECOL_BTN_CANCEL", "Cancel")
            txtCollectPath.Text = If(Session.ExamCollectionFolder, "")
            If txtCollectPath.Text.Length = 0 Then txtCollectPath.Text = APPMODEL.StudentFilesCollectionPath
            lstStudents.Visible = False
            Return
        End If

        lblCaption.Text = LOCAL.Text("FILECOL_CAPTION", "Collect student files")
        btnCollect.Text = LOCAL.Text("FILECOL_BTN_COLLECT", "Collect")
        txtCollectPath.Text = If(String.IsNullOrEmpty(APPMODEL.LastCollectionPath), APPMODEL.StudentFilesCollectionPath, APPMODEL.LastCollectionPath)

        If (CollectType = FileCollectType.GroupAudioFile Or CollectType = FileCollectType.GroupAudioFileFreeRecording) _
                AndAlso GroupAudioStudents IsNot Nothing AndAlso GroupAudioStudents.Count > 0 Then
            For Each oStud As clsUser In GroupAudioStudents.Values
                m_oStudents.Add(oStud)
            Next
        Else
            m_oStudents.AddRange(Session.Controller.GetAcceptedUsers.Values)
        End If
        For Each oStud As clsUser In m_oStudents
            Dim li As New ListViewItem(New String() {oStud.Name, ""})
            li.Name = oStud.ID.ToString
            li.Tag = oStud
            lstStudents.Items.Add(li)
        Next
        APPMODEL.FileCollectForm = Me
    End Sub

    Private Sub frmFileCollect_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If AutoCollect AndAlso CollectType <> FileCollectType.ExamFile Then StartCollect()
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim sPath As String = txtCollectPath.Text
        Dim sUNC As String = Nothing
        If GetCollectionPath(sPath, True, sUNC) Then txtCollectPath.Text = sPath
    End Sub

    Private Sub btnCollect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCollect.Click
        If CollectType = FileCollectType.ExamFile Then
            Dim sPath As String = txtCollectPath.Text.Trim
            If sPath.Length = 0 OrElse Not CreateDirectory(sPath, True) Then Return
            If Not sPath.EndsWith(Path.DirectorySeparatorChar) Then sPath &= Path.DirectorySeparatorChar
            Session.ExamCollectionFolder = sPath
            SelectedCollectionPath = sPath
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            StartCollect()
        End If
    End Sub

    ''' <summary>
    ''' Shares the folder to the session and asks every listed student's player to save its file
    ''' there under the student's name, in the recording format of the preferences.
    ''' </summary>
    Private Sub StartCollect()
        Dim sPath As String = txtCollectPath.Text.Trim
        If sPath.Length = 0 OrElse Not CreateDirectory(sPath, True) Then Return
        SelectedCollectionPath = sPath
        If m_oStudents.Count = 0 Then
            lblStatus.Text = LOCAL.Text("FILECOL_STATUS_NOSTUDENTS", "No students to collect from")
            Return
        End If

        Dim sShare As String = MySTM.ShareCollectionFolder(sPath, Session)
        APPLOG.WriteLine("<- Collect files             Type: " & CollectType.ToString & "  Folder: " & sPath & "  Share: " & sShare)
        MySTM.NumberOfCollectingStudents = m_oStudents.Count
        m_bCollecting = True
        btnCollect.Enabled = False
        txtCollectPath.ReadOnly = True
        btnBrowse.Enabled = False
        lblStatus.Text = LOCAL.Text("FILECOL_STATUS_COLLECTING", "Collecting files...")

        For Each oStud As clsUser In m_oStudents
            oStud.FileTransferredText = ""
            oStud.SetSTMProperty(clsSTMController.PN_PLAYER_COL_STATUS, CInt(UserCollectStatus.Waiting), False, True)
            oStud.SetSTMProperty(clsSTMController.PN_PLAYER_COL_SAVETYPE, CInt(APPMODEL.FileCollectType), False, True)
            oStud.SetSTMProperty(clsSTMController.PN_PLAYER_COL_SEPARATE_STEREO, APPMODEL.FileCollectSeparateAsStereo, False, True)
            oStud.SetSTMProperty(clsSTMController.PN_PLAYER_COL_FILEINFO, sShare & "\" & ReplaceIllegalCharacters(oStud.Name, "$"), False, True)
            oStud.SetSTMProperty(clsSTMController.PN_PLAYER_COL_COMMAND, CInt(UserCollectCommand.Collect), False, True)
            StudentFileSavingStatusChanged(oStud)
        Next
    End Sub

    ''' <summary>
    ''' Shows the student's collect status as its player reports it. Once every student is done,
    ''' an automatic collection closes the dialog.
    ''' </summary>
    Friend Sub StudentFileSavingStatusChanged(ByVal oStud As clsUser)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of clsUser)(AddressOf StudentFileSavingStatusChanged), oStud)
            Return
        End If
        Dim li As ListViewItem = lstStudents.Items(oStud.ID.ToString)
        If li Is Nothing Then Return
        li.SubItems(1).Text = StatusText(GetStatus(oStud)) & " " & oStud.FileTransferredText

        If m_bCollecting AndAlso CollectingEnded() Then
            m_bCollecting = False
            lblStatus.Text = LOCAL.Text("FILECOL_STATUS_ENDED", "Collecting files ended")
            APPLOG.WriteLine("Collect files ended          Folder: " & SelectedCollectionPath)
            If AutoCollect Then
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

    Private Shared Function GetStatus(ByVal oStud As clsUser) As UserCollectStatus
        Return CType(CInt(Val(oStud.GetSTMProperty(clsSTMController.PN_PLAYER_COL_STATUS))), UserCollectStatus)
    End Function

    Private Function CollectingEnded() As Boolean
        For Each oStud As clsUser In m_oStudents
            Select Case GetStatus(oStud)
                Case UserCollectStatus.Collected, UserCollectStatus.NothingToCollect, UserCollectStatus.Exception
                Case Else
                    Return False
            End Select
        Next
        Return True
    End Function

    Private Shared Function StatusText(ByVal iStatus As UserCollectStatus) As String
        Select Case iStatus
            Case UserCollectStatus.Waiting
                Return LOCAL.Text("FILECOL_STATE_WAITING", "Waiting")
            Case UserCollectStatus.Saving
                Return LOCAL.Text("FILECOL_STATE_SAVING", "Saving")
            Case UserCollectStatus.Copying
                Return LOCAL.Text("FILECOL_STATE_COPYING", "Copying")
            Case UserCollectStatus.Collected
                Return LOCAL.Text("FILECOL_STATE_COLLECTED", "Collected")
            Case UserCollectStatus.NothingToCollect
                Return LOCAL.Text("FILECOL_STATE_NOTHING", "Nothing to collect")
            Case UserCollectStatus.Exception
                Return LOCAL.Text("FILECOL_STATE_FAILED", "Failed")
            Case Else
                Return ""
        End Select
    End Function

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.DialogResult = If(CollectType = FileCollectType.ExamFile, DialogResult.Cancel, DialogResult.OK)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closing during a collection cancels it on the students not yet done.
    ''' </summary>
    Private Sub frmFileCollect_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        If m_bCollecting Then
            For Each oStud As clsUser In m_oStudents
                If GetStatus(oStud) <> UserCollectStatus.Collected Then
                    oStud.SetSTMProperty(clsSTMController.PN_PLAYER_COL_COMMAND, CInt(UserCollectCommand.CancelCollect), False, True)
                End If
            Next
            m_bCollecting = False
        End If
        If SelectedCollectionPath.Length = 0 Then SelectedCollectionPath = txtCollectPath.Text.Trim
        If APPMODEL.FileCollectForm Is Me Then APPMODEL.FileCollectForm = Nothing
    End Sub

End Class
