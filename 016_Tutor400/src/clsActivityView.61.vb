Imports BrandPridelio.TutorCommon

''' <summary>
''' The media source a session's activity plays from, chosen in the panel's source list: a file,
''' a student or a video stream is then chosen with the button beside the selected media, the
''' other sources are ready as they are.
''' </summary>
Partial Public MustInherit Class clsActivityView

    Private m_bListingSources As Boolean

    ''' <summary>
    ''' The list offers the activity's sources that no other session's source rules out, and the
    ''' session's own.
    ''' </summary>
    Private Sub cboxMediaSources_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles cboxMediaSources.DropDown
        Dim oAvailable As SortedList = GetAvailableAudioSourceList(Session)
        Dim oSelected As Object = cboxMediaSources.SelectedItem
        m_bListingSources = True
        Try
            cboxMediaSources.Items.Clear()
            For Each oSource As clsAudioSource In Model.AudioSources.Values
                If oSource Is oSelected OrElse oAvailable.ContainsKey(CStr(oSource.ID)) Then cboxMediaSources.Items.Add(oSource)
            Next
            cboxMediaSources.SelectedItem = oSelected
        Finally
            m_bListingSources = False
        End Try
    End Sub

    ''' <summary>The source chosen in the list becomes the session's, and its own choice begins.</summary>
    Private Sub SourceSelected(ByVal oSource As clsAudioSource)
        If m_bListingSources Then Return
        If m_bSelectingSourceStudent Then EndSourceStudentSelection()
        For Each btn As CmdButton.CmdButton In New CmdButton.CmdButton() {btnSelectFile, btnSelectStudent, btnSelectVideoStream, btnPreviewVideoStream}
            If btn IsNot Nothing Then btn.Dispose()
        Next
        btnSelectFile = Nothing
        btnSelectStudent = Nothing
        btnSelectVideoStream = Nothing
        btnPreviewVideoStream = Nothing
        ' The sources that the voice channel carries come from the tutor's workstation, but for
        ' the student's voice, whose student is chosen next.
        Dim oUser As clsUser = If(oSource.VoipSource AndAlso oSource.ID <> AUDIOSOURCES.AUDIOSOURCETYPE_STUDENT, MYWORKSTATION, Nothing)
        If Session.AudioSourceUser IsNot oUser Then Session.AudioSourceUser = oUser
        ttip.SetToolTip(lblSelectedMedia, "")
        Session.AudioSource = oSource

        Select Case oSource.ID
            Case AUDIOSOURCES.AUDIOSOURCETYPE_FILE
                btnSelectFile = AddSourceButton(LOCAL.Text("ACT_BTN_CHANGE", "Change"), 0)
                ' The session's file, if it had one, stays its source until another is chosen.
                If Session.AudioSourceFile Is Nothing Then
                    SelectAudioFile("")
                Else
                    lblSelectedMedia.Text = Session.AudioSourceFile.Name
                End If
            Case AUDIOSOURCES.AUDIOSOURCETYPE_STUDENT
                btnSelectStudent = AddSourceButton(LOCAL.Text("ACT_BTN_CHANGE", "Change"), 0)
                StudentSelectionStarted()
            Case AUDIOSOURCES.AUDIOSOURCETYPE_VIDEOSTREAM
                btnSelectVideoStream = AddSourceButton(LOCAL.Text("ACT_BTN_CHANGE", "Change"), 0)
                btnPreviewVideoStream = AddSourceButton(LOCAL.Text("ACT_BTN_PREVIEW", "Preview"), 1)
                btnPreviewVideoStream.Enabled = m_bVideoStreamSelected
                Dim result As DialogResult
                SelectVideoStreamSource(False, result)
        End Select
        APPLOG.WriteLine("Session audio source set     ID: " & Session.ID.ToString & "  Source: " & oSource.Name)
    End Sub

    ''' <summary>A source's button beside the selected media; iPlace 1 stands left of place 0.</summary>
    Private Function AddSourceButton(ByVal sText As String, ByVal iPlace As Integer) As CmdButton.CmdButton
        Dim iWidth As Integer = BRAND.ilstButton75_20.ImageSize.Width
        Dim btn As CmdButton.CmdButton = AddButton(picActBG.Width - LabelLeft - (iPlace + 1) * iWidth, lblSelectedMedia.Bottom + 2)
        btn.ButtonText = sText
        btn.BringToFront()
        Return btn
    End Function

    ''' <summary>
    ''' While the source student is being chosen, the student clicked becomes the session's source;
    ''' otherwise the click is the activity's own.
    ''' </summary>
    Private Sub SessionStudentSelected()
        Dim oStud As clsUser = Session.SelectedStudent
        If oStud Is Nothing Then Return
        If Not m_bSelectingSourceStudent Then
            SelectedStudentChanged(oStud)
            Return
        End If
        Session.AudioSourceUser = oStud
        APPLOG.WriteLine("Session audio source set     ID: " & Session.ID.ToString & "  Source = Student: " & oStud.Name)
        APPVIEW.AppStatusWrite(LOCAL.Text("SES_MEDIASOURCE_SETTO", "Media source set to") & " " & oStud.Name, True)
        EndSourceStudentSelection()
    End Sub

    Private Sub EndSourceStudentSelection()
        m_bSelectingSourceStudent = False
        lblSelectedMedia.Text = If(Session.AudioSourceUser Is Nothing, Session.AudioSource.Name, Session.AudioSourceUser.Name)
        Session.StudentSelectionState = StudSelectionState.None
    End Sub

    Private Sub btnSelectStudent_ButtonMouseClick(ByVal sender As Object) Handles btnSelectStudent.ButtonMouseClick
        If m_bSelectingSourceStudent Then
            APPLOG.WriteLine("Selecting audio source to session CANCELED")
            EndSourceStudentSelection()
        Else
            StudentSelectionStarted()
        End If
    End Sub

    Private Sub btnSelectFile_ButtonMouseClick(ByVal sender As Object) Handles btnSelectFile.ButtonMouseClick
        SelectAudioFile(If(Session.AudioSourceFile Is Nothing, "", Session.AudioSourceFile.FullName))
    End Sub

    Private Sub btnSelectVideoStream_ButtonMouseClick(ByVal sender As Object) Handles btnSelectVideoStream.ButtonMouseClick
        Dim result As DialogResult
        SelectVideoStreamSource(True, result)
    End Sub

    ''' <summary>The tutor watches the session's stream, or stops watching it.</summary>
    Private Sub btnPreviewVideoStream_ButtonMouseClick(ByVal sender As Object) Handles btnPreviewVideoStream.ButtonMouseClick
        Dim sPort As String = ""
        Dim bStart As Boolean = Not MYWORKSTATION.is_video_streaming(sPort)
        If bStart Then MySTM.StreamStart(MYWORKSTATION, Session.SelectedVideoStream) Else MySTM.StreamStop(MYWORKSTATION)
        VideoStreamStarted(bStart)
    End Sub

End Class
