' Manages the activity view's CD-track picker, its delayed layout and unlock timers, and the TTS
' settings form's events, and defines an annotation holder. Clicking the track label asks for a
' number and passes a valid one to the CD player. One-shot timers move the activity panel under
' the activities combo box, re-enable its buttons and close the wait message. A speech request
' from the TTS settings form builds a streamed WAV or an MFF source, installs it and enables
' Start. Changed TTS settings are copied into APPMODEL. clsAnnotation carries existence flags,
' HTML text and an integer-keyed dictionary of player annotations.
#Region "IMPORTS"

Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms

Imports CmdButton
Imports Pridelio.BrandManager
Imports Pridelio.Speech
Imports TTSSettings
Imports Pridelio.Utils

#End Region

Partial Public MustInherit Class clsActivityView
    Implements IDisposable

    Friend picMediaControlsBG As PictureBox

    ''' <summary>
    ''' Highest valid track number, used both in the prompt text and as the upper bound when
    ''' checking the entered number.
    ''' </summary>
    Private m_iTrackCount As Integer
    Private f As String

#Region "Friends"

    Friend WithEvents tmrShowActivityView As System.Windows.Forms.Timer

#End Region

#Region "Private Properties"

    Private WithEvents lblCDTrack As Label
    Private WithEvents lblTrackDuration As Label

#End Region

#Region "Timers"

#Region "CD Track"

    Private Sub lblCDTrack_Click(sender As Object, e As EventArgs)

        ' The prompt offers the current track number as its default, and the dialog is placed at a
        ' fixed offset from the main view's top-left corner.
        Dim sResponse As String = InputBox(LOCAL.Text("ACT_DLG_SELECT_TRACK", "Enter track number to go to") & " (1..." & m_iTrackCount & ")", _
                                           BRAND.THISAPPLICATION_NAME, _
                                           m_oCurrentCDTrack.Number.ToString, _
                                           APPVIEW.Left + 28, APPVIEW.Top + 182).Trim
        ' A nonzero length converts to True, so an empty reply, including a cancelled dialog, does
        ' nothing.
        If sResponse.Length Then
            ' Val reads only the leading number, so text such as "abc" yields 0 and is rejected by
            ' the range check below.
            Dim iNumber As Integer = Val(sResponse)
            ' With 12 tracks, "5" goes on, while "0" or "13" returns without changing the track.
            If iNumber < 1 Or iNumber > m_iTrackCount Then Return
            ' Only Number is set on the new track object before it is passed to the player.
            Dim oTrack As New clsCDTrack With {.Number = iNumber}
            MySTM.CDPlayerSetCurrentTrack(oTrack)
        End If

    End Sub

    Private Sub lblCDTrack_MouseMove(sender As Object, e As EventArgs)
        lblCDTrack.BackColor = Color.LightCyan
        lblCDTrack.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
    End Sub

    Private Sub lblCDTrack_MouseLeave(sender As Object, e As EventArgs)
        lblCDTrack.BackColor = Color.White
        ' Restores the duration label's font so both labels look alike again after the bold hover
        ' font.
        lblCDTrack.Font = lblTrackDuration.Font
    End Sub

#End Region

    Private Sub tmrShowActivityView_Tick(sender As Object, e As EventArgs)

        ' The timer is stopped first so that each enable produces only one tick.
        tmrShowActivityView.Enabled = False

        If Session IsNot Nothing Then
            picActBG.Left = Session.View.cboxActivities.Left
            ' Aligns the panel with the activities combo box and places it 5 pixels below the
            ' box's bottom edge.
            picActBG.Top = Session.View.cboxActivities.Top + Session.View.cboxActivities.Height + 5
        End If

        ' The media controls are shown only if they have already been added to the panel.
        If picActBG.Controls.Contains(picMediaControlsBG) Then
            picMediaControlsBG.Visible = True
        End If

        picActBG.Refresh()

    End Sub

    Private Sub tmrDisableActivityButtons_Tick(sender As Object, e As EventArgs)
        tmrDisableActivityButtons.Enabled = False
        ' This one-shot tick re-enables the activity panel after a timed lockout.
        picActBG.Enabled = True
    End Sub

    Private Sub tmrTutorPlayerWatchDog_Tick(sender As Object, e As EventArgs)
        tmrTutorPlayerWatchDog.Enabled = False
        ' The watchdog tick is also one-shot and closes any wait message still showing.
        CloseWaitMessage()
    End Sub

#End Region

#Region "Event Handlers"

#Region "TTS"

    Private Sub m_frmTTSSettings_eSpeechGenerationRequest(text As String)

        ' The settings form is hidden before the audio source is built.
        m_frmTTSSettings.Hide()

        ' mff file when we decided to stream it, the request came from the TTSSettings form
        Dim mff As String
        ' APPMODEL.StreamTutorMediaFile selects between a streamed WAV source and an MFF file.
        If APPMODEL.StreamTutorMediaFile Then
            mff = CreateWAVSourceForTTSStreaming()
        Else
            mff = CreateMFFSourceForTTS()
        End If

        ' The source is installed and Start is enabled only when a file name came back and a
        ' session exists.
        If mff IsNot Nothing And Not mff Is "" And Session IsNot Nothing Then
            SetFileAsSource(mff)
            btnStartActivity.Enabled = True
            MessageBox.Show(LOCAL.Text("TTS_READY_FOR_SESSION", "Press Start to begin playing the TTS audio to your Students"), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
        End If

    End Sub

    ''' <summary>
    ''' The settings are only read here, and each value is copied into the matching APPMODEL
    ''' property.
    ''' </summary>
    Private Sub m_frmTTSSettings_eSettingsChanged(ByRef settings As TTSSetting)

        '//  save any changes in settings
        APPMODEL.TTSAutomaticBookmarks = settings.Bookmarks
        APPMODEL.TTSAutomaticSubtitles = settings.Subtitles
        APPMODEL.TTSPlaybackRate = settings.PlaybackRate
        APPMODEL.TTSVoice = settings.Voice
        APPMODEL.TTSText = settings.Text
        APPMODEL.TTSBeep = settings.Beep
        APPMODEL.TTSSilence = settings.Silence
        APPMODEL.TTSSilenceFactor = settings.SilenceFactor

    End Sub

#End Region

#End Region

End Class

''' <summary>
''' Holds flags for which annotation kinds exist, plus HTML text and the annotation dictionary.
''' </summary>
Public Class clsAnnotation
    Private m_VideoExists As Boolean = False
    Private m_TextExists As Boolean = False
    Private m_SubtitleExists As Boolean = False
    Private m_ImageExists As Boolean = False
    Private m_HtmlExists As Boolean = False
    Private m_Html As String = ""

    Private m_AnnotationsList As New Dictionary(Of Integer, NCommon.IPlayerAnnotation)
    Public Property VideoExists() As Boolean
        Get
            Return m_VideoExists
        End Get
        Set(ByVal value As Boolean)
            m_VideoExists = value
        End Set
    End Property

    Public Property HtmlExists() As Boolean
        Get
            Return m_HtmlExists
        End Get
        Set(ByVal value As Boolean)
            m_HtmlExists = value
        End Set
    End Property

    Public Property Html() As String
        Get
            Return m_Html
        End Get
        Set(ByVal value As String)
            m_Html = value
        End Set
    End Property

    Public Property TextExists() As Boolean
        Get
            Return m_TextExists
        End Get
        Set(ByVal value As Boolean)
            m_TextExists = value
        End Set
    End Property

    Public Property SubtitleExists() As Boolean
        Get
            Return m_SubtitleExists
        End Get
        Set(ByVal value As Boolean)
            m_SubtitleExists = value
        End Set
    End Property

    Public Property ImageExists() As Boolean
        Get
            Return m_ImageExists
        End Get
        Set(ByVal value As Boolean)
            m_ImageExists = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the same dictionary instance every time, so callers fill and read it directly.
    ''' </summary>
    Public ReadOnly Property AnnotationsList() As Dictionary(Of Integer, NCommon.IPlayerAnnotation)
        Get
            Return m_AnnotationsList
        End Get
    End Property
End Class
