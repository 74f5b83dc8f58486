''' <summary>
''' A modal password prompt: the caller sets the expected password through the write-only property,
''' shows the form and reads DialogResult. OK closes the form only when the typed text matches,
''' ignoring case and surrounding spaces. A mismatch shows a red message that the status timer later
''' clears.
''' </summary>
Public Class frmPassword

    Private m_sPassword As String

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Both sides are trimmed and uppercased invariantly, so " abc" matches "ABC". Password
        ' must be set before OK is clicked, because Trim on Nothing throws.
        If m_sPassword.Trim.ToUpperInvariant.Equals(txtPassword.Text.Trim.ToUpperInvariant) = False Then
            WriteStatus(LOCAL.Text("PWD_INCORRECT", "Incorrect password!"), True, True)
            ' Selecting the whole entry lets the user retype without clearing it first.
            txtPassword.SelectionStart = 0
            txtPassword.SelectionLength = txtPassword.Text.Length
            txtPassword.Select()
            Exit Sub
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmPassword_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.Text = "PRIDELIO Study Tutor"
        Me.lblCaption.Text = LOCAL.Text("PWD_CAPTION", "Give password to continue")

        Me.lblStatus.Text = ""
        Me.Cancel_Button.Text = LOCAL.Text("TEXT_CANCEL", "Cancel")
        Me.OK_Button.Text = LOCAL.Text("TEXT_OK", "OK")

        Me.txtPassword.Select()
    End Sub

    Public WriteOnly Property Password() As String
        Set(ByVal Value As String)
            m_sPassword = Value
        End Set
    End Property

    Private Sub WriteStatus(ByVal sText As String, ByVal bHilight As Boolean, ByVal bClearAutomaticly As Boolean)
        ' Disabling the timer first restarts it, so each new message gets the full interval before
        ' clearing.
        tmrStatus.Enabled = False
        lblStatus.Visible = True
        lblStatus.Text = sText
        If bHilight = True Then
            lblStatus.ForeColor = Color.Red
        Else
            lblStatus.ForeColor = BRAND.THISBRAND_LINECOLOR
        End If
        ' Empty text never starts the timer.
        If lblStatus.Text.Length > 0 Then
            If bClearAutomaticly = True Then tmrStatus.Enabled = True
        End If
        lblStatus.Refresh()
    End Sub

    Private Sub tmrStatus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrStatus.Tick
        ' Only the text is cleared. The label itself stays visible.
        lblStatus.Text = ""
    End Sub

End Class
