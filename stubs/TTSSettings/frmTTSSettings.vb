' Stand-in for the text-to-speech settings library (TTSSettings.frmTTSSettings): a plain dialog
' that edits a TTSSetting. "Generate" raises eSettingsChanged with the edited settings, then
' eSpeechGenerationRequest with the text. Closing only hides it, so the tutor can show it again.
Imports Pridelio.Speech

Namespace TTSSettings

    Public Class frmTTSSettings
        Inherits Form

        Public Event eSettingsChanged(ByRef settings As TTSSetting)
        Public Event eSpeechGenerationRequest(ByVal text As String)

        Private ReadOnly m_oSettings As TTSSetting
        Private ReadOnly txtText As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical, .Bounds = New Rectangle(12, 12, 400, 160)}
        Private ReadOnly cboVoice As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Bounds = New Rectangle(110, 184, 302, 21)}
        Private ReadOnly tbRate As New TrackBar With {.Minimum = -10, .Maximum = 10, .Bounds = New Rectangle(110, 212, 302, 45)}
        Private ReadOnly chkBookmarks As New CheckBox With {.Text = "Bookmarks for sentences", .Bounds = New Rectangle(12, 262, 200, 20)}
        Private ReadOnly chkSubtitles As New CheckBox With {.Text = "Subtitles for sentences", .Bounds = New Rectangle(212, 262, 200, 20)}
        Private ReadOnly chkBeep As New CheckBox With {.Text = "Beep after each sentence", .Bounds = New Rectangle(12, 286, 200, 20)}
        Private ReadOnly chkSilence As New CheckBox With {.Text = "Silence after each sentence (%)", .Bounds = New Rectangle(12, 310, 200, 20)}
        Private ReadOnly nudSilenceFactor As New NumericUpDown With {.Minimum = 100, .Maximum = 500, .Increment = 5, .Bounds = New Rectangle(212, 310, 80, 20)}
        Private WithEvents btnGenerate As New Button With {.Text = "Generate", .Bounds = New Rectangle(256, 342, 75, 23)}
        Private WithEvents btnCancel As New Button With {.Text = "Cancel", .Bounds = New Rectangle(337, 342, 75, 23)}

        Public Sub New(ByVal settings As TTSSetting)
            m_oSettings = settings
            Text = "Text-to-speech"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            ClientSize = New Size(424, 377)
            AcceptButton = btnGenerate
            CancelButton = btnCancel
            Controls.AddRange(New Control() {txtText, New Label With {.Text = "Voice", .Bounds = New Rectangle(12, 187, 90, 20)}, cboVoice,
                New Label With {.Text = "Speech rate", .Bounds = New Rectangle(12, 215, 90, 20)}, tbRate,
                chkBookmarks, chkSubtitles, chkBeep, chkSilence, nudSilenceFactor, btnGenerate, btnCancel})

            cboVoice.DisplayMember = "Name"
            For Each oVoice As Voice In New DefaultVoiceProvider().GetAvailableVoices()
                cboVoice.Items.Add(oVoice)
                If oVoice.Id = settings.Voice OrElse cboVoice.SelectedIndex < 0 Then cboVoice.SelectedItem = oVoice
            Next
            txtText.Text = settings.Text
            tbRate.Value = Math.Max(-10, Math.Min(10, settings.PlaybackRate))
            chkBookmarks.Checked = settings.Bookmarks
            chkSubtitles.Checked = settings.Subtitles
            chkBeep.Checked = settings.Beep
            chkSilence.Checked = settings.Silence
            nudSilenceFactor.Value = Math.Max(100, Math.Min(500, settings.SilenceFactor))
        End Sub

        Public ReadOnly Property Settings As TTSSetting
            Get
                Return m_oSettings
            End Get
        End Property

        Private Sub btnGenerate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGenerate.Click
            m_oSettings.Text = txtText.Text
            m_oSettings.Voice = CType(cboVoice.SelectedItem, Voice).Id
            m_oSettings.PlaybackRate = tbRate.Value
            m_oSettings.Bookmarks = chkBookmarks.Checked
            m_oSettings.Subtitles = chkSubtitles.Checked
            m_oSettings.Beep = chkBeep.Checked
            m_oSettings.Silence = chkSilence.Checked
            m_oSettings.SilenceFactor = CInt(nudSilenceFactor.Value)
            DialogResult = DialogResult.OK
            RaiseEvent eSettingsChanged(m_oSettings)
            RaiseEvent eSpeechGenerationRequest(m_oSettings.Text)
        End Sub

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
            DialogResult = DialogResult.Cancel
            Hide()
        End Sub

        Private Sub frmTTSSettings_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Hide()
            End If
        End Sub
    End Class

End Namespace
