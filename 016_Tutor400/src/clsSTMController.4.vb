' Connects the STM file-operation events to the teacher's views. It sends files to a user's or a
' session's share, creates and removes the shares that collect files, and follows each transfer in
' both directions. Before a session send, an entry is stored in the session's FileLaunchCollection
' under the file's full Windows name. The start event then attaches update and end handlers, which
' run on the view thread and look that entry up by the transfer's Filename. They show progress in
' the shared wait message and, on completion, set player properties or launch the file. The entry
' is then removed, and the wait message closes once the collection is empty. The rest keeps
' activity groups in APPMODEL.Groups and passes session membership calls on to STM.
Imports System.IO
Imports System.Globalization
Imports System.Management
Imports System.Runtime.InteropServices
Imports CMC.FileUtility
Imports CMCCommon
Imports GUICommon
Imports GUIMsg
Imports ICSharpCode.SharpZipLib.Zip
Imports TTSSettings
Imports STM

Partial Public Class clsSTMController

    'Player

#Region "FileOp"

    ''' <summary>
    ''' Runs when an incoming transfer starts. It attaches the progress and end handlers and caps
    ''' the transfer's rate before letting it go on.
    ''' </summary>
    Private Sub m_iFileOp_eventFileStartReceive(ByVal a_Args As STM.Events.FileStartEventArgs) Handles m_iFileOp.eventFileStartReceive

        ' The total rate is split over twice the number of collecting students, using floating
        ' division and then CInt rounding. For example, a rate of 1000 with 3 students gives 1000
        ' / 6 = 166.67, which becomes 167.
        Dim iMaxRate As Integer = CInt(m_iMaxFileTransferRate / (NumberOfCollectingStudents * 2))
        AddHandler CType(a_Args.TransferArgs.Transfer, IFileTransferEvents).eventTransferUpdated, AddressOf FileReceiveStatusChanged
        AddHandler CType(a_Args.TransferArgs.Transfer, IFileTransferEvents).eventTransferEnded, AddressOf FileReceiveEnded
        CType(a_Args.TransferArgs.Transfer, IFileTransfer).MaxRate = iMaxRate
        ' Called last, so the handlers and the rate are already in place when the transfer goes
        ' on.
        CType(a_Args.TransferArgs.Transfer, IFileTransfer).Continue()

    End Sub

    ''' <summary>
    ''' Sends to a single student's STMUser. No FileLaunchCollection entry is made and no wait
    ''' message is shown, so the session progress handling below never finds this file. It returns
    ''' True whatever the send does.
    ''' </summary>
    Public Function SendFileToSessionShare(ByVal oStud As clsUser, ByVal oFLInfo As clsFileLaunchInfo) As Boolean

        APPLOG.WriteLine("<- Send file to user         ID: " & oStud.ID.ToString & _
                         "  File: " & oFLInfo.FileWinFullName & _
                         "  Share: " & oFLInfo.ShareName & _
                         "  PlayerFile: " & oFLInfo.PlayerFile.ToString.ToUpperInvariant)

        m_STM.FileOperations.Send(Classroom, oStud.STMUser, oFLInfo.FileWinFullName, oFLInfo.ShareName, 0, m_bagFile)
        Return True

    End Function

    ''' <summary>
    ''' Sends to one user's share. OwnerForm is filled in with APPVIEW when empty, but nothing else
    ''' in this method reads it.
    ''' </summary>
    Private Function SendFileToUserShare(ByVal oUser As clsUser, ByVal oFLInfo As clsFileLaunchInfo) As Boolean

        APPLOG.WriteLine("<- Send file to user share   ID: " & oUser.ID.ToString & _
                         "  File: " & oFLInfo.FileWinFullName & _
                         "  Share: " & oFLInfo.ShareName)

        If oFLInfo.OwnerForm Is Nothing Then oFLInfo.OwnerForm = APPVIEW
        m_STM.FileOperations.Send(Classroom, oUser.STMUser, oFLInfo.FileWinFullName, oFLInfo.ShareName, 0, m_bagFile)
        Return True

    End Function

    ''' <summary>
    ''' Only the first send of a given full file name is stored. A repeat send keeps the entry
    ''' already there, so the settings in the new oFLInfo are not the ones used when the transfer
    ''' completes.
    ''' </summary>
    Private Function SendFileToSessionShare(ByVal oSes As clsSession, ByVal oFLInfo As clsFileLaunchInfo) As Boolean

        If Not oSes.FileLaunchCollection.ContainsKey(oFLInfo.FileWinFullName) Then
            APPLOG.WriteLine("<- Send file to ses share    ID: " & oSes.ID.ToString & _
                             "  File: " & oFLInfo.FileWinFullName & _
                             "  Share: " & oFLInfo.ShareName & _
                             "  PlayerFile: " & oFLInfo.PlayerFile.ToString.ToUpperInvariant)
            ' The entry must exist before Send, because the status handlers find it by the
            ' transfer's Filename. If it is missing, they ignore the transfer.
            oSes.FileLaunchCollection.Add(oFLInfo.FileWinFullName, oFLInfo)
        End If
        If oFLInfo.OwnerForm Is Nothing Then oFLInfo.OwnerForm = APPVIEW
        ' This wait message stays open until Session_FileSendingStatusChanged removes the last
        ' entry of the session's collection.
        ShowWaitMessage(LOCAL.Text("SESFILES_COPYING_FILE", "Copying file, please wait..."), oFLInfo.OwnerForm, True)
        m_STM.FileOperations.Send(Classroom, oSes.STMSession, oFLInfo.FileWinFullName, oFLInfo.ShareName, 0, m_bagFile)
        Return True

    End Function

#End Region

    ''' <summary>
    ''' If the path is already UNC, the UNC path from IsUNCPath is returned and no share is made.
    ''' Otherwise the folder is shared to the session under SESSION_FILES_SHARE_COLLECT, and the
    ''' share name comes back with the STM share prefix.
    ''' </summary>
    Public Function ShareCollectionFolder(ByVal sFileFullName As String, ByVal oSes As clsSession) As String

        Dim sUNCpath As String = ""
        If clsAppController.IsUNCPath(sFileFullName, sUNCpath) Then
            Return sUNCpath
        Else
            Dim sName As String = SESSION_FILES_SHARE_COLLECT
            Dim iAccess As Integer = 23
            Dim sAccess As String = "Create + Write + Execute + Read"
            APPLOG.WriteLine("<- Share collection folder   STM-Share: " & sName & _
                             "  Path: " & sFileFullName & _
                             "  AccessRights: " & iAccess.ToString & " = " & sAccess)
            m_STM.FileOperations.Share(MySTM.Classroom, oSes.STMSession, sFileFullName, sName, iAccess)
            ' The share is created under the bare name, but callers receive the name with
            ' _SharePrefix in front.
            sName = STM.Names.File._SharePrefix & sName
            Return sName
        End If

    End Function

    ''' <summary>
    ''' The share is created on, or removed from, the teacher's own workstation user. oSTMDest is
    ''' not used. Removal needs only the share name, so sDirFullName is used just for logging in
    ''' that branch.
    ''' </summary>
    <CLSCompliant(False)>
    Public Sub ShareHomeworkCollectionFolder(ByVal bCreate As Boolean, ByVal sDirFullName As String, ByVal oSTMDest As Objects.IItem, ByVal sShareName As String)

        If bCreate Then
            Dim iAccess As Integer = 23
            Dim sAccess As String = "Create + Write + Execute + Read"
            APPLOG.WriteLine("<- Create homework share     Name: " & sShareName & _
                             "  Path: " & sDirFullName & _
                             "  AccessRights: " & iAccess.ToString & " = " & sAccess)
            m_STM.FileOperations.Share(MySTM.Classroom, MYWORKSTATION.STMUser, sDirFullName, sShareName, iAccess)
        Else
            APPLOG.WriteLine("<- Remove homework share     Name: " & sShareName & _
                             "  Path: " & sDirFullName)
            m_STM.FileOperations.RemoveShare(Classroom, MYWORKSTATION.STMUser, sShareName)
        End If

    End Sub

    ''' <summary>
    ''' Same create/remove switch as the homework share, applied to the share that collects log
    ''' files. oSTMDest is likewise unused.
    ''' </summary>
    <CLSCompliant(False)>
    Public Sub ShareLogfileCollectionFolder(ByVal bCreate As Boolean, ByVal sDirFullName As String, _
                                            ByVal oSTMDest As Objects.IItem, ByVal sShareName As String)

        If bCreate Then
            Dim iAccess As Integer = 23
            Dim sAccess As String = "Create + Write + Execute + Read"
            APPLOG.WriteLine("<- Create logfile share      Name: " & sShareName & _
                             "  Path: " & sDirFullName & _
                             "  AccessRights: " & iAccess.ToString & " = " & sAccess)
            m_STM.FileOperations.Share(MySTM.Classroom, MYWORKSTATION.STMUser, sDirFullName, sShareName, iAccess)
        Else
            APPLOG.WriteLine("<- Remove logfile share      Name: " & sShareName & _
                             "  Path: " & sDirFullName)
            m_STM.FileOperations.RemoveShare(Classroom, MYWORKSTATION.STMUser, sShareName)
        End If

    End Sub

    ''' <summary>
    ''' Updates every collection view that is open, each in its own block. The percentage formula
    ''' reduces to ProcessedBytes / Length × 100. For example, 250 of 1000 bytes gives 100 − (−0.75
    ''' × −100) = 25.
    ''' </summary>
    Private Sub FileReceiveStatusChanged(ByVal a_Args As TransferUpdatedEventArgs)

        If APPMODEL.FileCollectForm IsNot Nothing Then

            'File collection control
            Dim oStudSTM As Objects.IUser = a_Args.Transfer.Sender
            ' The sender is matched to a student by workstation id and domain in this classroom.
            ' When no student matches, this view is left unchanged.
            Dim oStud As clsUser = APPMODEL.Controller.GetStudentByWorkstationInfo(oStudSTM.WsId.ToString, oStudSTM.Domain, Classroom)
            If oStud IsNot Nothing AndAlso a_Args.Transfer.Length <> 0 Then   'avoid division by 0
                ' The text is written in brackets, as "(25%)". The homework view below uses the
                ' form without brackets.
                Dim iPercent As Integer = CInt(100 - (a_Args.Transfer.ProcessedBytes - a_Args.Transfer.Length) / CDbl(a_Args.Transfer.Length) * -100)
                oStud.FileTransferredText = "(" & iPercent.ToString & "%)"
                APPMODEL.FileCollectForm.StudentFileSavingStatusChanged(oStud)
            End If

        End If

        ' This block only sets the text and does not ask the settings view to refresh.
        If APPVIEW.fStudSettings IsNot Nothing Then

            'File collection control
            Dim oStudSTM As Objects.IUser = a_Args.Transfer.Sender
            Dim oStud As clsUser = APPMODEL.Controller.GetStudentByWorkstationInfo(oStudSTM.WsId.ToString, oStudSTM.Domain, Classroom)
            If oStud IsNot Nothing AndAlso a_Args.Transfer.Length <> 0 Then   'avoid division by 0
                Dim iPercent As Integer = CInt(100 - (a_Args.Transfer.ProcessedBytes - a_Args.Transfer.Length) / CDbl(a_Args.Transfer.Length) * -100)
                oStud.FileTransferredText = "(" & iPercent.ToString & "%)"
            End If

        End If

        If APPMODEL.Controller.HomeWorkView IsNot Nothing Then
            Dim oStudSTM As Objects.IUser = a_Args.Transfer.Sender
            Dim oStud As clsUser = APPMODEL.Controller.GetStudentByWorkstationInfo(oStudSTM.WsId.ToString, oStudSTM.Domain, Classroom)
            If oStud IsNot Nothing AndAlso a_Args.Transfer.Length <> 0 Then   'avoid division by 0
                Dim iPercent As Int32 = CInt(100 - (a_Args.Transfer.ProcessedBytes - a_Args.Transfer.Length) / CDbl(a_Args.Transfer.Length) * -100)
                oStud.FileTransferredText = iPercent.ToString & "%"
                APPMODEL.Controller.HomeWorkView.StudentCollectingStatusChanged(oStud)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The handler posts itself back through BeginInvoke when called off the view thread, so the
    ''' file work below runs on the view thread.
    ''' </summary>
    Private Sub FileReceiveEnded(ByVal a_Args As TransferEndedEventArgs)

        If APPVIEW.InvokeRequired Then
            Dim args() As Object = {a_Args}
            APPVIEW.BeginInvoke(New FileReceiveEnded_Delegate(AddressOf FileReceiveEnded), args)
        Else
            ' Files are renamed only while HomeWorkView is open. In any other case the received
            ' file keeps its name.
            If APPMODEL.Controller.HomeWorkView IsNot Nothing Then 'collecting needs to rename the files by adding the student info
                Dim oStudSTM As Objects.IUser = a_Args.Transfer.Sender
                Dim oStud As clsUser = APPMODEL.Controller.GetStudentByWorkstationInfo(oStudSTM.WsId.ToString, oStudSTM.Domain, Classroom)
                If oStud IsNot Nothing Then
                    Dim fi As New FileInfo(a_Args.Transfer.FullFilename)
                    If fi.Exists Then
                        ' Any error is logged and swallowed. A failed copy skips the Delete, so
                        ' the file stays under its received name.
                        Try
                            Dim sInfoName As String = ReplaceIllegalCharacters(oStud.UniqueName, "$")
                            ' This copy plus delete renames the file after the student. The
                            ' extension is kept once, so a.wav becomes "a (name).wav".
                            ' Overwrite is True, so collecting again from the same student
                            ' replaces the earlier copy.
                            fi.CopyTo(fi.DirectoryName & Path.DirectorySeparatorChar & _
                                      Path.GetFileNameWithoutExtension(fi.Name) & " (" & sInfoName & ")" & _
                                      fi.Extension, True)
                            fi.Delete()
                        Catch ex As Exception
                            APPMODEL.OwnExceptionHandling = True
                            LogException(ex)
                        End Try
                    End If
                End If
            End If
        End If

    End Sub

#Region "Sessions"

    ''' <summary>
    ''' Only sends to a session present in APPMODEL.Sessions, outside shutdown, get the full rate
    ''' and the progress handlers. Transfers without such a session get neither.
    ''' </summary>
    Private Sub FileTransferStarted(ByVal a_Args As STM.Events.FileStartEventArgs) Handles m_iFileOp.eventFileStartSend

        If Not APPMODEL.ApplicationShuttingDown AndAlso _
           a_Args.Session IsNot Nothing AndAlso _
           APPMODEL.Sessions.ContainsKey(a_Args.Session.SessionId.ToString) Then
            ' Outgoing session sends use the whole rate, unlike incoming ones, which split it per
            ' collecting student.
            CType(a_Args.TransferArgs.Transfer, IFileTransfer).MaxRate = m_iMaxFileTransferRate
            AddHandler CType(a_Args.TransferArgs.Transfer, IFileTransferEvents).eventTransferUpdated, AddressOf FileTransferStatusChanged
            AddHandler CType(a_Args.TransferArgs.Transfer, IFileTransferEvents).eventTransferEnded, AddressOf FileTransferEnded
            APPLOG.WriteLine("-> FileTransferStarted       File: " & CType(a_Args.TransferArgs.Transfer, IFileTransfer).Filename)
        End If

    End Sub

    ''' <summary>
    ''' Posts itself to the view thread when needed. It then forwards only updates whose destination
    ''' is a known session, passing Nothing for the end arguments.
    ''' </summary>
    Private Sub FileTransferStatusChanged(ByVal a_Args As TransferUpdatedEventArgs)

        If APPVIEW.InvokeRequired Then
            Dim args() As Object = {a_Args}
            APPVIEW.BeginInvoke(New FileTransferStatusChanged_Delegate(AddressOf FileTransferStatusChanged), args)
        Else
            If a_Args.Transfer.Destination IsNot Nothing AndAlso _
                TypeOf a_Args.Transfer.Destination Is Objects.ISession Then
                Dim iSession As Objects.ISession = a_Args.Transfer.Destination
                If APPMODEL.Sessions.ContainsKey(iSession.SessionId) Then
                    Dim oSes As clsSession = APPMODEL.Sessions(iSession.SessionId.ToString)
                    Session_FileSendingStatusChanged(oSes, a_Args, Nothing)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mirrors FileTransferStatusChanged. It forwards the end event with Nothing for the update
    ''' arguments.
    ''' </summary>
    Private Sub FileTransferEnded(ByVal a_Args As TransferEndedEventArgs)

        If APPVIEW.InvokeRequired Then
            Dim args() As Object = {a_Args}
            APPVIEW.BeginInvoke(New FileTransferEnded_Delegate(AddressOf FileTransferEnded), args)
        Else
            If a_Args.Transfer.Destination IsNot Nothing AndAlso _
               TypeOf a_Args.Transfer.Destination Is Objects.ISession Then
                Dim iSession As Objects.ISession = a_Args.Transfer.Destination
                If APPMODEL.Sessions.ContainsKey(iSession.SessionId) Then
                    Dim oSes As clsSession = APPMODEL.Sessions(iSession.SessionId)
                    Session_FileSendingStatusChanged(oSes, Nothing, a_Args)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs when the wait form is closed while files are sending. It aborts every transfer stored
    ''' in any session's FileLaunchCollection. Entries whose TransferObject is still Nothing,
    ''' because no Sending update has arrived yet, are not aborted.
    ''' </summary>
    Private Sub WaitFormClosedDuringFileSending( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.FormClosedEventArgs _
        )
        ' The handler is removed first, so one close triggers the abort pass only once.
        RemoveHandler OnWaitMessageClosed, AddressOf WaitFormClosedDuringFileSending
        For Each oSes As clsSession In APPMODEL.Sessions.Values
            For Each oFLInfo As clsFileLaunchInfo In oSes.FileLaunchCollection.Values
                If Not (oFLInfo.TransferObject Is Nothing) Then oFLInfo.TransferObject.Abort()
            Next
        Next
    End Sub

    ''' <summary>
    ''' Exactly one of the two argument objects is expected to be non-Nothing. The transfer's
    ''' Filename picks the entry. If no entry matches, nothing happens, including the logging.
    ''' </summary>
    Private Sub Session_FileSendingStatusChanged(ByVal oSes As clsSession, _
                                                 ByVal a_UpdateArgs As TransferUpdatedEventArgs, _
                                                 ByVal a_EndArgs As TransferEndedEventArgs)

        Dim bDone As Boolean
        Dim sKey As String = ""
        ' During shutdown all events are ignored, so the entries and the wait message are left as
        ' they are.
        If APPMODEL.ApplicationShuttingDown Then Return
        If a_UpdateArgs IsNot Nothing Then sKey = a_UpdateArgs.Transfer.Filename
        If a_EndArgs IsNot Nothing Then sKey = a_EndArgs.Transfer.Filename
        If oSes.FileLaunchCollection.ContainsKey(sKey) Then

            Dim oFileLaunch As New clsFileLaunchInfo
            oFileLaunch = oSes.FileLaunchCollection.Item(sKey)

            If a_UpdateArgs IsNot Nothing Then
                APPLOG.WriteLine("-> FileSendingStatusChanged  ID: " & oSes.ID.ToString & _
                                 "  Status: " & a_UpdateArgs.Transfer.Status.ToString & _
                                 "  File: " & oFileLaunch.FileWinFullName & _
                                 "  Share: " & oFileLaunch.ShareName & _
                                 "  PlayerFile: " & oFileLaunch.PlayerFile.ToString.ToUpperInvariant & _
                                 "  LaunchFileWhenCopied: " & oFileLaunch.LaunchFileWhenCopied.ToString.ToUpperInvariant _
                                 )
                ' Only Completed and Error set bDone and free the entry. Canceled, Sending and any
                ' other status leave it in the collection.
                Select Case a_UpdateArgs.Transfer.Status

                    Case FileTransferStatus.Canceled
                        'Do nothing

                    Case FileTransferStatus.Completed
                        APPLOG.WriteLine("-> File copied to ses share  ID: " & oSes.ID.ToString & _
                                         "  File: " & oFileLaunch.FileWinFullName & _
                                         "  Share: " & oFileLaunch.ShareName & _
                                         "  PlayerFile: " & oFileLaunch.PlayerFile.ToString.ToUpperInvariant & _
                                         "  LaunchFileWhenCopied: " & oFileLaunch.LaunchFileWhenCopied.ToString.ToUpperInvariant _
                                         )

                        If oFileLaunch.PlayerFile Then
                            APPLOG.WriteLine("<- PlayerOpen  session       ID: " & oSes.ID.ToString & _
                                             "  File: " & oFileLaunch.FileShareNameWithPrefix & _
                                             "  PostCommand: " & oFileLaunch.PlayerFilePostCommand.ToString)
                            ' bOK is not declared in this method. Its result is not checked here.
                            bOK = oSes.SetSTMProperty(PN_PLAYER_FILE_POSTCOMMAND, oFileLaunch.PlayerFilePostCommand, False, False)
                            ' And, unlike AndAlso, always evaluates the second SetSTMProperty, so
                            ' the file info is set even if the post command failed.
                            bOK = bOK And oSes.SetSTMProperty(PN_PLAYER_FILEINFO, oFileLaunch.FileShareNameWithPrefix, False, False)
                            oSes.Controller.ActivityView.FileCopiedToShare(oFileLaunch)
                        End If
                        ' Launching does not depend on the player block above, so a player file
                        ' that also has LaunchFileWhenCopied gets both.
                        If oFileLaunch.LaunchFileWhenCopied Then
                            APPLOG.WriteLine("<- LaunchFile to session     ID: " & oSes.ID.ToString & _
                                             "  File: " & oFileLaunch.FileShareNameWithPrefix & _
                                             "  DocState: " & oFileLaunch.DocState.ToString & _
                                             "  WinState: " & oFileLaunch.WinState.ToString & _
                                             "  PlayerFile: " & oFileLaunch.PlayerFile.ToString.ToUpperInvariant)
                            LaunchFile(a_UpdateArgs.Transfer.Destination, _
                                       oFileLaunch.FileShareNameWithPrefix, _
                                       oFileLaunch.DocState, _
                                       oFileLaunch.WinState, _
                                       oFileLaunch.PlayerFile, _
                                       oFileLaunch.Args, _
                                       oFileLaunch.InitiationView)
                        End If
                        bDone = True

                    Case FileTransferStatus.Sending
                        Dim iPercent As Integer
                        If a_UpdateArgs.Transfer.Length = 0 Then '2023-05-23 defensive code (to avoid div by 0)
                            iPercent = 100
                        Else
                            ' Same reduction as in FileReceiveStatusChanged. For example, 600 of
                            ' 800 bytes gives 100 − (−0.25 × −100) = 75.
                            iPercent = CInt(100 - (a_UpdateArgs.Transfer.ProcessedBytes - a_UpdateArgs.Transfer.Length) / CDbl(a_UpdateArgs.Transfer.Length) * -100)
                        End If
                        ' The first Sending update stores the transfer, so
                        ' WaitFormClosedDuringFileSending can abort it, and hooks the close
                        ' handler once for each entry.
                        If oFileLaunch.TransferObject Is Nothing Then
                            oFileLaunch.TransferObject = a_UpdateArgs.Transfer
                            AddHandler OnWaitMessageClosed, AddressOf WaitFormClosedDuringFileSending
                        End If
                        ' Progress always goes to a wait message owned by APPVIEW, even when the
                        ' send used another OwnerForm.
                        ShowWaitMessage(LOCAL.Text("SESFILES_COPIED", "Copied:") & " " & iPercent.ToString & "%", APPVIEW, True)

                    Case FileTransferStatus.Error
                        Dim sMsg As String
                        ' An Error status that carries NoError is reported as an abort, not as a
                        ' failure.
                        If a_UpdateArgs.Transfer.Error = FileTransferError.NoError Then
                            sMsg = LOCAL.Text("SESFILES_COPYING_ABORTED", "File copying aborted")
                        Else
                            Select Case a_UpdateArgs.Transfer.Error
                                Case FileTransferError.FileNotFound
                                    sMsg = LOCAL.Text("SESFILES_COPYERR_FILENOTFOUND", "File not found.")
                                Case FileTransferError.NoReceivers
                                    sMsg = LOCAL.Text("SESFILES_COPYERR_NORECEIVERS", "No file receivers found.")
                                Case Else
                                    ' Errors not listed above are shown by their enum name after a
                                    ' localized label.
                                    sMsg = LOCAL.Text("SESFILES_COPYERR_EXCNR", "Exception number:") & " " & a_UpdateArgs.Transfer.Error.ToString
                            End Select
                            sMsg = LOCAL.Text("SESFILES_COPYING_FAILED", "Copying file failed") & ". " & sMsg
                        End If
                        ' The status line is written only while the session files view is open.
                        ' The activity view report below happens in every case.
                        If APPMODEL.Controller.SessionFilesView IsNot Nothing Then
                            APPMODEL.Controller.SessionFilesView.WriteStatus(sMsg, True, False)
                        End If

                        ' Report file copy failure to each student.
                        oSes.Controller.ActivityView.FileCopyingExceptionRised(oFileLaunch, sMsg)

                        APPLOG.WriteLine("   FileTransferError         Error: " & CInt(a_UpdateArgs.Transfer.Error) & _
                                                            "  =" & a_UpdateArgs.Transfer.Error.ToString)
                        bDone = True

                    Case Else

                End Select

            End If

            ' The end event is only logged. Removing the entry relies on an earlier Completed or
            ' Error update.
            If a_EndArgs IsNot Nothing Then
                APPLOG.WriteLine("-> FileTransferEnded         ID: " & oSes.ID.ToString & _
                                 "  " & a_EndArgs.Transfer.Status.ToString)
            End If

            ' When this session's last entry is removed, the close handler is unhooked and the
            ' shared wait message is closed.
            If bDone Then
                oSes.FileLaunchCollection.Remove(sKey)
                If oSes.FileLaunchCollection.Count = 0 Then
                    RemoveHandler OnWaitMessageClosed, AddressOf WaitFormClosedDuringFileSending
                    CloseWaitMessage()
                End If
            End If

        End If

    End Sub

#End Region

    ''' <summary>
    ''' No work is done for file lists or share lists received from STM.
    ''' </summary>
    Private Sub m_iFileOp_eventFileListReceived(ByVal a_Args As STM.Events.FileListReceivedEventArgs) Handles m_iFileOp.eventFileListReceived
    End Sub
    Private Sub m_iFileOp_eventShareListReceived(ByVal a_Args As STM.Events.ShareListReceivedEventArgs) Handles m_iFileOp.eventShareListReceived
    End Sub

    ''' <summary>
    ''' Passes the changed path to the session files view, but only while it is open and the
    ''' application is not shutting down.
    ''' </summary>
    Private Sub m_iFileOp_eventFolderUpdated(ByVal a_Args As STM.Events.FolderUpdatedEventArgs) Handles m_iFileOp.eventFolderUpdated
        If Not APPMODEL.ApplicationShuttingDown AndAlso APPMODEL.Controller.SessionFilesView IsNot Nothing Then
            APPMODEL.Controller.SessionFilesView.FilesChanged(a_Args.Path)
        End If
    End Sub

    ''' <summary>
    ''' Wrapper that puts the student in the activity group with this id and marks the group as a
    ''' phone group.
    ''' </summary>
    Public Sub AddStudentToPhoneGroup(ByRef oStud As clsUser, ByVal id As String)

        AddStudentToActivityGroup(oStud, id, clsGroup.ActivityGroupType.Phone)

    End Sub

    ''' <summary>
    ''' Wrapper that puts the student in the activity group with this id and marks the group as an
    ''' STS group.
    ''' </summary>
    Public Sub AddStudentToSTSGroup(ByRef oStud As clsUser, ByVal id As String)

        AddStudentToActivityGroup(oStud, id, clsGroup.ActivityGroupType.STS)

    End Sub

    ''' <summary>
    ''' Scans all of APPMODEL.Groups and returns those of the given type, built up in the
    ''' function-name variable. If none match, the list is empty.
    ''' </summary>
    Public Function FindGroups(ByVal grpType As clsGroup.ActivityGroupType) As List(Of clsGroup)

        FindGroups = New List(Of clsGroup)
        Dim i As Collections.IDictionaryEnumerator = APPMODEL.Groups.GetEnumerator
        Dim grp As clsGroup
        While i.MoveNext
            grp = CType(i.Value, clsGroup)
            If grp.GroupType = grpType Then
                FindGroups.Add(grp)
            End If
        End While

    End Function

    ''' <summary>
    ''' The group's type is overwritten on every call, so a group takes the type of its latest add.
    ''' If the id is empty, the group is Nothing and nothing changes.
    ''' </summary>
    Private Sub AddStudentToActivityGroup(ByRef oStud As clsUser, ByVal id As String, ByVal type As clsGroup.ActivityGroupType)

        Dim oGroup As clsGroup
        oGroup = FindOrCreateActivityGroup(id)
        If oGroup IsNot Nothing Then
            oGroup.GroupType = type

            ' Users are keyed by the invariant-culture ID, so a repeat add of the same student is
            ' skipped.
            If Not oGroup.Users.ContainsKey(oStud.ID.ToString(CultureInfo.InvariantCulture)) Then
                oGroup.Users.Add(oStud.ID.ToString(CultureInfo.InvariantCulture), oStud)
            End If
            '2016-07-31 LA-2412
            oStud.Group = oGroup
        End If

    End Sub

    ''' <summary>
    ''' Takes the student out of its group and deletes the group from APPMODEL.Groups once it has no
    ''' users. A student with no group is left untouched.
    ''' </summary>
    Public Sub RemoveStudentFromActivityGroup(ByRef oStud As clsUser)

        If oStud IsNot Nothing AndAlso oStud.Group IsNot Nothing Then
            If oStud.Group.Users.ContainsKey(oStud.ID.ToString(CultureInfo.InvariantCulture)) Then
                oStud.Group.Users.Remove(oStud.ID.ToString(CultureInfo.InvariantCulture))
            End If

            If oStud.Group.Users.Count = 0 Then
                ' The group is removed under Group.ID.ToString, the same id string
                ' FindOrCreateActivityGroup used as the key.
                APPMODEL.Groups.Remove(oStud.Group.ID.ToString)
            End If
            oStud.Group = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Linear scan of the classroom's STM sessions that returns the first one whose SessionId
    ''' equals id. It returns Nothing if none matches.
    ''' </summary>
    Private Function FindSTMSession(ByVal id As String) As Objects.ISession

        For l As Int32 = 0 To Classroom.SessionListInterface.Count - 1
            Dim sIface As Objects.ISession = Classroom.SessionListInterface.GetSessionInterface(l)
            If sIface.SessionId.Equals(id) Then Return sIface
        Next
        Return Nothing

    End Function

    ''' <summary>
    ''' A null or empty id returns Nothing. An unknown id creates and registers a new group, whose
    ''' STMSession stays Nothing if STM has no session with that id.
    ''' </summary>
    Public Function FindOrCreateActivityGroup(ByVal id As String) As clsGroup

        If id Is Nothing OrElse id = "" Then Return Nothing
        Dim oGroup As clsGroup
        If APPMODEL.Groups.ContainsKey(id) Then
            oGroup = APPMODEL.Groups.Item(id)
            Return oGroup
        Else
            oGroup = New clsGroup
            oGroup.STMSession = FindSTMSession(id)
            oGroup.ID = id
            APPMODEL.Groups.Add(id, oGroup)
            Return oGroup
        End If

    End Function

    ''' <summary>
    ''' The default type here is GroupSession, while AddSessionsToSTM creates ClassSession sessions.
    ''' </summary>
    Public Sub CreateSession(ByVal id As String, Optional ByVal type As STM.Enums.SessionType = Enums.SessionType.GroupSession)

        m_STM.CommonOperations.CreateSession(Classroom, id, type)

    End Sub

    ''' <summary>
    ''' This and the following session methods pass straight to STM CommonOperations for this
    ''' Classroom. None of them reassigns its ByRef arguments.
    ''' </summary>
    Public Sub RemoveSession(ByRef iSes As Objects.ISession)

        m_STM.CommonOperations.DeleteSession(Classroom, iSes)

    End Sub

    Public Sub AddUserToSession(ByRef oUser As Objects.IUser, ByRef iSes As Objects.ISession, Optional ByVal bForceInitialInherit As Boolean = False)

        m_STM.CommonOperations.AddUserToSession(Classroom, iSes, oUser, bForceInitialInherit)

    End Sub

    Public Sub RemoveUserFromSession(ByRef oUser As Objects.IUser, ByRef iSes As Objects.ISession, Optional ByVal bForceInherit As Boolean = False)

        m_STM.CommonOperations.RemoveUserFromSession(Classroom, iSes, oUser, bForceInherit)

    End Sub

    ''' <summary>
    ''' Same as AddUserToSession, with the teacher's own workstation user as the member.
    ''' </summary>
    Public Sub AddMeToSession(ByRef iSes As Objects.ISession, Optional ByVal bForceInitialInherit As Boolean = False)

        m_STM.CommonOperations.AddUserToSession(Classroom, iSes, MYWORKSTATION.STMUser, bForceInitialInherit)

    End Sub

    Public Sub RemoveMeFromSession(ByRef iSes As Objects.ISession, Optional ByVal bForceInherit As Boolean = False)

        m_STM.CommonOperations.RemoveUserFromSession(Classroom, iSes, MYWORKSTATION.STMUser, bForceInherit)

    End Sub

    ''' <summary>
    ''' Binds each application session to the STM session with the same ID and joins the teacher's
    ''' workstation to it. Sessions not found are only created in STM, so their STMSession is not
    ''' set here. The method always returns True.
    ''' </summary>
    Private Function AddSessionsToSTM() As Boolean

        APPLOG.WriteLine()
        APPLOG.WriteLine("Adding sessions to STM       Classroom: " & Classroom.Name)
        ' The ready flag is cleared here and not set again in this method.
        m_bSessionsReady = False
        For Each oSes As clsSession In APPMODEL.Sessions.Values
            Dim bFound As Boolean = False
            For I As Int32 = 0 To Classroom.SessionListInterface.Count - 1
                Dim oSessionInterface As Objects.ISession
                oSessionInterface = Classroom.SessionListInterface.GetSessionInterface(I)
                If oSessionInterface.SessionId = oSes.ID Then
                    APPLOG.WriteLine(" Session found               ID: " & oSes.ID.ToString & _
                                     "  Label: " & oSes.Label)
                    m_STM.CommonOperations.AddUserToSession(Classroom, oSessionInterface, MYWORKSTATION.STMUser)
                    oSes.STMSession = oSessionInterface
                    bFound = True
                    ' Stops at the first STM session with a matching ID.
                    Exit For
                End If
            Next
            If Not bFound Then
                m_STM.CommonOperations.CreateSession(Classroom, oSes.ID.ToString, STM.Enums.SessionType.ClassSession)
                APPLOG.WriteLine("<- CreateSession             ID: " & oSes.ID.ToString & _
                                 "  Label: " & oSes.Label)
            End If

        Next
        APPLOG.WriteLine()
        Return True

    End Function

End Class
