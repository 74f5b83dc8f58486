' Lets the user drag a splitter label to share the vertical space between the session-files panel
' and the tutor-files panel, and handles two list context-menu commands. MouseDown records where
' the splitter was grabbed, hides the tutor controls, suspends the tutor list layout and hides the
' splitter. MouseMove shifts the splitter and panels, and MouseUp undoes each of those steps. The
' handout command reads the default folder and the file list for the selected session list from
' two collections keyed by the same ID.
Imports System.IO

Partial Public Class frmSessionFiles
  Inherits System.Windows.Forms.Form

#Region " Splittermoving routines"

  ''' <summary>
  ''' Stores the grab offset and sets m_bSplitterMoving, which MouseMove needs before it does
  ''' anything.
  ''' </summary>
  Private Sub lblSplitter_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblSplitter.MouseDown
    If e.Button = MouseButtons.Left Then
      m_bSplitterMoving = True
      m_iSplitterPosY = e.Y
      Me.HidePanelControls(Me.pnlTutorControls, True)
      lstTutorFiles.SuspendLayout()
      lblSplitter.Visible = False
    End If
  End Sub

  Private Sub lblSplitter_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblSplitter.MouseMove
    If e.Button = MouseButtons.Left And m_bSplitterMoving Then
      ' The label moves with the mouse, so e.Y is measured against the grab point; for example,
      ' grabbing at Y=3 and moving to Y=13 gives a diff of 10, which moves the splitter and grows
      ' the session panel by 10.
      Dim diff As Integer = e.Y - m_iSplitterPosY
      Dim newSes As Integer = pnlSesFiles.Height + diff
      Dim newTutorFilesHeight As Integer = pnlTutorFiles.Height - diff
      ' The session panel must stay at least 80 high and the tutor panel at least 40. A move that
      ' does not shrink a panel is still allowed, so a 70-high session panel can grow to 75 but
      ' cannot shrink to 65.
      If newSes >= 80 OrElse newSes >= pnlSesFiles.Height Then
        If newTutorFilesHeight >= 40 OrElse newTutorFilesHeight >= pnlTutorFiles.Height Then
          lblSplitter.Top = lblSplitter.Top + diff
          ' Only the session panel height is assigned here; ResizePanels is called after it with
          ' the new height.
          pnlSesFiles.Height = pnlSesFiles.Height + diff
          Me.ResizePanels()
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Reverses MouseDown in full, then brings the list and then the splitter to the front so the
  ''' splitter stays on top of the list.
  ''' </summary>
  Private Sub lblSplitter_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblSplitter.MouseUp
    If e.Button = MouseButtons.Left Then
      m_bSplitterMoving = False
      Me.HidePanelControls(Me.pnlTutorControls, False)
      lstTutorFiles.ResumeLayout()
      lstTutorFiles.BringToFront()
      lblSplitter.Visible = True
      lblSplitter.BringToFront()
    End If
  End Sub

#End Region

#Region " ListView misc methods"

  Private Sub mnuAddToHandouts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddToHandouts.Click
    Dim sSourceFolder As String = CStr(m_colDefaultFolders.Item(m_sSelectedSesFilelistID))
    ' Nothing is handed out unless VerifyHandoutPath accepts the list's default folder; on
    ' success, focus returns to the selected file list.
    If VerifyHandoutPath(sSourceFolder, True) Then
      Dim lstvFilelist As New ListView
      lstvFilelist = CType(m_colFileLists(m_sSelectedSesFilelistID), ListView)
      HandoutSelectedFiles(lstvFilelist)
      SetFocusToSelectedFileList()
    End If
  End Sub

  ''' <summary>
  ''' A checked All button targets the whole classroom, otherwise the selected session if it exists;
  ''' if neither holds, HomeWorkTarget is left unchanged.
  ''' </summary>
  Private Sub mnuShowHandouts_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuShowHandouts.Click
    If btnAll.ButtonState = CmdButton.CmdButton.ButtonStateType.Checked Then
      APPMODEL.HomeWorkTarget = MySTM.Classroom
    ElseIf APPMODEL.Sessions.ContainsKey(m_sSelectedSesID) Then
      APPMODEL.HomeWorkTarget = APPMODEL.Sessions.Item(m_sSelectedSesID)
    End If
  End Sub

#End Region

  ''' <summary>
  ''' List item carrying two extra flags: content library and playlist root.
  ''' </summary>
  Public Class ContentLibraryListViewItem
    Inherits ListViewItem
    Public IsContentLibrary As Boolean
    Public IsPlaylistRoot As Boolean
  End Class

  ''' <summary>
  ''' Delegate types whose signatures match the System.IO watcher event arguments and several form
  ''' methods, so those methods can be wrapped and invoked through a delegate.
  ''' </summary>
  Private Delegate Sub FileWatcherErrorEventHandler_Delegate(ByVal sender As Object, ByVal e As ErrorEventArgs)
  Private Delegate Sub FileWatcherEventHandler_Delegate(ByVal sender As Object, ByVal e As FileSystemEventArgs)
  Private Delegate Sub FileWatcherRenameEventHandler_Delegate(ByVal sender As Object, ByVal e As RenamedEventArgs)
  Private Delegate Sub SetFocusToSelectedFileList_Delegate()
  Private Delegate Sub ShowWaitInfo_Delegate(ByVal bShow As Boolean, ByVal sText As String)
  Private Delegate Sub UpdateFilelist_Delegate(ByVal sFilelistID As String, ByVal sSelectItem As String)
  Private Delegate Sub WriteStatus_Delegate(ByVal sText As String, ByVal bHilight As Boolean, ByVal bClearAutomaticly As Boolean)

End Class
