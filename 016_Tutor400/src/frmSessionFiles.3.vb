#Region " Imports "

Imports System.IO
Imports System.ComponentModel
Imports System.Threading
Imports Pridelio.Tutor.ComCtrlsExtraControls
Imports Pridelio.Tutor.ComCtrlsTutorOnly.clsSessionFileListView
Imports Tutor400.frmSessionFiles
Imports Pridelio.Base.Diagnostics.Data
Imports Pridelio.Base.Security

#End Region

Partial Public Class frmSessionFiles
  Inherits System.Windows.Forms.Form

#Region " Class level variables "

  ' private class level variables
  Private dc As Integer

#End Region

#Region " File watcher functions "

  Private Sub RemoveFileWatcher(sID As String)
    Try
      If m_colFileWatchers.ContainsKey(sID) Then
        Dim watcher As New FileSystemWatcher()
        watcher = CType(m_colFileWatchers.Item(sID), FileSystemWatcher)
        If APPMODEL.ExtremeLogging Then
          APPLOG.WriteLine("Removing file watcher        ID: " & sID)
        End If
        ' Handlers are detached before Dispose so that no later event reaches this form. The entry
        ' stays in m_colFileWatchers until RemoveAllFileWatchers clears it.
        RemoveHandler watcher.Created, AddressOf FileWatcherEventHandler
        RemoveHandler watcher.Changed, AddressOf FileWatcherEventHandler
        RemoveHandler watcher.Deleted, AddressOf FileWatcherEventHandler
        RemoveHandler watcher.Renamed, AddressOf FileWatcherRenameEventHandler
        RemoveHandler watcher.Error, AddressOf FileWatcherErrorEventHandler

        watcher.Dispose()
      End If
    Catch ex As Exception
      APPMODEL.OwnExceptionHandling = True
      LogException(ex)
    End Try
  End Sub

  Private Sub RemoveAllFileWatchers()
    ' release all event handlers from the file watchers and dispose them
    RemoveFileWatcher(MYWORKSTATION.ID.ToString)
    Dim s As clsSession
    For Each s In Model.Sessions.Values
      RemoveFileWatcher(s.ID.ToString)
    Next
    m_colFileWatchers.Clear()
    APPLOG.WriteLine("Session-files file watchers removed")
  End Sub

  Private Sub FileWatcherEventHandler(sender As Object, e As FileSystemEventArgs)

    If APPMODEL.ApplicationShuttingDown Then Return
    If m_bClosing Then Return

    If Me.InvokeRequired Then
      Dim d As New FileWatcherEventHandler_Delegate(AddressOf FileWatcherEventHandler)
      Dim args() As Object = {sender, e}
      Me.BeginInvoke(d, args)
    Else

      ' Checked again because the form may have started closing between BeginInvoke and this call
      ' running on the UI thread.
      If m_bClosing Then Return

      Select Case e.ChangeType

        Case WatcherChangeTypes.Changed, WatcherChangeTypes.Created
          ' Watcher return two events, created and changed when file is copied
          ' We must "group" these two events, so if some upper logic is copying files on the same time we must not return one but two
          ' to diplay the copying "waiting/wait a moment.." dialog until all events are returned
          If m_colCopyingFiles.Count = 0 Then
            VerifyFileWatcherAndUpdateList(sender)
          End If

        Case WatcherChangeTypes.Deleted
          If VerifyFileWatcherAndUpdateList(sender) Then
            WriteStatus(LOCAL.Text("SESFILES_DELETING_DONE", "Deleting files done"), False)
          End If

      End Select

    End If

  End Sub

  Private Sub FileWatcherRenameEventHandler(sender As Object, e As RenamedEventArgs)

    If APPMODEL.ApplicationShuttingDown Then Return
    If m_bClosing Then Return

    If Me.InvokeRequired Then
      Dim d As New FileWatcherRenameEventHandler_Delegate(AddressOf FileWatcherRenameEventHandler)
      Dim args() As Object = {sender, e}
      Me.BeginInvoke(d, args)
    Else

      If m_bClosing Then Return

      If VerifyFileWatcherAndUpdateList(sender) Then
        If e.ChangeType = WatcherChangeTypes.Renamed Then
          APPLOG.WriteLine("-> File renamed              " & e.OldFullPath & " -> " & e.FullPath)
          WriteStatus(LOCAL.Text("SESFILES_RENAMED", "File renamed"), False)
        End If
      End If

    End If

  End Sub

  Private Sub FileWatcherErrorEventHandler(sender As Object, e As ErrorEventArgs)

    If APPMODEL.ApplicationShuttingDown Then Return
    If m_bClosing Then Return

    If Me.InvokeRequired Then
      Dim d As New FileWatcherErrorEventHandler_Delegate(AddressOf FileWatcherErrorEventHandler)
      Dim args() As Object = {sender, e}
      Me.BeginInvoke(d, args)
    Else

      If m_bClosing Then Return

      If VerifyFileWatcherAndUpdateList(sender) Then
        ' The watcher raises Error, for example, when its internal buffer overflows and events are
        ' lost. That is why both lists are rebuilt here instead of trusting incremental updates.
        Dim ex As Exception = e.GetException
        APPLOG.WriteLine("-> FileWatcherErrorEvent     Exception: " & ex.Message)
        WriteStatus(ex.Message, True)
        RefreshLists()
      End If

    End If

  End Sub

  Private Function VerifyFileWatcherAndUpdateList(sender As Object) As Boolean
    Try
      ' Events from a watcher no longer in m_colFileWatchers are dropped. This can happen to calls
      ' already queued by BeginInvoke before the watcher was removed.
      If m_colFileWatchers.ContainsValue(sender) Then
        Dim watcher As FileSystemWatcher = CType(sender, FileSystemWatcher)
        For i As Integer = 0 To m_colDefaultFolders.Count - 1
          Dim sPath As String = CType(m_colDefaultFolders.GetByIndex(i), String)
          ' Folder paths get a trailing separator before the exact, case-sensitive compare, so
          ' watcher paths must be stored with one. For example, "C:\S1" becomes "C:\S1\".
          If Not sPath.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
            sPath += System.IO.Path.DirectorySeparatorChar
          End If
          If sPath.Equals(watcher.Path) Then
            UpdateFilelist(CType(m_colDefaultFolders.GetKey(i), String))
            Return True
          End If
        Next
      End If
      ' Also returns False if an exception is caught, because the function then returns the
      ' default value.
      Return False
    Catch ex As Exception
      APPMODEL.OwnExceptionHandling = True
      LogException(ex)
    End Try
  End Function

#End Region

#Region " File copy logic "

  ''' <summary>
  ''' Returns True when at least one accepted user exists. An ID that is not a session key counts
  ''' users across all sessions.
  ''' </summary>
  Private Function VerifyStudentExistence(sTargetID As String) As Boolean

    Dim bNoStudents As Boolean
    Dim sTarget As String

    If APPMODEL.Sessions.ContainsKey(sTargetID) Then
      Dim s As clsSession = APPMODEL.Sessions.Item(sTargetID)
      bNoStudents = (s.Controller.GetAcceptedUsersCount() = 0)
      sTarget = LOCAL.Text("SESFILES_TTIP_SESSION", "Session") & " " & s.Label
    Else
      bNoStudents = (APPMODEL.Controller.GetAcceptedUsers.Count = 0)
      sTarget = LOCAL.Text("SESFILES_TTIP_ALLSESSIONS", "All sessions")
    End If

    If bNoStudents Then
      MessageBox.Show(LOCAL.Text("SESFILES_DLG_NOSTUDS", "There is not any students to launch files to.") & vbCrLf & sTarget,
                      BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1,
                      LOCAL.MessageBoxOption)
      WriteStatus(LOCAL.Text("SESFILES_DLG_NOSTUDS", "There is not any students to launch files to."), False)
    End If

    Return Not bNoStudents

  End Function

  Private Function CopyFile(ByVal fi As FileInfo, sTargetPath As String, ByVal sTargetListviewID As String, ByRef Cancel As Boolean) As Boolean
    Try
      WriteStatus(LOCAL.Text("SESFILES_COPYING", "Copying file"), False, False)

      ' The target is built as folder, separator, name. For example, "C:\S1" and "a.doc" give
      ' "C:\S1\a.doc".
      If File.Exists(sTargetPath & System.IO.Path.DirectorySeparatorChar & fi.Name) Then

        Dim fiExist As New FileInfo(sTargetPath & System.IO.Path.DirectorySeparatorChar & fi.Name)

        ' check readonly file attribute
        Dim dr As DialogResult
        If (File.GetAttributes(fiExist.FullName) And FileAttributes.ReadOnly) =
            FileAttributes.ReadOnly Then
          dr = MessageBox.Show(LOCAL.Text("SESFILES_DLG_FILE_EXISTS_AND_RO", "File already exists and it is read-only. Overwrite?") & vbCrLf & vbCrLf &
                               LOCAL.Text("SESFILES_DLG_FILE", "File: ") & "  " & fiExist.FullName, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1,
                               LOCAL.MessageBoxOption)
          If dr = DialogResult.Yes Then
            ' File.Delete refuses read-only files, so the attribute is cleared first. The existing
            ' target is removed now, before the copy has even been queued.
            File.SetAttributes(fiExist.FullName, FileAttributes.Normal)
            File.Delete(fiExist.FullName)
          End If
        Else
          dr = MessageBox.Show(LOCAL.Text("SESFILES_DLG_FILEEXISTS", "File already exists. Overwrite?") & vbCrLf & vbCrLf &
                               LOCAL.Text("SESFILES_DLG_FILE", "File: ") & "  " & sTargetPath & System.IO.Path.DirectorySeparatorChar & fi.Name, BRAND.THISAPPLICATION_NAME,
                               MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1,
                               LOCAL.MessageBoxOption)
        End If

        If dr = DialogResult.Yes Then
          FillFileCopyInfoAndStartCopying(fi, sTargetPath & System.IO.Path.DirectorySeparatorChar & fi.Name, True, sTargetListviewID)
        End If
        If dr = DialogResult.No Then
          WriteStatus(LOCAL.Text("SESFILES_FILECOPY_DISCARDED", "Copying file discarded"), False)
        End If
        If dr = DialogResult.Cancel Then
          ' Cancel is set so the caller can tell a user cancel apart from a failure. Both return
          ' False and stop the batch. Answering No returns True, so the next file is still
          ' offered.
          Cancel = True
          Return False
        End If
      Else
        FillFileCopyInfoAndStartCopying(fi, sTargetPath & System.IO.Path.DirectorySeparatorChar & fi.Name, True, sTargetListviewID)
      End If
      ' True means the file was queued or skipped, not that it was copied. The copy itself runs
      ' later on the copy thread.
      Return True
    Catch ex As Exception
      APPMODEL.OwnExceptionHandling = True
      LogException(ex)
      MessageBox.Show(LOCAL.Text("SESFILES_COPYING_FAILED", "Copying file failed") & vbCrLf & vbCrLf & ex.Message, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1,
                      LOCAL.MessageBoxOption)
    End Try
    Return False
  End Function

  Private Function CopySelectedFiles(ByVal lSource As ListView, ByVal sTargetPath As String, ByVal sTargetListviewID As String) As Boolean
    Dim bOK As Boolean
    Dim bCanceled As Boolean

    Dim lstSelectedCount As Integer
    files = New Generic.List(Of IO.FileInfo)

    For Each lvi As ListViewItem In lSource.Items
      If lvi.Selected Then
        ' m_oFile must be assigned, since its runtime type is what identifies file items. Folder
        ' items are skipped and not counted.
        If lvi.Tag.GetType Is m_oFile.GetType Then
          lstSelectedCount += 1
          Dim fileInfo As IO.FileInfo = CType(lvi.Tag, IO.FileInfo)
          ' For the "ONLINE" target, files are only collected into the files list, which is
          ' recreated on each call. Nothing is copied here.
          If sTargetListviewID = "ONLINE" Then
            files.Add(fileInfo)
            bOK = True
            Continue For
          End If
          bOK = CopyFile(fileInfo, sTargetPath, sTargetListviewID, bCanceled)
          If Not bOK Then
            Exit For
          End If
        End If
      End If
    Next

    If lstSelectedCount = 0 Then
      WriteStatus(LOCAL.Text("SESFILES_NO_FILES", "No files selected!"), False)
      Return False
    End If

    If Not bOK Then
      If bCanceled Then
        WriteStatus(LOCAL.Text("SESFILES_COPYING_CANCELED", "Copying file canceled"), False)
      Else
        WriteStatus(LOCAL.Text("SESFILES_COPYING_FAILED", "Copying file failed"), True)
      End If
    End If

    ' Returns True whenever at least one file was selected, even after a cancel or a failure.
    Return True
  End Function

  Private Sub FillFileCopyInfoAndStartCopying(ByVal fiSource As System.IO.FileInfo,
                                              ByVal sTarget As String,
                                              ByVal bOverWrite As Boolean,
                                              ByVal sTargetListviewID As String)
    Try
      ' Fill copy information into a class 
      m_oFileCopyInfo = New clsFileCopyInfo
      With m_oFileCopyInfo
        .CopyFrom = fiSource.FullName
        .CopyTo = sTarget
        .OverWrite = bOverWrite
        .FileInfo = fiSource
        .ListViewID = sTargetListviewID
      End With

      ' Add file-to-copy information into a list (a queue) 
      AddFileToCopyList(m_colCopyFiles, m_oFileCopyInfo)

      ' Create a thread to do the actual copy operation 
      ' if the thread doesn't exist or has already ended.
      If threadCopyFile Is Nothing Then
        threadCopyFile = New Thread(AddressOf StartCopying)
        threadCopyFile.Name = "Tutor_GUI_sessionfiles_copy_thread" ' for debugging purposes
        threadCopyFile.Priority = ThreadPriority.AboveNormal
      End If
      ' A Thread can be started only once. A new one is built only when the current one has
      ' ended, so a single thread keeps polling the queue until m_bClosing, and the lock in
      ' GetNextFileToCopy hands each item to it.
      If Not threadCopyFile.IsAlive AndAlso (threadCopyFile.ThreadState And System.Threading.ThreadState.Unstarted) = 0 Then
        threadCopyFile = New Thread(AddressOf StartCopying)
        threadCopyFile.Name = "Tutor_GUI_sessionfiles_copy_thread" ' for debugging purposes
        threadCopyFile.Priority = ThreadPriority.AboveNormal
      End If

      If Not threadCopyFile.IsAlive Then threadCopyFile.Start()
    Catch ex As Exception
      APPMODEL.OwnExceptionHandling = True
      LogException(ex)
      MessageBox.Show(LOCAL.Text("SESFILES_COPYING_FAILED", "Copying file failed") & vbCrLf & vbCrLf & ex.Message, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1,
                      LOCAL.MessageBoxOption)
      WriteStatus(LOCAL.Text("SESFILES_COPYING_FAILED", "Copying file failed"), True, True)
    End Try
  End Sub

  Private Sub StartCopying()
    Try
      ' Get a file to copy (may be first in list or someone else) 
      ' If bool m_bClosing set to true while waiting 
      ' return so thread dies.

      Dim oCopyFileInfo As clsFileCopyInfo

      ' Any exception in the loop ends this thread. Items still queued wait until the next
      ' FillFileCopyInfoAndStartCopying call starts a new thread.
      Do While Not m_bClosing
        oCopyFileInfo = GetNextFileToCopy()

        If oCopyFileInfo Is Nothing Then ' queue is empty

          ' if the application is shutting down and there is no file in the copy queue, we can leave this loop
          If APPMODEL.ApplicationShuttingDown Then
            ' The thread ends only after the queue is drained during shutdown. Setting m_bClosing
            ' here also makes the watcher handlers stop.
            m_bClosing = True
          End If

          If Not m_bClosing Then Thread.Sleep(200)
          Continue Do

        End If

        ' Show this file as first if the ListView with the copying file list, remove it from the copy list
        ShowWaitInfo(True, LOCAL.Text("SESFILES_COPYWAIT", "Copying, please wait... ") & vbCrLf & vbCrLf &
                              oCopyFileInfo.FileInfo.Name)

        ' The file enters the copying list before File.Copy, so the watcher events raised by this
        ' copy are suppressed. The list is keyed by target path, so copying the same target twice
        ' leaves only one entry.
        AddFileToCopyList(m_colCopyingFiles, oCopyFileInfo)

        ' Copy file here 
        ' A file system watcher will take care of filling  
        ' either list when file is created in target folder 
        APPLOG.WriteLine("Copying file                 " & oCopyFileInfo.CopyFrom & " -> " & oCopyFileInfo.CopyTo)
        ' Every call path shown passes OverWrite as True, which the overwrite-confirmed case
        ' relies on.
        Try
          File.Copy(oCopyFileInfo.CopyFrom, oCopyFileInfo.CopyTo, oCopyFileInfo.OverWrite)
        Catch
          RemoveFileFromCopyingList(oCopyFileInfo)
          Throw
        End Try

        ' filewatcher will update the list though..., and not synchronously
        ' so we have backup here

        ' we MUST update lists here also, because filewatcher sometimes just leave copyed file to other list
        UpdateFilelist(oCopyFileInfo.ListViewID)

        RemoveFileFromCopyingList(oCopyFileInfo)

        WriteStatus(LOCAL.Text("SESFILES_COPYING_DONE", "Copying file done"), False)
      Loop

    Catch ex As Exception
      APPMODEL.OwnExceptionHandling = True
      LogException(ex)
      ' refresh lists
      If threadCopyFile IsNot Nothing Then
        If threadCopyFile.ThreadState = System.Threading.ThreadState.AbortRequested Then
          WriteStatus(LOCAL.Text("SESFILES_COPYING_CANCELED", "Copying file canceled"), False)
        End If
        If threadCopyFile.ThreadState = System.Threading.ThreadState.Running Then
          WriteStatus(LOCAL.Text("SESFILES_COPYING_FAILED", "Copying file failed"), True)
          MessageBox.Show(LOCAL.Text("SESFILES_COPYING_FAILED", "Copying file failed") & vbCrLf & vbCrLf & ex.Message, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1,
                          LOCAL.MessageBoxOption)
          ShowWaitInfo(False, "")
          If threadCopyFile IsNot Thread.CurrentThread Then threadCopyFile.Abort()
        End If
        threadCopyFile = Nothing
      End If
      RefreshLists()
      ShowWaitInfo(False, "")
    End Try
  End Sub

  Private Function GetNextFileToCopy() As clsFileCopyInfo
    Dim bLocked As Boolean, bFileFound As Boolean
    Dim oCopyFileInfo As New clsFileCopyInfo
    Try
      ' A lock not taken within 20 ms is reported as an empty queue. StartCopying then sleeps 200
      ' ms and tries again.
      If Threading.Monitor.TryEnter(m_colCopyFiles, 20) Then
        bLocked = True
        ' At this point, we have a lock on the object 
        ' Get the first file to copy 
        If m_colCopyFiles.Count > 0 Then
          ' Keys are counter strings, so the queue is ordered as text, not by number: once "10" is
          ' queued, it sorts ahead of "9" and is taken first.
          oCopyFileInfo = CType(m_colCopyFiles.GetByIndex(0), clsFileCopyInfo)
          m_colCopyFiles.RemoveAt(0)
          ' Remeber to set this bit when everything went ok 
          bFileFound = True
        End If
      End If
    Catch ex As Exception
      APPMODEL.OwnExceptionHandling = True
      LogException(ex)
    Finally
      If bLocked Then Threading.Monitor.Exit(m_colCopyFiles)
    End Try
    If bFileFound Then
      Return oCopyFileInfo
    Else
      Return Nothing
    End If
  End Function

  Private Function AddFileToCopyList(ByVal oList As SortedList,
                                     ByVal oCopyFile As clsFileCopyInfo) As Boolean
    Dim bLocked, bOK As Boolean
    Try
      ' Returns False without adding anything when the lock is not free within 20 ms.
      If Threading.Monitor.TryEnter(oList, 20) Then
        bLocked = True
        ' At this point, we have a lock on the object 

        If oList Is m_colCopyFiles Then
          ' The counter gives every queued copy its own key, so the same file queued twice stays
          ' as two items. dc is only changed while holding the m_colCopyFiles lock.
          dc += 1 ' we have to add same files somewhere, so adding files to the copy list(queue) as separate items
          oList.Add(dc.ToString(), oCopyFile)
        ElseIf Not oList.ContainsKey(oCopyFile.CopyTo) Then
          oList.Add(oCopyFile.CopyTo, oCopyFile)
        End If
        ' Remeber to set this bit when everything went ok 
        bOK = True
      End If
    Catch ex As Exception
      APPMODEL.OwnExceptionHandling = True
      LogException(ex)
    Finally
      If bLocked Then System.Threading.Monitor.Exit(oList)
    End Try

    Return bOK
  End Function

  Private Function RemoveFileFromCopyingList(ByVal oCopyedFile As clsFileCopyInfo) As Boolean
    Dim bLocked, bOK As Boolean
    Try
      If Threading.Monitor.TryEnter(m_colCopyingFiles, 200) Then
        bLocked = True

        ' At this point, we have a lock on the object 

        If m_colCopyingFiles.ContainsKey(oCopyedFile.CopyTo) Then
          m_colCopyingFiles.RemoveAt(m_colCopyingFiles.IndexOfKey(oCopyedFile.CopyTo))
          APPLOG.WriteLine("Copying file done            " & oCopyedFile.CopyTo)
          ' update wait form
          If m_colCopyingFiles.Count = 0 Then
            ' The wait info closes only when the last in-flight copy finishes.
            ShowWaitInfo(False, "")
          End If
          bOK = True
        End If
      End If
    Catch ex As Exception
      APPMODEL.OwnExceptionHandling = True
      LogException(ex)
    Finally
      If bLocked Then Threading.Monitor.Exit(m_colCopyingFiles)
    End Try
    ' Runs whether or not the entry was found.
    SetFocusToSelectedFileList()

    Return bOK
  End Function

#End Region

#Region " File delete logic "

  Private Function DeleteSelectedFiles(ByVal lSource As ListView) As Boolean
    Dim bDeleted As Boolean
    Dim lvi As ListViewItem
    Dim strTargetName As String

    If lSource.SelectedItems.Count = 0 Then
      WriteStatus(LOCAL.Text("SESFILES_NO_FILES", "No files selected!"), False)

      If m_sSelectedSesFilelistID = "ONLINE" Then
        System.Windows.Forms.MessageBox.Show(LOCAL.Text("TUTOR_ANYWHERE_SELECT_LESSON_FIRST", "You have to select a class before deleting a lesson"),
                                            LOCAL.Text("TUTOR_ANYWHERE_DELETE_LESSON_FROM", "Delete lesson from") & " Pridelio Anywhere", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End If
      Return False
    Else
      strTargetName = LOCAL.Text("SESFILES_TTIP_TARGET", "Target:") & " "
      If lSource Is Me.lstTutorFiles Then
        Dim strMsg As String = LOCAL.Text("SESFILES_DLG_REMOVE_Q", "Remove selected files and folders?") & vbCrLf & vbCrLf
        strMsg &= strTargetName & LOCAL.Text("SESFILES_TTIP_TUTORFILES", "Tutor files")
        If Not ConfirmFileDelete(strMsg) Then
          Return False
        End If

        For Each lvi In Me.lstTutorFiles.Items
          If lvi.Selected Then
            Dim bIsFile As Boolean = lvi.Tag.GetType Is m_oFile.GetType
            Dim bIsFolder As Boolean = lvi.Tag.GetType Is m_oDir.GetType
            If bIsFile Then
              Dim fi As System.IO.FileInfo = CType(lvi.Tag, System.IO.FileInfo)
              ' A non-empty fifth column marks a file launched to sessions. Such a file stops the
              ' whole batch, so items must have at least five subitems.
              If lvi.SubItems(4).Text.Length = 0 Then
                bDeleted = DeleteFile(fi)
                ' if any of files could not be deleted, do not continue
                If Not bDeleted Then
                  Exit For
                End If
              Else
                MessageBox.Show(LOCAL.Text("SESFILES_CLOSING_DENIED", "File is currently launched to sessions and cannot be removed before it is closed down!") & vbCrLf & vbCrLf &
                  LOCAL.Text("SESFILES_DLG_FILE", "File: ") & "  " & fi.Name,
                  BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                bDeleted = False
                Exit For
              End If
            End If
            If bIsFolder Then
              Dim di As System.IO.DirectoryInfo = CType(lvi.Tag, System.IO.DirectoryInfo)
              ' There is no point of trying to delete a folder user do not have remove rights
              ' Otherwise the user is prompted for deleting a file which he will not delete anyway
              If Not DeleteDirectory(di) Then
                Return False
              End If
              bDeleted = True
            End If
          End If
        Next lvi
      Else
        ' m_sSelectedSesFilelistID must be a key in APPMODEL.Sessions here.
        Dim strSessionLabel As String = APPMODEL.Sessions.Item(m_sSelectedSesFilelistID).Label
        Dim strMsg As String = LOCAL.Text("SESFILES_DLG_REMOVEFILES_Q", "Remove selected files?") & vbCrLf & vbCrLf
        strMsg &= strTargetName & LOCAL.Text("SESFILES_TTIP_SESFILES", "Session files") & " " & strSessionLabel
        If Not ConfirmFileDelete(strMsg) Then
          Return False
        End If

        For Each lvi In lSource.Items
          If lvi.Selected Then
            ' Every selected item in a session list must carry a FileInfo tag, or the cast throws.
            Dim fi As System.IO.FileInfo = CType(lvi.Tag, System.IO.FileInfo)
            bDeleted = DeleteFile(fi)
            ' if any of files could not be deleted, do not continue
            If Not bDeleted Then
              Exit For
            End If
          End If
        Next lvi
      End If

      ' After a file is created or dropped into a selected file/folder list FileWatcherEventHandler() will update lists
      ' It would be unnecessary to update here too. Otherwise it will drop out from the list when you close the 
      ' cancelation diaog boxes opened by FileWatcherEventHandler() (0006113)

      If bDeleted Then
        WriteStatus(LOCAL.Text("SESFILES_DELETING_DONE", "Deleting files done"), False)
      Else
        WriteStatus(LOCAL.Text("SESFILES_DELETING_FAILED", "Deleting files failed"), True)
      End If

      ' Returns True whenever the user confirmed, even if a deletion failed. bDeleted only
      ' reflects the last item processed.
      Return True
    End If
  End Function

#Region " Delete file functions "

  Private Function DeleteFile(fi As FileInfo) As Boolean
    Dim sFilename As String = fi.FullName
    APPLOG.WriteLine("Deleting file                " & sFilename)
    Try
      WriteStatus(LOCAL.Text("SESFILES_DELETING", "Deleting file"), False, False)
      ' A file that is already gone counts as deleted.
      If fi.Exists = False Then
        Return True
      End If

      ' check readonly file attribute
      If (File.GetAttributes(fi.FullName) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
        Dim dr As DialogResult
        dr = MessageBox.Show(LOCAL.Text("SESFILES_DLG_FILE_RO", "File is read-only.") & vbCrLf & vbCrLf &
                             LOCAL.Text("SESFILES_DLG_FILE", "File: ") & " " & fi.FullName & vbCrLf & vbCrLf &
                             LOCAL.Text("SESFILES_DLG_FILEDEL_Q", "Delete it anyway?"),
                          BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1,
                          LOCAL.MessageBoxOption)
        If dr = DialogResult.Yes Then
          ' The read-only attribute must be cleared or File.Delete throws.
          File.SetAttributes(fi.FullName, FileAttributes.Normal)
        Else
          ' No and Cancel both return False, which ends the calling loop.
          Return False
        End If
      End If

      File.Delete(fi.FullName)
      APPLOG.WriteLine("Deleting file done           " & sFilename)
      Return True
    Catch ex0 As FileNotFoundException
      ' already deleted 
      Return True
    Catch ex As Exception
      APPMODEL.OwnExceptionHandling = True
      LogException(ex)
      MessageBox.Show(LOCAL.Text("SESFILES_DELETING_FILE_FAILED", "Deleting file failed") & vbCrLf & vbCrLf & ex.Message, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation,
                      MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
      Return False
    End Try
  End Function


#End Region

#End Region

End Class
